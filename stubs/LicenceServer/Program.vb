' Plain stand-in for the licence (activation) web service that the program's SOAP proxy
' gallanex.ProductActivation calls (SOAP 1.1, namespace http://gallanex.org/). It refuses every
' activation: each request gets an ActivateProduct reply with ActivationSuccessful false and an
' error text, never a signed activation.
' Usage: mono LicenceServer.exe [port]   (default 8571; listens on http://127.0.0.1:<port>/)
Imports System.IO
Imports System.Net
Imports System.Text

Module Program

    Private Const Refusal As String =
        "<?xml version=""1.0"" encoding=""utf-8""?>" &
        "<soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/"" xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"">" &
        "<soap:Body><ActivateProductResponse xmlns=""http://gallanex.org/""><ActivateProductResult>" &
        "<ActivationSuccessful>false</ActivationSuccessful>" &
        "<Error>This product key could not be activated.</Error>" &
        "</ActivateProductResult></ActivateProductResponse></soap:Body></soap:Envelope>"

    Sub Main(ByVal args As String())
        Dim port As String = If(args.Length > 0, args(0), "8571")
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        Console.WriteLine("Licence server stand-in on http://127.0.0.1:" & port & "/ (refuses every activation)")
        Dim reply As Byte() = Encoding.UTF8.GetBytes(Refusal)
        Do
            Dim ctx As HttpListenerContext = listener.GetContext()
            ' The request (product, version, key, machine info) is read and dropped.
            Using r As New StreamReader(ctx.Request.InputStream)
                r.ReadToEnd()
            End Using
            Console.WriteLine(ctx.Request.HttpMethod & " " & ctx.Request.RawUrl & " -> refused")
            ctx.Response.ContentType = "text/xml; charset=utf-8"
            ctx.Response.ContentLength64 = reply.Length
            ctx.Response.OutputStream.Write(reply, 0, reply.Length)
            ctx.Response.Close()
        Loop
    End Sub

End Module
