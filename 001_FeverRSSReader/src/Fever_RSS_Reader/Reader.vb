Imports System.Xml
Imports System.IO
Imports WebKit
Imports XPTable
Imports XPTable.Models
Imports XPTable.Renderers
Imports Newtonsoft.Json.Linq

Namespace Fever_RSS_Reader
Public Class Reader

    Public Shared firstLoad As String
    Public Shared Token As String
    Public Shared userID As String
    Public Shared serverURL As String
    Public Shared delta_hours_recup As Integer = 72
    Public Shared htmlStyle As String
    Public Shared readabilitytoken As String
    Public Shared url_navigation As String

    Public TabGroupesAbos(0) As GroupesAbos
    Public TabGroupesFeeds(0) As GroupesFlux
    Public TabListeLecture(3) As ListeLecture
    Public TabListeLectureFresh(3) As ListeLecture
    Public TabListeElements(0) As ListeElements

    Private xmlfeedread As New XmlDocument
    Private xmlfeedunread As New XmlDocument
    Public oNodeSelected As TreeNode

    Private Sub Reader_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Panel2.Width = Me.Size.Width - Panel2.Location.X
        Panel4.Width = Me.Size.Width - Panel4.Location.X


        If Me.WindowState = FormWindowState.Minimized Then
            NotifyIcon.Visible = True
            Me.Hide()
        End If

    End Sub

    Private Sub NotifyIcon_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon.MouseClick
        NotifyIcon.ShowBalloonTip(1000)

    End Sub

    Private Sub NotifyIcon_BalloonTipClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles NotifyIcon.BalloonTipClicked
        Me.Show()
        Me.WindowState = FormWindowState.Normal
        Me.Focus()
        NotifyIcon.Visible = False

    End Sub

    Private Sub Reader_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'Stocker la taille de la fenêtre du lecteur afin qu'elle puisse être restituée
        My.Settings.Size = Me.Size
        My.Settings.Save()

    End Sub

    Private Sub Reader_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        'Rétablir la taille de la fenêtre du lecteur
        If Not My.Settings.Size.IsEmpty() Then
            Me.Size = My.Settings.Size
        End If

        NotifyIcon.BalloonTipTitle = Me.Text

        Using s As New IO.StreamReader("ressources\rtoken.txt")
            readabilitytoken = s.ReadToEnd
        End Using

        Login.Close()
        firstLoad = "1"
        Me.WebKitBrowser.Preferences.UseFontSmoothing = False
        'Attention pour que cela fonctionne : cocher "Copier si plus récent" dans les propriétés du fichier
        WebKitBrowser.OpenDocument(AppDomain.CurrentDomain.BaseDirectory & "ressources\reader-start.html")

        Dim doc As New XmlDocument
        doc.Load("ressources\reader-user.xml")
        serverURL = doc.DocumentElement.SelectSingleNode("/user/server").InnerText

        Dim email As String = doc.DocumentElement.SelectSingleNode("/user/email").InnerText
        doc = Nothing

        Me.logout.Text = "Déconnexion (" & email & ")"

        LabelEtat.Text = ""

        TimerShowForm.Start()
    End Sub

    Private Sub LinkLabelAll_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelAll.LinkClicked
        LinkLabelAll_LinkClick(sender, e, TreeViewMenu.SelectedNode)
    End Sub

    Private Sub LinkLabelUnread_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelUnread.LinkClicked
        LinkLabelUnread_LinkClick(sender, e, TreeViewMenu.SelectedNode)
    End Sub

    Private Sub LinkLabelAll_LinkClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs, ByVal oNodeSelected As System.Windows.Forms.TreeNode)

        LinkLabelUnread.Font = New Font(LinkLabelUnread.Font, FontStyle.Regular)
        LinkLabelAll.Font = New Font(LinkLabelUnread.Font, FontStyle.Bold)

        DoList(TabListeLecture(2).xml, oNodeSelected)


    End Sub

    Private Sub LinkLabelUnread_LinkClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs, ByVal oNodeSelected As System.Windows.Forms.TreeNode)

        LinkLabelUnread.Font = New Font(LinkLabelUnread.Font, FontStyle.Bold)
        LinkLabelAll.Font = New Font(LinkLabelUnread.Font, FontStyle.Regular)

        DoList(TabListeLecture(1).xml, oNodeSelected)

    End Sub

    Private Sub TimerShowForm_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerShowForm.Tick
        TimerShowForm.Stop()
        InitializeReaderData()

        GetAllFeedDetails(delta_hours_recup)

        TreeViewMenu.Nodes(1).Expand()
        TreeViewMenu.Refresh()

        RefreshCounters()

        TreeViewMenu.SelectedNode = TreeViewMenu.Nodes(0).Nodes(0)
        TreeViewMenu_NodeMouseClick(e, TreeViewMenu.Nodes(0).Nodes(0))

        firstLoad = "0"
    End Sub

    Private Sub logout_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles logout.LinkClicked

        Dim userFile As New IO.FileInfo(IO.Path.Combine("ressources", "reader-user.xml"))
        userFile.Delete()
        Login.Show()
        Me.Close()

    End Sub

    Public Sub GetAllFeedDetails(ByVal duration As String)
        'fonction qui récupère tous les articles de la base de donnée Fever, pour les classer ensuite dans la liste des articles lus ou non lus
        'en fonction de la valeur de l'attribut "is_read" de l'article XML
        Dim xmlfeed As New XmlDocument

        'Pré-initialiser les variables avec des valeurs vides pour ne pas rencontrer de blocage lorsqu'une variable n'existe pas dans le fichier
        ' avant assignation de valeur
        Dim group_name As String = ""
        Dim group_id As String = ""
        Dim feed_name As String = ""
        Dim feed_url As String = ""
        Dim feed_id As String = ""
        Dim last_item As String = 0
        Dim oldmax As String = 0
        Dim Nb_pages_restantes As String = 5

        DoWaitRefreshStatus("des articles de la base de données", "new")

        Try

            'Créer la structure du fichier articles.xml
            Dim xmlDecl As XmlDeclaration = xmlfeedread.CreateXmlDeclaration("1.0", Nothing, Nothing)
            xmlfeedread.AppendChild(xmlDecl)
            Dim xmlResponse As XmlElement = xmlfeedread.CreateElement("response")
            xmlfeedread.AppendChild(xmlResponse)
            Dim xmlItems As XmlElement = xmlfeedread.CreateElement("items")

            xmlResponse.AppendChild(xmlItems)

            'pré-remplir le fichier de la liste "non lu" avec la structure déjà présente
            xmlfeedunread = xmlfeedread.Clone

            Dim duration_sec As Long
            duration_sec = duration * (3600)
            Dim dateNow As Date = Date.UtcNow

            Dim maxunix As Long = functions.dateToTimestamp(dateNow)
            Dim requestparam As String

            Dim minunix As Long = maxunix - duration_sec

            'récupérer un maximum de 50 articles avec deux derniers id, décroissant, par page
            requestparam = functions.WRequest(serverURL + "/", "POST", "api=xml&items&max_id=" & last_item & "&api_key=" & functions.APIKey)
            xmlfeed.LoadXml(requestparam)

            Dim nodeList2 As XmlNodeList
            nodeList2 = xmlfeed.DocumentElement.SelectNodes("items/item")

            While nodeList2.Count <> 0

                For Each objXmlItem As XmlNode In nodeList2

                    'Par défaut, le cursor du serveur se déplace de 50 en 50, il faut donc se reposer à chaque fois sur le id du dernier article pour ne pas avoir de trou dans la liste

                    last_item = objXmlItem.SelectSingleNode("id").InnerText

                    If CDbl(objXmlItem.SelectSingleNode("created_on_time").InnerText) >= minunix Then

                        last_item = objXmlItem.SelectSingleNode("id").InnerText

                        'Stocker le feed_id pour retrouver le nom et l'URL du flux
                        feed_id = objXmlItem.SelectSingleNode("feed_id").InnerText
                        feed_name = ""
                        feed_url = ""
                        group_id = ""
                        group_name = ""

                        'récupérer l'URL du flux dans le TabGroupesFeeds
                        For iLoop = 0 To UBound(TabGroupesFeeds)
                            If TabGroupesFeeds(iLoop).id = feed_id Then
                                'récupérer le nom, l'URL et le id de groupe du flux
                                feed_name = TabGroupesFeeds(iLoop).nom
                                feed_url = TabGroupesFeeds(iLoop).url
                                'récupérer le nom du groupe du flux
                                For iLoopGroup = 0 To UBound(TabGroupesAbos)
                                    If TabGroupesFeeds(iLoop).id_groupe = TabGroupesAbos(iLoopGroup).id Then
                                        group_id = TabGroupesAbos(iLoopGroup).id
                                        group_name = TabGroupesAbos(iLoopGroup).nom
                                        Exit For
                                    End If
                                Next
                                Exit For
                            End If
                        Next

                        'ajouter des noeuds Feed Name et Feed URL à l'article
                        Dim xmlitemfeed_name As XmlElement = xmlfeed.CreateElement("feed_name")
                        xmlitemfeed_name.InnerText = feed_name
                        objXmlItem.AppendChild(xmlitemfeed_name)
                        Dim xmlitemfeed_url As XmlElement = xmlfeed.CreateElement("feed_url")
                        xmlitemfeed_url.InnerText = feed_url
                        objXmlItem.AppendChild(xmlitemfeed_url)
                        Dim xmlitemgroup_id As XmlElement = xmlfeed.CreateElement("group_id")
                        xmlitemgroup_id.InnerText = group_id
                        objXmlItem.AppendChild(xmlitemgroup_id)
                        Dim xmlitemgroup_name As XmlElement = xmlfeed.CreateElement("group_name")
                        xmlitemgroup_name.InnerText = group_name
                        objXmlItem.AppendChild(xmlitemgroup_name)


                        If objXmlItem.SelectSingleNode("is_read").InnerText = "0" Then

                            Dim NodeUnRead As XmlNode = xmlfeedunread.ImportNode(objXmlItem, True)
                            xmlfeedunread.DocumentElement.Item("items").AppendChild(NodeUnRead)

                        Else

                            Dim NodeRead As XmlNode = xmlfeedread.ImportNode(objXmlItem, True)
                            xmlfeedread.DocumentElement.Item("items").AppendChild(NodeRead)

                        End If

                        If Nb_pages_restantes = 0 Then
                            Exit While
                        End If


                    Else
                        'On a atteint la date minimum sur cette page
                        oldmax = "1"

                    End If


                Next

                If oldmax = 1 Then
                    Nb_pages_restantes = Nb_pages_restantes - 1
                    oldmax = 0
                End If

                If Nb_pages_restantes = 0 Then
                    Exit While
                End If

                requestparam = functions.WRequest(serverURL + "/", "POST", "api=xml&items&max_id=" & last_item & "&api_key=" & functions.APIKey)

                xmlfeed.LoadXml(requestparam)
                nodeList2 = xmlfeed.DocumentElement.SelectNodes("items/item")
            End While

        Catch ex As Exception
            MessageBox.Show("Erreur lors de la récupération initiale des articles de la base de données. " & ex.Message)
        End Try

        DoWaitRefreshStatus("des articles de la base de données", "end")

    End Sub

    Public Sub InitializeReaderData()
        'fonction qui récupère toutes les informations initales nécessaires à la création de la liste de lecture
        'ces infos sont la liste des groupes, la liste des abonnements et la liste des éléments de la base Fever
        'L'objectif ici est donc de ne pas avoir besoin d'aller rechercher ces infos lors de la création de la liste de lecture
        Dim xmlfeed As New XmlDocument
        Dim feed_name, feed_id, feed_url, group_name, group_id As String
        Dim countFeeds As Integer
        Dim countGroups As Integer
        Dim tabnewnodes() As String
        Dim nodeList, nodeList2, nodeList3 As XmlNodeList
        Dim node, node2, node3 As XmlNode
        Dim newnode As TreeNode
        Dim feednode As Object


        Try
            'initialisation de variables au démarrage
            countGroups = 0
            'afficher la barre d'informations
            DoWaitRefreshStatus("de la liste des groupes", "new")

            'initialisation de la liste des groupes
            Dim requestparam As String
            requestparam = functions.WRequest(serverURL + "/", "POST", "api=xml&groups&api_key=" & functions.APIKey)
            xmlfeed.LoadXml(requestparam)

            nodeList = xmlfeed.DocumentElement.SelectNodes("groups/group")
            ReDim TabGroupesAbos(nodeList.Count - 1)
            ReDim tabnewnodes(nodeList.Count - 1)

            For Each node In nodeList

                TabGroupesAbos(countGroups).id = node.SelectSingleNode("id").InnerText
                TabGroupesAbos(countGroups).nom = node.SelectSingleNode("title").InnerText
                tabnewnodes(countGroups) = node.SelectSingleNode("title").InnerText
                countGroups = countGroups + 1

            Next

            tabnewnodes = functions.TriAlpha(tabnewnodes)
            For i = 0 To UBound(tabnewnodes)
                newnode = functions.TreeviewGetNodeByPath(TreeViewMenu, "\" & TreeViewMenu.Nodes(1).Tag & "\" & tabnewnodes(i))
                newnode.Tag = tabnewnodes(i)
                TreeViewMenu.Refresh()
            Next

            'finir d'afficher la barre d'informations
            DoWaitRefreshStatus("de la liste des groupes", "end")

            'initialiser la liste des abonnements
            group_name = ""
            countFeeds = 0
            'afficher la barre d'informations
            DoWaitRefreshStatus("de la liste des abonnements", "new")

            requestparam = functions.WRequest(serverURL + "/", "POST", "api=xml&feeds&api_key=" & functions.APIKey)
            xmlfeed.LoadXml(requestparam)

            nodeList2 = xmlfeed.DocumentElement.SelectNodes("feeds/feed")
            ReDim TabGroupesFeeds(nodeList2.Count - 1)

            For Each node2 In nodeList2
                feed_name = node2.SelectSingleNode("title").InnerText
                feed_id = node2.SelectSingleNode("id").InnerText
                feed_url = node2.SelectSingleNode("url").InnerText
                group_name = ""

                TabGroupesFeeds(countFeeds).id = feed_id
                TabGroupesFeeds(countFeeds).nom = feed_name
                TabGroupesFeeds(countFeeds).url = feed_url

                nodeList3 = xmlfeed.DocumentElement.SelectNodes("feeds_groups/feeds_group")

                For Each node3 In nodeList3
                    group_id = node3.SelectSingleNode("group_id").InnerText
                    Dim feed_ids As String = node3.SelectSingleNode("feed_ids").InnerText

                    If Array.IndexOf(feed_ids.Split(","c), feed_id) >= 0 Then

                        'trouver le nom du groupe à partir de son id
                        For iLoop = 0 To UBound(TabGroupesAbos)
                            If TabGroupesAbos(iLoop).id = group_id Then
                                TabGroupesFeeds(countFeeds).id_groupe = group_id
                                group_name = TabGroupesAbos(iLoop).nom
                                Exit For
                            End If
                        Next

                        Exit For
                    End If
                Next

                'trouver le node ad hoc par le nom du groupe et ajouter le flux au node
                feednode = functions.TreeviewGetNodeByPath(TreeViewMenu, "\" & TreeViewMenu.Nodes(1).Tag & "\" & group_name & "\" & feed_name)
                feednode.Parent.Tag = group_name
                feednode.Tag = feed_name
                feednode.Name = feed_url

                TreeViewMenu.Refresh()
                countFeeds = countFeeds + 1

            Next

            'finir d'afficher la barre d'informations
            DoWaitRefreshStatus("de la liste des abonnements", "end")

        Catch ex As Exception
            MessageBox.Show("Erreur lors de l'initalisation des données. " & ex.Message)
        End Try

    End Sub

    Private Sub MenuItemRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemRefresh.Click

        RefreshReaderData()
        RefreshCounters()


    End Sub

    Private Sub TimerRefresh_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerRefresh.Tick

        RefreshReaderData()
        RefreshCounters()

    End Sub

    Public Sub RefreshReaderData()
        'fonction qui recharge la liste des groupes et des abonnements juste avant de procéder à un nouveau tri de la liste des éléments
        'cela est nécessaire pour mettre à jour la Treeview en cours de lecture sans avoir à réinitialiser toutes les informations de l'application
        Dim xmlfeed As New XmlDocument
        Dim feed_name, feed_id, feed_url, group_name, group_id As String
        Dim countFeeds As Integer
        Dim countGroups As Integer
        Dim tabnewnodes() As String
        Dim nodeList, nodeList2, nodeList3 As XmlNodeList
        Dim node, node2, node3 As XmlNode
        Dim newnode As Object
        Dim feednode As Object

        Try
            'initialisation de variables au démarrage
            countGroups = 0

            'initialisation de la liste des groupes
            Dim requestparam As String
            requestparam = functions.WRequest(serverURL + "/", "POST", "api=xml&groups&api_key=" & functions.APIKey)
            xmlfeed.LoadXml(requestparam)

            nodeList = xmlfeed.DocumentElement.SelectNodes("groups/group")
            ReDim TabGroupesAbos(nodeList.Count - 1)
            ReDim tabnewnodes(nodeList.Count - 1)

            For Each node In nodeList

                TabGroupesAbos(countGroups).id = node.SelectSingleNode("id").InnerText
                TabGroupesAbos(countGroups).nom = node.SelectSingleNode("title").InnerText
                tabnewnodes(countGroups) = node.SelectSingleNode("title").InnerText
                countGroups = countGroups + 1

            Next

            tabnewnodes = functions.TriAlpha(tabnewnodes)
            For i = 0 To UBound(tabnewnodes)
                newnode = functions.TreeviewGetNodeByPath(TreeViewMenu, "\" & TreeViewMenu.Nodes(1).Tag & "\" & tabnewnodes(i))
                newnode.Tag = tabnewnodes(i)
                TreeViewMenu.Refresh()
            Next

            'initialiser la liste des abonnements
            countFeeds = 0
            group_name = ""

            requestparam = functions.WRequest(serverURL + "/", "POST", "api=xml&feeds&api_key=" & functions.APIKey)
            xmlfeed.LoadXml(requestparam)

            nodeList2 = xmlfeed.DocumentElement.SelectNodes("feeds/feed")
            ReDim TabGroupesFeeds(nodeList2.Count - 1)

            For Each node2 In nodeList2
                feed_name = node2.SelectSingleNode("title").InnerText
                feed_id = node2.SelectSingleNode("id").InnerText
                feed_url = node2.SelectSingleNode("url").InnerText
                group_name = ""

                TabGroupesFeeds(countFeeds).id = feed_id
                TabGroupesFeeds(countFeeds).nom = feed_name
                TabGroupesFeeds(countFeeds).url = feed_url

                nodeList3 = xmlfeed.DocumentElement.SelectNodes("feeds_groups/feeds_group")

                For Each node3 In nodeList3

                    group_id = node3.SelectSingleNode("group_id").InnerText
                    Dim feed_ids As String = node3.SelectSingleNode("feed_ids").InnerText

                    If Array.IndexOf(feed_ids.Split(","c), feed_id) >= 0 Then
                        'trouver le nom du groupe à partir de son id
                        For iLoop = 0 To UBound(TabGroupesAbos)
                            If TabGroupesAbos(iLoop).id = group_id Then
                                TabGroupesFeeds(countFeeds).id_groupe = group_id
                                group_name = TabGroupesAbos(iLoop).nom
                                Exit For
                            End If
                        Next
                        Exit For
                    End If

                Next

                'trouver le node ad hoc par le nom du groupe et ajouter le flux au node
                feednode = functions.TreeviewGetNodeByPath(TreeViewMenu, "\" & TreeViewMenu.Nodes(1).Tag & "\" & group_name & "\" & feed_name)
                feednode.Parent.Tag = group_name
                feednode.Tag = feed_name
                feednode.Name = feed_url

                countFeeds = countFeeds + 1

            Next

        Catch ex As Exception
            MessageBox.Show("Erreur lors de la mise à jour des données. " & ex.Message)
        End Try

    End Sub

    Public Sub RefreshCounters()
        'fonction qui compare les CAF présents en mémoire avec les nouveaux CAF obtenus via l'API et qui procède aux ajouts, 
        'suppressions ou actions nécessaires sur les articles : l'objectif est donc de ne pas avoir à ré-afficher TOUT le contenu 
        'de la liste de lecture lors d'une simple actualisation quasi-instantanée
        Dim xmlfeed_saved As New XmlDocument
        Dim xmlfeed_read As New XmlDocument
        Dim xmlfeed_read_fresh As New XmlDocument
        Dim xmlfeed_unread As New XmlDocument
        Dim saved_items_ids As String
        Dim unread_items_ids As String
        Dim countunread As String
        Dim iLoop As Integer
        Dim requestparam As String
        Dim nodeReads As XmlNodeList
        Dim nodeUnreads As XmlNodeList
        Dim node As XmlNode
        Dim nodeTree, nodeTree2 As TreeNode
        Dim xmlResponse As XmlElement
        Dim xmlItems As XmlElement
        Dim xmlDecl As XmlDeclaration

        Try
            If firstLoad = "1" Then
                DoWaitRefreshStatus("de la liste des éléments sauvegardés", "new")
            End If

            'Récupération de données saved items : traitement très rapide (2 à 3 secondes suivant le nombre d'éléments)
            requestparam = functions.WRequest(serverURL + "/", "POST", "api=xml&saved_item_ids&api_key=" & functions.APIKey)

            xmlfeed_saved.LoadXml(requestparam)

            'Attention à l'utilisation du SingleNode qui peut ne rien trouver...
            saved_items_ids = xmlfeed_saved.DocumentElement.SelectSingleNode("saved_item_ids").InnerText

            If saved_items_ids = "" Then
                countunread = 0
                xmlfeed_saved = New XmlDocument
                'créer la structure du fichier saved
                xmlDecl = xmlfeed_saved.CreateXmlDeclaration("1.0", Nothing, Nothing)
                xmlfeed_saved.AppendChild(xmlDecl)
                xmlResponse = xmlfeed_saved.CreateElement("response")
                xmlfeed_saved.AppendChild(xmlResponse)
                xmlItems = xmlfeed_saved.CreateElement("items")
                xmlResponse.AppendChild(xmlItems)
            Else
                countunread = CStr(saved_items_ids.Split(","c).Count)
                'récupérer les articles contenus dans la liste des éléments sauvegardés
                xmlfeed_saved = functions.GetFeedXML(saved_items_ids, "saved")
            End If

            'mise à jour de la valeur dans le TabListeLecture
            TabListeLectureFresh(3).nom = "saved"
            TabListeLectureFresh(3).nbunread = countunread
            '// initialisation synchone des TabListeLecture
            TabListeLecture(3).nbunread = countunread
            TabListeLectureFresh(3).xml = xmlfeed_saved

            'mise à jour de la treeview
            If CDbl(countunread) > 0 Then
                TreeViewMenu.Nodes(0).Nodes(1).Text = TreeViewMenu.Nodes(0).Nodes(1).Tag & " (" & countunread & ")"
            Else
                TreeViewMenu.Nodes(0).Nodes(1).Text = TreeViewMenu.Nodes(0).Nodes(1).Tag
            End If

            If firstLoad = "1" Then
                DoWaitRefreshStatus("de la liste des éléments sauvegardés", "end")
            End If

            'Si premier lancement, remplir la liste fresh avant d'aller chercher tous les articles
            If firstLoad = "1" Then
                DoWaitRefreshStatus("de tout le contenu de la liste de lecture", "new")
            End If

            countunread = 0
            'Récupération des identifiants unread et création du fichier articles unread
            requestparam = functions.WRequest(serverURL + "/", "POST", "api=xml&unread_item_ids&api_key=" & functions.APIKey)

            xmlfeed_read.LoadXml(requestparam)

            unread_items_ids = xmlfeed_read.DocumentElement.SelectSingleNode("unread_item_ids").InnerText

            'Ajout 06/08/2012 : si premier lancement, travailler sur les fichiers XML globaux, sinon, travailler sur les fichiers XML de la liste de lecture
            If firstLoad = "1" Then
                xmlfeed_read_fresh = xmlfeedread.Clone
            Else
                xmlfeed_read_fresh = TabListeLecture(0).xml
            End If

            'mise à jour de la valeur dans le TabListeLecture
            TabListeLectureFresh(0).nom = "read"
            TabListeLectureFresh(0).nbunread = "0"
            '// initialisation synchone des TabListeLecture
            TabListeLecture(0).nbunread = "0"
            TabListeLectureFresh(0).xml = xmlfeed_read_fresh

            'Récupération des articles unread et création du fichier articles unread

            If firstLoad = "1" Then
                xmlfeed_unread = xmlfeedunread.Clone
            Else
                xmlfeed_unread = functions.GetFeedXML(unread_items_ids, "unread")
            End If

            If unread_items_ids = "" Then
                countunread = 0
            Else
                countunread = xmlfeed_unread.DocumentElement.SelectNodes("items/item").Count
            End If

            'mise à jour de la valeur dans le TabListeLecture
            TabListeLectureFresh(1).nom = "unread"
            TabListeLectureFresh(1).nbunread = countunread
            '// initialisation synchone des TabListeLecture
            TabListeLecture(1).nbunread = countunread
            TabListeLectureFresh(1).xml = xmlfeed_unread

            'effacer les compteurs d'articles non lus pour chaque flux 
            For iLoop = 0 To UBound(TabGroupesFeeds)
                TabGroupesFeeds(iLoop).nbunread = 0
            Next

            'effacer les compteurs d'articles non lus pour chaque groupe
            For iLoop = 0 To UBound(TabGroupesAbos)
                TabGroupesAbos(iLoop).nbunread = 0
            Next

            If CDbl(countunread) > 0 Then

                nodeUnreads = xmlfeed_unread.DocumentElement.SelectNodes("items/item")
                'récupérer le flux et le groupe de l'article
                For Each node In nodeUnreads
                    If node.SelectSingleNode("is_read").InnerText = "0" Then
                        For iLoopFeed = 0 To UBound(TabGroupesFeeds)
                            If TabGroupesFeeds(iLoopFeed).id = node.SelectSingleNode("feed_id").InnerText Then
                                TabGroupesFeeds(iLoopFeed).nbunread = TabGroupesFeeds(iLoopFeed).nbunread + 1
                                Exit For
                            End If
                        Next

                        For iLoopGroup = 0 To UBound(TabGroupesAbos)
                            If TabGroupesAbos(iLoopGroup).id = node.SelectSingleNode("group_id").InnerText Then
                                TabGroupesAbos(iLoopGroup).nbunread = TabGroupesAbos(iLoopGroup).nbunread + 1
                                Exit For
                            End If
                        Next
                    End If
                Next
            End If

            'ajout 31/08/2013 : actualiser le LinkLabelAll Tag à l'instar du LinkLabelUnread
            TabListeLectureFresh(2).nom = "all"
            TabListeLectureFresh(2).nbunread = countunread
            '// initialisation synchone des TabListeLecture
            TabListeLecture(2).nbunread = countunread

            TabListeLectureFresh(2).xml = TabListeLectureFresh(0).xml.Clone

            nodeReads = TabListeLectureFresh(1).xml.DocumentElement.SelectNodes("items/item")
            For Each node In nodeReads
                Dim NodeTemp As XmlNode = TabListeLectureFresh(2).xml.ImportNode(node, True)
                TabListeLectureFresh(2).xml.DocumentElement.SelectSingleNode("items").AppendChild(NodeTemp)

            Next

            'mise à jour de la treeview et envoyer une notification
            If CDbl(countunread) > 0 Then

                If CDbl(countunread) = 1 Then
                    notifyicon.BalloonTipText = " 1 article non lu"
                    notifyicon.Text = " 1 article non lu"
                Else
                    notifyicon.BalloonTipText = countunread & " articles non lus"
                    notifyicon.Text = countunread & " articles non lus"
                End If

                nodeTree = functions.TreeviewGetNodeByPath(treeviewmenu, "\" & treeviewmenu.Nodes(0).Text & "\" & treeviewmenu.Nodes(0).Nodes(0).Text)
                nodeTree.NodeFont = New Font(treeviewmenu.Font, FontStyle.Bold)
                nodeTree.Text = treeviewmenu.Nodes(0).Nodes(0).Tag & " (" & countunread & ")"
            Else
                notifyicon.BalloonTipText = "Aucun article non lu"
                notifyicon.Text = "Aucun article non lu"

                nodeTree2 = functions.TreeviewGetNodeByPath(treeviewmenu, "\" & treeviewmenu.Nodes(0).Text & "\" & treeviewmenu.Nodes(0).Nodes(0).Text)
                nodeTree2.NodeFont = New Font(treeviewmenu.Font, FontStyle.Regular)
                nodeTree2.Text = treeviewmenu.Nodes(0).Nodes(0).Tag
            End If
            treeviewmenu.Refresh()

            For iLoop = 0 To UBound(TabGroupesAbos)
                If CDbl(TabGroupesAbos(iLoop).nbunread) > 0 Then
                    'rechercher le sous-noeud par son tag
                    nodeTree = functions.TreeviewGetNodeByTag(TreeViewMenu, TabGroupesAbos(iLoop).nom)

                    nodeTree.NodeFont = New Font(treeviewmenu.Font, FontStyle.Bold)
                    nodeTree.Text = TabGroupesAbos(iLoop).nom & " (" & TabGroupesAbos(iLoop).nbunread & ")"
                Else
                    nodeTree2 = functions.TreeviewGetNodeByTag(treeviewmenu, TabGroupesAbos(iLoop).nom)
                    nodeTree2.NodeFont = New Font(treeviewmenu.Font, FontStyle.Regular)
                    nodeTree2.Text = TabGroupesAbos(iLoop).nom
                End If
            Next

            For iLoop = 0 To UBound(TabGroupesFeeds)
                If CDbl(TabGroupesFeeds(iLoop).nbunread) > 0 Then
                    nodeTree = functions.TreeviewGetNodeByTag(treeviewmenu, TabGroupesFeeds(iLoop).nom)
                    nodeTree.NodeFont = New Font(treeviewmenu.Font, FontStyle.Bold)
                    nodeTree.Text = TabGroupesFeeds(iLoop).nom & " (" & TabGroupesFeeds(iLoop).nbunread & ")"
                Else
                    nodeTree2 = functions.TreeviewGetNodeByTag(treeviewmenu, TabGroupesFeeds(iLoop).nom)
                    nodeTree2.NodeFont = New Font(treeviewmenu.Font, FontStyle.Regular)
                    nodeTree2.Text = TabGroupesFeeds(iLoop).nom
                End If
            Next

            treeviewmenu.Refresh()

        Catch ex As Exception
            MessageBox.Show("Erreur lors de la mise à jour des compteurs. " & ex.Message)
        End Try

    End Sub

    Private Sub CollapseNodeFlux()

        If Not oNodeSelected Is Nothing Then

            If oNodeSelected.Parent.Tag <> TreeViewMenu.Nodes(1).Tag Then

                oNodeSelected.Parent.Collapse()

            End If

        End If


    End Sub


    Private Sub TreeViewMenu_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewMenu.AfterSelect
        If firstLoad = "0" Then TreeViewMenu_NodeMouseClick(sender, e.Node)
    End Sub

    Private Sub TreeViewMenu_NodeMouseClick(ByVal sender As Object, ByVal onode As System.Windows.Forms.TreeNode)

        'Si l'on a collapsé un node, garder en mémoire la liste de lecture pour gérer l'affichage du compteur
        Dim iLoop As Integer
        For iLoop = 0 To UBound(TabListeLectureFresh)
            If TabListeLectureFresh(iLoop).nbunread <> "" Then
                TabListeLecture(iLoop).nbunread = TabListeLectureFresh(iLoop).nbunread
                TabListeLecture(iLoop).xml = TabListeLectureFresh(iLoop).xml
                TabListeLectureFresh(iLoop).nbunread = ""
            End If
        Next

        Select Case onode.Tag

            Case TreeViewMenu.Nodes(0).Tag
                Exit Sub

            Case TreeViewMenu.Nodes(0).Nodes(0).Tag

                'Rétracter le node parent si c'est un flux
                CollapseNodeFlux()

                DoWaitRefresh()

                LinkLabelAll.Enabled = True
                LinkLabelUnread.Enabled = True

                Select Case LinkLabelAll.Font.Bold
                    Case "true"
                        DoList(TabListeLecture(2).xml, onode)

                    Case "false"
                        DoList(TabListeLecture(1).xml, onode)
                End Select

            Case TreeViewMenu.Nodes(0).Nodes(1).Tag

                'Rétracter le node parent si c'est un flux
                CollapseNodeFlux()
                DoWaitRefresh()

                LinkLabelAll.Enabled = False
                LinkLabelUnread.Enabled = False

                DoList(TabListeLecture(3).xml, onode)

            Case TreeViewMenu.Nodes(1).Tag

                'Rétracter le node parent si c'est un flux
                CollapseNodeFlux()

                'aucune action nécessaire

            Case Else

                'Si on a un node enfant affiché, alors collapse
                'Puis, définir le node SELECTIONNE, et donc si l'on veut collapse le node parent lorsqu'on va sur un autre parent
                If onode.Parent.IsExpanded And onode.Parent.Tag <> TreeViewMenu.Nodes(1).Tag Then
                    oNodeSelected = onode
                End If

                LinkLabelAll.Enabled = True
                LinkLabelUnread.Enabled = True

                DoWaitRefresh()

                Select Case LinkLabelAll.Font.Bold
                    Case "true"
                        DoList(TabListeLecture(2).xml, onode)

                    Case "false"
                        DoList(TabListeLecture(1).xml, onode)
                End Select

        End Select


    End Sub

    Private Sub DoList(ByVal ObjXml As XmlDocument, ByVal oNodeSelected As System.Windows.Forms.TreeNode)
        Dim tabFeedCell(,), tabFeedCellDate(,) As Models.Cell
        Dim cell_col1, cell_col2 As Cell
        Dim column1 As Models.ImageColumn
        Dim column2 As Models.TextColumn
        Dim htmlbeforecontent As String
        Dim htmlaftercontent As String
        Dim htmlcontent As String
        Dim htmlWebkit As String
        Dim iLoop As Integer
        Dim model As Models.TableModel
        Dim node, node_towork As XmlNode
        Dim nodeListaction As XmlNodeList
        Dim nodeListdisplay As XmlNodeList
        Dim iFeedName As String
        Dim iPubDate As String
        Dim iPubHour As String
        Dim iTitle As String
        Dim row_content As Models.Row
        Dim row_sub As Models.Row
        Dim tabDate() As Object
        Dim iDatePublication As Date
        Dim tempRead As XmlDocument
        Dim elementvalues, elementvaluesdate As Models.Cell

        cell_col1 = New Models.Cell()
        row_content = New Models.Row()
        row_sub = New Models.Row()
        tabDate = Nothing
        Dim SelectedIndex As String = "0"
        Dim towork_old As String = "0"
        Dim noWork As String = "0"
        Dim FoundRead As Integer = 0

        'récupérer le node TreeviewMenu
        'Si c'est le noeud racine
        'Si c'est un node / sous node, factoriser l'appel XML
        nodeListaction = ObjXml.DocumentElement.SelectNodes("items/item")
        iLoop = 0

        If oNodeSelected.Tag = TreeViewMenu.Nodes(0).Nodes(0).Tag Or oNodeSelected.Tag = TreeViewMenu.Nodes(0).Nodes(1).Tag Then
            towork_old = "1"
            iLoop = nodeListaction.Count

        Else
            For Each node In nodeListaction

                If oNodeSelected.Parent.Tag = TreeViewMenu.Nodes(1).Tag Then


                    If node.SelectSingleNode("group_name").InnerText = oNodeSelected.Tag Then
                        node_towork = ObjXml.CreateNode(XmlNodeType.Element, "towork", node.NamespaceURI)
                        node_towork.InnerText = "1"
                        node.AppendChild(node_towork)

                        iLoop = iLoop + 1

                    Else
                        node_towork = ObjXml.CreateNode(XmlNodeType.Element, "towork", node.NamespaceURI)
                        node_towork.InnerText = "0"
                        node.AppendChild(node_towork)

                    End If

                Else

                    If node.SelectSingleNode("feed_name").InnerText = oNodeSelected.Tag Then
                        node_towork = ObjXml.CreateNode(XmlNodeType.Element, "towork", node.NamespaceURI)
                        node_towork.InnerText = "1"
                        node.AppendChild(node_towork)

                        iLoop = iLoop + 1
                    Else
                        node_towork = ObjXml.CreateNode(XmlNodeType.Element, "towork", node.NamespaceURI)
                        node_towork.InnerText = "0"
                        node.AppendChild(node_towork)
                    End If
                End If
            Next

        End If

        ReDim TabListeElements(iLoop - 1)
        iLoop = 0


        For Each node In nodeListaction

            Try
                If towork_old = "0" Then

                    node_towork = node.SelectSingleNode("towork")
                    noWork = node_towork.InnerText
                    node.RemoveChild(node_towork)
                End If

                If (towork_old = "1") Or (towork_old = "0" And noWork = "1") Then

                    iPubDate = functions.UnixTimestampToDateTime(CLng(node.SelectSingleNode("created_on_time").InnerText)).ToString("f")

                    htmlStyle = "<style type=""text/css"">body {margin: 10px 20px 10px 20px; background-color: #f7f2e6; font-family: Segoe UI, Georgia, Times, serif;font-size: 11px;} a, a:visited, a:active {color: #665733;} h1 {font-family: Segoe UI, Helvetica, Arial, sans-serif; font-size: 16px; line-height: 1.5;} div.subtitle {font-family: Segoe UI, Helvetica, Arial, sans-serif;font-size: 11px; font-color: lightgrey; font-weight: bold}table.title {border:1px solid lightgrey; background-color: floralwhite; border-spacing: 10px; width:100%;}</style>"
                    htmlbeforecontent = "<html>" & htmlStyle & "<body><table class=""title""><tr><td><h1><a href=""http://www.instapaper.com/m?u=" _
                        & System.Net.WebUtility.HtmlEncode(node.SelectSingleNode("url").InnerText) & """>" & System.Net.WebUtility.HtmlEncode(node.SelectSingleNode("title").InnerText) & "</a></h1>" _
                        & "<div class=""subtitle"">" & System.Net.WebUtility.HtmlEncode(node.SelectSingleNode("feed_name").InnerText) & "<br/><i>" & System.Net.WebUtility.HtmlEncode(iPubDate) & "</i></div></td></tr></table><br/>"
                    htmlcontent = "<div>" & node.SelectSingleNode("html").InnerText & "</div>"
                    htmlaftercontent = "</body></html>"

                    htmlWebkit = htmlbeforecontent & htmlcontent & htmlaftercontent

                    TabListeElements(iLoop) = New ListeElements With {
                        .id = node.SelectSingleNode("id").InnerText,
                        .feed_id = node.SelectSingleNode("feed_id").InnerText,
                        .title = node.SelectSingleNode("title").InnerText,
                        .author = node.SelectSingleNode("author").InnerText,
                        .html = node.SelectSingleNode("html").InnerText,
                        .htmlWebkit = htmlWebkit,
                        .htmlbeforecontent = htmlbeforecontent,
                        .htmlcontent = htmlcontent,
                        .htmlaftercontent = htmlaftercontent,
                        .url = node.SelectSingleNode("url").InnerText,
                        .is_saved = node.SelectSingleNode("is_saved").InnerText,
                        .is_read = node.SelectSingleNode("is_read").InnerText,
                        .created_on_time = node.SelectSingleNode("created_on_time").InnerText,
                        .feed_name = node.SelectSingleNode("feed_name").InnerText,
                        .group_id = node.SelectSingleNode("group_id").InnerText,
                        .group_name = node.SelectSingleNode("group_name").InnerText
                    }

                    iLoop = iLoop + 1
                End If

            Catch ex As Exception
                MessageBox.Show("Erreur lors de la création de la liste de lecture. " & ex.Message)
            End Try

        Next

        'trier la liste par date
        Array.Sort(TabListeElements)

        If TabListeElements.Count > 0 Then ReDim tabFeedCell(UBound(TabListeElements), 1), tabFeedCellDate(UBound(TabListeElements), 1)

        'Modification du 9 Avril 2012 : générer deux tableaux supplémentaires qui vont stocker la première ligne (faux article avec date pour tri secondaire) 
        'ainsi que la valeur de la date de tri
        For iLoop = 0 To TabListeElements.Count - 1

            iFeedName = TabListeElements(iLoop).feed_name

            iDatePublication = functions.UnixTimestampToDateTime(CLng(TabListeElements(iLoop).created_on_time))
            iPubDate = iDatePublication.ToString("d")

            iPubHour = iDatePublication.ToString("t")
            iTitle = TabListeElements(iLoop).title & Environment.NewLine & iPubHour & " - " & iFeedName

            elementvaluesdate = New Models.Cell
            With elementvaluesdate
                .Text = iDatePublication.ToString("dddd") & " " & iDatePublication.ToString("M")
                .Tag = "date"
                .BackColor = Color.LightYellow
                .Font = New Font(MultiList.Font.Name, 9, FontStyle.Regular)
                .WordWrap = True
                .Editable = False

            End With

            elementvalues = New Models.Cell
            With elementvalues
                .Text = iTitle
                .Tag = TabListeElements(iLoop).id
                .WordWrap = True
                .Editable = False
                .BackColor = Color.AliceBlue

                If TabListeElements(iLoop).is_read = "0" Then
                    .Font = New Font(MultiList.Font.Name, 8, FontStyle.Bold)

                Else
                    .Font = New Font(MultiList.Font.Name, 8, FontStyle.Regular)
                End If

            End With

            If oNodeSelected.Tag = TreeViewMenu.Nodes(0).Nodes(1).Tag Then
                'Si c'est la liste des articles sauvegardés
                cell_col1 = New Models.Cell("", ImageList.Images(0))

            Else
                'Sinon, regarder si un élément est déjà un élément sauvegardé
                tempRead = TabListeLecture(3).xml

                nodeListdisplay = tempRead.DocumentElement.SelectNodes("items/item")
                FoundRead = 0
                For Each nodeItem As XmlNode In nodeListdisplay
                    If nodeItem.SelectSingleNode("id").InnerText = TabListeElements(iLoop).id Then
                        cell_col1 = New Models.Cell("", ImageList.Images(0))
                        FoundRead = 1
                        Exit For
                    End If
                Next
                If FoundRead = 0 Then
                    cell_col1 = New Models.Cell()
                End If

            End If

            ReDim Preserve tabDate(iLoop)

            tabFeedCellDate(iLoop, 0) = New Models.Cell
            tabFeedCell(iLoop, 0) = cell_col1
            tabFeedCell(iLoop, 1) = elementvalues
            tabFeedCellDate(iLoop, 1) = elementvaluesdate

            'tabDate contient les données pour le tri des lignes de date
            tabDate(iLoop) = iPubDate

            MultiList.Refresh()
        Next


        'supprimer toutes les lignes de la liste
        MultiList.BeginUpdate()
        MultiList.Clear()

        column1 = New Models.ImageColumn("", 20)
        column2 = New Models.TextColumn("", MultiList.Width - 45)

        MultiList.ColumnModel = New Models.ColumnModel(New Models.Column() {column1, column2})

        model = New Models.TableModel()
        MultiList.TableModel = model

        'Si le tableau de contenu est vide = aucun résultat dans les articles : ajouter un article et une seule cellule de contenu avec le texte "vide"
        If tabFeedCell Is Nothing Then
            cell_col2 = New Models.Cell

            With cell_col2
                .WordWrap = True
                .Editable = False
                .Text = "Cette vue ne contient aucun article." & Environment.NewLine & "Veuillez sélectionner une autre catégorie d'articles."
            End With

            row_content.Cells.Add(New Models.Cell)
            row_content.Cells.Add(cell_col2)
            MultiList.TableModel.Rows.Add(row_content)

            WebKitBrowser.OpenDocument(AppDomain.CurrentDomain.BaseDirectory & "ressources\reader-start.html")
            LinkLabelReadStatus.Visible = False
            LinkLabelStar.Visible = False
            LinkLabelReadability.Visible = False
            LinkLabelUnread.Enabled = False
            MultiList.EndUpdate()

        Else

            'traiter le tableau qui contient en fait deux tableaux : le tableau des NODES et le tableau des ARTICLES
            For iLoop = UBound(tabFeedCell) To 0 Step -1

                'Modification 09/04/2012 : ajouter un vrai article avec date au sein du contenu de la liste de lecture  
                If iLoop = UBound(tabFeedCell) Then
                    row_content = New Models.Row()
                    row_content.Cells.Add(tabFeedCellDate(iLoop, 1))
                    row_content.Tag = "date"
                    MultiList.TableModel.Rows.Add(row_content)
                Else
                    If tabDate(iLoop + 1) <> tabDate(iLoop) Then
                        row_content = New Models.Row()
                        row_content.Cells.Add(tabFeedCellDate(iLoop, 1))
                        row_content.Tag = "date"
                        MultiList.TableModel.Rows.Add(row_content)
                    End If
                End If


                'Ajouter les cellules et articles restants classiques
                row_sub = New Models.Row()
                row_sub.Cells.Add(tabFeedCell(iLoop, 0))
                row_sub.Cells.Add(tabFeedCell(iLoop, 1))
                row_sub.Tag = "article"
                row_content.SubRows.Add(row_sub)

                'sélectionner par défaut une ligne non marquée comme lue
                If TabListeElements(iLoop).is_read = "0" Then
                    SelectedIndex = iLoop
                End If

            Next

            LinkLabelAll.Visible = True
            LinkLabelUnread.Visible = True


            MultiList.TableModel.Selections.SelectCell(New CellPos With {.Row = SelectedIndex, .Column = 1})
            MultiList.EndUpdate()

        End If

    End Sub

    Private Sub DoWaitRefresh()
        Dim column1 As Models.ImageColumn
        Dim column2 As Models.TextColumn
        Dim model As Models.TableModel
        Dim row_content As Models.Row
        Dim cell_col2 As Cell

        row_content = New Models.Row()
        cell_col2 = New Models.Cell
        With cell_col2
            .WordWrap = True
            .Editable = False
            .Text = "Chargement des données en cours..." & Environment.NewLine & "Cette opération ne devrait durer que quelques secondes."
        End With

        MultiList.BeginUpdate()
        MultiList.Clear()

        column1 = New Models.ImageColumn("", 20)
        column2 = New Models.TextColumn("", MultiList.Width - 45)

        MultiList.ColumnModel = New Models.ColumnModel(New Models.Column() {column1, column2})

        model = New Models.TableModel()
        MultiList.TableModel = model

        row_content.Cells.Add(New Models.Cell)
        row_content.Cells.Add(cell_col2)
        MultiList.TableModel.Rows.Add(row_content)
        MultiList.EndUpdate()

    End Sub

    Private Sub DoWaitRefreshStatus(ByVal theTag As String, ByVal theStatus As String)
        Dim row_content As Models.Row
        Dim cell_col2 As Cell

        row_content = New Models.Row()

        If theStatus = "new" Then
            cell_col2 = New Models.Cell
            With cell_col2
                .WordWrap = True
                .Editable = False
                .Font = New Font(MultiList.Font.Name, 8, FontStyle.Bold)
                .Text = "Chargement " & theTag & " en cours..."
            End With

            row_content.Tag = theTag
            row_content.Cells.Add(New Models.Cell)
            row_content.Cells.Add(cell_col2)
            MultiList.TableModel.Rows.Add(row_content)
        Else
            Dim i As Integer
            For i = 0 To MultiList.RowCount - 1
                If MultiList.TableModel.Rows(i).Tag = theTag Then
                    Dim cell_col3 As Cell
                    cell_col3 = New Models.Cell
                    With cell_col3
                        .WordWrap = True
                        .Editable = False
                        .Font = New Font(MultiList.Font.Name, 8, FontStyle.Regular)
                        .Text = "Chargement " & theTag & " terminé."
                    End With

                    row_content.Tag = theTag
                    row_content.Cells.Add(New Models.Cell)
                    row_content.Cells.Add(cell_col3)
                    MultiList.TableModel.Rows.Add(row_content)
                    Exit For
                End If
            Next
        End If

        MultiList.Refresh()
    End Sub

    Private Sub MultiList_SelectionChanged(ByVal sender As Object, ByVal e As XPTable.Events.SelectionEventArgs) Handles MultiList.SelectionChanged
        Dim iLoop As Integer
        'Cas où la liste est vide
        If MultiList.TableModel.Rows.Count = 0 Then
            'rien à faire, pas de sélection possible
        Else

            If e.OldSelectedIndicies(0) <> e.NewSelectedIndicies(0) Then
                'vérifier que la cellule active n'est pas une cellule de date
                Dim htmlContent As String = ""
                url_navigation = ""

                If e.TableModel.Selections.SelectedItems(0).Tag = "date" Then
                    LinkLabelReadStatus.Visible = False
                    LinkLabelStar.Visible = False
                    LinkLabelReadability.Visible = False
                Else
                    LinkLabelReadStatus.Visible = True
                    LinkLabelStar.Visible = True
                    LinkLabelReadability.Visible = True
                    'retrouver la valeur de l'élément dans le tableau des articles
                    For iLoop = 0 To UBound(TabListeElements)
                        If TabListeElements(iLoop).id = e.TableModel.Selections.SelectedItems(0).Cells(1).Tag Then

                            htmlContent = TabListeElements(iLoop).htmlWebkit
                            url_navigation = TabListeElements(iLoop).url
                            Exit For
                        End If
                    Next

                    WebKitBrowser.DocumentText = htmlContent
                    WebKitBrowser.AccessibleDescription = url_navigation
                End If
            End If
        End If

    End Sub

    Private Sub WebKitBrowser_Navigating(ByVal sender As Object, ByVal e As WebKit.WebKitBrowserNavigatingEventArgs) Handles WebKitBrowser.Navigating
        LabelEtat.Font = New Font(Me.Font, FontStyle.Bold)
        LabelEtat.Text = "Chargement de la page..."

    End Sub


    Private Sub WebKitBrowser_Navigated(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatedEventArgs) Handles WebKitBrowser.Navigated
        Dim connstr As String = ""
        Dim iLoop As Integer
        Dim updateArticle As String
        If firstLoad = "0" Then

            LabelChoix.Visible = False

            LabelEtat.Font = New Font(Me.Font, FontStyle.Regular)
            LabelEtat.Text = "Page chargée."

            If MultiList.TableModel.Rows.Count > 1 Then
                LinkLabelReadStatus.Visible = True
                LinkLabelStar.Visible = True
                LinkLabelReadability.Visible = True

                'retrouver la valeur de l'élément dans le tableau des articles

                For iLoop = 0 To UBound(TabListeElements)
                    If TabListeElements(iLoop).id = MultiList.TableModel.Selections.SelectedItems(0).Cells(1).Tag Then
                        connstr = TabListeElements(iLoop).url
                        Exit For
                    End If
                Next


                If connstr = WebKitBrowser.AccessibleDescription Then

                    If MultiList.TableModel.Selections.SelectedItems(0).Cells(1).Font.Bold Then
                        updateArticle = functions.ChangeArticleState(MultiList.TableModel.Selections.SelectedItems(0).SelectedItems(0).Tag, "read")
                        If updateArticle = "OK" Then
                            updateEntryStatus(MultiList.TableModel.Selections.SelectedItems(0).SelectedItems(0).Tag, "read")
                        End If
                    Else
                        LinkLabelReadStatus.Text = "Marquer non lu"
                    End If

                    If MultiList.TableModel.Selections.SelectedItems(0).Cells(0).Image IsNot Nothing Then
                        LinkLabelStar.Text = "Marquer non sauvegardé"
                    Else
                        LinkLabelStar.Text = "Marquer sauvegardé"
                    End If
                End If

                TimerStatut.Start()
            End If

        End If


    End Sub

    Private Sub MultiList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MultiList.KeyDown
        'Saisie du raccourci pour ouvrir dans Instapaper
        If WebKitBrowser.AccessibleDescription <> "" And e.KeyCode = Keys.I Then
            WebKitBrowser.Navigate("http://www.instapaper.com/m?u=" & WebKitBrowser.AccessibleDescription)
        End If

        If WebKitBrowser.AccessibleDescription <> "" And e.KeyCode = Keys.L Then
            LinkLabelReadStatus_LinkClicked(sender, Nothing)
        End If

        If WebKitBrowser.AccessibleDescription <> "" And e.KeyCode = Keys.R Then
            LinkLabelReadability_LinkClicked(sender, Nothing)
        End If

        If WebKitBrowser.AccessibleDescription <> "" And e.KeyCode = Keys.S Then
            LinkLabelStar_LinkClicked(sender, Nothing)
        End If
    End Sub

    Private Sub LinkLabelReadability_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelReadability.LinkClicked
        Dim jsondata As String
        Dim requestparam As String

        LabelEtat.Font = New Font(Me.Font, FontStyle.Bold)
        LabelEtat.Text = "Chargement de la page..."

        Dim jsonarray As JArray
        requestparam = functions.WRequest(My.Settings.ReadabilityURL, "GET", "url=" & System.Net.WebUtility.UrlEncode(WebKitBrowser.AccessibleDescription) & "&token=" & readabilitytoken)
        Try
            jsondata = "[" & requestparam & "]"
            jsonarray = JArray.Parse(jsondata)

            Dim readcontent As String = jsonarray(0)("content").ToString

            'reconstruire un fichier "presque" propre grâce à la dernière version
            For iLoop = 0 To UBound(TabListeElements)
                If TabListeElements(iLoop).url = WebKitBrowser.AccessibleDescription Then
                    WebKitBrowser.DocumentText = TabListeElements(iLoop).htmlbeforecontent & readcontent & TabListeElements(iLoop).htmlaftercontent
                    Exit For
                End If
            Next

        Catch ex As Exception
            MessageBox.Show("Impossible de parser cet article. " & ex.Message)
        End Try


        LabelEtat.Font = New Font(Me.Font, FontStyle.Regular)
        LabelEtat.Text = "Page chargée."
        TimerStatut.Start()

    End Sub

    Private Sub TimerStatut_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerStatut.Tick
        LabelEtat.Text = ""
        TimerStatut.Stop()
    End Sub

    Private Sub LinkLabelReadStatus_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelReadStatus.LinkClicked
        Dim connstr As String = ""
        Dim updateArticle As String
        'Recherche du lien dans la collection de la liste de lecture
        Dim iLoop As Integer


        For iLoop = 0 To UBound(TabListeElements)
            If TabListeElements(iLoop).id = MultiList.TableModel.Selections.SelectedItems(0).Cells(1).Tag Then
                connstr = TabListeElements(iLoop).url
                Exit For
            End If
        Next

        If LinkLabelReadStatus.Text = "Marquer lu" Then
            'comparer pour voir si on est toujours sur la chaine connexion = AccessibleDescription
            If connstr = WebKitBrowser.AccessibleDescription Then
                'test supplémentaire : voir si on est au statut marquer catégorie = lu
                If MultiList.TableModel.Selections.SelectedItems(0).Cells(1).Font.Bold Then
                    updateArticle = functions.ChangeArticleState(MultiList.TableModel.Selections.SelectedItems(0).Cells(1).Tag, "read")

                    If updateArticle = "OK" Then
                        updateEntryStatus(MultiList.TableModel.Selections.SelectedItems(0).Cells(1).Tag, "read")
                    End If
                End If
            End If
        Else
            If connstr = WebKitBrowser.AccessibleDescription Then
                'test supplémentaire : voir si on est au statut marquer catégorie = lu

                If Not MultiList.TableModel.Selections.SelectedItems(0).Cells(1).Font.Bold Then
                    updateArticle = functions.ChangeArticleState(MultiList.TableModel.Selections.SelectedItems(0).Cells(1).Tag, "unread")

                    If updateArticle = "OK" Then
                        updateEntryStatus(MultiList.TableModel.Selections.SelectedItems(0).Cells(1).Tag, "unread")
                    End If
                End If
            End If
        End If

    End Sub

    Private Sub LinkLabelStar_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelStar.LinkClicked
        Dim connstr As String = ""
        Dim updateArticle As String
        Dim iLoop As Integer

        For iLoop = 0 To UBound(TabListeElements)
            If TabListeElements(iLoop).id = MultiList.TableModel.Selections.SelectedItems(0).Cells(1).Tag Then
                connstr = TabListeElements(iLoop).url
                Exit For
            End If
        Next

        If LinkLabelStar.Text = "Marquer sauvegardé" Then
            'comparer pour voir si on est toujours sur la chaine connexion = AccessibleDescription
            If connstr = WebKitBrowser.AccessibleDescription Then
                If MultiList.TableModel.Selections.SelectedItems(0).Cells(0).Image Is Nothing Then
                    updateArticle = functions.ChangeArticleState(MultiList.TableModel.Selections.SelectedItems(0).Cells(1).Tag, "saved")

                    If updateArticle = "OK" Then
                        updateEntryStatus(MultiList.TableModel.Selections.SelectedItems(0).Cells(1).Tag, "saved")
                    End If
                End If
            End If
        Else
            If connstr = WebKitBrowser.AccessibleDescription Then
                If MultiList.TableModel.Selections.SelectedItems(0).Cells(0).Image IsNot Nothing Then
                    updateArticle = functions.ChangeArticleState(MultiList.TableModel.Selections.SelectedItems(0).Cells(1).Tag, "unsaved")

                    If updateArticle = "OK" Then
                        updateEntryStatus(MultiList.TableModel.Selections.SelectedItems(0).Cells(1).Tag, "unsaved")
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub updateEntryStatus(ByVal entryTag As Object, ByVal status As Object)
        Dim xmlNode_isread As XmlNode
        Dim entryNode As XmlNode
        Dim objxmlClone As XmlDocument
        Dim Index As Integer
        Dim url As String
        Dim objXml As XmlNodeList
        Dim objXmlItem As XmlNode
        Dim objCount As String
        Dim CAF As String

        Try
            'déterminer si on est sur la liste des sauvegardés ou tous les éléments (utiliser pour cela le NODE Treeview et son tag)


            'adapter cela avec le fait que l'on peut avoir marquer comme lu : on doit descendre les compteurs
            If TreeViewMenu.SelectedNode.Tag = TreeViewMenu.Nodes(0).Nodes(1).Tag Then

                Index = 3
                objxmlClone = TabListeLecture(3).xml
                objCount = TabListeLecture(3).nbunread

            Else

                Index = 2
                objxmlClone = TabListeLecture(2).xml
                objCount = TabListeLecture(2).nbunread


            End If
            'effacer Url utilisé lors de l'ouverture d'un navigateur Instapaper
            url = ""

            Select Case status
                Case "read"

                    'aller rechercher l'entrée dans l'Xml source par la clé
                    objXml = objxmlClone.DocumentElement.SelectNodes("items/item")
                    LinkLabelReadStatus.Text = "Marquer non lu"

                    'Changer la font en read 
                    MultiList.TableModel.Selections.SelectedItems(0).Cells(1).Font = New Font(MultiList.Font.Name, 8, FontStyle.Regular)

                    For Each objXmlItem In objXml
                        If objXmlItem.SelectSingleNode("id").InnerText = entryTag Then

                            'créer un sélecteur is_read
                            xmlNode_isread = objXmlItem.SelectSingleNode("is_read")

                            'changer la valeur de is_read
                            entryNode = objxmlClone.CreateNode(XmlNodeType.Element, "is_read", xmlNode_isread.NamespaceURI)
                            entryNode.InnerText = "1"

                            objXmlItem.ReplaceChild(entryNode, xmlNode_isread)

                            url = objXmlItem.SelectSingleNode("feed_url").InnerText
                            Exit For
                        End If
                    Next

                    'mise à jour du statut read dans les autres xml de la liste de lecture
                    If Index <> 3 Then

                        'Vérifier que l'on est pas déjà en train de travailler sur une liste d'articles "read"
                        'trouver le node correspondant à l'article au sein des deux noeuds parents
                        Dim cellParent As String = MultiList.TableModel.Selections.SelectedItems(0).Cells(1).Text
                        Dim next_line = cellParent.IndexOf(Environment.NewLine) + 1

                        Dim full_line As String = cellParent.Substring(next_line, cellParent.Length - next_line)
                        full_line = full_line.Substring(full_line.IndexOf(" - ") + 3, full_line.Length - full_line.IndexOf(" - ") - 3)
                        Dim oNodeFlux As TreeNode = functions.TreeviewGetNodeByTag(TreeViewMenu, full_line)
                        'on est obligés de chercher le sous-noeud flux par son nom qui est unique, ce qui est problématique pour les flux contenus dans plusieurs groupes

                        If oNodeFlux.Tag = "" Then
                            Exit Sub
                        End If
                        'Rétablir les compteurs unread et read 
                        Dim NodeFluxText As String = oNodeFlux.Text
                        CAF = NodeFluxText.Substring(InStr(NodeFluxText, "("), InStr(NodeFluxText, ")") - InStr(NodeFluxText, "(") - 1)
                        'retirer 1 à la valeur puisqu'on change le statut de l'article = 1
                        If CAF = "1" Then
                            oNodeFlux.Text = oNodeFlux.Tag
                            oNodeFlux.NodeFont = New Font(treeviewmenu.Font, FontStyle.Regular)
                        Else
                            oNodeFlux.Text = oNodeFlux.Tag & " (" & CAF - 1 & ")"
                        End If

                        'rechercher le noeud parent Groupe
                        If Not oNodeFlux.Parent.Parent Is Nothing AndAlso oNodeFlux.Parent.Tag <> "" Then


                            Dim oNodeGroup As TreeNode = oNodeFlux.Parent
                            Dim NodeGroupText As String = oNodeGroup.Text
                            'retirer 1 à la valeur puisqu'on change le statut de l'article = 1
                            CAF = NodeGroupText.Substring(InStr(NodeGroupText, "("), InStr(NodeGroupText, ")") - InStr(NodeGroupText, "(") - 1)
                            If CAF = "1" Then
                                oNodeGroup.Text = oNodeGroup.Tag
                                oNodeGroup.NodeFont = New Font(treeviewmenu.Font, FontStyle.Regular)
                            Else
                                oNodeGroup.Text = oNodeGroup.Tag & " (" & CAF - 1 & ")"
                            End If
                        End If

                        'Puis changer la valeur du noeud parent Tous Les Articles
                        CAF = objCount

                        If CAF = "1" Then
                            TreeViewMenu.Nodes(0).Nodes(0).Text = TreeViewMenu.Nodes(0).Nodes(0).Tag
                            TreeViewMenu.Nodes(0).Nodes(0).NodeFont = New Font(treeviewmenu.Font, FontStyle.Regular)
                        Else
                            TreeViewMenu.Nodes(0).Nodes(0).Text = TreeViewMenu.Nodes(0).Nodes(0).Tag & " (" & CAF - 1 & ")"
                        End If


                        'retirer 1 à la valeur puisqu'on change le statut de l'article = 1
                        TabListeLecture(Index).nbunread = CDbl(objCount) - 1

                        Dim countunread As String = CDbl(objCount) - 1
                        If CDbl(countunread) = 0 Then
                            notifyicon.BalloonTipText = "Aucun article non lu"
                            notifyicon.Text = "Aucun article non lu"
                        ElseIf CDbl(countunread) = 1 Then
                            notifyicon.BalloonTipText = " 1 article non lu"
                            notifyicon.Text = " 1 article non lu"
                        Else
                            notifyicon.BalloonTipText = countunread & " articles non lus"
                            notifyicon.Text = countunread & " articles non lus"
                        End If

                        objXml = TabListeLecture(2).xml.DocumentElement.SelectNodes("items/item")
                        For Each objXmlItem In objXml

                            If objXmlItem.SelectSingleNode("id").InnerText = entryTag Then
                                'créer un sélecteur is_read
                                xmlNode_isread = objXmlItem.SelectSingleNode("is_read")

                                'changer la valeur de is_read
                                xmlNode_isread.InnerText = "1"

                                entryNode = TabListeLecture(0).xml.ImportNode(objXmlItem, True)
                                TabListeLecture(0).xml.DocumentElement.SelectSingleNode("items").AppendChild(entryNode)

                                url = objXmlItem.SelectSingleNode("feed_url").InnerText
                                Exit For

                            End If
                        Next

                        objXml = TabListeLecture(1).xml.DocumentElement.SelectNodes("items/item")

                        For Each objXmlItemTemp As XmlNode In objXml
                            If objXmlItemTemp.SelectSingleNode("id").InnerText = entryTag Then
                                objXmlItemTemp.ParentNode.RemoveChild(objXmlItemTemp)
                                Exit For
                            End If
                        Next

                    End If

                Case "unread"

                    'aller rechercher l'entrée dans l'Xml source par la clé
                    objXml = objxmlClone.DocumentElement.SelectNodes("items/item")
                    LinkLabelReadStatus.Text = "Marquer lu"

                    'Changer la font en unread 
                    MultiList.TableModel.Selections.SelectedItems(0).Cells(1).Font = New Font(MultiList.Font.Name, 8, FontStyle.Bold)

                    For Each objXmlItem In objXml
                        If objXmlItem.SelectSingleNode("id").InnerText = entryTag Then

                            'créer un sélecteur is_read
                            xmlNode_isread = objXmlItem.SelectSingleNode("is_read")

                            'changer la valeur de is_read
                            entryNode = objxmlClone.CreateNode(XmlNodeType.Element, "is_read", xmlNode_isread.NamespaceURI)
                            entryNode.InnerText = "0"

                            xmlNode_isread.ParentNode.ReplaceChild(entryNode, xmlNode_isread)

                            url = objXmlItem.SelectSingleNode("feed_url").InnerText
                            Exit For
                        End If
                    Next


                    If Index <> 3 Then
                        'Vérifier que l'on est pas déjà en train de travailler sur une liste d'articles "read"
                        'trouver le node correspondant à l'article au sein des deux noeuds parents
                        Dim cellParent As String = MultiList.TableModel.Selections.SelectedItems(0).Cells(1).Text
                        Dim next_line = cellParent.IndexOf(Environment.NewLine) + 1

                        Dim full_line As String = cellParent.Substring(next_line, cellParent.Length - next_line)

                        full_line = full_line.Substring(full_line.IndexOf(" - ") + 3, full_line.Length - full_line.IndexOf(" - ") - 3)
                        Dim oNodeFlux As TreeNode = functions.TreeviewGetNodeByTag(TreeViewMenu, full_line)
                        'on est obligés de chercher le sous-noeud flux par son nom qui est unique, ce qui est problématique pour les
                        'flux contenus dans plusieurs groupes

                        If oNodeFlux.Tag = "" Then
                            Exit Sub
                        End If

                        'Rétablir les compteurs unread et read 
                        'récupérer la valeur du compteur du noeud flux dans l'arborescence
                        Dim NodeFluxText As String = oNodeFlux.Text

                        'Vérifier si le compteur est déjà affiché sur la Treeview
                        If Not oNodeFlux.NodeFont.Bold Then
                            oNodeFlux.Text = oNodeFlux.Tag & " (1)"
                            oNodeFlux.NodeFont = New Font(treeviewmenu.Font, FontStyle.Bold)
                        Else
                            CAF = NodeFluxText.Substring(InStr(NodeFluxText, "("), InStr(NodeFluxText, ")") - InStr(NodeFluxText, "(") - 1)
                            'ajouter 1 à la valeur puisqu'on change le statut de l'article = 0
                            oNodeFlux.Text = oNodeFlux.Tag & " (" & CAF + 1 & ")"
                        End If

                        'rechercher le noeud parent Groupe
                        If Not oNodeFlux.Parent.Parent Is Nothing AndAlso oNodeFlux.Parent.Tag <> "" Then
                            Dim oNodeGroup As TreeNode = oNodeFlux.Parent
                            Dim NodeGroupText As String = oNodeGroup.Text

                            'Vérifier si le compteur est déjà affiché sur la Treeview
                            If Not oNodeGroup.NodeFont.Bold Then
                                oNodeGroup.Text = oNodeGroup.Tag & " (1)"
                                oNodeGroup.NodeFont = New Font(treeviewmenu.Font, FontStyle.Bold)
                            Else
                                CAF = NodeGroupText.Substring(InStr(NodeGroupText, "("), InStr(NodeGroupText, ")") - InStr(NodeGroupText, "(") - 1)
                                'ajouter 1 à la valeur puisqu'on change le statut de l'article = 0
                                oNodeGroup.Text = oNodeGroup.Tag & " (" & CAF + 1 & ")"
                            End If

                        End If

                        'Puis changer la valeur du noeud parent Tous Les Articles
                        CAF = objCount

                        If CAF = "0" Then
                            TreeViewMenu.Nodes(0).Nodes(0).Text = TreeViewMenu.Nodes(0).Nodes(0).Tag & " (1)"
                            TreeViewMenu.Nodes(0).Nodes(0).NodeFont = New Font(treeviewmenu.Font, FontStyle.Bold)
                        Else
                            TreeViewMenu.Nodes(0).Nodes(0).Text = TreeViewMenu.Nodes(0).Nodes(0).Tag & " (" & CAF + 1 & ")"
                        End If

                        'ajouter 1 à la valeur puisqu'on change le statut de l'article = 0
                        TabListeLecture(Index).nbunread = CDbl(objCount) + 1

                        Dim countunread As String = CDbl(objCount) + 1
                        If CDbl(countunread) = 1 Then
                            notifyicon.BalloonTipText = " 1 article non lu"
                            notifyicon.Text = " 1 article non lu"
                        Else
                            notifyicon.BalloonTipText = countunread & " articles non lus"
                            notifyicon.Text = countunread & " articles non lus"
                        End If

                        objXml = TabListeLecture(2).xml.DocumentElement.SelectNodes("items/item")
                        For Each objXmlItem In objXml

                            If objXmlItem.SelectSingleNode("id").InnerText = entryTag Then

                                'créer un sélecteur is_read
                                xmlNode_isread = objXmlItem.SelectSingleNode("is_read")

                                'changer la valeur de is_read
                                xmlNode_isread.InnerText = "0"

                                entryNode = TabListeLecture(1).xml.ImportNode(objXmlItem, True)
                                TabListeLecture(1).xml.DocumentElement.SelectSingleNode("items").AppendChild(entryNode)

                                url = objXmlItem.SelectSingleNode("feed_url").InnerText
                                Exit For

                            End If
                        Next

                        objXml = TabListeLecture(0).xml.DocumentElement.SelectNodes("items/item")

                        For Each objXmlItemTemp As XmlNode In objXml
                            If objXmlItemTemp.SelectSingleNode("id").InnerText = entryTag Then
                                objXmlItemTemp.ParentNode.RemoveChild(objXmlItemTemp)
                                Exit For
                            End If
                        Next

                    End If

                Case "saved"


                    LinkLabelStar.Text = "Marquer non sauvegardé"

                    'Changer l'image en saved 

                    MultiList.TableModel.Selections.SelectedItems(0).Cells(0).Image = ImageList.Images(0)

                    'compter les éléments sauvegardés 
                    CAF = TabListeLecture(3).nbunread

                    If CAF = "0" Then
                        TreeViewMenu.Nodes(0).Nodes(1).Text = TreeViewMenu.Nodes(0).Nodes(1).Tag & " (1)"
                    Else
                        TreeViewMenu.Nodes(0).Nodes(1).Text = TreeViewMenu.Nodes(0).Nodes(1).Tag & " (" & CAF + 1 & ")"
                    End If


                    TabListeLecture(3).nbunread = CDbl(CAF) + 1

                    'mise à jour du statut saved dans les autres xml de la liste de lecture

                    objXml = TabListeLecture(2).xml.DocumentElement.SelectNodes("items/item")
                    For Each objXmlItem In objXml
                        If objXmlItem.SelectSingleNode("id").InnerText = entryTag Then
                            'créer un sélecteur is_saved
                            xmlNode_isread = objXmlItem.SelectSingleNode("is_saved")

                            'changer la valeur de is_saved
                            xmlNode_isread.InnerText = "1"

                            entryNode = TabListeLecture(3).xml.ImportNode(objXmlItem, True)
                            TabListeLecture(3).xml.DocumentElement.SelectSingleNode("items").AppendChild(entryNode)

                            url = objXmlItem.SelectSingleNode("feed_url").InnerText
                            Exit For
                        End If
                    Next

                Case "unsaved"


                    LinkLabelStar.Text = "Marquer sauvegardé"

                    'Changer l'image en unsaved 
                    MultiList.TableModel.Selections.SelectedItems(0).Cells(0).Image = Nothing

                    'compter les éléments sauvegardés 
                    CAF = TabListeLecture(3).nbunread

                    If CAF = "1" Then
                        TreeViewMenu.Nodes(0).Nodes(1).Text = TreeViewMenu.Nodes(0).Nodes(1).Tag
                    Else
                        TreeViewMenu.Nodes(0).Nodes(1).Text = TreeViewMenu.Nodes(0).Nodes(1).Tag & " (" & CAF - 1 & ")"
                    End If
                    TabListeLecture(3).nbunread = CDbl(CAF) - 1

                    objXml = TabListeLecture(3).xml.DocumentElement.SelectNodes("items/item")

                    For Each objXmlItemTemp As XmlNode In objXml
                        If objXmlItemTemp.SelectSingleNode("id").InnerText = entryTag Then
                            objXmlItemTemp.ParentNode.RemoveChild(objXmlItemTemp)
                            Exit For
                        End If
                    Next

                    'mise à jour du statut saved dans les autres xml de la liste de lecture

                    objXml = TabListeLecture(2).xml.DocumentElement.SelectNodes("items/item")
                    For Each objXmlItem In objXml
                        If objXmlItem.SelectSingleNode("id").InnerText = entryTag Then
                            'créer un sélecteur is_saved
                            xmlNode_isread = objXmlItem.SelectSingleNode("is_saved")

                            'changer la valeur de is_saved
                            xmlNode_isread.InnerText = "0"

                            Exit For
                        End If
                    Next

            End Select

        Catch ex As Exception
            MessageBox.Show("Erreur lors de la mise à jour des compteurs. " & ex.Message)

        End Try

    End Sub

    Public Class ListeElements
        Implements IComparable
        Public id As String
        Public feed_id As String
        Public title As String
        Public author As String

        Public html As String
        Public htmlbeforecontent As String
        Public htmlcontent As String
        Public htmlaftercontent As String
        Public htmlWebkit As String

        Public url As String

        Public is_saved As String
        Public is_read As String
        Public created_on_time As String

        Public feed_name As String
        Public group_id As String
        Public group_name As String

        Public Function CompareTo(ByVal obj As Object) As Integer _
                           Implements IComparable.CompareTo
            Dim other As ListeElements = CType(obj, ListeElements)
            CompareTo = Me.created_on_time.CompareTo(other.created_on_time)
        End Function

    End Class

    Public Structure GroupesAbos
        Dim id As String
        Dim nom As String
        Dim nbunread As String
    End Structure

    Public Structure GroupesFlux
        Dim id_groupe As String
        Dim id As String
        Dim nom As String
        Dim url As String
        Dim nbunread As String
    End Structure

    Public Structure ListeLecture
        Dim nom As String
        Dim nbunread As String
        Dim xml As XmlDocument
    End Structure


End Class
End Namespace
