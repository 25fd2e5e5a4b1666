Imports System.Xml
Imports System.Web

Namespace Global.WindowsApplication
''' <summary>
''' Main reader form. It loads the group and feed structure, fetches recent items, keeps five
''' in-memory XML reading lists in ArrReadingList, and mirrors their state in the TreeView
''' (navigation), the ListView (item rows) and the WebBrowser (article display). ArrReadingList is
''' indexed 0 read, 1 unread, 2 all, 3 saved and 4 hot links. Every server call goes through
''' functions.WRequest to serverURL. Each local change to read or saved state is applied only after
''' the server reports OK.
''' </summary>
Public Class Reader
    ''' <summary>
    ''' One entry per feed returned by the feeds request. id_group is filled from the feeds_groups
    ''' mapping, not from the feed element itself. nbunread holds a number as text: RefreshCounters
    ''' resets it to 0 and increments it through a Double conversion.
    ''' </summary>
    Public Structure FeedsGroups ' contains feed group list
        Dim id_group As String
        Dim id As String
        Dim name As String
        Dim url As String
        Dim is_spark As String
        Dim nbunread As String
    End Structure
    ''' <summary>
    ''' One entry per group returned by the groups request. name is also the Tag of the group's tree
    ''' node, which is how counters find the node again. nbunread is text that RefreshCounters
    ''' recomputes from the unread list.
    ''' </summary>
    Public Structure SubscriptionsGroups ' contains subsciption list
        Dim id As String
        Dim name As String
        Dim nbunread As String
    End Structure
    ''' <summary>
    ''' Slot type for ArrReadingList. For the saved slot, nbunread holds the number of saved items
    ''' rather than an unread count.
    ''' </summary>
    Public Structure ReadingLists ' contains all, unread, etc.
        Dim name As String
        Dim nbunread As Integer
        Dim xml As XmlDocument
    End Structure
    ''' <summary>
    ''' One entry per links/link element of the hot-list XML. item_ids is the comma-separated list
    ''' of item ids attached to the link; DoList splits it to decide which nested items to show
    ''' under the link row.
    ''' </summary>
    Public Structure HotLinksLists
        Dim id As String
        Dim feed_id As String
        Dim item_id As String
        Dim temperature As String
        Dim is_item As String
        Dim is_local As String
        Dim is_saved As String
        Dim title As String
        Dim url As String
        Dim item_ids As String
    End Structure
    ''' <summary>
    ''' Item row data for every view except hot links. DoList fills ArrReadingListItems with these,
    ''' sorts them with CompareTo, and the selection, readability and status handlers look them up
    ''' by id or url.
    ''' </summary>
    Public Class ItemsLists
        Implements IComparable
        Public id As String
        Public feed_id As String
        Public title As String
        Public author As String
        Public html As String
        Public htmlbeforecontent As String
        Public htmlcontent As String
        Public htmlaftercontent As String
        Public htmlwebbrowser As String
        Public url As String
        Public is_saved As String
        Public is_read As String
        Public created_on_time As String
        Public feed_name As String
        Public group_id As String
        Public group_name As String
        ''' <summary>
        ''' Compares created_on_time as text, so Array.Sort orders items by the string form of the
        ''' timestamp. For timestamps of equal digit count, e.g. "1400000000" and "1400003600", this
        ''' matches numeric order. DirectCast throws InvalidCastException if obj is not an
        ''' ItemsLists.
        ''' </summary>
        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            Dim a As ItemsLists = DirectCast(obj, ItemsLists)
            Return created_on_time.CompareTo(a.created_on_time)
        End Function
    End Class
    ''' <summary>
    ''' Same fields as ItemsLists, but for the items nested under hot links. DoList fills
    ''' ArrHotLinksListItems with these, and handlers search them by id or url whenever the
    ''' hot-links node is selected.
    ''' </summary>
    Public Structure HotLinksItemsLists
        Dim id As String
        Dim feed_id As String
        Dim title As String
        Dim author As String
        Dim html As String
        Dim htmlbeforecontent As String
        Dim htmlcontent As String
        Dim htmlaftercontent As String
        Dim htmlwebbrowser As String
        Dim url As String
        Dim is_saved As String
        Dim is_read As String
        Dim created_on_time As String
        Dim feed_name As String
        Dim group_id As String
        Dim group_name As String
    End Structure
    ''' <summary>
    ''' "1" from Reader_Load until the end of TimerShowForm_Tick. While it is "1", RefreshCounters
    ''' shows progress lines and seeds the read list from xmlfeedread, AfterSelect handles the All
    ''' items node, and WebBrowser_Navigated does nothing.
    ''' </summary>
    Public firstLoad As String
    Public Shared Token As String
    Public userID As String
    ''' <summary>
    ''' Read from the decrypted user file in TimerShowForm_Tick. Every API request posts to this
    ''' value followed by "/".
    ''' </summary>
    Public serverURL As String
    ''' <summary>
    ''' URL of the item currently shown. It is copied into WebBrowser.AccessibleDescription, which
    ''' the key, share, mail and status handlers read as the current article address.
    ''' </summary>
    Public url_navigation As String
    Public htmlDefault As String
    ''' <summary>
    ''' Culture name chosen in New, either from the user file or from the current culture.
    ''' Reader_Load checks the French menu for "fr" or any "fr-" culture, and the English menu
    ''' otherwise.
    ''' </summary>
    Public language_form As String
    ''' <summary>
    ''' "0" when a mouse click lands on a node whose Tag equals the selected node's Tag, in which
    ''' case NodeMouseClick lists it directly. "1" otherwise, so AfterSelect lets the All items node
    ''' through.
    ''' </summary>
    Public nodeChanged As String
    Public ArrSubscriptionsGroup() As SubscriptionsGroups
    Public ArrFeedsGroup() As FeedsGroups
    ''' <summary>
    ''' Five slots, 0 to 4, filled by RefreshCounters: read, unread, all, saved and hot links.
    ''' </summary>
    Public ArrReadingList(4) As ReadingLists
    ''' <summary>
    ''' Rebuilt by DoList for every view except hot links. It is sized to the matching items and
    ''' then trimmed to the entries actually filled.
    ''' </summary>
    Public ArrReadingListItems() As ItemsLists
    Public ArrHotLinksList() As HotLinksLists
    Public ArrHotLinksListItems() As HotLinksItemsLists
    ''' <summary>
    ''' Filled by GetAllFeedDetails with non-spark read items from the recent window. On first load
    ''' RefreshCounters clones it into the read list (slot 0).
    ''' </summary>
    Public xmlfeedread As New XmlDocument
    Public xmlfeedunread As New XmlDocument
    ''' <summary>
    ''' Last feed node clicked while its parent group was expanded. CollapseNodeFlux collapses that
    ''' parent when a top-level entry is chosen.
    ''' </summary>
    Public oNodeSelected As TreeNode
    Public Const SecretKey As String = "YOUR_SECRET_KEY"
    ''' <summary>
    ''' Hours of history fetched at start-up. GetAllFeedDetails turns 72 into 72 × 3600 = 259200
    ''' seconds before the current UTC timestamp.
    ''' </summary>
    Public delta_hours_recup As Integer = 72   ' delta of hours before to get older items
    ''' <summary>
    ''' Declared without a type, so it is an Object holding an Integer. 900000 ms assigned to
    ''' TimerRefresh.Interval is 15 minutes between refreshes.
    ''' </summary>
    Public refresh_period = 900000 ' refresh time in milliseconds
    ''' <summary>
    ''' File name under AppData\ProductName. Its decrypted content is XML with /user/server,
    ''' /user/email and /user/language nodes, which New, TimerShowForm_Tick and ModifyLanguage read;
    ''' logout deletes it.
    ''' </summary>
    Public user_info_file As String = "reader-user.txt"
    ''' <summary>
    ''' Prepended to every generated article page. The title and subtitle classes it defines are the
    ''' ones used by the header table that DoList and the readability handler build.
    ''' </summary>
    Public htmlStyle As String = "<style type=""text/css"">body {margin: 10px 20px 10px 20px; background-color: #f7f2e6; font-family: Segoe UI, Georgia, Times, serif;font-size: 11px;} a, a:visited, a:active {color: #665733;} h1 {font-family: Segoe UI, Helvetica, Arial, sans-serif; font-size: 16px; line-height: 1.5;} div.subtitle {font-family: Segoe UI, Helvetica, Arial, sans-serif;font-size: 11px; font-color: lightgrey; font-weight: bold}table.title {border:1px solid lightgrey; background-color: floralwhite; border-spacing: 10px; width:100%;} img{border-style: none;}</style>"


    ''' <summary>
    ''' The UI culture is set before InitializeComponent so that localized form resources load in
    ''' the chosen language. That is why ModifyLanguage restarts the application instead of
    ''' switching in place.
    ''' </summary>
    Public Sub New()
        ' Get language code if existing or set to default language (current_culture)
        Dim readerinfo As XmlDocument
        Dim readerinfoNode As XmlNode
        Dim fileReader As IO.StreamReader
        Dim fileContent As String

        ' Without the user file, or without a language node in it, the thread UI culture follows
        ' the current culture.
        If System.IO.File.Exists(IO.Path.Combine(Environ("AppData"), Application.ProductName, user_info_file)) Then
            ' Get language
            readerinfo = New XmlDocument
            fileReader = New IO.StreamReader(Environ("AppData") & "\" & Application.ProductName & "\" & user_info_file)
            ' Decrypt returns the XML text that LoadXml parses. A file that does not decrypt to
            ' well-formed XML makes LoadXml throw here, and this constructor has no handler.
            fileContent = functions.Decrypt(fileReader.ReadToEnd) 'Decrypt user-reader.txt file content
            fileReader.Close()
            readerinfo.LoadXml(fileContent)
            readerinfoNode = readerinfo.SelectSingleNode("/user/language")
            If readerinfoNode IsNot Nothing Then
                language_form = readerinfoNode.InnerText
                ' A culture name that CultureInfo does not recognise throws here, so the stored
                ' language must be a valid culture name such as "en" or "fr".
                Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(language_form)
            Else
                language_form = System.Globalization.CultureInfo.CurrentCulture.ToString
                Threading.Thread.CurrentThread.CurrentUICulture = System.Globalization.CultureInfo.CurrentCulture
            End If
        Else
            ' set to current culture
            language_form = System.Globalization.CultureInfo.CurrentCulture.ToString
            Threading.Thread.CurrentThread.CurrentUICulture = System.Globalization.CultureInfo.CurrentCulture
        End If
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Runs before the first paint. The heavy loading is deferred to TimerShowForm so the window
    ''' appears first, with the default page and the loading message.
    ''' </summary>
    Private Sub Reader_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Window reader dimension
        If Not My.Settings.Size.IsEmpty Then
            Me.Size = My.Settings.Size
        End If
        'Checked menu language value
        If language_form = "fr" Or InStr(language_form, "fr-") = 1 Then
            FrenchToolStripMenuItem.Checked = True
        Else
            EnglishToolStripMenuItem.Checked = True
        End If
        ' Text to display at notification bubble
        NotifyIcon.BalloonTipTitle = Me.Text
        'Close login form
        Login.Close()
        ' Set refresh time
        TimerRefresh.Interval = refresh_period
        'Up firstload flag to indicate firstime data loading
        firstLoad = "1"
        ' Set default treeview item
        TreeViewMenu.Nodes(0).Nodes(0).Tag = My.Resources._code_all_items
        TreeViewMenu.Nodes(0).Nodes(1).Tag = My.Resources._code_saved
        ColumnHeader1.Width = ListView.Width - 10
        ColumnHeader2.Width = ListView.Width - 10
        Dim rleft, rtop As Integer
        ' Integer division is not used: the Double result is rounded on assignment. A panel 801
        ' wide and an image 200 wide give 400.5 − 100 = 300.5, which banker's rounding turns into
        ' 300.
        rleft = (PanelBrowser.Width / 2) - (Me.WebbrowserBackImg.Width / 2)
        rtop = (PanelBrowser.Height / 2) - (Me.WebbrowserBackImg.Height / 2)
        WebbrowserBackImg.Location = New Point(rleft, rtop)
        htmlDefault = My.Resources.reader_default
        WebBrowser.DocumentText = htmlDefault
        ' Its tick runs after Load has finished and the form has shown, and it stops itself on the
        ' first tick.
        TimerShowForm.Start()
    End Sub
    ''' <summary>
    ''' One-shot start-up sequence. The order matters: InitializeReaderData fills the group and feed
    ''' arrays; GetAllFeedDetails needs them to annotate items; RefreshCounters needs xmlfeedread
    ''' and the arrays; only then is All items selected. firstLoad is reset last.
    ''' </summary>
    Private Sub TimerShowForm_Tick(sender As Object, e As EventArgs) Handles TimerShowForm.Tick
        ' Get server URL and email from file user-info
        Dim encrypted As String
        Dim userInfo As New XmlDocument
        Dim fileReader As IO.StreamReader
        Dim useremail As String
        fileReader = New IO.StreamReader(Environ("AppData") & "\" & Application.ProductName & "\" & user_info_file)
        encrypted = functions.Decrypt(fileReader.ReadToEnd) 'Decrypt user-reader.txt file content
        fileReader.Close()
        userInfo.LoadXml(encrypted)
        ' The XPath is absolute, so the context node does not matter. A missing server or email
        ' node makes InnerText fail on Nothing, and this handler has no Try.
        serverURL = userInfo.DocumentElement.SelectSingleNode("/user/server").InnerText
        useremail = userInfo.DocumentElement.SelectSingleNode("/user/email").InnerText
        userInfo = Nothing
        logout.Text = My.Resources._code_logoff & " (" & useremail & ")"

        ' Clear label
        LabelEtat.Text = ""
        'Set timerform to invisible
        TimerShowForm.Stop()
        'Expand all subscriptions menu
        TreeViewMenu.Nodes(0).Expand()
        'Allow to display message (loading items) at listbox
        DoWaitRefresh()
        'Get group and feed list
        InitializeReaderData()
        'Get items for all feed, for the last duration hours
        GetAllFeedDetails(delta_hours_recup)
        'Refresh counters
        TreeViewMenu.Refresh()
        ' Recomputes every counter and builds the read, unread, all, saved and hot lists. It must
        ' run after GetAllFeedDetails because, while firstLoad is "1", it clones xmlfeedread.
        RefreshCounters()
        TreeViewMenu.Refresh()
        'Select all item at beginning
        TreeViewMenu.SelectedNode = TreeViewMenu.Nodes(0).Nodes(0)
        'Establish end of firstload to zero value
        firstLoad = "0"
    End Sub
    ''' <summary>
    ''' Keeps both browser panels reaching the window's right edge and re-centres the background
    ''' image with the same rounding as in Reader_Load.
    ''' </summary>
    Private Sub Reader_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Resizing
        PanelBrowserUp.Width = Me.Size.Width - PanelBrowserUp.Location.X
        PanelBrowserDown.Width = Me.Size.Width - PanelBrowserDown.Location.X
        Dim rleft, rtop As Integer
        rleft = (PanelBrowser.Width / 2) - (Me.WebbrowserBackImg.Width / 2)
        rtop = (PanelBrowser.Height / 2) - (Me.WebbrowserBackImg.Height / 2)
        WebbrowserBackImg.Location = New Point(rleft, rtop)
        ' Minimising hides the form and shows the tray icon. NotifyIcon_BalloonTipClicked reverses
        ' both steps.
        If Me.WindowState = FormWindowState.Minimized Then
            NotifyIcon.Visible = True
            Me.Hide()
        End If
    End Sub
    ''' <summary>
    ''' The balloon text is kept current by RefreshCounters and UpdateEntryStatus. 1000 is the
    ''' requested display time in milliseconds.
    ''' </summary>
    Private Sub NotifyIcon_MouseClick(sender As Object, e As MouseEventArgs) Handles NotifyIcon.MouseClick
        ' Display bubble for notification
        NotifyIcon.ShowBalloonTip(1000)
    End Sub
    ''' <summary>
    ''' Show must come before the WindowState change so the restored window is visible, and the tray
    ''' icon is hidden again once the form is back.
    ''' </summary>
    Private Sub NotifyIcon_BalloonTipClicked(sender As Object, e As EventArgs) Handles NotifyIcon.BalloonTipClicked
        Me.Show()
        WindowState = FormWindowState.Normal
        Me.Focus()
        NotifyIcon.Visible = False
    End Sub
    ''' <summary>
    ''' Reader_Load reapplies this size unless it is empty.
    ''' </summary>
    Private Sub Reader_FormClosing(sender As Object, e As Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        'Save window setting
        My.Settings.Size = Size
        My.Settings.Save()
    End Sub
    Private Sub ModifyLanguage(lang As String)
        Dim encrypted As String
        Dim userInfo As New XmlDocument
        Dim userInfoNode As XmlNode
        Dim fileReader As IO.StreamReader
        Dim writer As IO.StreamWriter
        fileReader = New IO.StreamReader(Environ("AppData") & "\" & Application.ProductName & "\" & user_info_file)
        encrypted = functions.Decrypt(fileReader.ReadToEnd) 'Decrypt user-reader.txt file content
        fileReader.Close()
        userInfo.LoadXml(encrypted)
        userInfoNode = userInfo.SelectSingleNode("/user/language")
        userInfoNode.InnerText = lang
        ' InnerXml of the document serialises the whole user record, so server and email are
        ' written back together with the new language.
        encrypted = functions.Encrypt(userInfo.InnerXml) ' Encrypted language node content
        ' StreamWriter opened with only a path overwrites the file rather than appending to it.
        writer = New IO.StreamWriter(Environ("AppData") & "\" & Application.ProductName & "\" & user_info_file)
        writer.WriteLine(encrypted)
        writer.Close()
        'Need to reload form at language change
        Application.Restart()
    End Sub
    ''' <summary>
    ''' Refreshes the structure first, then the counters, so the counters use the rebuilt
    ''' ArrFeedsGroup and ArrSubscriptionsGroup.
    ''' </summary>
    Private Sub TimerRefresh_Tick(sender As Object, e As EventArgs) Handles TimerRefresh.Tick
        RefreshReaderData()
        RefreshCounters()
    End Sub
    ''' <summary>
    ''' Same pair as the timer tick, for a manual refresh.
    ''' </summary>
    Private Sub RefreshNowToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RefreshNowToolStripMenuItem.Click
        RefreshReaderData()
        RefreshCounters()
    End Sub
    Private Sub QuitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles QuitToolStripMenuItem.Click
        'Quit app
        Application.Exit()
    End Sub
    ''' <summary>
    ''' Checked is set only in Reader_Load, so clicking the current language is ignored. Any other
    ''' choice rewrites the file and restarts the application.
    ''' </summary>
    Private Sub EnglishToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EnglishToolStripMenuItem.Click
        'Change language to English
        If EnglishToolStripMenuItem.Checked = True Then
            'already english checked
            Exit Sub
        End If
        language_form = "en"
        ModifyLanguage(language_form)
    End Sub
    Private Sub FrenchToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FrenchToolStripMenuItem.Click
        'Change language to French
        If FrenchToolStripMenuItem.Checked = True Then
            'already french checked
            Exit Sub
        End If
        language_form = "fr"
        ModifyLanguage(language_form)
    End Sub
    ''' <summary>
    ''' FileInfo.Delete does nothing when the file is already gone. Without the file, the next start
    ''' takes New's default-culture branch and the stored server and email are lost.
    ''' </summary>
    Private Sub logout_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles logout.LinkClicked
        'Allow to remove user-info.txt file
        Dim userFile As IO.FileInfo
        userFile = New IO.FileInfo(Environ("AppData") & "\" & Application.ProductName & "\" & user_info_file)
        userFile.Delete()
        'Open login form
        Login.Show()
        'Close reader
        Me.Close()
    End Sub
    ''' <summary>
    ''' Both links act on the currently selected tree node. The links' bold state then persists as
    ''' the view mode that Treeview_NodeClick reads.
    ''' </summary>
    Private Sub LinkLabelAll_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelAll.LinkClicked
        LinkLabelAll_LinkClick(Me.TreeViewMenu.SelectedNode)
    End Sub
    Private Sub LinkLabelUnread_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelUnread.LinkClicked
        LinkLabelUnread_LinkClick(Me.TreeViewMenu.SelectedNode)
    End Sub
    ''' <summary>
    ''' Bold on LinkLabelAll means "show all". Treeview_NodeClick later tests exactly this Font.Bold
    ''' to choose between list 2 (all) and list 1 (unread).
    ''' </summary>
    Private Sub LinkLabelAll_LinkClick(ByVal oNodeSelected As TreeNode)
        ' Get all items for feed selected
        LinkLabelUnread.Font = New Font(LinkLabelUnread.Font, FontStyle.Regular)
        LinkLabelAll.Font = New Font(LinkLabelUnread.Font, FontStyle.Bold)
        DoList(ArrReadingList(2).xml, oNodeSelected)
    End Sub
    ''' <summary>
    ''' Unread mode lists ArrReadingList(1), the unread document built by RefreshCounters and kept
    ''' current by UpdateEntryStatus.
    ''' </summary>
    Private Sub LinkLabelUnread_LinkClick(ByVal oNodeSelected As TreeNode)
        ' Get unread items for feed selected
        LinkLabelUnread.Font = New Font(LinkLabelUnread.Font, FontStyle.Bold)
        LinkLabelAll.Font = New Font(LinkLabelUnread.Font, FontStyle.Regular)
        DoList(ArrReadingList(1).xml, oNodeSelected)
    End Sub
    ''' <summary>
    ''' The row is tagged "info" so that ListView_SelectedIndexChanged ignores it when it becomes
    ''' selected.
    ''' </summary>
    Private Sub DoWaitRefresh()
        'Display Loading message
        ListView.Items.Clear()
        ListView.TileSize = New Size((ListView.Width - 10), 28)
        With ListView.Items.Add(My.Resources._code_data_loading_in_progress & "...")
            .Tag = "info"
            .Font = New Font(ListView.Font.Name, ListView.Font.Size, FontStyle.Bold)
            .SubItems.Add(My.Resources._code_operation_last_few_seconds)
        End With
        ListView.Refresh()
    End Sub
    ''' <summary>
    ''' Progress rows are matched by their Tag text. "new" appends a bold row tagged theTag; any
    ''' other status finds the first row with that Tag, turns it regular and rewrites it as
    ''' finished. Call these in new/end pairs with the same label.
    ''' </summary>
    Private Sub DoWaitRefreshStatus(ByVal theTag As String, ByVal theStatus As String)
        'Display message status during loading data
        If theStatus = "new" Then
            'New treatment
            With ListView.Items.Add(My.Resources._code_loading & " " & theTag & " ...")
                .Tag = theTag
                .Font = New Font(ListView.Font.Name, ListView.Font.Size, FontStyle.Bold)
            End With
            ListView.Refresh()
        Else
            'Treatment finised
            Dim i As Integer
            For i = 0 To ListView.Items.Count - 1
                ' Tag is an Object compared with a String under late binding. Rows without a
                ' matching Tag are left untouched, and if none matches nothing changes.
                If ListView.Items(i).Tag = theTag Then
                    With ListView.Items(i)
                        .Font = New Font(ListView.Font.Name, ListView.Font.Size, FontStyle.Regular)
                        .Text = My.Resources._code_finished_loading & " " & theTag & "."
                    End With
                    ListView.Refresh()
                    Exit For
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Start-up load of the structure. It fetches the groups, then the feeds with their group
    ''' mapping, fills ArrSubscriptionsGroup and ArrFeedsGroup, and builds tree paths of the form
    ''' "Subscriptions\Group\Feed" under Nodes(1). Any exception shows a message and leaves the
    ''' arrays as far as they were filled.
    ''' </summary>
    Public Sub InitializeReaderData()
        'Get List of subscritions and feeds
        Dim stringresult As String
        Dim docresult As New XmlDocument
        Dim subscriptionID As String
        Dim subscriptionGROUPNAME As String
        Dim groupID As String
        ' With no resolver, LoadXml does not fetch external resources referenced by the response,
        ' such as a DTD.
        docresult.XmlResolver = Nothing
        Try
            ' Save Groups list in XML

            Dim imax As Integer = 0
            Dim nodeitems As XmlNodeList
            Dim nodeitem As XmlNode
            Dim tmpSubscriptionsGroup() As String
            Dim i As Integer

            DoWaitRefreshStatus(My.Resources._code_group_list, "new")
            ' The groups call. The request body carries the API key from functions.APIKey; the
            ' response is parsed as XML with a groups/group list.
            stringresult = functions.WRequest(serverURL & "/", "POST", "api=xml&groups&api_key=" & functions.APIKey)
            docresult.LoadXml(stringresult)
            nodeitems = docresult.DocumentElement.SelectNodes("groups/group")
            ' With zero groups, ReDim to −1 gives an empty array whose UBound is −1, so the loops
            ' over it do not run.
            ReDim ArrSubscriptionsGroup(nodeitems.Count - 1)
            ReDim tmpSubscriptionsGroup(nodeitems.Count - 1)
            For Each nodeitem In nodeitems
                ArrSubscriptionsGroup(imax).id = nodeitem.SelectSingleNode("id").InnerText
                ArrSubscriptionsGroup(imax).name = nodeitem.SelectSingleNode("title").InnerText
                ' The parallel name array exists only for sorting. ArrSubscriptionsGroup keeps the
                ' server order, with ids and names paired.
                tmpSubscriptionsGroup(imax) = nodeitem.SelectSingleNode("title").InnerText
                imax = imax + 1
            Next
            ' sort alphabetically
            tmpSubscriptionsGroup = functions.SortAlpha(tmpSubscriptionsGroup)
            ' Save subscriptions list in Treeview

            subscriptionGROUPNAME = My.Resources._code_subscriptions
            For i = 0 To UBound(tmpSubscriptionsGroup)
                ' The path separator is a backslash. If any path fails, the method exits before
                ' the feed request, leaving ArrFeedsGroup as it was.
                If Not (functions.AddFullPathToTreeView(TreeViewMenu, subscriptionGROUPNAME & "\" & tmpSubscriptionsGroup(i))) Then
                    MessageBox.Show(My.Resources._code_error_creating_group_list)
                    Exit Sub
                End If
            Next
            ' The root node's Tag becomes the subscriptions label. Every later feed path, and
            ' DoList's group test, is built from this Tag.
            TreeViewMenu.Nodes(1).Tag = subscriptionGROUPNAME
            TreeViewMenu.Refresh()
            DoWaitRefreshStatus(My.Resources._code_group_list, "end")

            'Get Feeds list in XML
            Dim feeditems As XmlNodeList
            Dim feeditem As XmlNode
            Dim tmpSubscriptionsFeedName As String
            Dim tmpSubscriptionsFeedID As String
            Dim feedGROUPNAME As String = ""
            Dim k As Integer = 0
            ' With no feeds the array keeps this single empty element, and the UBound loops in
            ' RefreshCounters and DoList still visit it.
            ReDim ArrFeedsGroup(0)
            DoWaitRefreshStatus(My.Resources._code_feed_list, "new")
            stringresult = functions.WRequest(serverURL & "/", "POST", "api=xml&feeds&api_key=" & functions.APIKey)
            docresult.LoadXml(stringresult)
            feeditems = docresult.DocumentElement.SelectNodes("feeds/feed")
            For Each feeditem In feeditems
                ' The array grows by one element per feed; Preserve keeps the entries already
                ' filled.
                ReDim Preserve ArrFeedsGroup(k)
                feedGROUPNAME = ""
                tmpSubscriptionsFeedName = feeditem.SelectSingleNode("title").InnerText
                tmpSubscriptionsFeedID = feeditem.SelectSingleNode("id").InnerText
                ArrFeedsGroup(k).id = tmpSubscriptionsFeedID
                ArrFeedsGroup(k).name = tmpSubscriptionsFeedName
                ArrFeedsGroup(k).url = feeditem.SelectSingleNode("url").InnerText
                ArrFeedsGroup(k).is_spark = feeditem.SelectSingleNode("is_spark").InnerText

                ' get group id for this feed
                nodeitems = docresult.DocumentElement.SelectNodes("feeds_groups/feeds_group")
                For Each nodeitem In nodeitems
                    groupID = nodeitem.SelectSingleNode("group_id").InnerText
                    subscriptionID = nodeitem.SelectSingleNode("feed_ids").InnerText
                    ' A feed found in no group keeps feedGROUPNAME as "", so its path has an empty
                    ' middle segment.
                    If Array.IndexOf(subscriptionID.Split(","c), tmpSubscriptionsFeedID) >= 0 Then
                        For i = 0 To UBound(ArrSubscriptionsGroup)
                            If ArrSubscriptionsGroup(i).id = groupID Then
                                ArrFeedsGroup(k).id_group = groupID
                                feedGROUPNAME = ArrSubscriptionsGroup(i).name
                                Exit For
                            End If
                        Next
                        Exit For
                    End If
                Next
                ' Save feed in treeview

                If feeditem.SelectSingleNode("is_spark").InnerText = "0" Then
                    If Not functions.AddFullPathToTreeView(TreeViewMenu, TreeViewMenu.Nodes(1).Tag & "\" & feedGROUPNAME & "\" & tmpSubscriptionsFeedName) Then
                        MessageBox.Show("Error creating feed list.")
                        Exit Sub
                    Else
                        ' we get the full node according to the correct path
                        Dim oFeedNode As TreeNode = functions.TreeviewGetNodeByPath(TreeViewMenu, (TreeViewMenu.Nodes(1).Tag & "\" & feedGROUPNAME & "\" & tmpSubscriptionsFeedName))
                        oFeedNode.Parent.Tag = feedGROUPNAME
                        oFeedNode.Tag = tmpSubscriptionsFeedName
                        If i <= UBound(tmpSubscriptionsGroup) Then TreeViewMenu.Nodes(1).Nodes(TreeViewMenu.Nodes(1).Tag & "\" & tmpSubscriptionsGroup(i)).Tag = tmpSubscriptionsGroup(i)
                    End If
                End If
                k = k + 1
            Next
            TreeViewMenu.Nodes(1).Expand()
            TreeViewMenu.Refresh()
            DoWaitRefreshStatus(My.Resources._code_feed_list, "end")

            Exit Sub
        Catch ex As Exception
            MessageBox.Show(My.Resources._code_error_creating_feed_list & " " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Pages backward through items, starting from max_id 0. Items created within duration hours of
    ''' now are annotated with their feed and group, and the non-spark ones are split into
    ''' xmlfeedunread (is_read "0") or xmlfeedread. The loop stops on an empty batch or after
    ''' nbFetch batches containing older items.
    ''' </summary>
    Public Sub GetAllFeedDetails(ByVal duration As String)
        'Get the xml for all feeds for a duration
        ' fill xmlfeedread with read items and xmlfeedunread with unread items
        Dim xmlresult As New XmlDocument
        Dim stringresult As String
        Dim feedname As String = ""
        Dim feed_id As String = ""
        Dim feed_url As String = ""
        Dim group_id As String = ""
        Dim group_name As String = ""
        Dim is_spark As String = ""
        ' Numbers held in String variables. The comparisons and arithmetic on them below rely on
        ' implicit conversion.
        Dim max_id As String = 0
        Dim stop_research As String = 0
        Dim nbFetch As String = 5
        'Create new xml doc for read/unread items
        Dim rootfeed As XmlElement
        Dim rootitems As XmlElement
        xmlresult.XmlResolver = Nothing
        DoWaitRefreshStatus(My.Resources._code_database_items, "new")
        Try

            Dim xmlitem As XmlElement
            Dim tmpcount As Long
            Dim dtUTC As DateTime
            Dim dtTimestamp As Long
            Dim dtTimestampDuration As Long
            Dim j, k As Integer
            ' Builds the skeleton declaration/response/items in xmlfeedread, then clones it, so
            ' both documents start with an empty items element for the appends below.
            Dim xmldecl As XmlDeclaration = xmlfeedread.CreateXmlDeclaration("1.0", Nothing, Nothing)
            xmlfeedread.AppendChild(xmldecl)
            rootfeed = xmlfeedread.CreateElement("response")
            xmlfeedread.AppendChild(rootfeed)
            rootitems = xmlfeedread.CreateElement("items")
            rootfeed.AppendChild(rootitems)
            xmlfeedunread = CType(xmlfeedread.Clone, XmlDocument)

            ' Transform value in hours into seconds
            tmpcount = (duration * 3600)

            ' Get utc date
            dtUTC = DateTime.UtcNow
            ' For example, a current timestamp of 1400000000 gives a cutoff of 1400000000 − 259200
            ' = 1399740800. Items created at or after the cutoff are kept.
            dtTimestamp = functions.DateToTimestamp(dtUTC)

            ' Subtract older date 
            dtTimestampDuration = dtTimestamp - tmpcount

            ' Get the first batch of items
            stringresult = functions.WRequest(serverURL & "/", "POST", "api=xml&items&max_id=" & max_id & "&api_key=" & functions.APIKey)
            xmlresult.LoadXml(stringresult)
            Dim nodeitems As XmlNodeList = xmlresult.DocumentElement.SelectNodes("items/item")
            ' Loop until received item is older than delta value or max item_id equal to zero
            While nodeitems.Count <> 0
                For Each nodeitem As XmlNode In nodeitems
                    ' Updated for every item, including those older than the cutoff, so the next
                    ' request always continues past the whole current batch.
                    max_id = nodeitem.SelectSingleNode("id").InnerText
                    If CType(nodeitem.SelectSingleNode("created_on_time").InnerText, Double) >= dtTimestampDuration Then
                        max_id = nodeitem.SelectSingleNode("id").InnerText
                        feed_id = nodeitem.SelectSingleNode("feed_id").InnerText
                        feedname = ""
                        feed_url = ""
                        is_spark = ""
                        group_id = ""
                        group_name = ""
                        ' Linear lookup of the item's feed, then of that feed's group. If the feed
                        ' is unknown, the name, url, is_spark and group fields stay "".
                        For j = 0 To UBound(ArrFeedsGroup)
                            If ArrFeedsGroup(j).id = feed_id Then
                                feedname = ArrFeedsGroup(j).name
                                feed_url = ArrFeedsGroup(j).url
                                is_spark = ArrFeedsGroup(j).is_spark
                                For k = 0 To UBound(ArrSubscriptionsGroup)
                                    If ArrFeedsGroup(j).id_group = ArrSubscriptionsGroup(k).id Then
                                        group_id = ArrSubscriptionsGroup(k).id
                                        group_name = ArrSubscriptionsGroup(k).name
                                        Exit For
                                    End If
                                Next
                                Exit For
                            End If
                        Next

                        ' Final xml adds 
                        ' - feed name
                        ' - feed url
                        ' - group id
                        ' - group name
                        xmlitem = xmlresult.CreateElement("feed_name")
                        xmlitem.InnerText = feedname
                        nodeitem.AppendChild(xmlitem)
                        xmlitem = xmlresult.CreateElement("feed_url")
                        xmlitem.InnerText = feed_url
                        nodeitem.AppendChild(xmlitem)
                        xmlitem = xmlresult.CreateElement("group_id")
                        xmlitem.InnerText = group_id
                        nodeitem.AppendChild(xmlitem)
                        xmlitem = xmlresult.CreateElement("group_name")
                        xmlitem.InnerText = group_name
                        nodeitem.AppendChild(xmlitem)

                        ' Get all xml items for all feed for all subscriptions
                        ' Fill xmlfeedread and xmlfeedunread
                        If is_spark = "0" Then
                            If nodeitem.SelectSingleNode("is_read").InnerText = "0" Then
                                Dim tmpxmlchild As XmlNode
                                ' ImportNode with deep=True copies the item into the target
                                ' document. This is needed because nodeitem belongs to xmlresult,
                                ' which is reloaded for the next page.
                                tmpxmlchild = Me.xmlfeedunread.ImportNode(nodeitem, True)
                                Me.xmlfeedunread.DocumentElement("items").AppendChild(tmpxmlchild)
                            Else
                                Dim tmpxmlchildread As XmlNode
                                tmpxmlchildread = xmlfeedread.ImportNode(nodeitem, True)
                                Me.xmlfeedread.DocumentElement("items").AppendChild(tmpxmlchildread)
                            End If
                        End If
                        ' nbFetch equal zero, get out loop
                        If nbFetch = 0 Then Exit While
                    Else
                        ' Marks that this batch reached items older than the window. The flag is
                        ' turned into one used-up fetch after the batch.
                        stop_research = 1
                    End If
                Next
                ' if stop_research flag set then decrease the remaining fetches
                If stop_research = 1 Then
                    nbFetch = nbFetch - 1
                    stop_research = 0
                End If
                ' if nbFetch equal zero then get out of loop (avoid consuming too much ressources
                If nbFetch = 0 Then Exit While
                stringresult = functions.WRequest(serverURL & "/", "POST", "api=xml&items&max_id=" & max_id & "&api_key=" & functions.APIKey)
                xmlresult.LoadXml(stringresult)
                nodeitems = xmlresult.DocumentElement.SelectNodes("items/item")
            End While
        Catch ex As Exception
            MessageBox.Show(My.Resources._code_error_retrieving_initial_database_items & " " & ex.Message)
        End Try
        ' Runs even after an exception, so the progress row is always marked finished.
        DoWaitRefreshStatus(My.Resources._code_database_items, "end")
    End Sub
    ''' <summary>
    ''' Periodic version of InitializeReaderData. It rebuilds ArrSubscriptionsGroup and
    ''' ArrFeedsGroup from fresh groups and feeds responses and adds tree nodes for new groups and
    ''' feeds. It only adds nodes, and it does not fetch items; RefreshCounters does that.
    ''' </summary>
    Public Sub RefreshReaderData()
        'Get list of subscriptions and feed
        Dim stringresult As String
        Dim docresult As New XmlDocument
        Dim nodeitems As XmlNodeList
        Dim nodeitem As XmlNode
        Dim feeditems As XmlNodeList
        Dim feeditem As XmlNode
        Dim groupID As String
        Dim subscriptionID As String
        Dim subscriptionGROUPNAME As String
        Dim tmpSubscriptionsGroup() As String
        Dim tmpSubscriptionsFeedName As String
        Dim tmpSubscriptionsFeedID As String
        Dim i, j As Integer
        Dim k As Integer
        docresult.XmlResolver = Nothing
        Try
            'Get Group List in XML
            j = 0
            stringresult = functions.WRequest(serverURL & "/", "POST", "api=xml&groups&api_key=" & functions.APIKey)
            docresult.LoadXml(stringresult)
            nodeitems = docresult.DocumentElement.SelectNodes("groups/group")
            ReDim ArrSubscriptionsGroup(nodeitems.Count - 1)
            ReDim tmpSubscriptionsGroup(nodeitems.Count - 1)
            For Each nodeitem In nodeitems
                ArrSubscriptionsGroup(j).id = nodeitem.SelectSingleNode("id").InnerText
                ArrSubscriptionsGroup(j).name = nodeitem.SelectSingleNode("title").InnerText
                tmpSubscriptionsGroup(j) = nodeitem.SelectSingleNode("title").InnerText
                j = j + 1
            Next
            ' sort alphabetically
            tmpSubscriptionsGroup = functions.SortAlpha(tmpSubscriptionsGroup)
            ' Save subscription groups list in Treeview
            For i = 0 To UBound(tmpSubscriptionsGroup)
                ' Uses Nodes(1).Tag, which InitializeReaderData set, so that method must have run
                ' first.
                If Not functions.AddFullPathToTreeView(TreeViewMenu, TreeViewMenu.Nodes(1).Tag & "\" & tmpSubscriptionsGroup(i)) Then
                    MessageBox.Show(My.Resources._code_error_while_updating_group_list)
                    Exit Sub
                End If
                TreeViewMenu.Refresh()
            Next

            'Get Feeds list in XML

            k = 0
            subscriptionGROUPNAME = ""
            ' Same reset as in InitializeReaderData. With an empty feed list, one empty element
            ' remains.
            ReDim ArrFeedsGroup(0)
            stringresult = functions.WRequest(serverURL & "/", "POST", "api=xml&feeds&api_key=" & functions.APIKey)
            docresult.LoadXml(stringresult)
            feeditems = docresult.DocumentElement.SelectNodes("feeds/feed")
            For Each feeditem In feeditems
                ReDim Preserve ArrFeedsGroup(k)
                subscriptionGROUPNAME = ""
                tmpSubscriptionsFeedName = feeditem.SelectSingleNode("title").InnerText
                tmpSubscriptionsFeedID = feeditem.SelectSingleNode("id").InnerText
                ArrFeedsGroup(k).id = tmpSubscriptionsFeedID
                ArrFeedsGroup(k).name = tmpSubscriptionsFeedName
                ArrFeedsGroup(k).url = feeditem.SelectSingleNode("url").InnerText
                ArrFeedsGroup(k).is_spark = feeditem.SelectSingleNode("is_spark").InnerText

                ' get group id for this feed
                nodeitems = docresult.DocumentElement.SelectNodes("feeds_groups/feeds_group")
                For Each nodeitem In nodeitems
                    groupID = nodeitem.SelectSingleNode("group_id").InnerText
                    subscriptionID = nodeitem.SelectSingleNode("feed_ids").InnerText
                    ' Same exact-match lookup as in InitializeReaderData: a feed takes the first
                    ' group whose feed_ids list contains its id.
                    If Array.IndexOf(subscriptionID.Split(","c), tmpSubscriptionsFeedID) >= 0 Then
                        For i = 0 To UBound(ArrSubscriptionsGroup)
                            If ArrSubscriptionsGroup(i).id = groupID Then
                                ArrFeedsGroup(k).id_group = groupID
                                subscriptionGROUPNAME = ArrSubscriptionsGroup(i).name
                                Exit For
                            End If
                        Next
                        Exit For
                    End If
                Next

                ' Save feed in treeview

                If feeditem.SelectSingleNode("is_spark").InnerText = "0" Then
                    ' Existing feed nodes are skipped, so their Text, which carries a count, and
                    ' their Tags are kept.
                    If functions.TreeviewGetNodeByPath(TreeViewMenu, TreeViewMenu.Nodes(1).Tag & "\" & subscriptionGROUPNAME & "\" & tmpSubscriptionsFeedName) Is Nothing Then
                        If Not (functions.AddFullPathToTreeView(TreeViewMenu, TreeViewMenu.Nodes(1).Tag & "\" & subscriptionGROUPNAME & "\" & tmpSubscriptionsFeedName)) Then
                            MessageBox.Show(My.Resources._code_error_while_updating_feed_list)
                            Exit Sub
                        Else
                            ' we get the full node according to the correct path
                            Dim oFeedNode As TreeNode = functions.TreeviewGetNodeByPath(TreeViewMenu, TreeViewMenu.Nodes(1).Tag & "\" & subscriptionGROUPNAME & "\" & tmpSubscriptionsFeedName)
                            oFeedNode.Parent.Tag = subscriptionGROUPNAME
                            oFeedNode.Tag = tmpSubscriptionsFeedName
                            If i <= UBound(tmpSubscriptionsGroup) Then TreeViewMenu.Nodes(1).Nodes(TreeViewMenu.Nodes(1).Tag & "\" & tmpSubscriptionsGroup(i)).Tag = tmpSubscriptionsGroup(i)
                        End If
                    End If
                End If
                k = k + 1
            Next
            Exit Sub
        Catch ex As Exception
            MessageBox.Show(My.Resources._code_error_while_updating_data & " " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the reading lists and all counters. Saved ids become list 3; unread ids become list
    ''' 1 with spark items removed; list 0 is seeded from xmlfeedread on first load and reused
    ''' afterwards; list 2 is a copy of list 0 plus every unread item; list 4 comes from
    ''' MakeHotList. Tree labels and tray text are then updated.
    ''' </summary>
    Public Sub RefreshCounters()
        ' Get all counters
        Dim stringresult As String
        Dim xmlunread As New XmlDocument
        Dim xmlsaved As New XmlDocument
        Dim docresult As New XmlDocument
        Dim unread_item_ids As String
        Dim saved_item_ids As String
        Dim count_saved_item_ids As String

        Dim xmlunread_temp As New XmlDocument
        Dim xmlread_temp As New XmlDocument

        Dim readxmlroot As XmlElement
        Dim readxmlitem As XmlElement
        Dim readxmldecl As XmlDeclaration
        Dim i, j As Integer

        docresult.XmlResolver = Nothing
        xmlunread_temp.XmlResolver = Nothing
        Try
            '
            'Get all saved item list(s)
            '
            If firstLoad = "1" Then DoWaitRefreshStatus(My.Resources._code_saved_items_list, "new")
            stringresult = functions.WRequest(serverURL & "/", "POST", "api=xml&saved_item_ids&api_key=" & functions.APIKey)
            docresult.LoadXml(stringresult)
            ' A comma-separated id list. An empty string means nothing is saved.
            saved_item_ids = docresult.DocumentElement.SelectSingleNode("saved_item_ids").InnerText
            ' Counter for item
            If saved_item_ids = "" Then
                count_saved_item_ids = 0
                xmlsaved = New XmlDocument
                readxmldecl = xmlsaved.CreateXmlDeclaration("1.0", Nothing, Nothing)
                xmlsaved.AppendChild(readxmldecl)
                readxmlitem = xmlsaved.CreateElement("response")
                xmlsaved.AppendChild(readxmlitem)
                readxmlroot = xmlsaved.CreateElement("items")
                readxmlitem.AppendChild(readxmlroot)
            Else
                ' Split count. For example, "5,9,12" gives 3, shown as "Saved (3)".
                count_saved_item_ids = saved_item_ids.Split(","c).Count()
                xmlsaved = functions.GetFeedXML(saved_item_ids, "saved")
            End If

            ArrReadingList(3).name = "saved"
            ArrReadingList(3).nbunread = CInt(count_saved_item_ids)
            ArrReadingList(3).xml = xmlsaved
            If CType(count_saved_item_ids, Double) > 0 Then
                TreeViewMenu.Nodes(0).Nodes(1).Text = TreeViewMenu.Nodes(0).Nodes(1).Tag & " (" & count_saved_item_ids & ")"
            Else
                TreeViewMenu.Nodes(0).Nodes(1).Text = TreeViewMenu.Nodes(0).Nodes(1).Tag
            End If
            If firstLoad = "1" Then DoWaitRefreshStatus(My.Resources._code_saved_items_list, "end")

            ' Get xml list for all unread items

            If firstLoad = "1" Then DoWaitRefreshStatus(My.Resources._code_all_reading_list, "new")
            Dim countunread As Integer = 0
            stringresult = functions.WRequest(serverURL & "/", "POST", "api=xml&unread_item_ids&api_key=" & functions.APIKey)
            xmlunread_temp.LoadXml(stringresult)
            unread_item_ids = xmlunread_temp.DocumentElement.SelectSingleNode("unread_item_ids").InnerText
            ' After first load the existing read document is kept, because UpdateEntryStatus has
            ' been moving items into it. Re-cloning xmlfeedread would undo those moves.
            If firstLoad = "1" Then
                xmlread_temp = CType(xmlfeedread.Clone, XmlDocument)
            Else
                xmlread_temp = ArrReadingList(0).xml
            End If
            ArrReadingList(0).name = "read"
            ArrReadingList(0).nbunread = 0
            ArrReadingList(0).xml = xmlread_temp

            ' GetFeedXML builds the unread document from the id list. An empty list skips the
            ' counting below and leaves countunread at 0.
            xmlunread = functions.GetFeedXML(unread_item_ids, "unread")
            If unread_item_ids = "" Then
                countunread = 0
            Else
                Dim checknode As XmlNodeList
                Dim checkitem As XmlNode
                'Count unread items and remove sparks from the unread list
                checknode = xmlunread.DocumentElement.SelectNodes("items/item")
                ' Spark items are removed from the unread document and not counted. For example,
                ' 10 returned items of which 2 are spark leave 8 in the document and a count of 8.
                For Each checkitem In checknode
                    If checkitem.SelectSingleNode("is_spark").InnerText = "0" Then
                        countunread = countunread + 1
                    Else
                        checkitem.ParentNode.RemoveChild(checkitem)
                    End If
                Next
            End If
            ArrReadingList(1).name = "unread"
            ArrReadingList(1).nbunread = countunread
            ArrReadingList(1).xml = xmlunread

            ' Set new information on reading and all item list status
            '  If we have read all unread items
            For j = 0 To UBound(ArrFeedsGroup)
                ArrFeedsGroup(j).nbunread = 0
            Next
            For i = 0 To UBound(ArrSubscriptionsGroup)
                ArrSubscriptionsGroup(i).nbunread = 0
            Next
            If countunread > 0 Then
                Dim checknode As XmlNodeList
                Dim checkitem As XmlNode
                ' Each unread item adds one to its feed, matched by feed_id, and to its group,
                ' matched by group_id. Only the first match in each array is incremented.
                checknode = xmlunread.DocumentElement.SelectNodes("items/item")
                For Each checkitem In checknode
                    If checkitem.SelectSingleNode("is_read").InnerText = "0" Then
                        For j = 0 To UBound(ArrFeedsGroup)
                            If ArrFeedsGroup(j).id = checkitem.SelectSingleNode("feed_id").InnerText Then
                                ArrFeedsGroup(j).nbunread = CStr(CType(ArrFeedsGroup(j).nbunread, Double) + 1)
                                Exit For
                            End If
                        Next
                        For i = 0 To UBound(ArrSubscriptionsGroup)
                            If ArrSubscriptionsGroup(i).id = checkitem.SelectSingleNode("group_id").InnerText Then
                                ArrSubscriptionsGroup(i).nbunread = CStr(CType(ArrSubscriptionsGroup(i).nbunread, Double) + 1)
                                Exit For
                            End If

                        Next
                    End If
                Next
            End If

            ArrReadingList(2).name = "all"
            ArrReadingList(2).nbunread = countunread
            ' All = a deep clone of the read list plus an imported copy of every unread item.
            ' UpdateEntryStatus later edits is_read and is_saved in this document directly.
            ArrReadingList(2).xml = CType(ArrReadingList(0).xml.Clone, XmlDocument)

            Dim nodeitems As XmlNodeList
            Dim nodeitem As XmlNode
            Dim nodecopy As XmlNode

            nodeitems = ArrReadingList(1).xml.DocumentElement.SelectNodes("items/item")
            For Each nodeitem In nodeitems
                nodecopy = ArrReadingList(2).xml.ImportNode(nodeitem, True)
                ArrReadingList(2).xml.DocumentElement.SelectSingleNode("items").AppendChild(nodecopy)
            Next

            ' Get hot links
            ArrReadingList(4).xml = functions.MakeHotList

            ' Create notify icon text
            If countunread > 0 Then
                If countunread = 1 Then
                    NotifyIcon.BalloonTipText = My.Resources._code_notify_one_unread_item
                    NotifyIcon.Text = My.Resources._code_notify_one_unread_item
                Else
                    NotifyIcon.BalloonTipText = CStr(countunread) & " " & My.Resources._code_notify_unread_items
                    NotifyIcon.Text = CStr(countunread) & " " & My.Resources._code_notify_unread_items
                End If
                ' For example, 8 unread items shows "Tag (8)" in bold. UpdateEntryStatus later
                ' parses and adjusts that bracketed number.
                With TreeViewMenu.Nodes(0).Nodes(0)
                    .NodeFont = New Drawing.Font(TreeViewMenu.Font, FontStyle.Bold)
                    .Text = TreeViewMenu.Nodes(0).Nodes(0).Tag & " (" & CStr(countunread) & ")"
                End With
            Else
                NotifyIcon.BalloonTipText = My.Resources._code_notify_no_unread_item
                NotifyIcon.Text = My.Resources._code_notify_no_unread_item
                With TreeViewMenu.Nodes(0).Nodes(0)
                    .NodeFont = New Drawing.Font(TreeViewMenu.Font, FontStyle.Regular)
                    .Text = TreeViewMenu.Nodes(0).Nodes(0).Tag
                End With
            End If
            TreeViewMenu.Refresh()
            ' Add unread count after folder (subscriptions)
            For i = 0 To UBound(ArrSubscriptionsGroup)
                If CType(ArrSubscriptionsGroup(i).nbunread, Double) > 0 Then
                    With functions.TreeviewGetNodeByTag(TreeViewMenu.Nodes(1).Nodes, ArrSubscriptionsGroup(i).name)
                        .NodeFont = New Drawing.Font(TreeViewMenu.Font, FontStyle.Bold)
                        .Text = ArrSubscriptionsGroup(i).name & " (" & ArrSubscriptionsGroup(i).nbunread & ")"
                    End With
                Else
                    With functions.TreeviewGetNodeByTag(TreeViewMenu.Nodes(1).Nodes, ArrSubscriptionsGroup(i).name)
                        .NodeFont = New Drawing.Font(TreeViewMenu.Font, FontStyle.Regular)
                        .Text = ArrSubscriptionsGroup(i).name
                    End With
                End If
            Next

            ' Only non-spark feeds have tree nodes, so spark entries are skipped to avoid looking
            ' up a node that was never created.
            For i = 0 To UBound(ArrFeedsGroup)
                If ArrFeedsGroup(i).is_spark = "0" Then
                    If CType(ArrFeedsGroup(i).nbunread, Double) > 0 Then
                        With functions.TreeviewGetNodeByTag(TreeViewMenu.Nodes(1).Nodes, ArrFeedsGroup(i).name)
                            .NodeFont = New Drawing.Font(TreeViewMenu.Font, FontStyle.Bold)
                            .Text = ArrFeedsGroup(i).name & " (" & ArrFeedsGroup(i).nbunread & ")"
                        End With
                    Else
                        With functions.TreeviewGetNodeByTag(TreeViewMenu.Nodes(1).Nodes, ArrFeedsGroup(i).name)
                            .NodeFont = New Drawing.Font(TreeViewMenu.Font, FontStyle.Regular)
                            .Text = ArrFeedsGroup(i).name
                        End With
                    End If
                End If
            Next
            If firstLoad = "1" Then DoWaitRefreshStatus(My.Resources._code_all_reading_list, "end")
            TreeViewMenu.Refresh()
            Exit Sub
        Catch ex As Exception
            MessageBox.Show(My.Resources._code_error_updating_counters & " " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Applies a read, unread, saved or unsaved change locally, after functions.ChangeItemState has
    ''' returned "OK". It edits the selected row's font or star, the feed, group and All counters
    ''' parsed from node text, the tray text, and moves or copies the item between the read, unread,
    ''' all and saved documents.
    ''' </summary>
    Private Sub UpdateEntryStatus(ByVal entryTag As Object, ByVal status As Object)
        'Update Item Status
        Try
            Dim xmlcurrent As XmlDocument
            Dim resultcounter As String
            ' In the Saved view the is_read edit is applied to the saved document, otherwise to
            ' the all document. The All counter always comes from list 2's nbunread.
            If TreeViewMenu.SelectedNode.Tag = TreeViewMenu.Nodes(0).Nodes(1).Tag Then
                xmlcurrent = ArrReadingList(3).xml
                resultcounter = ArrReadingList(2).nbunread
            Else
                xmlcurrent = ArrReadingList(2).xml
                resultcounter = ArrReadingList(2).nbunread
            End If
            Dim nodeitems As XmlNodeList
            Dim nodeitem As XmlNode
            Dim nodeitemis_read As XmlNode
            Dim title_temp As String
            Dim feedname As String
            Dim stringSource As String
            Dim var As String
            Dim domaineresult As String
            domaineresult = ""
            Select Case status
                Case "read"
                    '
                    ' All Items
                    ' bold = select = read
                    '
                    nodeitems = xmlcurrent.DocumentElement.SelectNodes("items/item")
                    LinkLabelReadStatus.Text = My.Resources._code_mark_unread
                    ListView.SelectedItems(0).Font = New Font(ListView.Font.Name, ListView.Font.Size, FontStyle.Regular)
                    For Each nodeitem In nodeitems
                        ' Replaces the is_read element with a new one created by xmlcurrent,
                        ' keeping the original namespace, so the node stays owned by the same
                        ' document.
                        If nodeitem.SelectSingleNode("id").InnerText = entryTag Then
                            nodeitemis_read = nodeitem.SelectSingleNode("is_read")
                            Dim result_node As XmlNode
                            result_node = xmlcurrent.CreateNode(XmlNodeType.Element, "is_read", nodeitemis_read.NamespaceURI)
                            result_node.InnerText = "1"
                            nodeitem.ReplaceChild(result_node, nodeitemis_read)
                            domaineresult = nodeitem.SelectSingleNode("feed_url").InnerText
                            Exit For
                        End If
                    Next
                    ' In normal views the subtitle is "time - feed" as built in DoList; in hot
                    ' links it is the feed name alone. For example, "14:05 - Tech News": IndexOf("
                    ' - ") is 5, so the feed name starts at 8, giving "Tech News".
                    title_temp = ListView.SelectedItems(0).SubItems(1).Text

                    'if hot links is selected, the subtitle is the feedname
                    If TreeViewMenu.SelectedNode.Tag = TreeViewMenu.Nodes(0).Nodes(2).Tag Then
                        feedname = title_temp
                    Else
                        feedname = title_temp.Substring(title_temp.IndexOf(" - ") + 3, title_temp.Length - title_temp.IndexOf(" - ") - 3)
                    End If

                    ' Update node tree item
                    Dim oNode As TreeNode
                    oNode = functions.TreeviewGetNodeByTag(TreeViewMenu.Nodes(1).Nodes, feedname)
                    ' With no node, or an empty Tag, the method returns here. The All counter,
                    ' tray text and list moves below are then skipped as well.
                    If oNode Is Nothing OrElse oNode.Tag = "" Then Exit Sub
                    stringSource = oNode.Text
                    ' InStr is 1-based, so the position of "(" is the 0-based index just after it.
                    ' For "Tech News (12)", "(" is at 11 and ")" at 14, so Substring(11, 2) gives
                    ' "12".
                    var = stringSource.Substring(InStr(stringSource, "("), InStr(stringSource, ")") - InStr(stringSource, "(") - 1)
                    ' Count "1" going to zero drops the brackets and the bold font. Otherwise the
                    ' text becomes "Tag (n−1)", e.g. "Tech News (11)".
                    If var = "1" Then
                        oNode.Text = oNode.Tag
                        oNode.NodeFont = New Drawing.Font(TreeViewMenu.Font, FontStyle.Regular)
                    Else
                        oNode.Text = oNode.Tag & " (" & var - 1 & ")"
                    End If
                    ' The group's count is adjusted only when the feed sits under a group node:
                    ' there is a grandparent and the parent's Tag is not empty.
                    If oNode.Parent.Parent IsNot Nothing AndAlso oNode.Parent.Tag <> "" Then
                        Dim oParentNode As TreeNode
                        oParentNode = oNode.Parent
                        stringSource = oParentNode.Text
                        var = stringSource.Substring(InStr(stringSource, "("), InStr(stringSource, ")") - InStr(stringSource, "(") - 1)
                        If var = "1" Then
                            oParentNode.Text = oParentNode.Tag
                            oParentNode.NodeFont = New Drawing.Font(TreeViewMenu.Font, FontStyle.Regular)
                        Else
                            oParentNode.Text = oParentNode.Tag & " (" & var - 1 & ")"
                        End If
                    End If
                    '  Update treenode unread counter "All items". Dont't work for other readstatus 
                    var = resultcounter
                    If var = "1" Then
                        TreeViewMenu.Nodes(0).Nodes(0).Text = TreeViewMenu.Nodes(0).Nodes(0).Tag
                        TreeViewMenu.Nodes(0).Nodes(0).NodeFont = New Drawing.Font(TreeViewMenu.Font, FontStyle.Regular)
                    Else
                        TreeViewMenu.Nodes(0).Nodes(0).Text = TreeViewMenu.Nodes(0).Nodes(0).Tag & " (" & CType(var, Double) - 1 & ")"
                    End If

                    ' put read to 1 into reading list
                    ArrReadingList(2).nbunread = CStr(CType(resultcounter, Double) - 1)
                    If (CType(resultcounter, Double) - 1) = 0 Then
                        ' update status or notifyicon to no items
                        NotifyIcon.BalloonTipText = My.Resources._code_notify_no_unread_item
                        NotifyIcon.Text = My.Resources._code_notify_no_unread_item
                    ElseIf (CType(resultcounter, Double) - 1) = 1 Then
                        ' update status or notifyicon to one items
                        NotifyIcon.BalloonTipText = My.Resources._code_notify_one_unread_item
                        NotifyIcon.Text = My.Resources._code_notify_one_unread_item
                    Else
                        ' update status or notifyicon to many items
                        NotifyIcon.BalloonTipText = CType(resultcounter, Double) - 1 & " " & My.Resources._code_notify_unread_items
                        NotifyIcon.Text = CType(resultcounter, Double) - 1 & " " & My.Resources._code_notify_unread_items
                    End If
                    'Move item to the read list
                    nodeitems = ArrReadingList(2).xml.DocumentElement.SelectNodes("items/item")
                    For Each nodeitem In nodeitems
                        If nodeitem.SelectSingleNode("id").InnerText = entryTag Then
                            Dim result_node As XmlNode
                            Dim result_import As XmlNode
                            result_node = nodeitem.SelectSingleNode("is_read")
                            result_node.InnerText = "1"
                            result_import = ArrReadingList(0).xml.ImportNode(nodeitem, True)
                            ArrReadingList(0).xml.DocumentElement.SelectSingleNode("items").AppendChild(result_import)
                            domaineresult = nodeitem.SelectSingleNode("feed_url").InnerText
                            Exit For
                        End If
                    Next
                    'Remove item from the unread list
                    nodeitems = ArrReadingList(1).xml.DocumentElement.SelectNodes("items/item")
                    For Each nodeitem In nodeitems
                        If nodeitem.SelectSingleNode("id").InnerText = entryTag Then
                            nodeitem.ParentNode.RemoveChild(nodeitem)
                            Exit For
                        End If
                    Next
                Case "unread"
                    '
                    ' All items
                    '   normal = select = unread
                    '
                    nodeitems = xmlcurrent.DocumentElement.SelectNodes("items/item")
                    LinkLabelReadStatus.Text = My.Resources._code_mark_read
                    ListView.SelectedItems(0).Font = New Font(ListView.Font.Name, ListView.Font.Size, FontStyle.Bold)
                    For Each nodeitem In nodeitems
                        If nodeitem.SelectSingleNode("id").InnerText = entryTag Then
                            nodeitemis_read = nodeitem.SelectSingleNode("is_read")
                            Dim result_node As XmlNode
                            result_node = xmlcurrent.CreateNode(XmlNodeType.Element, "is_read", nodeitemis_read.NamespaceURI)
                            result_node.InnerText = "0"
                            nodeitemis_read.ParentNode.ReplaceChild(result_node, nodeitemis_read)
                            domaineresult = nodeitem.SelectSingleNode("feed_url").InnerText
                            Exit For
                        End If
                    Next
                    ' get feedname of the item from the subtitle
                    title_temp = ListView.SelectedItems(0).SubItems(1).Text

                    ' If we are in "hot links"
                    If TreeViewMenu.SelectedNode.Tag = TreeViewMenu.Nodes(0).Nodes(2).Tag Then
                        feedname = title_temp
                    Else
                        ' if not we retrieve only feedname
                        feedname = title_temp.Substring(title_temp.IndexOf(" - ") + 3, title_temp.Length - title_temp.IndexOf(" - ") - 3)
                    End If

                    ' Update node servertree counter if var <> "" or not bold
                    Dim oNode As TreeNode
                    oNode = functions.TreeviewGetNodeByTag(TreeViewMenu.Nodes(1).Nodes, feedname)
                    If oNode Is Nothing OrElse oNode.Tag = "" Then Exit Sub
                    stringSource = oNode.Text
                    ' A non-bold node is treated as having zero unread items, so it becomes "Tag
                    ' (1)" and bold. Otherwise its bracketed number is parsed and incremented.
                    If Not oNode.NodeFont.Bold Then
                        oNode.Text = oNode.Tag & " (1)"
                        oNode.NodeFont = New Drawing.Font(TreeViewMenu.Font, FontStyle.Bold)
                    Else
                        var = stringSource.Substring(InStr(stringSource, "("), InStr(stringSource, ")") - InStr(stringSource, "(") - 1)
                        oNode.Text = oNode.Tag & " (" & CType(var, Double) + 1 & ")"
                    End If
                    'Test if unread item is in a group
                    If oNode.Parent.Parent IsNot Nothing AndAlso oNode.Parent.Tag <> "" Then
                        Dim oParentNode As TreeNode
                        oParentNode = oNode.Parent
                        stringSource = oParentNode.Text
                        If Not oParentNode.NodeFont.Bold Then
                            oParentNode.Text = oParentNode.Tag & " (1)"
                            oParentNode.NodeFont = New Drawing.Font(TreeViewMenu.Font, FontStyle.Bold)
                        Else
                            var = stringSource.Substring(InStr(stringSource, "("), InStr(stringSource, ")") - InStr(stringSource, "(") - 1)
                            oParentNode.Text = oParentNode.Tag & " (" & CType(var, Double) + 1 & ")"
                        End If
                    End If

                    '  Update treenode unread counter "All items"
                    var = resultcounter
                    ' A counter of "0" means the All label carries no brackets yet, so it is set
                    ' to "(1)" and bold instead of being parsed.
                    If var = "0" Then
                        TreeViewMenu.Nodes(0).Nodes(0).Text = TreeViewMenu.Nodes(0).Nodes(0).Tag & " (1)"
                        TreeViewMenu.Nodes(0).Nodes(0).NodeFont = New Drawing.Font(TreeViewMenu.Font, FontStyle.Bold)
                    Else
                        TreeViewMenu.Nodes(0).Nodes(0).Text = TreeViewMenu.Nodes(0).Nodes(0).Tag & " (" & CType(var, Double) + 1 & ")"
                    End If

                    ' put unread to 1 into reading list
                    ArrReadingList(2).nbunread = CStr(CType(resultcounter, Double) + 1)

                    If (CType(resultcounter, Double) + 1) = 1 Then
                        ' update status or notifyicon to one items
                        NotifyIcon.BalloonTipText = My.Resources._code_notify_one_unread_item
                        NotifyIcon.Text = My.Resources._code_notify_one_unread_item
                    Else
                        ' update status or notifyicon to many items
                        NotifyIcon.BalloonTipText = CType(resultcounter, Double) + 1 & " " & My.Resources._code_notify_unread_items
                        NotifyIcon.Text = CType(resultcounter, Double) + 1 & " " & My.Resources._code_notify_unread_items
                    End If

                    'Add item back to the unread list
                    nodeitems = ArrReadingList(2).xml.DocumentElement.SelectNodes("items/item")
                    For Each nodeitem In nodeitems
                        If nodeitem.SelectSingleNode("id").InnerText = entryTag Then
                            Dim result_node As XmlNode
                            Dim result_import As XmlNode
                            result_node = nodeitem.SelectSingleNode("is_read")
                            result_node.InnerText = "0"
                            result_import = ArrReadingList(1).xml.ImportNode(nodeitem, True)
                            ArrReadingList(1).xml.DocumentElement.SelectSingleNode("items").AppendChild(result_import)
                            domaineresult = nodeitem.SelectSingleNode("feed_url").InnerText
                            Exit For
                        End If
                    Next
                    'Remove unread item from read list
                    nodeitems = ArrReadingList(0).xml.DocumentElement.SelectNodes("items/item")
                    For Each nodeitem In nodeitems
                        If nodeitem.SelectSingleNode("id").InnerText = entryTag Then
                            nodeitem.ParentNode.RemoveChild(nodeitem)
                            Exit For
                        End If
                    Next
                Case "saved"
                    ' ''
                    ' ''   is staring
                    ' ''
                    LinkLabelStar.Text = My.Resources._code_mark_unsaved
                    ' Image index 0 is the star. The star handler and the selection handler read
                    ' ImageIndex as the saved state of the row.
                    ListView.SelectedItems(0).ImageIndex = 0 'show star

                    ' Update value of saved item from treenode
                    var = ArrReadingList(3).nbunread
                    If var = "0" Then
                        TreeViewMenu.Nodes(0).Nodes(1).Text = TreeViewMenu.Nodes(0).Nodes(1).Tag & " (1)"
                    Else
                        TreeViewMenu.Nodes(0).Nodes(1).Text = TreeViewMenu.Nodes(0).Nodes(1).Tag & " (" & CType(var, Double) + 1 & ")"
                    End If

                    ' Update value of saved item from reading list
                    ArrReadingList(3).nbunread = CStr(CType(var, Double) + 1)
                    ' Change saved item from allxml (for fast change) is_saved = 1
                    nodeitems = ArrReadingList(2).xml.DocumentElement.SelectNodes("items/item")
                    For Each nodeitem In nodeitems
                        If nodeitem.SelectSingleNode("id").InnerText = entryTag Then
                            Dim result_xmlnode As XmlNode
                            result_xmlnode = nodeitem.SelectSingleNode("is_saved")
                            result_xmlnode.InnerText = "1"
                            Dim result_import As XmlNode
                            result_import = ArrReadingList(3).xml.ImportNode(nodeitem, True)
                            ArrReadingList(3).xml.DocumentElement.SelectSingleNode("items").AppendChild(result_import)
                            domaineresult = nodeitem.SelectSingleNode("feed_url").InnerText
                            Exit For
                        End If
                    Next
                Case "unsaved"
                    ' ''
                    ' ''  is unstaring
                    ' ''
                    LinkLabelStar.Text = My.Resources._code_mark_saved
                    ListView.SelectedItems(0).ImageIndex = -1 'no show star

                    ' Update value of saved item from treenode
                    var = ArrReadingList(3).nbunread
                    If var = "1" Then
                        TreeViewMenu.Nodes(0).Nodes(1).Text = TreeViewMenu.Nodes(0).Nodes(1).Tag
                    Else
                        TreeViewMenu.Nodes(0).Nodes(1).Text = TreeViewMenu.Nodes(0).Nodes(1).Tag & " (" & CType(var, Double) - 1 & ")"
                    End If
                    ' Update value of saved item from reading list
                    ArrReadingList(3).nbunread = CStr(CType(var, Double) - 1)

                    ' Change saved item from all xml(for fast change) is_saved = 0 
                    nodeitems = ArrReadingList(3).xml.DocumentElement.SelectNodes("items/item")
                    For Each nodeitem In nodeitems
                        If nodeitem.SelectSingleNode("id").InnerText = entryTag Then
                            nodeitem.ParentNode.RemoveChild(nodeitem)
                            Exit For
                        End If
                    Next
                    nodeitems = ArrReadingList(2).xml.DocumentElement.SelectNodes("items/item")
                    For Each nodeitem In nodeitems
                        If nodeitem.SelectSingleNode("id").InnerText = entryTag Then
                            Dim result_xmlnode As XmlNode
                            result_xmlnode = nodeitem.SelectSingleNode("is_saved")
                            result_xmlnode.InnerText = "0"
                            Exit For
                        End If
                    Next
            End Select

            Exit Sub
        Catch ex As Exception
            MessageBox.Show(My.Resources._code_error_while_updating_entry_status & " " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Dispatches on the clicked node's Tag. Cases are tested in order, so a node whose Tag equals
    ''' a fixed node's Tag takes that fixed node's branch. The first case, the top node, does
    ''' nothing.
    ''' </summary>
    Private Sub Treeview_NodeClick(sender As Object, clickedNode As TreeNode)
        Select Case clickedNode.Tag
            Case TreeViewMenu.Nodes(0).Tag
            Case TreeViewMenu.Nodes(0).Nodes(0).Tag
                'All subcriptions
                CollapseNodeFlux()
                DoWaitRefresh()
                LinkLabelAll.Enabled = True
                LinkLabelUnread.Enabled = True
                ' Boolean Select Case; the "true" and "false" strings convert to True and False.
                ' The All link's bold state chooses list 2 (all) or list 1 (unread).
                Select Case LinkLabelAll.Font.Bold
                    Case "true"
                        ' View all items
                        DoList(ArrReadingList(2).xml, clickedNode)
                    Case "false"
                        ' View only unread items
                        DoList(ArrReadingList(1).xml, clickedNode)
                End Select
                Exit Sub
            Case TreeViewMenu.Nodes(0).Nodes(1).Tag
                CollapseNodeFlux()
                DoWaitRefresh()
                ' The Saved view ignores the all/unread mode, so both links are disabled while it
                ' is shown.
                LinkLabelAll.Enabled = False
                LinkLabelUnread.Enabled = False
                DoList(ArrReadingList(3).xml, clickedNode)
            Case TreeViewMenu.Nodes(0).Nodes(2).Tag
                ' Get all items for the duration for Hotlinks
                CollapseNodeFlux()
                DoWaitRefresh()
                LinkLabelAll.Enabled = False
                LinkLabelUnread.Enabled = False
                DoList(ArrReadingList(4).xml, clickedNode)
            Case TreeViewMenu.Nodes(1).Tag
                CollapseNodeFlux()
                Exit Sub
            Case Else
                ' A node under an expanded group is remembered, so the next click on a fixed node
                ' collapses that group through CollapseNodeFlux.
                If clickedNode.Parent.IsExpanded And clickedNode.Parent.Tag <> TreeViewMenu.Nodes(1).Tag Then
                    ' Registre list of older expanded feed to collapse on the fly
                    oNodeSelected = clickedNode
                End If
                LinkLabelAll.Enabled = True
                LinkLabelUnread.Enabled = True
                DoWaitRefresh()
                Select Case LinkLabelAll.Font.Bold
                    Case "true"
                        ' Get all items
                        DoList(ArrReadingList(2).xml, clickedNode)
                    Case "false"
                        'Get unread items
                        DoList(ArrReadingList(1).xml, clickedNode)
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' Fills the ListView for the selected node in two passes: first count the matching entries,
    ''' then build rows. Hot links use ObjXml's links/link elements and the nested items; every
    ''' other view uses items/item, filtered by group_name or feed_name unless it is All or Saved.
    ''' Rows get date or temperature headers, and the starting selection drives
    ''' ListView_SelectedIndexChanged.
    ''' </summary>
    Private Sub DoList(ByVal ObjXml As XmlDocument, ByVal oNodeSelected As TreeNode)
        'Fill listview according to treeview selected items
        Dim nodeitems As XmlNodeList
        Dim nodeitem As XmlNode
        Dim tmpcount As Integer
        Dim colorHeader As Color
        Dim colorDate As Color
        Dim colorOdd As Color
        Dim colorEven As Color
        Dim countitem As Integer
        Dim linkItemNodes As XmlNodeList
        Dim linkItemNode As XmlNode
        Dim isSaved As Integer
        Dim feedname As String
        Dim htmlwebbrowser As String
        Dim htmlcontent As String
        Dim nbItemsList As Integer
        Dim item_ids As String
        Dim item_idsarr() As String
        Dim item_tmp As Integer
        Dim counter As Integer
        Dim fromCategory As String
        Dim dtCreatedDate As Date
        Dim dtCreatedDateOld As Date
        Dim TitleString As String

        Dim cntxml As Integer
        Dim cnthotitems As Integer
        Dim cntnode As Integer
        Dim cntitems As Integer
        Dim htmlbeforecontent As String
        Dim htmlaftercontent As String

        '
        ' Find count of items for this list
        '
        countitem = 0
        ListView.Items.Clear()
        If oNodeSelected.Tag = TreeViewMenu.Nodes(0).Nodes(2).Tag Then
            fromCategory = "all"
            nodeitems = ObjXml.DocumentElement.SelectNodes("links/link")
            nbItemsList = nodeitems.Count
            For Each nodeitem In nodeitems
                item_ids = nodeitem.SelectSingleNode("item_ids").InnerText
                item_idsarr = item_ids.Split(","c)
                ' The hot-links count is the number of links plus every id in their item_ids
                ' lists. For example, 2 links with "4,7" and "9" give 2 + 2 + 1 = 5.
                nbItemsList = nbItemsList + item_idsarr.Length
            Next
        Else
            nodeitems = ObjXml.DocumentElement.SelectNodes("items/item")

            If oNodeSelected.Tag = TreeViewMenu.Nodes(0).Nodes(0).Tag Or oNodeSelected.Tag = TreeViewMenu.Nodes(0).Nodes(1).Tag Then
                fromCategory = "all"
                nbItemsList = nodeitems.Count
            Else
                ' A node directly under the subscriptions root counts as a group; any deeper node
                ' counts as a feed.
                If oNodeSelected.Parent.Tag = TreeViewMenu.Nodes(1).Tag Then
                    fromCategory = "group"
                Else
                    fromCategory = "feed"
                End If
                For Each nodeitem In nodeitems
                    ' The element name is built from the category, so a group matches on
                    ' <group_name> and a feed on <feed_name>, compared with the node's Tag.
                    If nodeitem.SelectSingleNode(fromCategory & "_name").InnerText = oNodeSelected.Tag Then
                        nbItemsList = nbItemsList + 1
                    End If
                Next
            End If
        End If
        ' An empty view shows an "info" row, hides the action links and restores the default page,
        ' whose title WebBrowser_Navigated also checks.
        If nbItemsList = 0 Then
            ' No items - display default browse page and no borwser button
            Dim itemval As ListViewItem
            itemval = ListView.Items.Add(My.Resources._code_no_item_in_this_category)
            With itemval
                .Tag = "info"
                .Font = New Font(ListView.Font.Name, ListView.Font.Size, FontStyle.Bold)
                .SubItems.Add(My.Resources._code_choose_another_item_category)
            End With
            ListView.Refresh()
            LinkLabelReadStatus.Visible = False
            LinkLabelStar.Visible = False
            LinkLabelReadability.Visible = False
            LinkLabelUnread.Enabled = False
            LinkLabelMailArticle.Visible = False
            LinkLabelMailLink.Visible = False
            LinkLabelShareFB.Visible = False
            LinkLabelTwittLink.Visible = False
            htmlDefault = My.Resources.reader_default
            WebBrowser.DocumentText = htmlDefault
            WebbrowserBackImg.Visible = True
            Exit Sub
        Else
            ' Items avalaibles - fill listview
            colorHeader = Color.LightYellow
            colorDate = Color.AliceBlue
            colorEven = Color.GhostWhite
            colorOdd = Color.Lavender
            countitem = 0
            tmpcount = 0
            ListView.TileSize = New System.Drawing.Size(ListView.Width - 40, 41)
        End If

        '
        ' Creating listview for hot links
        '
        If oNodeSelected.Tag = TreeViewMenu.Nodes(0).Nodes(2).Tag Then
            ' Sized to the nested-item total. In the example above, 5 − 2 − 1 = 2 gives three
            ' slots. A link with more nested items than this throws inside the per-link Try, which
            ' reports it and moves on.
            ReDim ArrHotLinksList(nodeitems.Count - 1)
            ReDim ArrHotLinksListItems(nbItemsList - nodeitems.Count - 1)
            cntxml = 0
            cnthotitems = 0
            For Each nodeitem In nodeitems
                Try
                    ' With on an array element of a structure edits the element in place, so the
                    ' fields are kept in ArrHotLinksList.
                    With ArrHotLinksList(cntxml)
                        .id = nodeitem.SelectSingleNode("item_id").InnerText
                        .feed_id = nodeitem.SelectSingleNode("feed_id").InnerText
                        .item_id = nodeitem.SelectSingleNode("item_id").InnerText
                        .temperature = nodeitem.SelectSingleNode("temperature").InnerText
                        .is_item = nodeitem.SelectSingleNode("is_item").InnerText
                        .is_local = nodeitem.SelectSingleNode("is_local").InnerText
                        .is_saved = nodeitem.SelectSingleNode("is_saved").InnerText
                        .title = nodeitem.SelectSingleNode("title").InnerText
                        .url = nodeitem.SelectSingleNode("url").InnerText
                        .item_ids = nodeitem.SelectSingleNode("item_ids").InnerText

                    End With
                    cntxml = cntxml + 1
                    linkItemNodes = nodeitem.SelectNodes("item")
                    For Each linkItemNode In linkItemNodes
                        dtCreatedDate = functions.TimestampToDateTime(linkItemNode.SelectSingleNode("created_on_time").InnerText)
                        TitleString = functions.ReplaceHtmlEntities(linkItemNode.SelectSingleNode("title").InnerText)
                        ' Header table: the title links to a fixed external prefix followed by the
                        ' attribute-encoded item URL; the feed name and "f"-formatted date sit
                        ' below. Title and names are HTML-encoded, while the item's html is
                        ' inserted as is. The readability handler later reuses the before and
                        ' after parts around new content.
                        htmlbeforecontent = "<html>" & htmlStyle & "<body><table class=""title""><tr><td><h1><a href=""http://www.instapaper.com/m?u=" & HttpUtility.HtmlAttributeEncode(linkItemNode.SelectSingleNode("url").InnerText) & """>" & HttpUtility.HtmlEncode(TitleString) & "</a></h1><div class=""subtitle"">" & HttpUtility.HtmlEncode(linkItemNode.SelectSingleNode("feed_name").InnerText) & "<br/><i>" & HttpUtility.HtmlEncode(dtCreatedDate.ToString("f")) & "</i></div></td></tr></table><br/>"
                        htmlcontent = "<div>" & linkItemNode.SelectSingleNode("html").InnerText & "</div>"
                        htmlaftercontent = "</body></html>"
                        htmlwebbrowser = htmlbeforecontent & htmlcontent & htmlaftercontent

                        With ArrHotLinksListItems(cnthotitems)
                            .id = linkItemNode.SelectSingleNode("id").InnerText
                            .feed_id = linkItemNode.SelectSingleNode("feed_id").InnerText
                            .title = TitleString
                            .author = linkItemNode.SelectSingleNode("author").InnerText
                            .html = linkItemNode.SelectSingleNode("html").InnerText
                            .htmlwebbrowser = htmlwebbrowser
                            .htmlbeforecontent = htmlbeforecontent
                            .htmlcontent = htmlcontent
                            .htmlaftercontent = htmlaftercontent
                            .url = linkItemNode.SelectSingleNode("url").InnerText
                            .is_saved = linkItemNode.SelectSingleNode("is_saved").InnerText
                            .is_read = linkItemNode.SelectSingleNode("is_read").InnerText
                            .created_on_time = linkItemNode.SelectSingleNode("created_on_time").InnerText
                            .feed_name = linkItemNode.SelectSingleNode("feed_name").InnerText
                            .group_id = linkItemNode.SelectSingleNode("group_id").InnerText
                            .group_name = linkItemNode.SelectSingleNode("group_name").InnerText
                        End With
                        cnthotitems = cnthotitems + 1
                    Next
                Catch ex As Exception
                    MessageBox.Show(My.Resources._code_error_creating_hot_list & " " & ex.Message)
                End Try
            Next

            ' A temperature header is added for the first link and whenever a link's temperature
            ' differs from the previous link's, so only adjacent equal temperatures share a
            ' header.
            For cntxml = 0 To UBound(ArrHotLinksList)
                '
                'Display temperature
                '
                If cntxml = 0 Then
                    With ListView.Items.Add(ArrHotLinksList(cntxml).temperature & " °")
                        .Tag = "temperature"
                        .BackColor = colorHeader
                        .Font = New Font(ListView.Font.Name, ListView.Font.Size + 3, FontStyle.Bold)
                    End With
                Else
                    If ArrHotLinksList(cntxml).temperature <> ArrHotLinksList(cntxml - 1).temperature Then
                        With ListView.Items.Add(ArrHotLinksList(cntxml).temperature & " °")
                            .Tag = "temperature"
                            .BackColor = colorHeader
                            .Font = New Font(ListView.Font.Name, ListView.Font.Size + 3, FontStyle.Bold)
                        End With
                    End If
                End If
                '
                ' Find the feedname
                '
                feedname = ""
                ' external link owns a parent of the item number or nothing
                If ArrHotLinksList(cntxml).is_item = "0" Then
                    feedname = functions.ExtractDomainFromURL(ArrHotLinksList(cntxml).url)
                Else
                    For cntnode = 0 To UBound(ArrFeedsGroup)
                        If ArrFeedsGroup(cntnode).id = ArrHotLinksList(cntxml).feed_id Then
                            isSaved = 0
                            feedname = ArrFeedsGroup(cntnode).name
                            With ArrReadingList(3).xml
                                Dim checknode As XmlNodeList
                                Dim checkitem As XmlNode
                                ' test item already saved by user
                                checknode = .DocumentElement.SelectNodes("items/item")
                                For Each checkitem In checknode
                                    If checkitem.SelectSingleNode("id").InnerText = ArrHotLinksList(cntxml).item_id Then
                                        isSaved = 1
                                        Exit For
                                    End If
                                Next
                            End With
                            Exit For
                        End If
                    Next
                End If
                '
                ' Create item
                '
                With ListView.Items.Add(ArrHotLinksList(cntxml).title)
                    If ArrHotLinksList(cntxml).is_item = "0" Then
                        ' External links get the Tag "-1:" + url. ListView_SelectedIndexChanged
                        ' detects the "-1" prefix and navigates straight to the URL.
                        .Tag = "-1" & ":" & ArrHotLinksList(cntxml).url
                    Else
                        .Tag = ArrHotLinksList(cntxml).id
                    End If
                    '
                    'Set back color
                    '
                    .BackColor = colorOdd
                    .Font = New Font(ListView.Font.Name, ListView.Font.Size + 1, FontStyle.Bold)
                    ' Set bold depending on the read status
                    If Array.Exists(ArrHotLinksListItems, Function(x) x.id = ArrHotLinksList(cntxml).item_id AndAlso x.is_read = "0") Then
                        .Font = New Font(ListView.Font.Name, ListView.Font.Size, FontStyle.Bold)
                    Else
                        .Font = New Font(ListView.Font.Name, ListView.Font.Size, FontStyle.Regular)
                    End If
                    .SubItems.Add(feedname)
                    '
                    ' Set or not star image
                    '
                    If isSaved = 1 Then .ImageIndex = 0

                End With
                '
                ' Add sub link items if exists
                '

                Dim listoflinkItems() As String
                Dim iteminside As Integer

                listoflinkItems = ArrHotLinksList(cntxml).item_ids.Split(","c)

                ' For local links the last id is not listed as a sub-row. For example, "4,7,9" has
                ' UBound 2, so only 4 and 7 are shown.
                If ArrHotLinksList(cntxml).is_local = "1" Then
                    iteminside = (UBound(listoflinkItems) - 1)
                Else
                    iteminside = UBound(listoflinkItems)
                End If
                For item_tmp = 0 To iteminside
                    For counter = 0 To UBound(ArrHotLinksListItems)
                        isSaved = 0

                        If listoflinkItems(item_tmp) = ArrHotLinksListItems(counter).id Then

                            ' test item already saved by user
                            With ArrReadingList(3).xml
                                Dim checknode As XmlNodeList
                                Dim checkitem As XmlNode
                                checknode = .DocumentElement.SelectNodes("items/item")
                                For Each checkitem In checknode
                                    If checkitem.SelectSingleNode("id").InnerText = ArrHotLinksListItems(counter).id Then
                                        isSaved = 1
                                        Exit For
                                    End If
                                Next
                            End With
                            feedname = ArrHotLinksListItems(counter).feed_name
                            ' write item in the listview

                            With ListView.Items.Add(ArrHotLinksListItems(counter).title)
                                .Tag = ArrHotLinksListItems(counter).id
                                ' Alternating colours follow the id's position in the link's list,
                                ' not the global row index.
                                If (item_tmp) Mod 2 = 0 Then
                                    .BackColor = colorDate
                                Else
                                    .BackColor = colorEven
                                End If

                                ' Set bold depending on the read status
                                If ArrHotLinksListItems(counter).is_read = "0" Then
                                    .Font = New Font(ListView.Font.Name, ListView.Font.Size, FontStyle.Bold)
                                Else
                                    .Font = New Font(ListView.Font.Name, ListView.Font.Size, FontStyle.Regular)
                                End If

                                .SubItems.Add(feedname)

                                If isSaved = 1 Then .ImageIndex = 0 ' show star

                            End With
                            Exit For
                        End If
                    Next
                Next
            Next
            ' Row 0 is always the first temperature header, so row 1 is the first link. Selecting
            ' it raises SelectedIndexChanged.
            ListView.Items.Item(1).Selected = True
            LinkLabelUnread.Visible = True
            LinkLabelAll.Visible = True
        Else
            '
            ' Creating listview depending on fromCategory for categories or feeds
            '
            ReDim ArrReadingListItems(nbItemsList - 1)

            countitem = 0
            For Each nodeitem In nodeitems
                Try
                    tmpcount = 0
                    ' The same filter as the counting pass, so a row is built exactly for each
                    ' counted item unless reading it throws.
                    If fromCategory = "all" Then
                        ' if all items is selected then put tmpcount to 1 for every items
                        tmpcount = 1
                    Else
                        ' Verify item if he belongs to the group/feed selected
                        If nodeitem.SelectSingleNode(fromCategory & "_name").InnerText = oNodeSelected.Tag Then
                            tmpcount = 1
                        End If
                    End If
                    If tmpcount = 1 Then
                        '
                        ' add item to arrreadinglistitems datas
                        '
                        dtCreatedDate = functions.TimestampToDateTime(nodeitem.SelectSingleNode("created_on_time").InnerText())
                        TitleString = functions.ReplaceHtmlEntities(nodeitem.SelectSingleNode("title").InnerText)
                        htmlbeforecontent = "<html>" & htmlStyle & "<body><table class=""title""><tr><td><h1><a href=""http://www.instapaper.com/m?u=" & HttpUtility.HtmlAttributeEncode(nodeitem.SelectSingleNode("url").InnerText) & """>" & HttpUtility.HtmlEncode(TitleString) & "</a></h1><div class=""subtitle"">" & HttpUtility.HtmlEncode(nodeitem.SelectSingleNode("feed_name").InnerText) & "<br/><i>" & HttpUtility.HtmlEncode(dtCreatedDate.ToString("f")) & "</i></div></td></tr></table><br/>"
                        htmlcontent = "<div>" & nodeitem.SelectSingleNode("html").InnerText & "</div>"
                        htmlaftercontent = "</body></html>"
                        htmlwebbrowser = htmlbeforecontent & htmlcontent & htmlaftercontent
                        ArrReadingListItems(cntitems) = New ItemsLists
                        With ArrReadingListItems(cntitems)
                            .id = nodeitem.SelectSingleNode("id").InnerText
                            .feed_id = nodeitem.SelectSingleNode("feed_id").InnerText
                            .title = TitleString
                            .author = nodeitem.SelectSingleNode("author").InnerText
                            .html = nodeitem.SelectSingleNode("html").InnerText
                            .htmlwebbrowser = htmlwebbrowser
                            .htmlbeforecontent = htmlbeforecontent
                            .htmlcontent = htmlcontent
                            .htmlaftercontent = htmlaftercontent
                            .url = nodeitem.SelectSingleNode("url").InnerText
                            .is_saved = nodeitem.SelectSingleNode("is_saved").InnerText
                            .is_read = nodeitem.SelectSingleNode("is_read").InnerText
                            .created_on_time = nodeitem.SelectSingleNode("created_on_time").InnerText
                            .feed_name = nodeitem.SelectSingleNode("feed_name").InnerText
                            .group_id = nodeitem.SelectSingleNode("group_id").InnerText
                            .group_name = nodeitem.SelectSingleNode("group_name").InnerText
                        End With
                        cntitems = cntitems + 1
                    End If
                Catch ex As Exception
                    MessageBox.Show(My.Resources._code_error_creating_reading_list & " " & ex.Message)
                End Try
            Next
            ' Items whose fields threw in the Try are not counted, so the array keeps only filled
            ' entries. With none filled it becomes empty.
            ReDim Preserve ArrReadingListItems(cntitems - 1)
            '
            ' Creating the listview depending on the content of ArrReadingListItems
            '
            Array.Sort(ArrReadingListItems)

            colorHeader = Color.LightYellow
            colorDate = Color.AliceBlue
            colorEven = Color.GhostWhite
            For cntitems = UBound(ArrReadingListItems) To 0 Step -1
                isSaved = 0
                feedname = ArrReadingListItems(cntitems).feed_name
                dtCreatedDate = functions.TimestampToDateTime(ArrReadingListItems(cntitems).created_on_time)

                ' Display a date status at first item or when a new date appear
                If cntitems = UBound(ArrReadingListItems) Then
                    With ListView.Items.Add(dtCreatedDate.ToString("dddd") & " " & dtCreatedDate.ToString("M"))
                        .Tag = "date"
                        .BackColor = colorHeader
                        .Font = New Font(ListView.Font.Name, ListView.Font.Size + 3, FontStyle.Bold)
                    End With
                Else
                    dtCreatedDateOld = functions.TimestampToDateTime(ArrReadingListItems(cntitems + 1).created_on_time)
                    If dtCreatedDate.ToString("dddd") & " " & dtCreatedDate.ToString("M") <> dtCreatedDateOld.ToString("dddd") & " " & dtCreatedDateOld.ToString("M") Then
                        With ListView.Items.Add(dtCreatedDate.ToString("dddd") & " " & dtCreatedDate.ToString("M"))
                            .Tag = "date"
                            .BackColor = colorHeader
                            .Font = New Font(ListView.Font.Name, ListView.Font.Size + 3, FontStyle.Bold)
                        End With
                    End If
                End If

                ' Every row in the Saved view is saved, so the lookup in list 3 is skipped.
                If oNodeSelected.Tag = TreeViewMenu.Nodes(0).Nodes(1).Tag Then
                    isSaved = 1
                Else
                    ' test item already saved by user
                    With ArrReadingList(3).xml
                        Dim checknode As XmlNodeList
                        Dim checkitem As XmlNode
                        checknode = .DocumentElement.SelectNodes("items/item")
                        For Each checkitem In checknode
                            If checkitem.SelectSingleNode("id").InnerText = ArrReadingListItems(cntitems).id Then
                                isSaved = 1
                                Exit For
                            End If
                        Next
                    End With
                End If

                With ListView.Items.Add(ArrReadingListItems(cntitems).title)
                    ' Space mandatory to display entire feed_name in blod/unread for customtext
                    If Len(ArrReadingListItems(cntitems).title) < 50 Then .Text = .Text & "                                              "
                    .Tag = ArrReadingListItems(cntitems).id ' uniq key to identify items 

                    If cntitems Mod 2 = 0 Then
                        .BackColor = colorDate
                    Else
                        .BackColor = colorEven
                    End If
                    If ArrReadingListItems(cntitems).is_read = "0" Then
                        .Font = New Font(ListView.Font.Name, ListView.Font.Size, FontStyle.Bold)
                    Else
                        .Font = New Font(ListView.Font.Name, ListView.Font.Size, FontStyle.Regular)
                    End If
                    If isSaved = 1 Then .ImageIndex = 0 ' show star
                    ' The subtitle is "short time - feed name". UpdateEntryStatus splits it at " -
                    ' " to find the feed node.
                    .SubItems.Add(dtCreatedDate.ToString("t") & " - " & feedname)

                End With
                ' Rows are added newest first, so the last bold row seen is the oldest unread
                ' item. With none unread, countitem stays 0, which is the first date header and is
                ' ignored on selection.
                If ListView.Items.Item(ListView.Items.Count - 1).Font.Bold Then countitem = ListView.Items.Count - 1
            Next
            LinkLabelUnread.Visible = True
            LinkLabelAll.Visible = True
            ' In the Saved view row 1 is selected, the first item under the first date header.
            If oNodeSelected.Tag = TreeViewMenu.Nodes(0).Nodes(1).Tag Then countitem = 1
            ' Selecting the row raises SelectedIndexChanged, which shows the item and marks it
            ' read if it is bold.
            ListView.Items.Item(countitem).Selected = True
            ListView.Items.Item(countitem).EnsureVisible()
        End If
    End Sub
    ''' <summary>
    ''' Shows the selected row's article. Header and info rows are ignored. A bold item row is first
    ''' marked read on the server and then locally, and the star link text follows the row's image.
    ''' The HTML is then taken from the matching array entry, or an external hot link is navigated
    ''' to directly.
    ''' </summary>
    Private Sub ListView_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView.SelectedIndexChanged
        'if listview item is select then display html page contains datain browser
        If ListView.SelectedIndices.Count > 0 Then
            If ListView.SelectedItems(0).Tag = "info" Or ListView.SelectedItems(0).Tag = "date" Or ListView.SelectedItems(0).Tag = "temperature" Then Exit Sub
            ' Rows whose Tag contains no "-1" are item rows. External hot links, tagged "-1:url",
            ' skip the read and star handling.
            If InStr(ListView.SelectedItems(0).Tag, "-1") = 0 Then
                '
                ' Mark as readed if not readed
                '
                If ListView.SelectedItems(0).Font.Bold Then
                    Dim readstatus As String
                    readstatus = functions.ChangeItemState(ListView.SelectedItems(0).Tag, "read")
                    ' The local lists change only after the server call returns "OK", so a failed
                    ' call leaves the row bold and unread.
                    If readstatus = "OK" Then UpdateEntryStatus(ListView.SelectedItems(0).Tag, "read")
                Else
                    LinkLabelReadStatus.Text = My.Resources._code_mark_unread
                End If
                '
                ' Change Star
                '
                If ListView.SelectedItems(0).ImageIndex = 0 Then
                    LinkLabelStar.Text = My.Resources._code_mark_unsaved
                Else
                    LinkLabelStar.Text = My.Resources._code_mark_saved
                End If
            End If
            Dim outputstring As String
            Dim itemtag As String
            Dim cnthotlist, cntitems As Integer
            outputstring = ""
            If TreeViewMenu.SelectedNode.Tag = TreeViewMenu.Nodes(0).Nodes(2).Tag Then
                '
                ' Case ALL hot link item is selected
                '
                If InStr(ListView.SelectedItems(0).Tag, "-1") = 1 Then
                    itemtag = CStr(ListView.SelectedItems(0).Tag)
                    url_navigation = itemtag.Substring(3, Len(itemtag) - 3)
                    ' External links are loaded by URL, so the read and star links are disabled;
                    ' those rows have no item id for ChangeItemState.
                    WebBrowser.AccessibleDescription = url_navigation
                    LinkLabelReadStatus.Enabled = False
                    LinkLabelStar.Enabled = False
                    WebBrowser.Navigate(url_navigation)
                    Exit Sub
                Else
                    For cnthotlist = 0 To UBound(ArrHotLinksListItems)
                        If ArrHotLinksListItems(cnthotlist).id = ListView.SelectedItems(0).Tag Then
                            LinkLabelReadStatus.Enabled = True
                            LinkLabelStar.Enabled = True
                            outputstring = ArrHotLinksListItems(cnthotlist).htmlwebbrowser
                            url_navigation = ArrHotLinksListItems(cnthotlist).url

                            ' Set tag for displaying title etc in other function (like webbbrowser title)

                            WebBrowser.Tag = (ArrHotLinksListItems(cnthotlist).title)
                            Exit For
                        End If

                    Next
                End If
            Else
                '
                ' Case Others
                '
                For cntitems = 0 To UBound(ArrReadingListItems)

                    If ArrReadingListItems(cntitems).id = ListView.SelectedItems(0).Tag Then
                        LinkLabelReadStatus.Enabled = True
                        LinkLabelStar.Enabled = True
                        outputstring = ArrReadingListItems(cntitems).htmlwebbrowser
                        url_navigation = ArrReadingListItems(cntitems).url

                        ' Set tag for displaying title etc in other function (like webbbrowser title)
                        WebBrowser.Tag = (ArrReadingListItems(cntitems).title)
                        Exit For
                    End If
                Next

            End If
            ' AccessibleDescription is the current-URL store compared by the read and star
            ' handlers. If no entry matched, outputstring stays "" and an empty page is shown.
            WebBrowser.AccessibleDescription = url_navigation
            WebbrowserBackImg.Visible = False
            WebBrowser.DocumentText = outputstring
        End If
    End Sub
    Private Sub WebBrowser_Navigating(sender As Object, e As WebBrowserNavigatingEventArgs) Handles WebBrowser.Navigating
    End Sub
    ''' <summary>
    ''' After start-up, each completed navigation shows the loaded status, which TimerStatut clears,
    ''' and returns focus to the list. The action links are hidden while the default page is
    ''' displayed and shown for any other page.
    ''' </summary>
    Private Sub WebBrowser_Navigated(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatedEventArgs) Handles WebBrowser.Navigated
        'Stop statut time and clear it
        If firstLoad = "0" Then
            LabelChoix.Visible = False
            LabelChoix.Font = New Font(Me.Font, FontStyle.Regular)
            LabelChoix.Text = My.Resources._code_page_loaded
            TimerStatut.Start()
            ListView.Focus()
            If ListView.Items.Count > 1 Then
                ' Set webbrowser title
                If (TreeViewMenu.SelectedNode.Tag = TreeViewMenu.Nodes(0).Nodes(2).Tag) And InStr(ListView.SelectedItems(0).Tag, "-1") = 1 Then
                    ' External hot links have no stored title, so the loaded page's title becomes
                    ' the mail subject used by the mail handlers.
                    WebBrowser.Tag = WebBrowser.DocumentTitle
                End If
                ' Disable extra links for default page
                If WebBrowser.DocumentTitle = "Fever RSS Reader Default Page" Then
                    LinkLabelReadStatus.Visible = False
                    LinkLabelStar.Visible = False
                    LinkLabelReadability.Visible = False
                    LinkLabelMailArticle.Visible = False
                    LinkLabelMailLink.Visible = False
                    LinkLabelShareFB.Visible = False
                    LinkLabelTwittLink.Visible = False
                Else
                    LinkLabelReadStatus.Visible = True
                    LinkLabelStar.Visible = True
                    LinkLabelReadability.Visible = True
                    LinkLabelMailArticle.Visible = True
                    LinkLabelMailLink.Visible = True
                    LinkLabelShareFB.Visible = True
                    LinkLabelTwittLink.Visible = True
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Collapses the group of the feed remembered in oNodeSelected, unless its parent is the
    ''' subscriptions root.
    ''' </summary>
    Private Sub CollapseNodeFlux()
        ' Collapse top level node in treeview
        If oNodeSelected IsNot Nothing Then
            If oNodeSelected.Parent.Tag <> TreeViewMenu.Nodes(1).Tag Then
                oNodeSelected.Parent.Collapse()
            End If
        End If
    End Sub
    ''' <summary>
    ''' NodeMouseClick is handled before the selection changes. Re-clicking a node with the same Tag
    ''' as the selected one will not raise AfterSelect, so it is listed here with nodeChanged "0";
    ''' otherwise AfterSelect does the listing.
    ''' </summary>
    Private Sub TreeViewMenu_NodeMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeViewMenu.NodeMouseClick
        If e.Node.Tag = TreeViewMenu.SelectedNode.Tag Then
            nodeChanged = "0"
            Treeview_NodeClick(sender, e.Node)
        Else
            nodeChanged = "1"
        End If
    End Sub
    Private Sub TreeViewMenu_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewMenu.AfterSelect
        ' All items is handled here only on first load or after a click flagged a change. This
        ' stops it being listed twice when NodeMouseClick has already done so.
        If e.Node.Tag <> My.Resources._code_all_items Or firstLoad = "1" Or nodeChanged = "1" Then
            Treeview_NodeClick(sender, e.Node)
        End If
    End Sub
    ''' <summary>
    ''' The keys act only once an article URL has been recorded: F9 opens it through the external
    ''' prefix, F10 toggles read, F11 toggles saved and F12 fetches the readable version.
    ''' </summary>
    Private Sub ListView_KeyDown(sender As Object, e As KeyEventArgs) Handles ListView.KeyDown
        If WebBrowser.AccessibleDescription <> "" And e.KeyCode = Keys.F9 Then
            ' F9 = Browser 
            WebBrowser.Navigate("http://www.instapaper.com/m?u=" & HttpUtility.UrlEncode(WebBrowser.AccessibleDescription))
        End If
        If WebBrowser.AccessibleDescription <> "" And e.KeyCode = Keys.F10 Then
            ' F10 = Mark
            LinkLabelReadStatus_LinkClicked(sender, Nothing)
        End If
        If WebBrowser.AccessibleDescription <> "" And e.KeyCode = Keys.F11 Then
            ' F11 = saved
            LinkLabelStar_LinkClicked(sender, Nothing)
        End If
        If WebBrowser.AccessibleDescription <> "" And e.KeyCode = Keys.F12 Then
            ' F12 = readbality
            LinkLabelReadability_LinkClicked(sender, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Fetches a readable version of the current URL from the service in settings and decodes the
    ''' JSON reply into string pairs. The content is wrapped in the row's stored header and footer,
    ''' or, for external hot links, in a header built from the reply's title, domain and date. Any
    ''' failure shows the raw reply.
    ''' </summary>
    Private Sub LinkLabelReadability_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabelReadability.LinkClicked
        'Get readable item with readablity lib
        LabelChoix.Font = New Font(Me.Font, FontStyle.Bold)
        LabelChoix.Text = My.Resources._code_loading_page & "..."

        Dim reply As String
        Dim readability_subtitle As String
        Dim readability_content As String

        Dim readability_domain As String
        Dim readability_date As String
        Dim readability_title As String
        Dim cntitems As Integer
        reply = functions.WRequest(My.Settings.ReadabilityURL, "GET", "url=" & HttpUtility.UrlEncode(WebBrowser.AccessibleDescription) & "&token=" & My.Resources.readabilty_token)
        Try
            ' Here we decode the json answer into a Dictionary
            Dim serializer As New System.Web.Script.Serialization.JavaScriptSerializer()
            ' Deserialising into Dictionary(Of String, String) fails if any JSON value is not a
            ' string, and a missing key fails at the lookup. Both end in the Catch.
            Dim dict As Dictionary(Of String, String) = serializer.Deserialize(Of Dictionary(Of String, String))(reply)

            'Find the content data of the webpage
            readability_content = dict("content").ToString

            ' Insert the readable content into the page and send the code back to the webbrowser
            If TreeViewMenu.SelectedNode.Tag = TreeViewMenu.Nodes(0).Nodes(2).Tag Then
                If InStr(ListView.SelectedItems(0).Tag, "-1") = 1 Then
                    readability_title = dict("title").ToString
                    readability_domain = dict("domain").ToString
                    readability_date = dict("date_published").ToString
                    readability_subtitle = "<body><table class=""title""><tr><td><h1><a href=""http://www.instapaper.com/m?u=" & HttpUtility.HtmlAttributeEncode(WebBrowser.AccessibleDescription) & """>" & HttpUtility.HtmlEncode(readability_title) & "</a></h1><div class=""subtitle"">" & HttpUtility.HtmlEncode(readability_domain) & "<br/><i>" & HttpUtility.HtmlEncode(readability_date) & "</i></div></td></tr></table><br/>"
                    ' This page is style plus body with no html wrapper, unlike the pages DoList
                    ' builds.
                    WebBrowser.DocumentText = htmlStyle & readability_subtitle & readability_content

                Else
                    For cntitems = 0 To UBound(ArrHotLinksListItems)
                        If ArrHotLinksListItems(cntitems).url = WebBrowser.AccessibleDescription Then

                            ' The row is matched by url against AccessibleDescription, so the
                            ' header shows the same title and feed as the original page.
                            WebBrowser.DocumentText = ArrHotLinksListItems(cntitems).htmlbeforecontent & readability_content & ArrHotLinksListItems(cntitems).htmlaftercontent
                            Exit For
                        End If
                    Next
                End If
            Else
                For cntitems = 0 To UBound(ArrReadingListItems)
                    If ArrReadingListItems(cntitems).url = WebBrowser.AccessibleDescription Then

                        WebBrowser.DocumentText = ArrReadingListItems(cntitems).htmlbeforecontent & readability_content & ArrReadingListItems(cntitems).htmlaftercontent
                        Exit For
                    End If
                Next
            End If

        Catch ex As Exception
            MessageBox.Show(My.Resources._code_unable_to_parse_article & " : " & reply)
        End Try

        LabelChoix.Font = New Font(Me.Font, FontStyle.Regular)
        LabelChoix.Text = My.Resources._code_page_loaded
        TimerStatut.Start()
    End Sub
    Private Sub LinkLabelShareFB_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabelShareFB.LinkClicked
        'Share on facebook webpage
        WebBrowser.Navigate("https://www.facebook.com/sharer/sharer.php?u=" & System.Web.HttpUtility.UrlEncode(WebBrowser.AccessibleDescription))
    End Sub
    Private Sub LinkLabelTwittLink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabelTwittLink.LinkClicked
        'Share in twitter webpage
        WebBrowser.Navigate("http://twitter.com/share?url=" & System.Web.HttpUtility.UrlEncode(WebBrowser.AccessibleDescription))
    End Sub
    Private Sub LinkLabelMailLink_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelMailLink.LinkClicked
        'Start default email program with article link as body
        'Send mail: Link
        Process.Start("mailto:?subject=" & WebBrowser.Tag & "&body=" & My.Resources._code_mail_body_to_read & WebBrowser.AccessibleDescription)
    End Sub
    Private Sub LinkLabelMailArticle_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelMailArticle.LinkClicked
        'Start default email program with if available the formated article as body
        'Send maile: Article
        '
        'Get readable item with readablity lib
        Dim reply As String
        Dim readability_content As String
        ' Same readability request as the F12 handler. The content is URL-encoded into the mailto
        ' body.
        reply = functions.WRequest(My.Settings.ReadabilityURL, "GET", "url=" & HttpUtility.UrlEncode(WebBrowser.AccessibleDescription) & "&token=" & My.Resources.readabilty_token)
        Try
            ' Here we decode the json answer into a Dictionary
            Dim serializer As New System.Web.Script.Serialization.JavaScriptSerializer()
            Dim dict As Dictionary(Of String, String) = serializer.Deserialize(Of Dictionary(Of String, String))(reply)

            'Find the content data of the webpage
            readability_content = dict("content").ToString
            Process.Start("mailto:?subject=" & WebBrowser.Tag & "&body=" & System.Web.HttpUtility.UrlEncode(readability_content))
        Catch ex As Exception
            MsgBox(My.Resources._code_unable_to_parse_article & " : " & reply)
        End Try
    End Sub
    ''' <summary>
    ''' One-shot: clears the status message once, then stops until WebBrowser_Navigated or the
    ''' readability handler starts it again.
    ''' </summary>
    Private Sub TimerStatut_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerStatut.Tick
        'Clear statut time
        LabelChoix.Text = ""
        TimerStatut.Stop()
    End Sub
    ''' <summary>
    ''' Toggles read state only when the selected row's stored url equals the URL currently
    ''' displayed, and when the row's bold state matches the direction. The server call comes first;
    ''' UpdateEntryStatus runs only on "OK".
    ''' </summary>
    Private Sub LinkLabelReadStatus_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelReadStatus.LinkClicked
        'Read/unread status
        Dim entrystatus As String
        Dim entryurl As String
        Dim cntitems As Integer
        entryurl = ""
        If TreeViewMenu.SelectedNode.Tag = TreeViewMenu.Nodes(0).Nodes(2).Tag Then
            For cntitems = 0 To UBound(ArrHotLinksListItems)
                If ArrHotLinksListItems(cntitems).id = ListView.SelectedItems(0).Tag Then
                    entryurl = ArrHotLinksListItems(cntitems).url
                    Exit For
                End If
            Next
        Else
            For cntitems = 0 To UBound(ArrReadingListItems)
                If ArrReadingListItems(cntitems).id = ListView.SelectedItems(0).Tag Then
                    entryurl = ArrReadingListItems(cntitems).url
                    Exit For
                End If
            Next
        End If


        ' The link text holds the direction. UpdateEntryStatus and the selection handler set it
        ' after every change.
        If LinkLabelReadStatus.Text = My.Resources._code_mark_read Then
            ' we mark read
            If entryurl = WebBrowser.AccessibleDescription Then
                If ListView.SelectedItems(0).Font.Bold Then
                    entrystatus = functions.ChangeItemState(ListView.SelectedItems(0).Tag, "read")
                    If entrystatus = "OK" Then UpdateEntryStatus(ListView.SelectedItems(0).Tag, "read")
                End If
            End If
        Else
            ' we mark unread
            If entryurl = WebBrowser.AccessibleDescription Then
                If Not ListView.SelectedItems(0).Font.Bold Then
                    entrystatus = functions.ChangeItemState(ListView.SelectedItems(0).Tag, "unread")
                    If entrystatus = "OK" Then UpdateEntryStatus(ListView.SelectedItems(0).Tag, "unread")
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same pattern as the read toggle, with ImageIndex as the state: −1 has no star and can be
    ''' saved, 0 has a star and can be unsaved.
    ''' </summary>
    Private Sub LinkLabelStar_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelStar.LinkClicked
        'Save/unsave status
        Dim saveresult As String
        Dim entryurl As String
        Dim cntitems As Integer
        entryurl = ""
        If TreeViewMenu.SelectedNode.Tag = TreeViewMenu.Nodes(0).Nodes(2).Tag Then
            For cntitems = 0 To UBound(ArrHotLinksListItems)
                If ArrHotLinksListItems(cntitems).id = ListView.SelectedItems(0).Tag Then
                    entryurl = ArrHotLinksListItems(cntitems).url
                    Exit For
                End If
            Next
        Else
            For cntitems = 0 To UBound(ArrReadingListItems)
                If ArrReadingListItems(cntitems).id = ListView.SelectedItems(0).Tag Then
                    entryurl = ArrReadingListItems(cntitems).url
                    Exit For
                End If
            Next
        End If

        If LinkLabelStar.Text = My.Resources._code_mark_saved Then
            ' we mark saved
            If entryurl = WebBrowser.AccessibleDescription Then
                If ListView.SelectedItems(0).ImageIndex = -1 Then   ' No Star Image
                    saveresult = functions.ChangeItemState(ListView.SelectedItems(0).Tag, "saved")
                    If saveresult = "OK" Then UpdateEntryStatus(ListView.SelectedItems(0).Tag, "saved")
                End If
            End If
        Else
            ' we mark unsaved
            If entryurl = WebBrowser.AccessibleDescription Then
                If ListView.SelectedItems(0).ImageIndex = 0 Then ' Star image
                    saveresult = functions.ChangeItemState(ListView.SelectedItems(0).Tag, "unsaved")
                    If saveresult = "OK" Then UpdateEntryStatus(ListView.SelectedItems(0).Tag, "unsaved")
                End If
            End If
        End If
    End Sub
End Class
End Namespace
