''' <summary>
''' Stand-in for the two servers the program talks to: the web application that holds the phone's
''' channelUri.txt, and the push notification service behind that channel URI. It prints each tile
''' instead of putting it on a phone.
''' </summary>
Module Program

    Sub Main(args As String())
        Dim prefix As String = If(args.Length > 0, args(0), "http://localhost:8080/")
        Dim pushUri As New Uri(prefix & "push")

        Dim listener As New HttpListener
        listener.Prefixes.Add(prefix)
        listener.Start()
        Console.OutputEncoding = Encoding.UTF8
        Console.WriteLine(prefix)

        Do
            Dim context = listener.GetContext()
            Dim request = context.Request
            Dim response = context.Response
            Dim path = request.Url.AbsolutePath

            If request.HttpMethod = "GET" AndAlso path = "/TileNotification_NET/SaveData/channelUri.txt" Then
                ' The channel URI that the phone would have reported, here this stand-in's own endpoint.
                Dim data = Encoding.UTF8.GetBytes(pushUri.AbsoluteUri)
                response.ContentType = "text/plain; charset=utf-8"
                response.OutputStream.Write(data, 0, data.Length)
            ElseIf request.HttpMethod = "POST" AndAlso path = pushUri.AbsolutePath Then
                PrintTile(request)
            Else
                response.StatusCode = 404
            End If
            response.Close()
        Loop
    End Sub

    Private Sub PrintTile(request As HttpListenerRequest)
        Dim wp As XNamespace = "WPNotification"
        Dim tile = XElement.Load(request.InputStream).Element(wp + "Tile")

        Console.WriteLine("X-WindowsPhone-Target: " & request.Headers("X-WindowsPhone-Target"))
        Console.WriteLine("X-NotificationClass: " & request.Headers("X-NotificationClass"))
        For Each name In {"BackgroundImage", "Count", "Title", "BackContent"}
            Console.WriteLine(name & ": " & tile.Element(wp + name)?.Value)
        Next
        Console.WriteLine()
    End Sub

End Module
