Namespace Global.WindowsApplication
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Reader
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Reader))
        Me.NotifyIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.logout = New System.Windows.Forms.LinkLabel()
        Me.PanelListDown = New System.Windows.Forms.Panel()
        Me.LinkLabelUnread = New System.Windows.Forms.LinkLabel()
        Me.LinkLabelAll = New System.Windows.Forms.LinkLabel()
        Me.PanelBrowserDown = New System.Windows.Forms.Panel()
        Me.LinkLabelTwittLink = New System.Windows.Forms.LinkLabel()
        Me.LinkLabelMailArticle = New System.Windows.Forms.LinkLabel()
        Me.LinkLabelMailLink = New System.Windows.Forms.LinkLabel()
        Me.LinkLabelShareFB = New System.Windows.Forms.LinkLabel()
        Me.LabelEtat = New System.Windows.Forms.Label()
        Me.PanelTreeDown = New System.Windows.Forms.Panel()
        Me.PanelTree = New System.Windows.Forms.Panel()
        Me.TreeViewMenu = New System.Windows.Forms.TreeView()
        Me.PanelList = New System.Windows.Forms.Panel()
        Me.ListView = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.PanelBrowser = New System.Windows.Forms.Panel()
        Me.WebbrowserBackImg = New System.Windows.Forms.PictureBox()
        Me.WebBrowser = New System.Windows.Forms.WebBrowser()
        Me.TimerStatut = New System.Windows.Forms.Timer(Me.components)
        Me.TimerShowForm = New System.Windows.Forms.Timer(Me.components)
        Me.PanelBrowserUp = New System.Windows.Forms.Panel()
        Me.LinkLabelReadability = New System.Windows.Forms.LinkLabel()
        Me.LinkLabelStar = New System.Windows.Forms.LinkLabel()
        Me.LinkLabelReadStatus = New System.Windows.Forms.LinkLabel()
        Me.LabelChoix = New System.Windows.Forms.Label()
        Me.TimerRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.MenuStrip = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.QuitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ChangeLanguageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EnglishToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FrenchToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RefreshNowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PanelListDown.SuspendLayout()
        Me.PanelBrowserDown.SuspendLayout()
        Me.PanelTreeDown.SuspendLayout()
        Me.PanelTree.SuspendLayout()
        Me.PanelList.SuspendLayout()
        Me.PanelBrowser.SuspendLayout()
        CType(Me.WebbrowserBackImg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelBrowserUp.SuspendLayout()
        Me.MenuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'NotifyIcon
        '
        resources.ApplyResources(Me.NotifyIcon, "NotifyIcon")
        '
        'ContextMenuStrip
        '
        Me.ContextMenuStrip.Name = "ContextMenuStrip"
        resources.ApplyResources(Me.ContextMenuStrip, "ContextMenuStrip")
        '
        'logout
        '
        resources.ApplyResources(Me.logout, "logout")
        Me.logout.Name = "logout"
        Me.logout.TabStop = True
        '
        'PanelListDown
        '
        resources.ApplyResources(Me.PanelListDown, "PanelListDown")
        Me.PanelListDown.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelListDown.Controls.Add(Me.LinkLabelUnread)
        Me.PanelListDown.Controls.Add(Me.LinkLabelAll)
        Me.PanelListDown.Name = "PanelListDown"
        '
        'LinkLabelUnread
        '
        resources.ApplyResources(Me.LinkLabelUnread, "LinkLabelUnread")
        Me.LinkLabelUnread.Name = "LinkLabelUnread"
        Me.LinkLabelUnread.TabStop = True
        '
        'LinkLabelAll
        '
        resources.ApplyResources(Me.LinkLabelAll, "LinkLabelAll")
        Me.LinkLabelAll.Name = "LinkLabelAll"
        Me.LinkLabelAll.TabStop = True
        '
        'PanelBrowserDown
        '
        resources.ApplyResources(Me.PanelBrowserDown, "PanelBrowserDown")
        Me.PanelBrowserDown.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelBrowserDown.Controls.Add(Me.LinkLabelTwittLink)
        Me.PanelBrowserDown.Controls.Add(Me.LinkLabelMailArticle)
        Me.PanelBrowserDown.Controls.Add(Me.LinkLabelMailLink)
        Me.PanelBrowserDown.Controls.Add(Me.LinkLabelShareFB)
        Me.PanelBrowserDown.Controls.Add(Me.LabelEtat)
        Me.PanelBrowserDown.Name = "PanelBrowserDown"
        '
        'LinkLabelTwittLink
        '
        resources.ApplyResources(Me.LinkLabelTwittLink, "LinkLabelTwittLink")
        Me.LinkLabelTwittLink.Name = "LinkLabelTwittLink"
        Me.LinkLabelTwittLink.TabStop = True
        '
        'LinkLabelMailArticle
        '
        resources.ApplyResources(Me.LinkLabelMailArticle, "LinkLabelMailArticle")
        Me.LinkLabelMailArticle.Name = "LinkLabelMailArticle"
        Me.LinkLabelMailArticle.TabStop = True
        '
        'LinkLabelMailLink
        '
        resources.ApplyResources(Me.LinkLabelMailLink, "LinkLabelMailLink")
        Me.LinkLabelMailLink.Name = "LinkLabelMailLink"
        Me.LinkLabelMailLink.TabStop = True
        '
        'LinkLabelShareFB
        '
        resources.ApplyResources(Me.LinkLabelShareFB, "LinkLabelShareFB")
        Me.LinkLabelShareFB.Name = "LinkLabelShareFB"
        Me.LinkLabelShareFB.TabStop = True
        '
        'LabelEtat
        '
        resources.ApplyResources(Me.LabelEtat, "LabelEtat")
        Me.LabelEtat.Name = "LabelEtat"
        '
        'PanelTreeDown
        '
        resources.ApplyResources(Me.PanelTreeDown, "PanelTreeDown")
        Me.PanelTreeDown.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelTreeDown.Controls.Add(Me.logout)
        Me.PanelTreeDown.Name = "PanelTreeDown"
        '
        'PanelTree
        '
        resources.ApplyResources(Me.PanelTree, "PanelTree")
        Me.PanelTree.BackColor = System.Drawing.Color.Transparent
        Me.PanelTree.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelTree.Controls.Add(Me.TreeViewMenu)
        Me.PanelTree.Name = "PanelTree"
        '
        'TreeViewMenu
        '
        Me.TreeViewMenu.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.TreeViewMenu, "TreeViewMenu")
        Me.TreeViewMenu.Name = "TreeViewMenu"
        Me.TreeViewMenu.Nodes.AddRange(New System.Windows.Forms.TreeNode() {CType(resources.GetObject("TreeViewMenu.Nodes"), System.Windows.Forms.TreeNode)})
        '
        'PanelList
        '
        resources.ApplyResources(Me.PanelList, "PanelList")
        Me.PanelList.BackColor = System.Drawing.Color.Transparent
        Me.PanelList.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelList.Controls.Add(Me.ListView)
        Me.PanelList.Name = "PanelList"
        '
        'ListView
        '
        Me.ListView.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        resources.ApplyResources(Me.ListView, "ListView")
        Me.ListView.FullRowSelect = True
        Me.ListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.ListView.HideSelection = False
        Me.ListView.LargeImageList = Me.ImageList
        Me.ListView.MultiSelect = False
        Me.ListView.Name = "ListView"
        Me.ListView.SmallImageList = Me.ImageList
        Me.ListView.TileSize = New System.Drawing.Size(300, 30)
        Me.ListView.UseCompatibleStateImageBehavior = False
        Me.ListView.View = System.Windows.Forms.View.Tile
        '
        'ColumnHeader1
        '
        resources.ApplyResources(Me.ColumnHeader1, "ColumnHeader1")
        '
        'ColumnHeader2
        '
        resources.ApplyResources(Me.ColumnHeader2, "ColumnHeader2")
        '
        'ImageList
        '
        Me.ImageList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList.Images.SetKeyName(0, "ico_star.gif")
        '
        'PanelBrowser
        '
        resources.ApplyResources(Me.PanelBrowser, "PanelBrowser")
        Me.PanelBrowser.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelBrowser.Controls.Add(Me.WebbrowserBackImg)
        Me.PanelBrowser.Controls.Add(Me.WebBrowser)
        Me.PanelBrowser.Name = "PanelBrowser"
        '
        'WebbrowserBackImg
        '
        Me.WebbrowserBackImg.Image = My.Resources.reader_grey_rss
        resources.ApplyResources(Me.WebbrowserBackImg, "WebbrowserBackImg")
        Me.WebbrowserBackImg.Name = "WebbrowserBackImg"
        Me.WebbrowserBackImg.TabStop = False
        '
        'WebBrowser
        '
        resources.ApplyResources(Me.WebBrowser, "WebBrowser")
        Me.WebBrowser.Name = "WebBrowser"
        Me.WebBrowser.ScriptErrorsSuppressed = True
        '
        'TimerStatut
        '
        Me.TimerStatut.Interval = 5000
        '
        'TimerShowForm
        '
        Me.TimerShowForm.Interval = 500
        '
        'PanelBrowserUp
        '
        Me.PanelBrowserUp.BackColor = System.Drawing.SystemColors.Control
        Me.PanelBrowserUp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelBrowserUp.Controls.Add(Me.LinkLabelReadability)
        Me.PanelBrowserUp.Controls.Add(Me.LinkLabelStar)
        Me.PanelBrowserUp.Controls.Add(Me.LinkLabelReadStatus)
        Me.PanelBrowserUp.Controls.Add(Me.LabelChoix)
        resources.ApplyResources(Me.PanelBrowserUp, "PanelBrowserUp")
        Me.PanelBrowserUp.Name = "PanelBrowserUp"
        '
        'LinkLabelReadability
        '
        resources.ApplyResources(Me.LinkLabelReadability, "LinkLabelReadability")
        Me.LinkLabelReadability.Name = "LinkLabelReadability"
        Me.LinkLabelReadability.TabStop = True
        '
        'LinkLabelStar
        '
        resources.ApplyResources(Me.LinkLabelStar, "LinkLabelStar")
        Me.LinkLabelStar.Name = "LinkLabelStar"
        Me.LinkLabelStar.TabStop = True
        '
        'LinkLabelReadStatus
        '
        resources.ApplyResources(Me.LinkLabelReadStatus, "LinkLabelReadStatus")
        Me.LinkLabelReadStatus.Name = "LinkLabelReadStatus"
        Me.LinkLabelReadStatus.TabStop = True
        '
        'LabelChoix
        '
        resources.ApplyResources(Me.LabelChoix, "LabelChoix")
        Me.LabelChoix.ForeColor = System.Drawing.Color.Silver
        Me.LabelChoix.Name = "LabelChoix"
        '
        'TimerRefresh
        '
        Me.TimerRefresh.Enabled = True
        Me.TimerRefresh.Interval = 300000
        '
        'MenuStrip
        '
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.OptionsToolStripMenuItem})
        Me.MenuStrip.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        resources.ApplyResources(Me.MenuStrip, "MenuStrip")
        Me.MenuStrip.Name = "MenuStrip"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.QuitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        resources.ApplyResources(Me.FileToolStripMenuItem, "FileToolStripMenuItem")
        '
        'QuitToolStripMenuItem
        '
        Me.QuitToolStripMenuItem.Name = "QuitToolStripMenuItem"
        resources.ApplyResources(Me.QuitToolStripMenuItem, "QuitToolStripMenuItem")
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ChangeLanguageToolStripMenuItem, Me.RefreshNowToolStripMenuItem})
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        resources.ApplyResources(Me.OptionsToolStripMenuItem, "OptionsToolStripMenuItem")
        '
        'ChangeLanguageToolStripMenuItem
        '
        Me.ChangeLanguageToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EnglishToolStripMenuItem, Me.FrenchToolStripMenuItem})
        Me.ChangeLanguageToolStripMenuItem.Name = "ChangeLanguageToolStripMenuItem"
        resources.ApplyResources(Me.ChangeLanguageToolStripMenuItem, "ChangeLanguageToolStripMenuItem")
        '
        'EnglishToolStripMenuItem
        '
        Me.EnglishToolStripMenuItem.Name = "EnglishToolStripMenuItem"
        resources.ApplyResources(Me.EnglishToolStripMenuItem, "EnglishToolStripMenuItem")
        '
        'FrenchToolStripMenuItem
        '
        Me.FrenchToolStripMenuItem.Name = "FrenchToolStripMenuItem"
        resources.ApplyResources(Me.FrenchToolStripMenuItem, "FrenchToolStripMenuItem")
        '
        'RefreshNowToolStripMenuItem
        '
        Me.RefreshNowToolStripMenuItem.Name = "RefreshNowToolStripMenuItem"
        resources.ApplyResources(Me.RefreshNowToolStripMenuItem, "RefreshNowToolStripMenuItem")
        '
        'Reader
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.MenuStrip)
        Me.Controls.Add(Me.PanelBrowserUp)
        Me.Controls.Add(Me.PanelBrowser)
        Me.Controls.Add(Me.PanelTree)
        Me.Controls.Add(Me.PanelList)
        Me.Controls.Add(Me.PanelBrowserDown)
        Me.Controls.Add(Me.PanelListDown)
        Me.Controls.Add(Me.PanelTreeDown)
        Me.DataBindings.Add(New System.Windows.Forms.Binding("Location", My.MySettings.Default, "MainFormLocation", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.Location = My.MySettings.Default.MainFormLocation
        Me.MainMenuStrip = Me.MenuStrip
        Me.Name = "Reader"
        Me.PanelListDown.ResumeLayout(False)
        Me.PanelListDown.PerformLayout()
        Me.PanelBrowserDown.ResumeLayout(False)
        Me.PanelBrowserDown.PerformLayout()
        Me.PanelTreeDown.ResumeLayout(False)
        Me.PanelTreeDown.PerformLayout()
        Me.PanelTree.ResumeLayout(False)
        Me.PanelList.ResumeLayout(False)
        Me.PanelBrowser.ResumeLayout(False)
        CType(Me.WebbrowserBackImg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelBrowserUp.ResumeLayout(False)
        Me.PanelBrowserUp.PerformLayout()
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NotifyIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents ContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents logout As System.Windows.Forms.LinkLabel
    Friend WithEvents PanelListDown As System.Windows.Forms.Panel
    Friend WithEvents PanelBrowserDown As System.Windows.Forms.Panel
    Friend WithEvents PanelTreeDown As System.Windows.Forms.Panel
    Friend WithEvents PanelTree As System.Windows.Forms.Panel
    Friend WithEvents PanelList As System.Windows.Forms.Panel
    Friend WithEvents PanelBrowser As System.Windows.Forms.Panel
    Friend WithEvents LabelEtat As System.Windows.Forms.Label
    Friend WithEvents TimerStatut As System.Windows.Forms.Timer
    Friend WithEvents TimerShowForm As System.Windows.Forms.Timer
    Friend WithEvents PanelBrowserUp As System.Windows.Forms.Panel
    Friend WithEvents LabelChoix As System.Windows.Forms.Label
    Friend WithEvents TimerRefresh As System.Windows.Forms.Timer
    Friend WithEvents LinkLabelStar As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabelReadStatus As System.Windows.Forms.LinkLabel
    Friend WithEvents ImageList As System.Windows.Forms.ImageList
    Friend WithEvents LinkLabelReadability As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabelUnread As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabelAll As System.Windows.Forms.LinkLabel
    Friend WithEvents TreeViewMenu As System.Windows.Forms.TreeView
    Friend WithEvents WebBrowser As System.Windows.Forms.WebBrowser
    Friend WithEvents LinkLabelMailArticle As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabelMailLink As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabelShareFB As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabelTwittLink As System.Windows.Forms.LinkLabel
    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents WebbrowserBackImg As System.Windows.Forms.PictureBox
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents QuitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ChangeLanguageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EnglishToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FrenchToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RefreshNowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ListView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader

End Class
End Namespace
