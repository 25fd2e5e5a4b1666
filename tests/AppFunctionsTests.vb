' The rules Fever RSS Reader rests on, through Fever_RSS_Reader.functions against the stand-in server.
Imports Fever_RSS_Reader

Public Class AppFunctionsTests
    <Fact>
    Public Sub DoLoginAnswers403ForAWrongPasswordAndTheKeyWithTheSavedUserForTheRightOne()
        Dim server = StartServer()
        Try
            Assert.Equal("403", functions.DoLogin(server.BaseUrl, Mail, "wrong"))
            ' A request to a port with no listener must come back as an empty string rather than
            ' throw.
            Assert.Equal("", functions.WRequest("http://127.0.0.1:1/", "POST", "api"))
            ' A refused login must leave no saved user file behind.
            Assert.False(IO.File.Exists("ressources/reader-user.xml"))
            Assert.Equal(ApiKey(), functions.DoLogin(server.BaseUrl, Mail, Password))
            Dim user As New Xml.XmlDocument()
            user.Load("ressources/reader-user.xml")
            Assert.Equal(server.BaseUrl, user.SelectSingleNode("/user/server").InnerText)
            Assert.Equal(Mail, user.SelectSingleNode("/user/email").InnerText)
        Finally
            server.Stop()
            ' The user file is deleted so that the check that it does not exist still holds on the
            ' next run.
            IO.File.Delete("ressources/reader-user.xml")
        End Try
    End Sub

    <Fact>
    Public Sub GetFeedXMLFetchesMoreThan50IdsAndKeepsOldItemsOnlyForTheSavedList()
        Dim server = StartServer()
        Try
            Reader.serverURL = server.BaseUrl
            functions.APIKey = ApiKey()
            With Global.My.MyProject.Forms.Reader
                .TabGroupesFeeds = New Reader.GroupesFlux() {New Reader.GroupesFlux With {.id = "1", .nom = "Le Quotidien", .id_groupe = "1"}}
                .TabGroupesAbos = New Reader.GroupesAbos() {New Reader.GroupesAbos With {.id = "1", .nom = "Actualités"}}
            End With
            Dim ids As String = String.Join(",", Enumerable.Range(1, 60))
            Assert.Equal(60, functions.GetFeedXML(ids, "saved").SelectNodes("/response/items/item").Count)
            ' Items 1 to 7 are older than the 72 hours the reader keeps.
            Dim recent = functions.GetFeedXML(ids, "unread").SelectNodes("/response/items/item")
            Assert.Equal(53, recent.Count)
            Assert.Equal("Actualités", recent.Cast(Of Xml.XmlNode)().First(Function(i) i.SelectSingleNode("id").InnerText = "30").SelectSingleNode("group_name").InnerText)
            ' Items whose feed_id is not 1, the only feed given a group above, must carry an empty
            ' group_name.
            Assert.All(recent.Cast(Of Xml.XmlNode)().Where(Function(i) i.SelectSingleNode("feed_id").InnerText <> "1"), Sub(i) Assert.Equal("", i.SelectSingleNode("group_name").InnerText))
        Finally
            server.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub ChangeArticleStateChangesTheServerStateAndAnswersOK()
        Dim server = StartServer()
        Try
            Reader.serverURL = server.BaseUrl
            functions.APIKey = ApiKey()
            Assert.Equal("OK", functions.ChangeArticleState("59", "read"))
            Assert.DoesNotContain("59", UnreadIds(server))
            Assert.Equal("OK", functions.ChangeArticleState("59", "unread"))
            Assert.Contains("59", UnreadIds(server))
            Assert.Equal("KO", functions.ChangeArticleState("59", "starred"))
            functions.APIKey = "wrong"
            ' With a wrong key the server answers auth 0 and skips the mark, so KO is expected.
            Assert.Equal("KO", functions.ChangeArticleState("59", "read"))
        Finally
            server.Stop()
        End Try
    End Sub
End Class
