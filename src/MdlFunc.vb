' Authenticates this PC against a remote web service in two steps. CheckNetConnect first sends a
' HEAD request to the domain root. CheckCert then posts the MAC address, PC name and key to get a
' one-time token, and posts that token back in a second request. Both posts go through ExecWebAPI,
' which sends the parameters as URL-encoded JSON in a single htVal form field and reads the JSON
' text inside the XML reply. It converts that JSON with DeserializeHashtable and treats Status 0
' as success. The MAC address and PC name are read once, when the module is first used.
Imports System.Data
Imports System.IO
Imports System.Management
Imports System.Net
Imports System.Text
Imports System.Xml
Imports System.Web
Imports Newtonsoft.Json

Module MdlFunc

#Region "Constant"

    Private Const NINSHO_KEY As String = "YOUR_NINSHO_KEY"

    ''' <summary>
    ''' WEBVERIFICATION_URL_DOMAIN overrides the default domain, and every endpoint below is built
    ''' by appending to it, so the value must end with a slash.
    ''' </summary>
    Friend ReadOnly URL_DOMAIN As String = If(Environment.GetEnvironmentVariable("WEBVERIFICATION_URL_DOMAIN"), "https://www.cloud-portal.example/")
    Private ReadOnly URL_API As String = URL_DOMAIN & "IxratoExt/Ajax/RHuspMVC.asmx/"
    Private ReadOnly URL_TOKEN As String = URL_API & "CallGetToken"
    Private ReadOnly URL_HASPCUSTOMERDATA As String = URL_API & "CallGetHuspCustomerData"

    Private Const AWS_METHOD As String = "POST"                                             '通信メソッド
    Private Const AWS_REQUEST_HEADER As String = "application/x-www-form-urlencoded;charset=utf-8"
    ''' <summary>
    ''' Milliseconds, so 180000 allows three minutes per request.
    ''' </summary>
    Private Const AWS_TIMEOUT As Integer = 180000                                           'タイムアウト
    Private Const AWS_KEEPALIVE As Boolean = False                                          '再接続 0:False 1:True

#End Region

#Region "Field"

    Private ReadOnly m_encoding As Encoding = Encoding.UTF8
    ''' <summary>
    ''' Evaluated during module initialisation, so an exception rethrown by GetMacAddress surfaces
    ''' as a type-initialisation failure on first use of the module.
    ''' </summary>
    Private ReadOnly m_macAddress As String = GetMacAddress()                               'MACアドレス
    Private ReadOnly m_pcName As String = Environment.MachineName                           'PC名

#End Region

#Region  "Function"


    ''' <summary>
    ''' インターネット接続確認処理
    ''' </summary>
    ''' <returns>【True】接続OK 【False】接続NG</returns>
    ''' <remarks></remarks>
    Friend Function CheckNetConnect() As Boolean
        Dim _HttpReq As HttpWebRequest = Nothing
        Dim _HttpRes As HttpWebResponse = Nothing

        '  WEBリクエストを生成
        _HttpReq = CType(HttpWebRequest.Create(URL_DOMAIN), HttpWebRequest)
        ' HEAD asks only for headers, so reachability is tested without downloading the page.
        _HttpReq.Method = "HEAD"

        Try
            ' レスポンス取得
            _HttpRes = CType(_HttpReq.GetResponse(), HttpWebResponse)
        Catch
            ' Any failure counts as no connection, including an HTTP error status, which
            ' GetResponse raises as a WebException.
            Return False
        Finally
            ' The Finally block runs after either Return, closing the response only when one was
            ' obtained.
            If _HttpRes IsNot Nothing Then
                _HttpRes.Close()
            End If
        End Try

        Return True
    End Function

    ''' <summary>証明書の有効性確認処理</summary>
    ''' <returns></returns>
    Friend Function CheckCert() As Boolean

        Dim resultsht As Hashtable = Nothing

        Dim ret As Boolean
        Try

            '-- トークン取得API実行 --
            Dim parameterTokenGet As New Hashtable()
            With parameterTokenGet
                .Add("PRO_CODE", "")
                .Add("OEM_CODE", "")
                .Add("KANRI_NO", "")
                .Add("KANRI_EDA", "")
                .Add("GROUP_ID", "")
                .Add("MAC_ADDRESS", m_macAddress)
                .Add("PC_NAME", m_pcName)
                .Add("LIMIT_FLG", 2)
                .Add("LIMIT_IP", 1)
                .Add("LIMIT_MAC", 1)
                .Add("N_KEY", NINSHO_KEY)
            End With

            '起動確認
            If ExecWebAPI(URL_TOKEN, parameterTokenGet, resultsht) = False Then
                Return False
            End If

            ' A missing onetimetoken key yields Nothing here, and the resulting exception is
            ' turned into False by the Catch below.
            Dim token As String = resultsht("onetimetoken").ToString()

            resultsht.Clear()

            '-- 該当PCの体験期間を取得するためのトークンを使用する --
            Dim paramTestTerm As New Hashtable()
            With paramTestTerm
                .Add("N_KEY", NINSHO_KEY)
                .Add("MAC_ADDRESS", m_macAddress)
                .Add("PC_NAME", m_pcName)
                ' The one-time token from the first call is sent with this second request.
                .Add("ONE_PASS", token)
            End With

            '証明書有効性確認API実行
            ret = ExecWebAPI(URL_HASPCUSTOMERDATA, paramTestTerm, resultsht)

        Catch ex As Exception
            ' Network, parsing and missing-key exceptions from either call all end as False
            ' instead of propagating.
            ret = False
        End Try

        Return ret
    End Function

    ''' <summary>各種WebAPIの実行を行う</summary>
    ''' <param name="p_comandURL">APIのエンドポイントURL</param>
    ''' <param name="p_postValues">監視データ</param>
    ''' <param name="p_resultValues">実行結果</param>
    ''' <returns></returns>
    Private Function ExecWebAPI(p_comandURL As String, p_postValues As Hashtable, ByRef p_resultValues As Hashtable) As Boolean

        'POSTデータを作成（パラメータはhtValのみ）
        Dim postBuffer As Byte() = m_encoding.GetBytes("htVal=" & HttpUtility.UrlEncode(JsonConvert.SerializeObject(p_postValues), m_encoding))
        'リクエスト生成
        Dim request As HttpWebRequest = WebRequest.CreateHttp(p_comandURL)
        '送信方式
        request.Method = AWS_METHOD
        'タイムアウト
        request.Timeout = AWS_TIMEOUT
        'ヘッダ（文字コード）
        request.ContentType = AWS_REQUEST_HEADER
        'POSTデータサイズ
        request.ContentLength = postBuffer.Length
        'リクエスト受信するまで維持するか？
        request.KeepAlive = AWS_KEEPALIVE
        ' Disabling Expect: 100-continue sends the body at once instead of waiting for an interim
        ' reply from the server.
        request.ServicePoint.Expect100Continue = False
        'ここでPOST
        Dim stream As Stream = request.GetRequestStream()
        stream.Write(postBuffer, 0, postBuffer.Length)
        stream.Close()
        stream.Dispose()

        '応答取得（ここでサーバーにアクセスする）
        Dim response As WebResponse = request.GetResponse()
        ' The response is an XML document whose root element text holds the JSON payload.
        stream = response.GetResponseStream()
        '応答をStringReaderにセット
        Dim reader As StreamReader = New StreamReader(stream, m_encoding)

        Dim result As String

        Try
            '読み取り
            Dim document As XmlDocument = New XmlDocument()
            ' A null resolver stops the parser from fetching external DTDs or entities named in
            ' the response.
            document.XmlResolver = Nothing
            document.LoadXml(reader.ReadToEnd())
            result = document.DocumentElement.InnerText
        Finally
            'リソース解放
            reader.Close()
            stream.Close()
            response.Close()
        End Try

        'HashTableへ型変換
        p_resultValues = DeserializeHashtable(result)

        ' Status must be present and hold integer text, or this throws and CheckCert's Catch
        ' returns False. For example, "0" returns True and "1" returns False.
        Dim _ret As Integer = Integer.Parse(p_resultValues("Status").ToString())

        Return _ret = 0

    End Function

    ''' <summary>JSON文字列の逆シリアライズ処理</summary>
    ''' <param name="p_json">逆シリアライズするJSON文字列</param>
    ''' <returns>逆シリアライズ後のデータ格納先HashTable</returns>
    Private Function DeserializeHashtable(p_json As String) As Hashtable

        'JSON文字列を逆シリアライズ
        Dim ht As Hashtable = JsonConvert.DeserializeObject(Of Hashtable)(p_json)

        'Null値として復元された値を空文字へ変換
        If ht.ContainsValue(Nothing) Then
            ' Keys are copied to an array first, because assigning through ht(key) while
            ' enumerating ht.Keys would break the enumeration.
            Dim keys() As String = ht.Keys.Cast(Of String)().ToArray()
            For Each key As String In keys
                If IsNothing(ht(key)) Then
                    ' Null JSON values become empty strings, so the GetType call below never meets
                    ' Nothing.
                    ht(key) = String.Empty
                End If
            Next
        End If

        'JArray,JObjectに該当するHashTableを型変換
        Dim resultValues As New Hashtable()
        For Each key As String In ht.Keys
            Select Case ht(key).GetType().ToString()
                Case "Newtonsoft.Json.Linq.JArray"
                    'JArrayの場合
                    Dim type As Type
                    ' The part of the key before the first underscore picks the target type. For
                    ' example, dt_list or ds_list becomes a DataTable, and any other array key
                    ' becomes an ArrayList.
                    Select Case key.Split(New Char() {"_"c})(0)
                        Case "dt"
                            type = GetType(DataTable)
                        Case "ds"
                            type = GetType(DataTable)
                        Case Else
                            type = GetType(ArrayList)
                    End Select
                    resultValues.Add(key, JsonConvert.DeserializeObject(ht(key).ToString(), type))
                Case "Newtonsoft.Json.Linq.JObject"
                    'JObjectの場合
                    resultValues.Add(key, DeserializeHashtable(ht(key).ToString()))

                Case Else
                    ' Scalar values such as strings, integers and Booleans are kept as Json.NET
                    ' produced them.
                    resultValues.Add(key, ht(key))

            End Select
        Next
        Return resultValues

    End Function

#End Region

#Region "Function 端末情報取得系"

    ''' <summary>
    ''' MACアドレスを取得する
    ''' </summary>
    ''' <returns>MACアドレス</returns>
    ''' <remarks></remarks>
    Private Function GetMacAddress() As String
        Dim retValue As String = ""
        Try
            Dim strQuery As String = "SELECT * FROM Win32_NetworkAdapterConfiguration"
            Dim objSearcher As ManagementObjectSearcher = New ManagementObjectSearcher(strQuery)
            Dim colItems As ManagementObjectCollection = objSearcher.Get()
            For Each objItem As ManagementObject In colItems
                ' IPEnabled skips adapters without TCP/IP. With several enabled adapters the last
                ' one enumerated wins, and with none the empty string is returned.
                If CBool(objItem("IPEnabled")) Then
                    retValue = objItem("MacAddress").ToString()
                End If
            Next
        Catch ex As Exception
            Throw
        End Try

        Return retValue
    End Function

#End Region

End Module
