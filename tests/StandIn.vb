' Starts the stand-in Fever server (stubs/FeverServer) with its data file on a free port of 127.0.0.1.
Friend Module StandIn
    Friend Const Mail As String = "reader@example.com"
    Friend Const Password As String = "fever"

    Friend Function StartServer(Optional dataFile As String = Nothing) As FeverServer.Server
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        Dim server As New FeverServer.Server(If(dataFile, IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data.xml")), port)
        server.Start()
        Return server
    End Function

    Friend Function ApiKey() As String
        Return Fever_RSS_Reader.functions.MD5(Mail & ":" & Password)
    End Function

    ' Marks an item on the server as another reader would.
    Friend Sub Mark(server As FeverServer.Server, id As String, state As String)
        Fever_RSS_Reader.functions.WRequest(server.BaseUrl & "/", "POST", "api&mark=item&as=" & state & "&id=" & id & "&api_key=" & ApiKey())
    End Sub

    ' The ids of the server's unread items.
    Friend Function UnreadIds(server As FeverServer.Server) As String()
        Return IdList(server, "unread_item_ids")
    End Function

    Friend Function IdList(server As FeverServer.Server, list As String) As String()
        Dim answer As New Xml.XmlDocument()
        answer.LoadXml(Fever_RSS_Reader.functions.WRequest(server.BaseUrl & "/", "POST", "api=xml&" & list & "&api_key=" & ApiKey()))
        Return answer.SelectSingleNode("/response/" & list).InnerText.Split(","c)
    End Function
End Module

' A stand-in server on a copy of its data file for one test; at the end the forms are closed, the
' user file deleted, and no message box may have been shown but those a test asked for.
Public MustInherit Class ReaderFixture
    Implements IDisposable

    Protected ReadOnly server As FeverServer.Server
    Protected ReadOnly dataFile As String = IO.Path.GetTempFileName()
    Private ReadOnly userFile As String
    Private ReadOnly boxes As IDisposable = WatchMessageBoxes()
    Private ReadOnly culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentUICulture

    Protected Sub New(userFile As String)
        Me.userFile = userFile
        IO.File.Copy(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data.xml"), dataFile, True)
        server = StartServer(dataFile)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each form In Application.OpenForms.Cast(Of Form)().ToList()
            form.Close()
        Next
        server.Stop()
        IO.File.Delete(userFile)
        IO.File.Delete(dataFile)
        Threading.Thread.CurrentThread.CurrentUICulture = culture
        boxes.Dispose()
        Assert.Empty(Shown)
    End Sub

    ' Changes the server's data (its root element), as another reader would.
    Protected Sub ChangeData(change As Action(Of XElement))
        Dim data = XDocument.Load(dataFile)
        change(data.Root)
        data.Save(dataFile)
        IO.File.SetLastWriteTimeUtc(dataFile, DateTime.UtcNow.AddMinutes(1))
    End Sub

    ' Adds an unread item of the feed, as the server's data changes.
    Protected Sub AddItem(id As String, feed As String)
        ChangeData(Sub(data) data.Element("items").Add(New XElement("item", New XAttribute("id", id), New XAttribute("feed_id", feed), New XAttribute("age", "0"), New XAttribute("title", "Article " & id), New XElement("html", "<p>Nouveau</p>"))))
    End Sub

    ' Adds a group with no feed, "Zoologie", which sorts last, and two feeds in no group: "Sans Groupe" (7) before
    ' the grouped feeds and "Hors Série" (8) after them, each with an unread item (62, 63).
    Protected Sub AddGroupAndFeedsWithoutEachOther()
        ChangeData(Sub(data)
                       data.Element("groups").Add(New XElement("group", New XAttribute("id", "4"), New XAttribute("title", "Zoologie"), New XAttribute("feeds", "")))
                       data.Element("feeds").AddFirst(New XElement("feed", New XAttribute("id", "7"), New XAttribute("title", "Sans Groupe"), New XAttribute("url", "http://sans-groupe.example/rss"), New XAttribute("is_spark", "0")))
                       data.Element("feeds").Add(New XElement("feed", New XAttribute("id", "8"), New XAttribute("title", "Hors Série"), New XAttribute("url", "http://hors-serie.example/rss"), New XAttribute("is_spark", "0")))
                   End Sub)
        AddItem("62", "7")
        AddItem("63", "8")
    End Sub
End Class
