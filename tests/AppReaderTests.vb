' What a user does in Fever RSS Reader, through its Login and Reader as the program joins them, against the stand-in server.
Imports Fever_RSS_Reader
Imports XPTable.Models

''' <summary>
''' Runs the Fever RSS Reader's Login and Reader forms through what a user does, against a local
''' Fever server that ReaderFixture starts for each test on its own copy of the data, with the saved
''' user at ressources/reader-user.xml. Most tests first call SignedIn, which logs in through
''' functions, shows the default Reader and pumps messages until the shared Reader.firstLoad turns
''' "0". Later steps act only through the forms: selecting tree nodes, selecting rows in MultiList,
''' or calling the form's own handlers by name. Results are checked in node texts, row fonts and
''' images, and the server's id lists. Expected counts come from the data file, for example 39
''' unread articles at start.
''' </summary>
Public Class AppReaderTests
    Inherits ReaderFixture

    ''' <summary>
    ''' Passes the user file to the fixture, which deletes it once the test ends.
    ''' </summary>
    Public Sub New()
        MyBase.New("ressources/reader-user.xml")
        ' firstLoad is Shared and can still be "0" from an earlier test, which would let the Pump
        ' in SignedIn return before this Reader has loaded anything.
        Reader.firstLoad = Nothing
    End Sub

    ' Signs in (saving the user as the Login does) and opens the Reader until its data is loaded.
    Private Function SignedIn() As Reader
        ' A successful login answers the MD5 of "mail:password". Comparing against ApiKey makes a
        ' failed sign-in fail here instead of as a 30-second timeout in Pump.
        Assert.Equal(ApiKey(), functions.DoLogin(server.BaseUrl, Mail, Password))
        ' Set here explicitly so that the Reader's requests carry the right key whatever DoLogin
        ' left in the field.
        functions.APIKey = ApiKey()
        ' This is the My.Forms default instance, so repeated calls in one test return the same
        ' form until it is disposed.
        Dim form As Reader = Global.My.MyProject.Forms.Reader
        form.Show()
        ' Waits up to 30 seconds; Pump asserts the condition once more after the wait, so a Reader
        ' that never finishes loading fails the test.
        Pump(Function() Reader.firstLoad = "0")
        Return form
    End Function

    ''' <summary>
    ''' Keeps only rows tagged "article", so header rows such as the "date" row at index 0 and the
    ''' empty-view row are left out of counts and ids.
    ''' </summary>
    Private Shared Function Articles(form As Reader) As List(Of Row)
        Return form.MultiList.TableModel.Rows.Cast(Of Row)().Where(Function(r) CStr(r.Tag) = "article").ToList()
    End Function

    ''' <summary>
    ''' Each article row keeps its item id in the Tag of cell 1.
    ''' </summary>
    Private Shared Function ArticleIds(form As Reader) As String()
        Return Articles(form).Select(Function(r) CStr(r.Cells(1).Tag)).ToArray()
    End Function

    ' Selects the article as a click in the list does, and waits for the browser's Navigated.
    Private Shared Function Open(form As Reader, id As String) As Row
        ' Throws if the current view does not list this id.
        Dim row As Row = Articles(form).First(Function(r) CStr(r.Cells(1).Tag) = id)
        ' Clears the status label so the wait below cannot be met by the "Page chargée." left by a
        ' previously opened article.
        form.LabelEtat.Text = ""
        ' Selecting through the table model raises the same selection handling that a click on
        ' column 1 does.
        form.MultiList.TableModel.Selections.SelectCell(New CellPos With {.Row = form.MultiList.TableModel.Rows.IndexOf(row), .Column = 1})
        Pump(Function() form.LabelEtat.Text = "Page chargée.")
        Return row
    End Function

    Private Shared Sub Press(form As Reader, key As Keys)
        ' Calls the private key handler by reflection, because a key sent to an off-screen control
        ' would not reach it.
        Raise(form, "MultiList_KeyDown", form.MultiList, New KeyEventArgs(key))
    End Sub

    Private Shared Function Choose(form As Reader, node As TreeNode) As Reader
        ' Setting SelectedNode makes the Reader list that node's articles. Returning the form lets
        ' a call be written as ArticleIds(Choose(...)).
        form.TreeViewMenu.SelectedNode = node
        Return form
    End Function

    ''' <summary>
    ''' Enter in the mail box moves focus to the password box. Enter in the password box submits,
    ''' and an invalid address is answered with a message box, which the fixture's timer closes and
    ''' records.
    ''' </summary>
    <Fact>
    Public Sub LoginMovesOnWithEnterAndSubmitsFromThePassword()
        Dim login As Login = Global.My.MyProject.Forms.Login
        login.Show()
        Raise(login, "mail_KeyPress", login.mail, New KeyPressEventArgs(ChrW(13)))
        Assert.True(login.password.Focused)
        login.mail.Text = "not-a-mail"
        Dim shown = MessagesShownBy(Sub() Raise(login, "password_KeyPress", login.password, New KeyPressEventArgs(ChrW(13))))
        Assert.Equal({"Adresse mail invalide."}, shown)
    End Sub

    <Fact>
    Public Sub SignInAnswersEachFailureThenSavesTheUserAndOpensTheReader()
        Dim login As Login = Global.My.MyProject.Forms.Login
        login.Show()
        login.server.Text = server.BaseUrl
        login.mail.Text = Mail
        login.password.Text = "wrong"
        Assert.Equal({"Erreur d'identification, veuillez vérifier les informations saisies."}, MessagesShownBy(Sub() login.submit.PerformClick()))
        ' Nothing listens on port 1 of the loopback address, so the request fails at connection
        ' rather than with a refused login.
        login.server.Text = "http://127.0.0.1:1"
        Assert.Equal({"Erreur d'identification ou de communication avec le serveur."}, MessagesShownBy(Sub() login.submit.PerformClick()))
        login.server.Text = server.BaseUrl
        login.password.Text = Password
        login.submit.PerformClick()
        Pump(Function() Reader.firstLoad = "0")
        Assert.True(login.IsDisposed)
        Assert.True(Global.My.MyProject.Forms.Reader.Visible)
        ' The saved user file holds the server address as readable text.
        Assert.Contains(server.BaseUrl, IO.File.ReadAllText("ressources/reader-user.xml"))
    End Sub

    <Fact>
    Public Sub TheSavedUserSignsInAtStart()
        ' Writes the user file before the Login is shown. The Login then signs in from that file
        ' without any input and hands over to the Reader.
        functions.DoLogin(server.BaseUrl, Mail, Password)
        Dim login As Login = Global.My.MyProject.Forms.Login
        login.Show()
        Pump(Function() Reader.firstLoad = "0")
        Assert.True(login.IsDisposed)
        Assert.Equal("Déconnexion (reader@example.com)", Global.My.MyProject.Forms.Reader.logout.Text)
    End Sub

    <Fact>
    Public Sub StartUpShowsTheTreeWithCountersAndTheUnreadArticles()
        Dim form = SignedIn()
        Dim tree = form.TreeViewMenu
        ' Node 0 holds the fixed views, and "Tous les articles" is shown in bold while it has
        ' unread articles.
        Assert.Equal("Tous les articles (39)", tree.Nodes(0).Nodes(0).Text)
        Assert.True(tree.Nodes(0).Nodes(0).NodeFont.Bold)
        Assert.Equal("Sauvegardés (3)", tree.Nodes(0).Nodes(1).Text)
        ' Group counts add up to the total: 12 + 4 + 23 = 39.
        Assert.Equal({"Actualités (12)", "Sciences (4)", "Technologie (23)"}, tree.Nodes(1).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
        ' The feeds' counts add up to their group's count: 4 + 8 = 12 for Actualités.
        Assert.Equal({"Le Quotidien (4)", "Monde Express (8)"}, tree.Nodes(1).Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
        Assert.Equal("Déconnexion (reader@example.com)", form.logout.Text)
        Assert.Equal("39 articles non lus", form.NotifyIcon.Text)
        ' Row 0 is a date header, so the first article id is read through ArticleIds and not from
        ' row 0.
        Assert.Equal("date", form.MultiList.TableModel.Rows(0).Tag)
        Assert.Equal(39, ArticleIds(form).Length)
        Assert.Equal("59", ArticleIds(form)(0))
    End Sub

    <Fact>
    Public Sub AGroupWithoutFeedsAndFeedsWithoutGroupHaveTheirNodesAndArticles()
        ' The data is changed before sign-in because the Reader reads groups and feeds when it
        ' loads.
        AddGroupAndFeedsWithoutEachOther()
        Dim form = SignedIn()
        Dim tree = form.TreeViewMenu
        ' A group with no unread article shows no count. The feeds in no group go under a fifth
        ' node with empty text, after the named groups.
        Assert.Equal({"Actualités (12)", "Sciences (4)", "Technologie (23)", "Zoologie", ""}, tree.Nodes(1).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
        Assert.Equal({"Sans Groupe (1)", "Hors Série (1)"}, tree.Nodes(1).Nodes(4).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
        ' Choosing the empty-text node lists the ungrouped feeds' items. They are sorted here
        ' because their order in the list is not checked.
        Assert.Equal({"62", "63"}, ArticleIds(Choose(form, tree.Nodes(1).Nodes(4))).OrderBy(Function(t) t))
        Open(form, "63")
        ' After 63 is read, its feed has no unread article left, so its node drops the count
        ' instead of showing "(0)".
        Assert.Equal("Hors Série", tree.Nodes(1).Nodes(4).Nodes(1).Text)
    End Sub

    <Fact>
    Public Sub EachNodeListsItsArticlesAndTheLinksSwitchBetweenUnreadAndAll()
        Dim form = SignedIn()
        Dim tree = form.TreeViewMenu
        ' Sciences has a single feed, Science Hebdo. Each of its four unread rows is bold and ends
        ' with the feed name.
        Assert.Equal({"50", "38", "26", "14"}, ArticleIds(Choose(form, tree.Nodes(1).Nodes(1))))
        Assert.True(Articles(form).All(Function(r) r.Cells(1).Text.EndsWith(" - Science Hebdo") AndAlso r.Cells(1).Font.Bold))
        Assert.Equal(8, ArticleIds(Choose(form, tree.Nodes(1).Nodes(0).Nodes(1))).Length)
        ' The Saved view lists three items, and each one carries the star image in cell 0.
        Assert.Equal({"58", "45", "3"}, ArticleIds(Choose(form, tree.Nodes(0).Nodes(1))))
        Assert.True(Articles(form).All(Function(r) r.Cells(0).Image IsNot Nothing))
        Choose(form, tree.Nodes(0).Nodes(0))
        ' The "all" link adds the read articles to the same node: 53 rows instead of 39. A read
        ' row such as 56 is not bold.
        Raise(form, "LinkLabelAll_LinkClicked", form.LinkLabelAll, Nothing)
        Assert.Equal(53, ArticleIds(form).Length)
        Assert.False(Articles(form).First(Function(r) CStr(r.Cells(1).Tag) = "56").Cells(1).Font.Bold)
        Raise(form, "LinkLabelUnread_LinkClicked", form.LinkLabelUnread, Nothing)
        Assert.Equal(39, ArticleIds(form).Length)
    End Sub

    <Fact>
    Public Sub AFeedWithNothingUnreadShowsTheEmptyView()
        ' Reading Sciences' four unread items on the server before sign-in leaves that feed with
        ' nothing unread.
        For Each id In {"50", "38", "26", "14"}
            Mark(server, id, "read")
        Next
        Dim form = SignedIn()
        Choose(form, form.TreeViewMenu.Nodes(1).Nodes(1))
        Assert.Empty(ArticleIds(form))
        ' An empty view still has one row, whose cell 1 carries the message. That row is not
        ' tagged "article", so ArticleIds stays empty.
        Assert.StartsWith("Cette vue ne contient aucun article.", form.MultiList.TableModel.Rows(0).Cells(1).Text)
    End Sub

    <Fact>
    Public Sub OpeningAnArticleShowsItMarksItReadAndLowersTheCounters()
        Dim form = SignedIn()
        ' This is Technologie's third feed. One read lowers every count above it by one: feed 9→8,
        ' group 23→22, total 39→38.
        Dim feed As TreeNode = form.TreeViewMenu.Nodes(1).Nodes(2).Nodes(2)
        Assert.Equal("Liens en vrac (9)", feed.Text)
        Dim row = Open(form, "59")
        ' The article's HTML is loaded into the browser.
        Assert.Contains("<p>Liens en vrac revient sur les élections.</p>", form.WebKitBrowser.DocumentText)
        Assert.False(row.Cells(1).Font.Bold)
        Assert.DoesNotContain("59", UnreadIds(server))
        Assert.Equal("Liens en vrac (8)", feed.Text)
        Assert.Equal("Technologie (22)", feed.Parent.Text)
        Assert.Equal("Tous les articles (38)", form.TreeViewMenu.Nodes(0).Nodes(0).Text)
        Assert.Equal("38 articles non lus", form.NotifyIcon.Text)
    End Sub

    <Fact>
    Public Sub KeyLMarksTheArticleUnreadThenReadAgain()
        Dim form = SignedIn()
        Dim row = Open(form, "59")
        ' L toggles the read state. The first press makes 59 unread again: it is bold again, the
        ' total goes back to 39, and the link now offers "Marquer lu".
        Press(form, Keys.L)
        Assert.Contains("59", UnreadIds(server))
        Assert.True(row.Cells(1).Font.Bold)
        Assert.Equal("Marquer lu", form.LinkLabelReadStatus.Text)
        Assert.Equal("Tous les articles (39)", form.TreeViewMenu.Nodes(0).Nodes(0).Text)
        Press(form, Keys.L)
        Assert.DoesNotContain("59", UnreadIds(server))
        Assert.Equal("Tous les articles (38)", form.TreeViewMenu.Nodes(0).Nodes(0).Text)
    End Sub

    <Fact>
    Public Sub KeySSavesTheArticleWithItsStarThenUnsavesIt()
        Dim form = SignedIn()
        Dim row = Open(form, "59")
        Assert.Equal("Marquer sauvegardé", form.LinkLabelStar.Text)
        ' S toggles saving. It adds the star image in cell 0 and changes Saved from 3 to 4, and a
        ' second press reverses both.
        Press(form, Keys.S)
        Assert.Contains("59", IdList(server, "saved_item_ids"))
        Assert.NotNull(row.Cells(0).Image)
        Assert.Equal("Sauvegardés (4)", form.TreeViewMenu.Nodes(0).Nodes(1).Text)
        Press(form, Keys.S)
        Assert.DoesNotContain("59", IdList(server, "saved_item_ids"))
        Assert.Null(row.Cells(0).Image)
        Assert.Equal("Sauvegardés (3)", form.TreeViewMenu.Nodes(0).Nodes(1).Text)
    End Sub

    <Fact>
    Public Sub KeyRShowsTheParsedPageOrSaysItCannotParseIt()
        Dim form = SignedIn()
        Open(form, "59")
        ' Points the parser at the server's /parser path, so R shows the parsed page, with its
        ' title heading before the text.
        Global.My.MySettings.Default("ReadabilityURL") = server.BaseUrl & "/parser"
        Press(form, Keys.R)
        Assert.Contains("</h1><p>Liens en vrac revient sur les élections.</p>", form.WebKitBrowser.DocumentText)
        ' With the shared token emptied, the same key shows the "Impossible de parser" message
        ' instead of a page.
        Reader.readabilitytoken = ""
        Dim shown = MessagesShownBy(Sub() Press(form, Keys.R))
        Assert.StartsWith("Impossible de parser cet article.", Assert.Single(shown))
    End Sub

    <Fact>
    Public Sub KeyIOpensTheInstapaperPage()
        Dim form = SignedIn()
        Open(form, "59")
        Press(form, Keys.I)
        ' The Instapaper address is built from the article's own link, here the server's
        ' /article/59.
        Assert.Equal("http://www.instapaper.com/m?u=" & server.BaseUrl & "/article/59", form.WebKitBrowser.Url.ToString())
    End Sub

    <Fact>
    Public Sub RefreshReloadsTheCountersWithTheServersNewArticles()
        Dim form = SignedIn()
        ' The server's data is changed after the Reader has loaded, so only the refresh can pick
        ' it up.
        AddItem("61", "1")
        AddGroupAndFeedsWithoutEachOther()
        form.MenuItemRefresh.PerformClick()
        ' 39 unread plus the new items 61, 62 and 63 gives 42. Item 61 is in feed 1, which raises
        ' Le Quotidien from 4 to 5 and Actualités from 12 to 13.
        Assert.Equal("Tous les articles (42)", form.TreeViewMenu.Nodes(0).Nodes(0).Text)
        Assert.Equal({"Actualités (13)", "Sciences (4)", "Technologie (23)", "Zoologie", ""}, form.TreeViewMenu.Nodes(1).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
        Assert.Equal({"Sans Groupe (1)", "Hors Série (1)"}, form.TreeViewMenu.Nodes(1).Nodes(4).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
        Assert.Equal("Le Quotidien (5)", form.TreeViewMenu.Nodes(1).Nodes(0).Nodes(0).Text)
        Assert.Contains("61", ArticleIds(Choose(form, form.TreeViewMenu.Nodes(1).Nodes(0))))
    End Sub

    <Fact>
    Public Sub LogOffDeletesTheUserAndTheLoginSignsInAgain()
        Dim form = SignedIn()
        Raise(form, "logout_LinkClicked", form.logout, Nothing)
        ' Logging off deletes the user file, disposes the Reader and shows the Login again.
        Assert.False(IO.File.Exists("ressources/reader-user.xml"))
        Assert.True(form.IsDisposed)
        Dim login As Login = Global.My.MyProject.Forms.Login
        Assert.True(login.Visible)
        login.server.Text = server.BaseUrl
        login.mail.Text = Mail
        login.password.Text = Password
        ' Reset so that the wait below sees the new Reader's load and not the "0" left by the
        ' first one.
        Reader.firstLoad = Nothing
        login.submit.PerformClick()
        Pump(Function() Reader.firstLoad = "0")
        Assert.True(login.IsDisposed)
        Assert.Equal("Tous les articles (39)", Global.My.MyProject.Forms.Reader.TreeViewMenu.Nodes(0).Nodes(0).Text)
    End Sub

    <Fact>
    Public Sub TheTrayBalloonGivesTheUnreadCountAndBringsTheWindowBack()
        Dim form = SignedIn()
        ' The balloon and the tray text carry the same unread count.
        Assert.Equal("39 articles non lus", form.NotifyIcon.BalloonTipText)
        ' What minimising does (Mono under Xvfb, with no window manager, does not minimise).
        form.Hide()
        form.NotifyIcon.Visible = True
        ' Clicking the balloon shows the window again in the Normal state and takes the tray icon
        ' away.
        Raise(form, "NotifyIcon_BalloonTipClicked", form.NotifyIcon, EventArgs.Empty)
        Assert.True(form.Visible)
        Assert.Equal(FormWindowState.Normal, form.WindowState)
        Assert.False(form.NotifyIcon.Visible)
    End Sub

    <Fact>
    Public Sub TheWindowSizeIsKeptForTheNextRun()
        Dim form = SignedIn()
        form.Size = New Size(1000, 600)
        ' Closing stores the size in the settings, and the next Reader opened starts at that size.
        form.Close()
        ' Reset so that the second SignedIn waits for the new Reader's load.
        Reader.firstLoad = Nothing
        Assert.Equal(New Size(1000, 600), SignedIn().Size)
        ' Clears the stored size so that later tests do not open at 1000×600.
        Global.My.MySettings.Default.Size = Size.Empty
    End Sub
End Class
