''' <summary>
''' 各ジョブのテスト。MdlFunc の接続先は最初の利用時に一度だけ読まれるため、
''' テスト用サーバーのアドレスを先に WEBVERIFICATION_URL_DOMAIN へ設定しておく。
''' </summary>
Public Class WebVerificationTests

    ''' <summary>
    ''' Serve's callbacks compare each request path with this one to tell the token request apart
    ''' from every other request.
    ''' </summary>
    Private Const TOKEN_PATH As String = "/IxratoExt/Ajax/RHuspMVC.asmx/CallGetToken"

    ''' <summary>
    ''' Because this is a shared initializer, SetUrlDomain runs once, before any test instance
    ''' exists, so every test and every Serve call uses the same address.
    ''' </summary>
    Private Shared ReadOnly m_url As String = SetUrlDomain()
    ''' <summary>
    ''' The Serve background thread fills this with one Hashtable per request that carried an htVal
    ''' form field; requests without htVal are not recorded. xUnit creates a new instance for each
    ''' test, so each test starts with an empty list.
    ''' </summary>
    Private ReadOnly m_requests As New List(Of Hashtable)                                   '受けた htVal

#Region "画面"

    <Fact>
    Public Sub MainWindowOpens()
        Using frm As New FrmMain()
            frm.Show()
            Assert.Equal("Web認証検証ツール", frm.xlblCaption.Text)
            ' The label must hold exactly one CRLF, so its text splits into two lines.
            Assert.Equal(2, frm.Label3.Text.Split(New String() {vbCrLf}, StringSplitOptions.None).Length)
            Assert.Equal(65, frm.PictureBox1.BackgroundImage.Width)
            Assert.True(frm.xbtnEnter.Visible)
            Assert.NotNull(frm.Icon)
        End Using
    End Sub

    <Fact>
    Public Sub EscapeClosesMainWindow()
        Dim frm As New FrmMain()
        frm.Show()
        ' OnKeyDown is protected on Control, so it is called through reflection to simulate key
        ' presses. Enter must leave the form open, and only Escape disposes it.
        Dim onKeyDown As MethodInfo = GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance)
        onKeyDown.Invoke(frm, {New KeyEventArgs(Keys.Enter)})
        Assert.False(frm.IsDisposed)
        onKeyDown.Invoke(frm, {New KeyEventArgs(Keys.Escape)})
        Assert.True(frm.IsDisposed)
    End Sub

    <Fact>
    Public Sub FailedExecuteShowsErrorFormUntilOk()
        ' This is the My.Forms default instance, so the handler is attached to the same FrmErr
        ' instance that FrmMain shows. The Shown handler reads the label after Load has formatted
        ' it and clicks OK. If the click did not set DialogResult.OK, the handler closes the form
        ' so it cannot stay open and block the test.
        Dim err As FrmErr = Global.WebVerification.My.MyProject.Forms.FrmErr
        Dim message As String = Nothing
        Dim owner As Form = Nothing
        AddHandler err.Shown, Sub()
                                  message = err.xlblMessage.Text
                                  owner = err.Owner
                                  err.xbtnOK.PerformClick()
                                  If err.DialogResult <> DialogResult.OK Then err.Close()
                              End Sub
        Using frm As New FrmMain()
            frm.Show()
            ' 接続先に何も待ち受けていないため、実行は失敗する
            frm.xbtnEnter.PerformClick()
            ' FrmErr_Load formats the label with URL_DOMAIN, which here comes from the address
            ' that SetUrlDomain set.
            Assert.Contains(m_url, message)
            Assert.Same(frm, owner)
            Assert.Equal(DialogResult.OK, err.DialogResult)
            Assert.True(frm.xbtnEnter.CanSelect)
        End Using
    End Sub

#End Region

#Region "認証API"

    <Fact>
    Public Sub ExecuteSendsTokenAndIsRefused()
        ' The token path answers Status 0 with the token t-123. Every other path answers Status 1,
        ' so the customer check must fail and the combined result must be False.
        Using Serve(Function(path) If(path = TOKEN_PATH, "<string>{""Status"":0,""onetimetoken"":""t-123""}</string>", "<string>{""Status"":1}</string>"))
            Assert.False(CheckNetConnect() AndAlso CheckCert())
        End Using
        ' Two requests are expected, the token request and then the customer check. The second
        ' request must carry t-123 as ONE_PASS and the same N_KEY as the first.
        Assert.Equal(2, m_requests.Count)
        Assert.Equal("t-123", m_requests(1)("ONE_PASS"))
        Assert.Equal(Environment.MachineName, m_requests(1)("PC_NAME"))
        Assert.Equal(m_requests(0)("N_KEY"), m_requests(1)("N_KEY"))
    End Sub

    <Fact>
    Public Sub CheckNetConnectFailsWithoutPortal()
        ' The first call runs with nothing listening. The second runs against a server that
        ' answers 404 on every path, and both must fail.
        Assert.False(CheckNetConnect())
        Using Serve(Function(path) Nothing)
            Assert.False(CheckNetConnect())
        End Using
    End Sub

    <Fact>
    Public Sub CheckCertFailsOnBadTokenReply()
        ' Status なし、XML でない、onetimetoken なし
        For Each reply As String In {"<string>{""onetimetoken"":""t""}</string>", "{""Status"":0,""onetimetoken"":""t""}", "<string>{""Status"":0}</string>"}
            ' The list is cleared on each pass because one test instance loops over all three
            ' replies. Each bad reply must stop CheckCert after the token request, leaving exactly
            ' one recorded request.
            m_requests.Clear()
            Using Serve(Function(path) reply)
                Assert.False(CheckCert())
            End Using
            Assert.Equal(1, m_requests.Count)
        Next
    End Sub

    <Fact>
    Public Sub TokenReplyWithNullArrayAndObjectIsRead()
        ' Null, array and nested object values in the reply must not stop the parse. A second
        ' request carrying t-9 proves that the token was read.
        Using Serve(Function(path) "<string>{""Status"":0,""onetimetoken"":""t-9"",""memo"":null,""dt_list"":[{""a"":1}],""info"":{""b"":null}}</string>")
            CheckCert()
        End Using
        Assert.Equal(2, m_requests.Count)
        Assert.Equal("t-9", m_requests(1)("ONE_PASS"))
    End Sub

#End Region

    ''' <summary>空いているポートを接続先として環境変数に設定する</summary>
    Private Shared Function SetUrlDomain() As String
        ' Port 0 makes the OS pick a free port. The listener is stopped at once so that
        ' HttpListener can bind that port later.
        Dim port As New TcpListener(IPAddress.Loopback, 0)
        port.Start()
        Dim url As String = $"http://127.0.0.1:{CType(port.LocalEndpoint, IPEndPoint).Port}/"
        port.Stop()
        Environment.SetEnvironmentVariable("WEBVERIFICATION_URL_DOMAIN", url)
        Return url
    End Function

    ''' <summary>テスト用サーバーを起動する。p_answer はパスごとの応答本文を返し、Nothing なら 404 とする</summary>
    Private Function Serve(p_answer As Func(Of String, String)) As HttpListener
        Dim listener As New HttpListener()
        listener.Prefixes.Add(m_url)
        listener.Start()
        ' GetContext throws once the listener is disposed at the end of the caller's Using block,
        ' and the Catch then ends this loop.
        Task.Run(Sub()
                     Try
                         While True
                             Dim ctx As HttpListenerContext = listener.GetContext()
                             Dim htVal As String = HttpUtility.ParseQueryString(New StreamReader(ctx.Request.InputStream).ReadToEnd())("htVal")
                             If htVal IsNot Nothing Then m_requests.Add(JsonConvert.DeserializeObject(Of Hashtable)(htVal))
                             Dim answer As String = p_answer(ctx.Request.Url.AbsolutePath)
                             If answer Is Nothing Then ctx.Response.StatusCode = 404
                             ' A Nothing answer gives a 404 with no body, because in VB Nothing
                             ' compares equal to "". An empty answer gives status 200 with no
                             ' body.
                             If answer <> "" Then ctx.Response.OutputStream.Write(Text.Encoding.UTF8.GetBytes(answer), 0, Text.Encoding.UTF8.GetByteCount(answer))
                             ctx.Response.Close()
                         End While
                     Catch ex As Exception
                         ' Dispose で待ち受けを終える
                     End Try
                 End Sub)
        ' The caller must dispose the listener so that the next Serve call can register the same
        ' prefix.
        Return listener
    End Function

End Class
