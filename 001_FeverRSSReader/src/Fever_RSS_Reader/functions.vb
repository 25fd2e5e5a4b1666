Imports System.IO
Imports System.Xml
Imports System.Text
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json.Linq
Imports System.Net
Imports System.Security.Cryptography
Namespace Fever_RSS_Reader
Public Class functions
    ''' <summary>
    ''' Key read by GetFeedDetails and ChangeArticleState in every request; it has to be set, for
    ''' example from DoLogin's return value, before those are called.
    ''' </summary>
    Public Shared APIKey As String

    ''' <summary>
    ''' Sends POSTdata twice: appended to the URL after "?" and, for POST, also as an ASCII
    ''' form-encoded body whose ContentLength is its byte count. Any exception (timeout after 60
    ''' seconds, DNS or HTTP error) or a non-OK status yields an empty string, so callers cannot
    ''' tell a failure from an empty body.
    ''' </summary>
    Public Shared Function WRequest(ByVal URL As String, ByVal method As String, ByVal POSTdata As String) As String
        Dim responseData As String = ""
        Try
            Dim hwrq As HttpWebRequest = WebRequest.Create(URL + "?" + POSTdata)
            hwrq.Accept = "*/*"
            hwrq.UserAgent = "http_requester/0.1"
            hwrq.Timeout = 60000
            hwrq.Method = method
            If hwrq.Method = "POST" Then
                hwrq.ContentType = "application/x-www-form-urlencoded"
                Dim encoding As New ASCIIEncoding()
                Dim postByteArray() As Byte = encoding.GetBytes(POSTdata)
                hwrq.ContentLength = postByteArray.Length
                Dim postStream As Stream = hwrq.GetRequestStream()
                postStream.Write(postByteArray, 0, postByteArray.Length)
                postStream.Close()
            End If
            Dim hwrs As HttpWebResponse = hwrq.GetResponse()
            If hwrs.StatusCode = HttpStatusCode.OK Then
                Dim reader As StreamReader = New StreamReader(hwrs.GetResponseStream)
                responseData = reader.ReadToEnd
            End If
            hwrs.Close()
        Catch ex As Exception
            responseData = ""
        End Try
        Return responseData
    End Function

    ''' <summary>
    ''' Returns the 16-byte MD5 digest of the UTF-8 bytes as 32 lowercase hex characters, two per
    ''' byte, which is the form DoLogin sends as the API key.
    ''' </summary>
    Public Shared Function MD5(ByVal input As String) As String
        Dim md5Provider As New System.Security.Cryptography.MD5CryptoServiceProvider()
        Dim data As Byte() = Encoding.UTF8.GetBytes(input)
        Dim hash As Byte() = md5Provider.ComputeHash(data)
        Dim stringBuilder As New StringBuilder()
        Dim b As Byte
        For Each b In hash
            stringBuilder.Append(b.ToString("x2").ToLower())
        Next
        Return stringBuilder.ToString()
    End Function

    ''' <summary>
    ''' Returns "KO" when the reply cannot be read, "403" when the server answers auth 0, and
    ''' otherwise the key after saving the credentials. An empty reply from WRequest becomes "[]",
    ''' so indexing element 0 throws and the result is "KO"; a reply with no "auth" member also
    ''' throws on ToString and gives "KO".
    ''' </summary>
    Public Shared Function DoLogin(ByVal server As String, ByVal mail As String, ByVal password As String) As String
        ' The key is the hash of "mail:password", and the same value is what the method returns on
        ' success.
        Dim hashcode As String = MD5(mail & ":" & password)
        Dim response As String
        response = WRequest(server & "/", "POST", "api&api_key=" & hashcode)
        ' Wrapping the reply in brackets lets JArray.Parse read a single JSON object as element 0.
        Dim jsondata As String = "[" & response & "]"
        Dim ret As String
        Try
            ret = JArray.Parse(jsondata)(0)("auth").ToString
        Catch ex As Exception
            Return "KO"
        End Try
        If ret = "0" Then
            Return "403"
        Else
            '------------------------------------------------------------
            'Sauvegarde du user
            '------------------------------------------------------------
            Dim settings As XmlWriterSettings = New XmlWriterSettings()
            settings.Indent = True
            settings.NewLineOnAttributes = True
            ' The relative path resolves against the process's current directory, and the file is
            ' overwritten on each successful login with the server, email and password as passed
            ' in.
            Using xmlWriter As XmlWriter = XmlWriter.Create("ressources\reader-user.xml", settings)
                xmlWriter.WriteStartDocument()
                xmlWriter.WriteStartElement("user")
                xmlWriter.WriteElementString("server", server)
                xmlWriter.WriteElementString("email", mail)
                xmlWriter.WriteElementString("password", password)
                xmlWriter.WriteEndElement()
                xmlWriter.WriteEndDocument()
            End Using
            Return hashcode
        End If
    End Function

    ''' <summary>
    ''' Builds a fresh document with an empty response/items tree and fills it by fetching the
    ''' comma-separated ids in batches of 50 through GetFeedDetails. Items are kept only when
    ''' created within the last Reader.delta_hours_recup hours, except for the "saved" node, which
    ''' keeps everything. On any error a message is shown and the partial document is still
    ''' returned.
    ''' </summary>
    Public Shared Function GetFeedXML(ByVal elementsIds As String, nodeItem As String) As XmlDocument
        Dim xmlBase As New XmlDocument
        'dates en timestamp
        Dim nb_hours_to_display As Long = Reader.delta_hours_recup * 3600
        Dim date_max As DateTime = DateTime.UtcNow
        Dim date_max_stp As Long = dateToTimestamp(date_max)
        ' The cutoff is in Unix seconds; with delta_hours_recup = 24 it is 86400 seconds before
        ' now.
        Dim date_min_stp As Long = date_max_stp - nb_hours_to_display

        Dim xmlDeclaration As XmlDeclaration = xmlBase.CreateXmlDeclaration("1.0", Nothing, Nothing)
        xmlBase.AppendChild(xmlDeclaration)
        Dim root As XmlElement = xmlBase.CreateElement("response")
        xmlBase.AppendChild(root)
        Dim items As XmlElement = xmlBase.CreateElement("items")
        root.AppendChild(items)
        Try
            Dim totalArticles As Integer
            Dim array() As String = elementsIds.Split(",")
            Dim list_Ids As String = ""
            Dim elements As XmlNodeList
            totalArticles = array.Count()
            ' Splits the work into full batches and a remainder: 120 ids give 2 full batches (ids
            ' 1-50 and 51-100) and a remainder of 20 (array indexes 100 to 119).
            Dim rangeElements = totalArticles \ 50
            Dim reste = totalArticles Mod 50

            If rangeElements > 0 Then
                For r = 0 To rangeElements - 1
                    list_Ids = ""
                    ' i is 1-based, hence array(i - 1) below.
                    For i = 1 + 50 * r To 50 + 50 * r
                        If list_Ids <> "" Then
                            list_Ids = list_Ids & ","
                        End If
                        list_Ids = list_Ids & array(i - 1)
                    Next
                    elements = GetFeedDetails(list_Ids, nodeItem)
                    For Each elm As XmlNode In elements
                        ' The element text is compared numerically against the Long cutoff under
                        ' VB's late-bound conversion; a missing created_on_time node throws and
                        ' ends the whole fetch.
                        If elm.SelectSingleNode("created_on_time").InnerText >= date_min_stp Or nodeItem = "saved" Then
                            ' ImportNode copies the node into xmlBase, which is required because
                            ' the node belongs to GetFeedDetails' own document.
                            Dim importedNode As XmlNode = xmlBase.ImportNode(elm, True)
                            xmlBase.DocumentElement.Item("items").AppendChild(importedNode)
                        End If
                    Next
                Next
            End If
            If reste > 0 Then
                list_Ids = ""
                For r = rangeElements * 50 To totalArticles - 1
                    If list_Ids <> "" Then
                        list_Ids = list_Ids & ","
                    End If
                    list_Ids = list_Ids & array(r)
                Next
                elements = GetFeedDetails(list_Ids, nodeItem)
                For Each elm As XmlNode In elements
                    If elm.SelectSingleNode("created_on_time").InnerText >= date_min_stp Or nodeItem = "saved" Then
                        Dim importedNode As XmlNode = xmlBase.ImportNode(elm, True)
                        xmlBase.DocumentElement.Item("items").AppendChild(importedNode)
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show("Erreur lors de la récupération des articles de la base de données. " & ex.Message)
        End Try
        Return xmlBase
    End Function

    ''' <summary>
    ''' Fetches the listed items as XML and enriches each item node with feed_name, feed_url,
    ''' group_id and group_name looked up in Reader.TabGroupesFeeds and Reader.TabGroupesAbos.
    ''' Fields stay empty when the feed id or its group is not found. Only the first matching feed
    ''' and group are used.
    ''' </summary>
    Public Shared Function GetFeedDetails(ByVal listIds As String, nodeItem As String) As XmlNodeList
        Dim nodeElt As XmlNodeList
        Dim xmlBaseDetails As New XmlDocument
        ' Disables resolution of external resources while parsing the server reply.
        xmlBaseDetails.XmlResolver = Nothing
        Dim feed_name As String = ""
        Dim feed_url As String = ""
        Dim feed_current_group_id As String = ""
        Dim feed_current_group_name As String = ""
        Dim response As String = functions.WRequest(Reader.serverURL & "/", "POST", "api=xml&items&with_ids=" & listIds & "&api_key=" & APIKey)
        ' Sits outside the Try, so an empty or malformed reply throws to the caller; GetFeedXML
        ' catches it and shows its own message.
        xmlBaseDetails.LoadXml(response)
        nodeElt = xmlBaseDetails.DocumentElement.SelectNodes("items/item")
        Try
            For Each element As XmlNode In nodeElt
                Dim elt_item_feed_id As String = element.SelectSingleNode("feed_id").InnerText
                feed_name = ""
                feed_url = ""
                feed_current_group_id = ""
                feed_current_group_name = ""
                For j = 0 To UBound(Reader.TabGroupesFeeds)
                    If Reader.TabGroupesFeeds(j).id = elt_item_feed_id Then
                        feed_name = Reader.TabGroupesFeeds(j).nom
                        feed_url = Reader.TabGroupesFeeds(j).url
                        For k = 0 To UBound(Reader.TabGroupesAbos)
                            If Reader.TabGroupesFeeds(j).id_groupe = Reader.TabGroupesAbos(k).id Then
                                feed_current_group_id = Reader.TabGroupesAbos(k).id
                                feed_current_group_name = Reader.TabGroupesAbos(k).nom
                                Exit For
                            End If
                        Next
                        Exit For
                    End If
                Next

                Dim xmlfeed_name As XmlElement
                xmlfeed_name = xmlBaseDetails.CreateElement("feed_name")
                xmlfeed_name.InnerText = feed_name
                element.AppendChild(xmlfeed_name)

                Dim xmlfeed_url As XmlElement
                xmlfeed_url = xmlBaseDetails.CreateElement("feed_url")
                xmlfeed_url.InnerText = feed_url
                element.AppendChild(xmlfeed_url)

                Dim xmlgroupid As XmlElement
                xmlgroupid = xmlBaseDetails.CreateElement("group_id")
                xmlgroupid.InnerText = feed_current_group_id
                element.AppendChild(xmlgroupid)

                Dim xmlgroupnom As XmlElement
                xmlgroupnom = xmlBaseDetails.CreateElement("group_name")
                xmlgroupnom.InnerText = feed_current_group_name
                element.AppendChild(xmlgroupnom)
            Next

        Catch ex As Exception
            MessageBox.Show("Erreur lors de la récupération du détail des articles. " & ex.Message)
        End Try

        Return nodeElt
    End Function

    ''' <summary>
    ''' Maps read, unread, saved and unsaved onto the server's mark=item call. Any other status
    ''' sends nothing and returns "KO". The current Unix time in milliseconds is appended as a bare
    ''' parameter.
    ''' </summary>
    Public Shared Function ChangeArticleState(ByVal id, ByVal status) As String
        Dim reponse As String
        Dim date_now As DateTime = DateTime.UtcNow
        Dim dateReference As DateTime = New DateTime(1970, 1, 1)
        Dim milliSecondsSince As Long = date_now.Subtract(dateReference).TotalMilliseconds
        Select Case status
            Case "read"
                reponse = functions.WRequest(Reader.serverURL & "/", "POST", "api&manage=statuses&mark=item&as=read&id=" & id & "&" & milliSecondsSince & "&api_key=" & APIKey)
            Case "unread"
                reponse = functions.WRequest(Reader.serverURL & "/", "POST", "api&manage=statuses&mark=item&as=unread&id=" & id & "&" & milliSecondsSince & "&api_key=" & APIKey)
            Case "saved"
                reponse = functions.WRequest(Reader.serverURL & "/", "POST", "api&manage=statuses&mark=item&as=saved&id=" & id & "&" & milliSecondsSince & "&api_key=" & APIKey)
            Case "unsaved"
                reponse = functions.WRequest(Reader.serverURL & "/", "POST", "api&manage=statuses&mark=item&as=unsaved&id=" & id & "&" & milliSecondsSince & "&api_key=" & APIKey)
            Case Else
                reponse = ""
        End Select
        ' Success requires the exact text "auth":1 with no space; a failed request returns "" and
        ' so gives "KO".
        If InStr(reponse, """auth"":1") > 0 Then
            Return "OK"
        Else
            Return "KO"
        End If
    End Function

    Public Shared Function TreeviewGetNodeByPath(ByVal treeView As TreeView, ByVal path As String) As TreeNode
        'chemin "\noeud\sous-noeud" par tag ou texte ; les noeuds absents sont ajoutés (un nom vide aussi)
        Dim element As TreeNode = Nothing
        Dim nodes As TreeNodeCollection = treeView.Nodes
        For Each part As String In path.TrimStart("\"c).Split("\"c)
            ' Or evaluates both tests, and the Tag comparison is late-bound, so nodes whose Tag is
            ' Nothing or text still match by Text; the first match at each level wins.
            element = nodes.Cast(Of TreeNode)().FirstOrDefault(Function(n) n.Tag = part Or n.Text = part)
            If element Is Nothing Then
                element = nodes.Add(part)
                element.Tag = part
            End If
            nodes = element.Nodes
        Next
        ' Returns the node for the last segment, created if necessary.
        Return element
    End Function

    ''' <summary>
    ''' Breadth-first search over every node, returning the first node whose Tag equals tag. When
    ''' nothing matches, the result is a new detached TreeNode rather than Nothing.
    ''' </summary>
    Public Shared Function TreeviewGetNodeByTag(ByVal treeView As TreeView, ByVal tag As String) As TreeNode
        Dim element As New TreeNode
        Dim pending As New Queue(Of TreeNode)(treeView.Nodes.Cast(Of TreeNode)())
        While pending.Count > 0
            Dim elt As TreeNode = pending.Dequeue()
            If elt.Tag = tag Then
                element = elt
                Exit While
            End If
            For Each child As TreeNode In elt.Nodes
                pending.Enqueue(child)
            Next
        End While
        Return element
    End Function

    Public Shared Function EmailValide(ByVal mail_address As String) As Boolean
        ' Détermine si la structure d'une adresse de courrier électronique donnée est valide.
        ' Renvoie true ou false selon le cas.
        ' Le format d'un courrier électronique est :
        ' 1 ou plusieurs caractères parmi : lettres 'a-z' en majuscule et
        ' minuscule, chiffres '0-9', caractères '_', '-' ou '.'
        ' suivi(s) d'un '@'
        ' suivi(s) de 1 ou plusieurs caractères parmi : lettres 'a-z' en
        ' majuscule et minuscule, chiffres '0-9', caractère '-' ou '.'
        ' suivi(s) d'un '.'
        ' suivi(s) d'au moins 2 ou 4 caractères (pas strictement)
        ' parmi : lettres 'a-z' en majuscule et minuscule, chiffres '0-9'.
        Dim maRegex As New Regex( _
         "^([a-zA-Z0-9_\-\.]+)@" & _
         "((\[[0-9]{1,3}\.[0-9]{1,3}\.[0-9]{1,3}\.)|" & _
         "(([a-zA-Z0-9\-]+\.)+))" & _
         "([a-zA-Z]{2,4}|[0-9]{1,3})(\]?)$", _
          RegexOptions.IgnoreCase)

        Return maRegex.IsMatch(mail_address)

    End Function

    ''' <summary>
    ''' Inverse of dateToTimestamp for UTC inputs, except that the result here is converted to local
    ''' time.
    ''' </summary>
    Public Shared Function UnixTimestampToDateTime(ByVal UnixTimeStamp As Long) As DateTime
        'Une fonction rapide pour convertir des timestamps UNIX vers .NET DateTime.
        'Unix timestamps sont la quantite de secondes ecoulées depuis le 1er janvier 1970 UTC minuit. Le resultat est converti en heure locale.
        Dim CurZoneBaseDatetime As New DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)
        Return CurZoneBaseDatetime.AddSeconds(UnixTimeStamp).ToLocalTime()
    End Function

    ''' <summary>
    ''' The epoch reference has an unspecified Kind and subtraction ignores Kind, so dt must already
    ''' be UTC for the result to be a Unix time; GetFeedXML passes DateTime.UtcNow. For example,
    ''' 1970-01-02 00:00 gives 86400, and CLng rounds fractional seconds to the nearest whole.
    ''' </summary>
    Public Shared Function dateToTimestamp(ByVal dt As DateTime) As Long
        Dim reference As DateTime = New DateTime(1970, 1, 1)
        Return CLng((dt - reference).TotalSeconds)
    End Function

    ''' <summary>
    ''' Bubble sort in ascending order that changes the passed array in place and also returns it.
    ''' Each outer pass moves the largest remaining value to position j; ["c","a","b"] becomes
    ''' ["a","b","c"] during the pass for j = 2, and the pass for j = 1 swaps nothing.
    ''' </summary>
    Public Shared Function TriAlpha(ByVal stringTab)
        Dim switch As String
        For j = UBound(stringTab, 1) To 1 Step -1
            For i = 0 To j - 1
                If stringTab(i) > stringTab(i + 1) Then
                    switch = stringTab(i)
                    stringTab(i) = stringTab(i + 1)
                    stringTab(i + 1) = switch
                End If
            Next
        Next
        Return stringTab
    End Function

End Class
End Namespace
