' The rules WindowsApplication rests on, through WindowsApplication.functions against the stand-in server.
Imports WindowsApplication

''' <summary>
''' Calls WindowsApplication.functions directly, each test against its own Fever server on the
''' default data file, stopped in Finally. Those functions read shared state: the static APIKey and,
''' on the default Reader, serverURL and the feed and group arrays. The tests set these before each
''' call. Return values are strings such as "OK", "KO", "403" or the API key, and server changes are
''' checked through the server's id lists.
''' </summary>
Public Class WindowsApplicationFunctionsTests
    Private Shared ReadOnly UserFile As String = Environ("AppData") & "\WindowsApplication\reader-user.txt"

    <Fact>
    Public Sub DoLoginAnswers403KOOrTheKeyAndWritesTheEncryptedUserFile()
        Dim server = StartServer()
        Try
            ' A refused login answers "403" and an unreachable server answers "KO". A raw request
            ' that fails answers an empty string, and neither failure writes the user file.
            Assert.Equal("403", functions.DoLogin(server.BaseUrl, Mail, "wrong"))
            Assert.Equal("KO", functions.DoLogin("http://127.0.0.1:1", Mail, Password))
            Assert.Equal("", functions.WRequest("http://127.0.0.1:1/", "POST", "api"))
            Assert.False(IO.File.Exists(UserFile))
            Assert.Equal(ApiKey(), functions.DoLogin(server.BaseUrl, Mail, Password))
            Dim user As New Xml.XmlDocument()
            ' The user file is encrypted; Decrypt gives back an XML user with the server and
            ' password.
            user.LoadXml(functions.Decrypt(IO.File.ReadAllText(UserFile)))
            Assert.Equal(server.BaseUrl, user.SelectSingleNode("/user/server").InnerText)
            Assert.Equal(Password, user.SelectSingleNode("/user/password").InnerText)
        Finally
            server.Stop()
            IO.File.Delete(UserFile)
        End Try
    End Sub

    <Fact>
    Public Sub GetFeedXMLFetchesMoreThan50Ids()
        Dim server = StartServer()
        Try
            With WindowsApplication.My.MyProject.Forms.Reader
                .serverURL = server.BaseUrl
                .ArrFeedsGroup = New Reader.FeedsGroups() {New Reader.FeedsGroups With {.id = "1", .name = "Le Quotidien", .id_group = "1"}}
                .ArrSubscriptionsGroup = New Reader.SubscriptionsGroups() {New Reader.SubscriptionsGroups With {.id = "1", .name = "Actualités"}}
            End With
            functions.APIKey = ApiKey()
            ' Asks for 60 ids in one comma-joined string, more than 50, and expects all 60 items
            ' back.
            Dim items = functions.GetFeedXML(String.Join(",", Enumerable.Range(1, 60)), "unread").SelectNodes("/response/items/item")
            Assert.Equal(60, items.Count)
            ' group_name is filled through the feed and group arrays set above. Item 30 is in feed
            ' 1, whose group 1 is named "Actualités".
            Assert.Equal("Actualités", items.Cast(Of Xml.XmlNode)().First(Function(i) i.SelectSingleNode("id").InnerText = "30").SelectSingleNode("group_name").InnerText)
            ' Every feed except feed 1 is missing from the arrays, so its items get an empty group
            ' name.
            Assert.All(items.Cast(Of Xml.XmlNode)().Where(Function(i) i.SelectSingleNode("feed_id").InnerText <> "1"), Sub(i) Assert.Equal("", i.SelectSingleNode("group_name").InnerText))
        Finally
            server.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub ChangeItemStateChangesTheServerStateAndAnswersOK()
        Dim server = StartServer()
        Try
            WindowsApplication.My.MyProject.Forms.Reader.serverURL = server.BaseUrl
            functions.APIKey = ApiKey()
            ' "read" and "unread" answer OK and change the server. Marking read then unread leaves
            ' item 58 as it was in the data.
            Assert.Equal("OK", functions.ChangeItemState("58", "read"))
            Assert.DoesNotContain("58", UnreadIds(server))
            Assert.Equal("OK", functions.ChangeItemState("58", "unread"))
            Assert.Contains("58", UnreadIds(server))
            ' "KO" for a state the server rejects, and also for a wrong key.
            Assert.Equal("KO", functions.ChangeItemState("58", "starred"))
            functions.APIKey = "wrong"
            Assert.Equal("KO", functions.ChangeItemState("58", "saved"))
        Finally
            server.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub AtomToRssConvertWritesEachEntryWithItsOwnLabelAndAuthor()
        Dim atom As New Xml.XmlDocument()
        atom.LoadXml("<feed xmlns='http://www.w3.org/2005/Atom' xmlns:gr='http://www.google.com/schemas/reader/atom/'><title>F</title>" &
                     "<entry gr:crawl-timestamp-msec='1000'><id>1</id><title>A</title><link rel='alternate' href='http://a.example/1'/><category term='user/1/label/Tech' label='Tech'/><author><name>Ann</name></author></entry>" &
                     "<entry gr:crawl-timestamp-msec='2000'><id>2</id><title>B</title><link rel='alternate' href='http://a.example/2'/></entry></feed>")
        ' Of the two entries, only the first has a category and an author.
        Dim entries = functions.AtomToRssConvert(atom).SelectNodes("//entry")
        ' The second entry gets empty label and author instead of values carried over from the
        ' first.
        Assert.Equal({"Tech", ""}, entries.Cast(Of Xml.XmlNode)().Select(Function(e) e.SelectSingleNode("label").InnerText))
        Assert.Equal({"Ann", ""}, entries.Cast(Of Xml.XmlNode)().Select(Function(e) e.SelectSingleNode("author").InnerText))
    End Sub
End Class
