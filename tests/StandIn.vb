' Starts the stand-in Fever server (stubs/FeverServer) with its data file on a free port of 127.0.0.1.
Friend Module StandIn
    Friend Const Mail As String = "reader@example.com"
    Friend Const Password As String = "fever"

    Friend Function StartServer() As FeverServer.Server
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        Dim server As New FeverServer.Server(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data.xml"), port)
        server.Start()
        Return server
    End Function

    Friend Function ApiKey() As String
        Return Fever_RSS_Reader.functions.MD5(Mail & ":" & Password)
    End Function

    ' The ids of the server's unread items.
    Friend Function UnreadIds(server As FeverServer.Server) As String()
        Dim answer As New Xml.XmlDocument()
        answer.LoadXml(Fever_RSS_Reader.functions.WRequest(server.BaseUrl & "/", "POST", "api=xml&unread_item_ids&api_key=" & ApiKey()))
        Return answer.SelectSingleNode("/response/unread_item_ids").InnerText.Split(","c)
    End Function
End Module
