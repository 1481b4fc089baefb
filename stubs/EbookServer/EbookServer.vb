' Stand-in for the ebook server, which can't be had here: it makes a copy personalised from each
' request, keeps it in memory and serves it for download. Not the real server.
Public Module EbookServer

    Private m_Files As New Dictionary(Of String, Byte())
    Private m_Prefix As String
    Private m_Key As String
    Private m_Pause As Integer

    ' EbookServer.exe [prefix] [key] [pause in ms]: serves until it is ended.
    Sub Main(ByVal args As String())
        Dim prefix As String = If(args.Length > 0, args(0), "http://localhost:8080/")
        Start(prefix, If(args.Length > 1, args(1), "ebook-test-key-012345678"), If(args.Length > 2, CInt(args(2)), 0))
        Console.WriteLine("Listening on " & prefix)
        Thread.Sleep(Timeout.Infinite)
    End Sub

    ' Serves each request on a pool thread until the listener is closed.
    Public Function Start(ByVal prefix As String, ByVal key As String, ByVal pause As Integer) As HttpListener
        m_Prefix = prefix
        m_Key = key
        m_Pause = pause
        Dim listener As New HttpListener()
        listener.Prefixes.Add(prefix)
        listener.Start()
        ThreadPool.QueueUserWorkItem(AddressOf Accept, listener)
        Return listener
    End Function

    Private Sub Accept(ByVal listener As Object)
        Try
            Do
                ThreadPool.QueueUserWorkItem(AddressOf Serve, CType(listener, HttpListener).GetContext())
            Loop
        Catch ex As Exception
            ' the listener was closed
        End Try
    End Sub

    Private Sub Serve(ByVal state As Object)
        Dim context As HttpListenerContext = CType(state, HttpListenerContext)
        Dim path As String = context.Request.Url.AbsolutePath
        Dim file As Byte() = Nothing
        Try
            If path.Contains("/download/") Then
                SyncLock m_Files
                    m_Files.TryGetValue(path.Substring(path.LastIndexOf("/"c) + 1), file)
                End SyncLock
                If file Is Nothing Then
                    Send(context.Response, 404, Encoding.UTF8.GetBytes("unknown file"), 0)
                Else
                    Send(context.Response, 200, file, m_Pause \ 10)
                End If
                Return
            End If
            Dim fields As NameValueCollection = Decrypt(context.Request.QueryString)
            If fields Is Nothing OrElse fields("isbn") Is Nothing OrElse fields("surname") Is Nothing OrElse fields("time") Is Nothing Then
                Send(context.Response, 403, Encoding.UTF8.GetBytes("data does not decrypt to isbn, surname and time"), 0)
                Return
            End If
            Thread.Sleep(m_Pause)
            ' the personalised file: ISBN, surname and time, then numbered lines carrying the surname
            Dim text As New StringBuilder(fields("isbn") & " " & fields("surname") & " " & fields("time") & vbLf)
            Dim line As Integer = 0
            Do While text.Length < 100000
                line += 1
                text.Append(line & " Personal copy of " & fields("surname") & vbLf)
            Loop
            Dim name As String = Guid.NewGuid().ToString("N")
            SyncLock m_Files
                m_Files(name) = Encoding.UTF8.GetBytes(text.ToString())
            End SyncLock
            Send(context.Response, 200, Encoding.UTF8.GetBytes(m_Prefix & "download/" & name), 0)
        Catch ex As Exception
            ' the client went away
            context.Response.Abort()
        End Try
    End Sub

    ' Triple DES CBC under the key's ASCII bytes, zero padded; Nothing when it does not decrypt.
    Private Function Decrypt(ByVal query As NameValueCollection) As NameValueCollection
        Try
            Dim data As Byte() = Convert.FromBase64String(query("data"))
            Dim tDESalg As New TripleDESCryptoServiceProvider() With {.Padding = PaddingMode.None}
            Dim plain As Byte() = tDESalg.CreateDecryptor(Encoding.ASCII.GetBytes(m_Key), Convert.FromBase64String(query("iv"))).TransformFinalBlock(data, 0, data.Length)
            Return HttpUtility.ParseQueryString(Encoding.UTF8.GetString(plain).TrimEnd(ChrW(0)))
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ' Writes the body in ten parts with the delay between them.
    Private Sub Send(ByVal response As HttpListenerResponse, ByVal status As Integer, ByVal body As Byte(), ByVal delay As Integer)
        response.StatusCode = status
        response.ContentLength64 = body.Length
        For part As Integer = 0 To 9
            Dim first As Integer = body.Length * part \ 10
            response.OutputStream.Write(body, first, body.Length * (part + 1) \ 10 - first)
            response.OutputStream.Flush()
            Thread.Sleep(delay)
        Next
        response.Close()
    End Sub

End Module
