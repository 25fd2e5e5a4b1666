' What a user does in WindowsApplication, through its Login and Reader as the program joins them, against the stand-in server.
Imports WindowsApplication

''' <summary>
''' Runs WindowsApplication's Login and Reader through what a user does, against a local Fever
''' server on a copy of the data, with the encrypted user file under AppData. SignedIn writes the
''' user file only when none exists, drops the default Reader, and pumps until the new instance's
''' firstLoad is "0". This lets a test write the file first, with the language it wants. Items are
''' ListView rows tagged with their item id. Helper rows tagged "info", "date" or "temperature" are
''' left out. Counts start at 34, not 39 as in the other program, for the reason given at the
''' start-up test.
''' </summary>
Public Class WindowsApplicationReaderTests
    Inherits ReaderFixture

    Private Shared ReadOnly UserFile As String = Environ("AppData") & "/WindowsApplication/reader-user.txt"

    Public Sub New()
        MyBase.New(UserFile)
    End Sub

    ' Signs in (writing the user file as the Login does) and opens a new Reader until its data is loaded.
    Private Function SignedIn() As Reader
        ' Keeps a user file already written by WriteUser, so that its language holds.
        If Not IO.File.Exists(UserFile) Then Assert.Equal(ApiKey(), functions.DoLogin(server.BaseUrl, Mail, Password))
        functions.APIKey = ApiKey()
        ' Assigning Nothing drops the My.Forms default instance, so the next read creates a fresh
        ' Reader with its own firstLoad.
        WindowsApplication.My.MyProject.Forms.Reader = Nothing
        Dim form As Reader = WindowsApplication.My.MyProject.Forms.Reader
        form.Show()
        Pump(Function() form.firstLoad = "0")
        Return form
    End Function

    Private Sub WriteUser(language As String)
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(UserFile))
        ' Writes the same encrypted XML that a login writes, plus the language element that the
        ' Reader follows.
        IO.File.WriteAllText(UserFile, functions.Encrypt("<user><server>" & server.BaseUrl & "</server><email>" & Mail & "</email><password>" & Password & "</password><language>" & language & "</language></user>"))
    End Sub

    Private Shared Function Items(form As Reader) As List(Of ListViewItem)
        Return form.ListView.Items.Cast(Of ListViewItem)().Where(Function(i) Not {"info", "date", "temperature"}.Contains(CStr(i.Tag))).ToList()
    End Function

    Private Shared Function Choose(form As Reader, node As TreeNode) As Reader
        form.TreeViewMenu.SelectedNode = node
        Return form
    End Function

    Private Shared Function SelectItem(form As Reader, tag As String) As ListViewItem
        Dim item As ListViewItem = Items(form).First(Function(i) CStr(i.Tag) = tag)
        item.Selected = True
        ' Lets the selection handlers run before the item is returned.
        Application.DoEvents()
        Return item
    End Function

    Private Shared Sub Press(form As Reader, key As Keys)
        ' Calls the private key handler by reflection.
        Raise(form, "ListView_KeyDown", form.ListView, New KeyEventArgs(key))
    End Sub

    Private Shared Function Texts(nodes As TreeNodeCollection) As String()
        Return nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray()
    End Function

    <Fact>
    Public Sub LoginMovesOnWithEnterAndSubmitsFromThePassword()
        Dim login As Login = WindowsApplication.My.MyProject.Forms.Login
        login.Show()
        Raise(login, "mail_KeyPress", login.mail, New KeyPressEventArgs(ChrW(13)))
        Assert.True(login.password.Focused)
        login.mail.Text = "not-a-mail"
        Assert.Equal({"Adresse mail invalide."}, MessagesShownBy(Sub() Raise(login, "password_KeyPress", login.password, New KeyPressEventArgs(ChrW(13)))))
    End Sub

    <Fact>
    Public Sub SignInAnswersEachFailureThenWritesTheEncryptedUserAndOpensTheReader()
        Dim login As Login = WindowsApplication.My.MyProject.Forms.Login
        login.Show()
        login.server.Text = server.BaseUrl
        login.mail.Text = Mail
        login.password.Text = "wrong"
        Assert.Equal({"Erreur d'identification, veuillez vérifier les informations saisies."}, MessagesShownBy(Sub() login.submit.PerformClick()))
        login.server.Text = "http://127.0.0.1:1"
        Assert.Equal({"Erreur d'identification ou de communication avec le serveur."}, MessagesShownBy(Sub() login.submit.PerformClick()))
        login.server.Text = server.BaseUrl
        login.password.Text = Password
        login.submit.PerformClick()
        Dim form As Reader = WindowsApplication.My.MyProject.Forms.Reader
        Pump(Function() form.firstLoad = "0")
        Assert.True(login.IsDisposed)
        Assert.Contains("<server>" & server.BaseUrl & "</server>", functions.Decrypt(IO.File.ReadAllText(UserFile)))
    End Sub

    <Fact>
    Public Sub TheUserFileSignsInAtStart()
        ' The user file is written before the Login is shown, so the Login signs in from it, in
        ' English.
        WriteUser("en")
        Dim login As Login = WindowsApplication.My.MyProject.Forms.Login
        login.Show()
        Dim form As Reader = WindowsApplication.My.MyProject.Forms.Reader
        Pump(Function() form.firstLoad = "0")
        Assert.True(login.IsDisposed)
        Assert.Equal("Log off (reader@example.com)", form.logout.Text)
    End Sub

    <Fact>
    Public Sub StartUpShowsTheTreeWithoutSparksAndTheCounters()
        Dim form = SignedIn()
        Dim tree = form.TreeViewMenu
        ' The oldest unread article, Article 1 of Monde Express, is selected (so read) at start.
        Assert.Equal({"All items (34)", "Saved (3)", "Hot links"}, Texts(tree.Nodes(0).Nodes))
        ' 14 + 5 + 15 = 34, and Technologie's feeds give 10 + 5 = 15. "Hot links" shows no count.
        Assert.Equal({"Actualités (14)", "Sciences (5)", "Technologie (15)"}, Texts(tree.Nodes(1).Nodes))
        Assert.Equal({"Code et Café (10)", "Notes Linux (5)"}, Texts(tree.Nodes(1).Nodes(2).Nodes))
        Assert.Equal("Log off (reader@example.com)", form.logout.Text)
        Assert.Equal("34 unread items", form.NotifyIcon.Text)
        Assert.True(form.EnglishToolStripMenuItem.Checked)
        ' Item 1 was read on the server by its selection at start.
        Assert.DoesNotContain("1", UnreadIds(server))
    End Sub

    <Fact>
    Public Sub AGroupWithoutFeedsAndFeedsWithoutGroupHaveTheirNodesAndItems()
        AddGroupAndFeedsWithoutEachOther()
        Dim form = SignedIn()
        Dim tree = form.TreeViewMenu
        Assert.Equal({"Actualités (14)", "Sciences (5)", "Technologie (15)", "Zoologie", ""}, Texts(tree.Nodes(1).Nodes))
        Assert.Equal({"Sans Groupe (1)", "Hors Série (1)"}, Texts(tree.Nodes(1).Nodes(4).Nodes))
        ' The ungrouped feeds' items are listed under the empty-text node, sorted here because
        ' their order is not checked.
        Assert.Equal({"62", "63"}, Items(Choose(form, tree.Nodes(1).Nodes(4))).Select(Function(i) CStr(i.Tag)).OrderBy(Function(t) t))
    End Sub

    <Fact>
    Public Sub TheLanguageOfTheUserFileIsTheReadersLanguage()
        ' With "fr" in the user file, node, menu and link texts come in French, and the French
        ' menu item is checked.
        WriteUser("fr")
        Dim form = SignedIn()
        Assert.Equal({"Tous les articles (34)", "Sauvegardés (3)", "Liens chauds"}, Texts(form.TreeViewMenu.Nodes(0).Nodes))
        Assert.Equal("Abonnements", form.TreeViewMenu.Nodes(1).Text)
        Assert.Equal("Déconnexion (reader@example.com)", form.logout.Text)
        Assert.Equal("Fichier", form.FileToolStripMenuItem.Text)
        Assert.True(form.FrenchToolStripMenuItem.Checked)
    End Sub

    <Fact>
    Public Sub EachNodeListsItsItemsAndTheLinksSwitchBetweenUnreadAndAll()
        Dim form = SignedIn()
        Dim tree = form.TreeViewMenu
        Choose(form, tree.Nodes(1).Nodes(1))
        ' Here Sciences lists five items, including item 2, and row 0 of the list is a date
        ' header.
        Assert.Equal({"50", "38", "26", "14", "2"}, Items(form).Select(Function(i) CStr(i.Tag)))
        Assert.True(Items(form).All(Function(i) i.SubItems(1).Text.EndsWith(" - Science Hebdo")))
        Assert.Equal("date", form.ListView.Items(0).Tag)
        Assert.Equal(5, Items(Choose(form, tree.Nodes(1).Nodes(2).Nodes(1))).Count)
        Assert.Equal({"58", "45", "3"}, Items(Choose(form, tree.Nodes(0).Nodes(1))).Select(Function(i) CStr(i.Tag)))
        ' ImageIndex 0 is the star that saved items carry.
        Assert.True(Items(form).All(Function(i) i.ImageIndex = 0))
        Choose(form, tree.Nodes(0).Nodes(0))
        Raise(form, "LinkLabelAll_LinkClicked", form.LinkLabelAll, Nothing)
        ' The "all" link adds the read item 56, and the "unread" link takes it out again.
        Assert.Contains("56", Items(form).Select(Function(i) CStr(i.Tag)))
        Raise(form, "LinkLabelUnread_LinkClicked", form.LinkLabelUnread, Nothing)
        Assert.DoesNotContain("56", Items(form).Select(Function(i) CStr(i.Tag)))
    End Sub

    <Fact>
    Public Sub HotLinksListTheirTemperaturesLinksAndItems()
        Dim form = SignedIn()
        Choose(form, form.TreeViewMenu.Nodes(0).Nodes(2))
        Dim rows = form.ListView.Items.Cast(Of ListViewItem)().ToList()
        ' Temperature rows carry the temperature as their text.
        Assert.Equal({"92.5 °", "80.1 °"}, rows.Where(Function(i) CStr(i.Tag) = "temperature").Select(Function(i) i.Text))
        ' A link with no item of its own is tagged "-1:" followed by its address. Selecting it
        ' sets url_navigation to the address alone.
        Assert.Equal({"59", "59", "52", "50", "50", "44", "-1:" & server.BaseUrl & "/article/30", "30", "26"}, rows.Where(Function(i) CStr(i.Tag) <> "temperature").Select(Function(i) CStr(i.Tag)))
        SelectItem(form, "-1:" & server.BaseUrl & "/article/30")
        Assert.Equal(server.BaseUrl & "/article/30", form.url_navigation)
    End Sub

    <Fact>
    Public Sub AGroupWithNothingUnreadShowsTheEmptyView()
        ' Reads all five Sciences items on the server, so the group shows only the "No item in
        ' this category." row.
        For Each id In {"50", "38", "26", "14", "2"}
            Mark(server, id, "read")
        Next
        Dim form = SignedIn()
        Choose(form, form.TreeViewMenu.Nodes(1).Nodes(1))
        Assert.Empty(Items(form))
        Assert.Equal("No item in this category.", form.ListView.Items(0).Text)
    End Sub

    <Fact>
    Public Sub SelectingAnItemMarksItReadLowersTheCountersAndHandsItsPageToTheBrowser()
        Dim form = SignedIn()
        ' Selecting 57 lowers each count above it by one: feed 10→9, group 15→14, total 34→33. It
        ' hands the page address and HTML to the browser and the reading list.
        Dim item = SelectItem(form, "57")
        Assert.False(item.Font.Bold)
        Assert.DoesNotContain("57", UnreadIds(server))
        Assert.Equal("Code et Café (9)", form.TreeViewMenu.Nodes(1).Nodes(2).Nodes(0).Text)
        Assert.Equal("Technologie (14)", form.TreeViewMenu.Nodes(1).Nodes(2).Text)
        Assert.Equal("All items (33)", form.TreeViewMenu.Nodes(0).Nodes(0).Text)
        Assert.Equal("33 unread items", form.NotifyIcon.Text)
        Assert.Equal(server.BaseUrl & "/article/57", form.WebBrowser.AccessibleDescription)
        Assert.Contains("Code et Café revient sur", form.ArrReadingListItems.First(Function(i) i.id = "57").htmlwebbrowser)
    End Sub

    <Fact>
    Public Sub F10MarksUnreadAndReadAndF11SavesAndUnsaves()
        Dim form = SignedIn()
        Dim item = SelectItem(form, "57")
        ' F10 toggles the read state and F11 toggles the saved state, each changing the counters
        ' and the row.
        Press(form, Keys.F10)
        Assert.Contains("57", UnreadIds(server))
        Assert.True(item.Font.Bold)
        Assert.Equal("All items (34)", form.TreeViewMenu.Nodes(0).Nodes(0).Text)
        Press(form, Keys.F10)
        Assert.DoesNotContain("57", UnreadIds(server))
        Press(form, Keys.F11)
        Assert.Contains("57", IdList(server, "saved_item_ids"))
        Assert.Equal(0, item.ImageIndex)
        Assert.Equal("Saved (4)", form.TreeViewMenu.Nodes(0).Nodes(1).Text)
        Press(form, Keys.F11)
        Assert.DoesNotContain("57", IdList(server, "saved_item_ids"))
        Assert.Equal("Saved (3)", form.TreeViewMenu.Nodes(0).Nodes(1).Text)
    End Sub

    <Fact>
    Public Sub F12AsksTheParserAndSaysWhenItCannotParse()
        Dim form = SignedIn()
        SelectItem(form, "57")
        WindowsApplication.My.MySettings.Default("ReadabilityURL") = server.BaseUrl & "/parser"
        ' A working parser address shows no message. Any message here would fail the test.
        Assert.Empty(MessagesShownBy(Sub() Press(form, Keys.F12)))
        WindowsApplication.My.MySettings.Default("ReadabilityURL") = server.BaseUrl & "/no-parser"
        ' An address with no parser makes F12 show the message, followed by the error after " : ".
        Assert.StartsWith("Unable to parse this article. : ", Assert.Single(MessagesShownBy(Sub() Press(form, Keys.F12))))
    End Sub

    <Fact>
    Public Sub RefreshNowReloadsTheCountersWithTheServersNewItems()
        Dim form = SignedIn()
        ' Feed 3 is in Sciences, so the refresh raises it from 5 to 6. The total goes 34 + 3 = 37
        ' with items 61, 62 and 63.
        AddItem("61", "3")
        AddGroupAndFeedsWithoutEachOther()
        form.RefreshNowToolStripMenuItem.PerformClick()
        Assert.Equal("All items (37)", form.TreeViewMenu.Nodes(0).Nodes(0).Text)
        Assert.Equal({"Actualités (14)", "Sciences (6)", "Technologie (15)", "Zoologie", ""}, Texts(form.TreeViewMenu.Nodes(1).Nodes))
        Assert.Equal({"Sans Groupe (1)", "Hors Série (1)"}, Texts(form.TreeViewMenu.Nodes(1).Nodes(4).Nodes))
        Assert.Contains("61", Items(Choose(form, form.TreeViewMenu.Nodes(1).Nodes(1))).Select(Function(i) CStr(i.Tag)))
    End Sub

    <Fact>
    Public Sub FileQuitClosesTheReader()
        Dim form = SignedIn()
        form.QuitToolStripMenuItem.PerformClick()
        ' Quit closes and disposes the Reader.
        Assert.True(form.IsDisposed)
    End Sub

    <Fact>
    Public Sub LogOffDeletesTheUserFileAndShowsTheLogin()
        Dim form = SignedIn()
        Raise(form, "logout_LinkClicked", form.logout, Nothing)
        Assert.False(IO.File.Exists(UserFile))
        Assert.True(form.IsDisposed)
        Assert.True(WindowsApplication.My.MyProject.Forms.Login.Visible)
    End Sub

    <Fact>
    Public Sub TheTrayBalloonBringsTheWindowBackWhoseSizeAndPlaceAreKept()
        Dim form = SignedIn()
        Assert.Equal("34 unread items", form.NotifyIcon.BalloonTipText)
        ' What minimising does (Mono under Xvfb, with no window manager, does not minimise).
        form.Hide()
        form.NotifyIcon.Visible = True
        Raise(form, "NotifyIcon_BalloonTipClicked", form.NotifyIcon, EventArgs.Empty)
        Assert.True(form.Visible)
        Assert.False(form.NotifyIcon.Visible)
        ' Bounds set before Close are stored. The next Reader, a new instance, opens with the same
        ' place and size.
        form.Bounds = New Rectangle(40, 30, 1000, 650)
        form.Close()
        form = SignedIn()
        Assert.Equal(New Rectangle(40, 30, 1000, 650), form.Bounds)
        ' Clears the stored size and place so later tests start from the defaults.
        WindowsApplication.My.MySettings.Default.Size = Size.Empty
        WindowsApplication.My.MySettings.Default.MainFormLocation = Point.Empty
    End Sub
End Class
