Namespace Fever_RSS_Reader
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
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Tous les articles")
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Sauvegardés")
        Dim TreeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Accès directs", New System.Windows.Forms.TreeNode() {TreeNode1, TreeNode2})
        Dim TreeNode4 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Abonnements")
        Dim DataSourceColumnBinder1 As XPTable.Models.DataSourceColumnBinder = New XPTable.Models.DataSourceColumnBinder()
        Dim DragDropRenderer1 As XPTable.Renderers.DragDropRenderer = New XPTable.Renderers.DragDropRenderer()
        Me.NotifyIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.logout = New System.Windows.Forms.LinkLabel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.LinkLabelUnread = New System.Windows.Forms.LinkLabel()
        Me.LinkLabelAll = New System.Windows.Forms.LinkLabel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.LabelEtat = New System.Windows.Forms.Label()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.TreeViewMenu = New System.Windows.Forms.TreeView()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.MultiList = New XPTable.Models.Table()
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.WebKitBrowser = New WebKit.WebKitBrowser()
        Me.TimerStatut = New System.Windows.Forms.Timer(Me.components)
        Me.TimerShowForm = New System.Windows.Forms.Timer(Me.components)
        Me.MainMenu = New System.Windows.Forms.MainMenu(Me.components)
        Me.MenuItemFichier = New System.Windows.Forms.MenuItem()
        Me.MenuItemRefresh = New System.Windows.Forms.MenuItem()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.LinkLabelReadability = New System.Windows.Forms.LinkLabel()
        Me.LinkLabelStar = New System.Windows.Forms.LinkLabel()
        Me.LinkLabelReadStatus = New System.Windows.Forms.LinkLabel()
        Me.LabelChoix = New System.Windows.Forms.Label()
        Me.TimerRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel7.SuspendLayout()
        CType(Me.MultiList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel8.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'NotifyIcon
        '
        Me.NotifyIcon.Icon = CType(resources.GetObject("NotifyIcon.Icon"), System.Drawing.Icon)
        '
        'ContextMenuStrip
        '
        Me.ContextMenuStrip.Name = "ContextMenuStrip"
        Me.ContextMenuStrip.Size = New System.Drawing.Size(61, 4)
        '
        'logout
        '
        Me.logout.AutoSize = True
        Me.logout.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.logout.Location = New System.Drawing.Point(2, 5)
        Me.logout.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.logout.Name = "logout"
        Me.logout.Size = New System.Drawing.Size(75, 13)
        Me.logout.TabIndex = 2
        Me.logout.TabStop = True
        Me.logout.Text = "Déconnexion"
        '
        'Panel3
        '
        Me.Panel3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel3.Controls.Add(Me.LinkLabelUnread)
        Me.Panel3.Controls.Add(Me.LinkLabelAll)
        Me.Panel3.Location = New System.Drawing.Point(182, 634)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(299, 28)
        Me.Panel3.TabIndex = 6
        '
        'LinkLabelUnread
        '
        Me.LinkLabelUnread.AutoSize = True
        Me.LinkLabelUnread.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelUnread.Location = New System.Drawing.Point(154, 5)
        Me.LinkLabelUnread.Name = "LinkLabelUnread"
        Me.LinkLabelUnread.Size = New System.Drawing.Size(115, 13)
        Me.LinkLabelUnread.TabIndex = 1
        Me.LinkLabelUnread.TabStop = True
        Me.LinkLabelUnread.Text = "Non lus uniquement"
        Me.LinkLabelUnread.Visible = False
        '
        'LinkLabelAll
        '
        Me.LinkLabelAll.AutoSize = True
        Me.LinkLabelAll.Location = New System.Drawing.Point(27, 5)
        Me.LinkLabelAll.Name = "LinkLabelAll"
        Me.LinkLabelAll.Size = New System.Drawing.Size(97, 13)
        Me.LinkLabelAll.TabIndex = 0
        Me.LinkLabelAll.TabStop = True
        Me.LinkLabelAll.Text = "Tous les éléments"
        Me.LinkLabelAll.Visible = False
        '
        'Panel4
        '
        Me.Panel4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel4.Controls.Add(Me.LabelEtat)
        Me.Panel4.Location = New System.Drawing.Point(481, 634)
        Me.Panel4.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(703, 28)
        Me.Panel4.TabIndex = 6
        '
        'LabelEtat
        '
        Me.LabelEtat.AutoSize = True
        Me.LabelEtat.Location = New System.Drawing.Point(3, 5)
        Me.LabelEtat.Name = "LabelEtat"
        Me.LabelEtat.Size = New System.Drawing.Size(27, 13)
        Me.LabelEtat.TabIndex = 0
        Me.LabelEtat.Text = "Etat"
        '
        'Panel5
        '
        Me.Panel5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel5.Controls.Add(Me.logout)
        Me.Panel5.Location = New System.Drawing.Point(0, 634)
        Me.Panel5.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(181, 28)
        Me.Panel5.TabIndex = 6
        '
        'Panel6
        '
        Me.Panel6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel6.BackColor = System.Drawing.Color.Transparent
        Me.Panel6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel6.Controls.Add(Me.TreeViewMenu)
        Me.Panel6.Location = New System.Drawing.Point(0, -1)
        Me.Panel6.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(185, 637)
        Me.Panel6.TabIndex = 7
        '
        'TreeViewMenu
        '
        Me.TreeViewMenu.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TreeViewMenu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeViewMenu.Location = New System.Drawing.Point(0, 0)
        Me.TreeViewMenu.Name = "TreeViewMenu"
        TreeNode1.Name = "Node2"
        TreeNode1.Tag = "Tous les articles"
        TreeNode1.Text = "Tous les articles"
        TreeNode2.Name = "Node3"
        TreeNode2.Tag = "Sauvegardés"
        TreeNode2.Text = "Sauvegardés"
        TreeNode3.Name = "Node1"
        TreeNode3.Tag = "Accès directs"
        TreeNode3.Text = "Accès directs"
        TreeNode4.Name = "Node4"
        TreeNode4.Tag = "Abonnements"
        TreeNode4.Text = "Abonnements"
        Me.TreeViewMenu.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode3, TreeNode4})
        Me.TreeViewMenu.Size = New System.Drawing.Size(181, 633)
        Me.TreeViewMenu.TabIndex = 1
        '
        'Panel7
        '
        Me.Panel7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel7.BackColor = System.Drawing.Color.Transparent
        Me.Panel7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel7.Controls.Add(Me.MultiList)
        Me.Panel7.Location = New System.Drawing.Point(182, -1)
        Me.Panel7.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(299, 637)
        Me.Panel7.TabIndex = 8
        '
        'MultiList
        '
        Me.MultiList.BackColor = System.Drawing.Color.WhiteSmoke
        Me.MultiList.BorderColor = System.Drawing.Color.Black
        Me.MultiList.DataMember = Nothing
        Me.MultiList.DataSourceColumnBinder = DataSourceColumnBinder1
        Me.MultiList.Dock = System.Windows.Forms.DockStyle.Fill
        DragDropRenderer1.ForeColor = System.Drawing.Color.Red
        Me.MultiList.DragDropRenderer = DragDropRenderer1
        Me.MultiList.GridLinesContrainedToData = False
        Me.MultiList.HeaderFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MultiList.Location = New System.Drawing.Point(0, 0)
        Me.MultiList.Name = "MultiList"
        Me.MultiList.Size = New System.Drawing.Size(295, 633)
        Me.MultiList.TabIndex = 0
        Me.MultiList.Text = "Table"
        Me.MultiList.UnfocusedBorderColor = System.Drawing.Color.Black
        '
        'ImageList
        '
        Me.ImageList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList.Images.SetKeyName(0, "ico_star.gif")
        '
        'Panel8
        '
        Me.Panel8.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel8.Controls.Add(Me.WebKitBrowser)
        Me.Panel8.Location = New System.Drawing.Point(481, 19)
        Me.Panel8.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(702, 616)
        Me.Panel8.TabIndex = 9
        '
        'WebKitBrowser
        '
        Me.WebKitBrowser.AllowDrop = True
        Me.WebKitBrowser.AutoScroll = True
        Me.WebKitBrowser.BackColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.WebKitBrowser.BackgroundImage = CType(resources.GetObject("WebKitBrowser.BackgroundImage"), System.Drawing.Image)
        Me.WebKitBrowser.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.WebKitBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebKitBrowser.Location = New System.Drawing.Point(0, 0)
        Me.WebKitBrowser.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.WebKitBrowser.Name = "WebKitBrowser"
        Me.WebKitBrowser.PrivateBrowsing = False
        Me.WebKitBrowser.Size = New System.Drawing.Size(698, 612)
        Me.WebKitBrowser.TabIndex = 5
        Me.WebKitBrowser.Url = Nothing
        '
        'TimerStatut
        '
        Me.TimerStatut.Interval = 5000
        '
        'TimerShowForm
        '
        Me.TimerShowForm.Interval = 500
        '
        'MainMenu
        '
        Me.MainMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItemFichier})
        '
        'MenuItemFichier
        '
        Me.MenuItemFichier.Index = 0
        Me.MenuItemFichier.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItemRefresh})
        Me.MenuItemFichier.Text = "Fichier"
        '
        'MenuItemRefresh
        '
        Me.MenuItemRefresh.Index = 0
        Me.MenuItemRefresh.Text = "Rafraîchir"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.LinkLabelReadability)
        Me.Panel2.Controls.Add(Me.LinkLabelStar)
        Me.Panel2.Controls.Add(Me.LinkLabelReadStatus)
        Me.Panel2.Controls.Add(Me.LabelChoix)
        Me.Panel2.Location = New System.Drawing.Point(481, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(703, 21)
        Me.Panel2.TabIndex = 10
        '
        'LinkLabelReadability
        '
        Me.LinkLabelReadability.AutoSize = True
        Me.LinkLabelReadability.Location = New System.Drawing.Point(488, 3)
        Me.LinkLabelReadability.Name = "LinkLabelReadability"
        Me.LinkLabelReadability.Size = New System.Drawing.Size(115, 13)
        Me.LinkLabelReadability.TabIndex = 4
        Me.LinkLabelReadability.TabStop = True
        Me.LinkLabelReadability.Text = "Readability Mobilizer"
        Me.LinkLabelReadability.Visible = False
        '
        'LinkLabelStar
        '
        Me.LinkLabelStar.AutoSize = True
        Me.LinkLabelStar.Location = New System.Drawing.Point(287, 2)
        Me.LinkLabelStar.Name = "LinkLabelStar"
        Me.LinkLabelStar.Size = New System.Drawing.Size(113, 13)
        Me.LinkLabelStar.TabIndex = 3
        Me.LinkLabelStar.TabStop = True
        Me.LinkLabelStar.Text = "Marquer sauvegardé"
        Me.LinkLabelStar.Visible = False
        '
        'LinkLabelReadStatus
        '
        Me.LinkLabelReadStatus.AutoSize = True
        Me.LinkLabelReadStatus.Location = New System.Drawing.Point(51, 2)
        Me.LinkLabelReadStatus.Name = "LinkLabelReadStatus"
        Me.LinkLabelReadStatus.Size = New System.Drawing.Size(88, 13)
        Me.LinkLabelReadStatus.TabIndex = 2
        Me.LinkLabelReadStatus.TabStop = True
        Me.LinkLabelReadStatus.Text = "Marquer non lu"
        Me.LinkLabelReadStatus.Visible = False
        '
        'LabelChoix
        '
        Me.LabelChoix.AutoSize = True
        Me.LabelChoix.ForeColor = System.Drawing.Color.Silver
        Me.LabelChoix.Location = New System.Drawing.Point(7, 2)
        Me.LabelChoix.Name = "LabelChoix"
        Me.LabelChoix.Size = New System.Drawing.Size(264, 13)
        Me.LabelChoix.TabIndex = 0
        Me.LabelChoix.Text = "Choisissez un article dans la liste pour commencer"
        '
        'TimerRefresh
        '
        Me.TimerRefresh.Enabled = True
        Me.TimerRefresh.Interval = 300000
        '
        'Reader
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1184, 662)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel8)
        Me.Controls.Add(Me.Panel6)
        Me.Controls.Add(Me.Panel7)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel5)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Menu = Me.MainMenu
        Me.MinimumSize = New System.Drawing.Size(800, 451)
        Me.Name = "Reader"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Fever RSS Reader"
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        CType(Me.MultiList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel8.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents NotifyIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents ContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents logout As System.Windows.Forms.LinkLabel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents LabelEtat As System.Windows.Forms.Label
    Friend WithEvents TimerStatut As System.Windows.Forms.Timer
    Friend WithEvents TimerShowForm As System.Windows.Forms.Timer
    Friend WithEvents MainMenu As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItemFichier As System.Windows.Forms.MenuItem
    Friend WithEvents WebKitBrowser As WebKit.WebKitBrowser
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents LabelChoix As System.Windows.Forms.Label
    Friend WithEvents TimerRefresh As System.Windows.Forms.Timer
    Friend WithEvents LinkLabelStar As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabelReadStatus As System.Windows.Forms.LinkLabel
    Friend WithEvents ImageList As System.Windows.Forms.ImageList
    Friend WithEvents LinkLabelReadability As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabelUnread As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabelAll As System.Windows.Forms.LinkLabel
    Friend WithEvents MenuItemRefresh As System.Windows.Forms.MenuItem
    Friend WithEvents TreeViewMenu As System.Windows.Forms.TreeView
    Friend WithEvents MultiList As XPTable.Models.Table

End Class
End Namespace
