' 認証サーバーのスタンドイン（この端末での確認用）。
' 127.0.0.1 の指定ポートで待ち受け、ポータルの応答とトークン取得を行うが、
' ライセンス確認（CallGetHuspCustomerData）は常に拒否する。キーは持たず、受け付けない。
' 起動: dotnet run --project stubs/WebAuthServer -- ポート番号
Module WebAuthServer

    Private Const URL_API As String = "/IxratoExt/Ajax/RHuspMVC.asmx/"

    Private ReadOnly m_tokens As New HashSet(Of String)                                     '払い出したトークン

    Sub Main(args As String())
        Dim listener As New HttpListener()
        listener.Prefixes.Add($"http://127.0.0.1:{args(0)}/")
        listener.Start()
        While True
            Dim ctx As HttpListenerContext = listener.GetContext()
            Dim path As String = ctx.Request.Url.AbsolutePath
            Dim htVal As String = ""
            Dim answer As Byte() = {}
            Try
                Select Case path
                    Case "/"
                    Case URL_API & "CallGetToken", URL_API & "CallGetHuspCustomerData"
                        htVal = HttpUtility.ParseQueryString(New StreamReader(ctx.Request.InputStream).ReadToEnd())("htVal")
                        Dim values As Dictionary(Of String, JsonElement) = JsonSerializer.Deserialize(Of Dictionary(Of String, JsonElement))(htVal)
                        ' .asmx と同じく JSON を XML の string 要素の文字列として返す
                        answer = Text.Encoding.UTF8.GetBytes(New XElement("string", If(path.EndsWith("CallGetToken"), GetToken(values), CheckCustomer(values))).ToString())
                        ctx.Response.ContentType = "text/xml; charset=utf-8"
                    Case Else
                        ctx.Response.StatusCode = 404
                End Select
            Catch ex As Exception
                ctx.Response.StatusCode = 500
            End Try
            Console.WriteLine($"{ctx.Request.HttpMethod} {path} {ctx.Response.StatusCode} {htVal}")
            ctx.Response.Close(answer, False)
        End While
    End Sub

    ''' <summary>N_KEY, MAC_ADDRESS, PC_NAME が揃っていればワンタイムトークンを払い出す</summary>
    Private Function GetToken(p_values As Dictionary(Of String, JsonElement)) As String
        If {"N_KEY", "MAC_ADDRESS", "PC_NAME"}.Any(Function(key) Value(p_values, key) = "") Then
            Return JsonSerializer.Serialize(New With {.Status = 1})
        End If
        Dim token As String = Guid.NewGuid().ToString("N")
        m_tokens.Add(token)
        Return JsonSerializer.Serialize(New With {.Status = 0, .onetimetoken = token})
    End Function

    ''' <summary>ライセンス確認。払い出したトークンなら 1、知らないトークンなら 2 で、常に拒否する</summary>
    Private Function CheckCustomer(p_values As Dictionary(Of String, JsonElement)) As String
        Return JsonSerializer.Serialize(New With {.Status = If(m_tokens.Remove(Value(p_values, "ONE_PASS")), 1, 2)})
    End Function

    ''' <summary>受け取った JSON の値を文字列で返す。キーが無ければ空文字</summary>
    Private Function Value(p_values As Dictionary(Of String, JsonElement), p_key As String) As String
        Return If(p_values.ContainsKey(p_key), p_values(p_key).ToString(), "")
    End Function

End Module
