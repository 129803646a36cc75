' Plain stand-in for the update server that UpdatesForm asks for the newest version. A GET of
' /update.xml gets the reply file named on the command line, which reads
'   <Update><Version>2.0.0.0</Version><Url>http://127.0.0.1:8572/setup.exe</Url></Update>
' Any other path gets the file of that name from the reply file's folder (the installer the reply
' names), or 404.
' Usage: mono UpdateServer.exe <reply file> [port]   (default 8572; listens on http://127.0.0.1:<port>/)
Imports System.IO
Imports System.Net

Module Program

    Sub Main(ByVal args As String())
        If args.Length = 0 Then
            Console.WriteLine("Usage: UpdateServer.exe <reply file> [port]")
            Environment.Exit(1)
        End If
        Dim replyFile As String = Path.GetFullPath(args(0))
        Dim port As String = If(args.Length > 1, args(1), "8572")
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        Console.WriteLine("Update server stand-in on http://127.0.0.1:" & port & "/update.xml, answering " & replyFile)
        Do
            Dim ctx As HttpListenerContext = listener.GetContext()
            Dim name As String = ctx.Request.Url.AbsolutePath.TrimStart("/"c)
            Dim file As String = If(name = "update.xml", replyFile, Path.Combine(Path.GetDirectoryName(replyFile), Path.GetFileName(name)))
            Console.WriteLine(ctx.Request.HttpMethod & " " & ctx.Request.RawUrl)
            If name <> "" AndAlso IO.File.Exists(file) Then
                Dim data As Byte() = IO.File.ReadAllBytes(file)
                ctx.Response.ContentType = If(name = "update.xml", "text/xml; charset=utf-8", "application/octet-stream")
                ctx.Response.ContentLength64 = data.Length
                ctx.Response.OutputStream.Write(data, 0, data.Length)
            Else
                ctx.Response.StatusCode = 404
            End If
            ctx.Response.Close()
        Loop
    End Sub

End Module
