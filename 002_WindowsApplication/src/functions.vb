' Holds shared helpers for the feed reader. They cover a login that posts credentials, saves them
' to an XML file and keeps the returned auth value, tag-edit requests that change an article's
' state, e-mail format checking, and millisecond timestamp conversion. A converter flattens an
' Atom feed with gr: extensions into an object/feed/entry XML document. Network calls go through
' WRequest, and state edits append Reader.Token to every request body.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Xml
Imports System.Text.RegularExpressions
Imports System.Security.Cryptography

Partial Public Class functions


    ''' <summary>
    ''' Set only by a successful DoLogin, to the text following "Auth=" in the response.
    ''' </summary>
    Public Shared AuthCode As String

    Public Shared Function DoLogin(ByVal mail As String, ByVal password As String) As String
        Dim login_URL As String = "https://www.google.com/accounts/ClientLogin"
        ' Both values are URL-encoded so that an & or = inside them cannot split the form fields.
        Dim POSTdata As String = "Email=" & WebUtility.UrlEncode(mail) & "&Passwd=" & WebUtility.UrlEncode(password) & "&service=reader"
        Dim r As String = WRequest(login_URL, "POST", POSTdata)
        ' Parse response to get token
        If InStr(r, "403") Then Return "403"
        ' InStr is 1-based, so adding 4 gives the 0-based index just past "Auth=". For example,
        ' with r = "SID=x" & vbLf & "Auth=abc", InStr gives 7 and pos becomes 11, the index of
        ' "a".
        Dim pos As Integer = InStr(r, "Auth=") + 4
        ' When "Auth=" is absent, InStr returns 0 and pos is 4, which falls below 5.
        If pos < 5 Then Return "KO"
        ' Save login data to xml file
        Dim writerSettings As New XmlWriterSettings()
        writerSettings.Indent = True
        writerSettings.NewLineOnAttributes = True
        ' The relative path resolves against the current working directory, and the file is
        ' overwritten on each successful login; the ressources folder must already exist, or
        ' Create throws.
        Using writer As XmlWriter = XmlWriter.Create("ressources\reader-user.xml", writerSettings)
            writer.WriteStartDocument()
            writer.WriteStartElement("user")
            writer.WriteElementString("email", mail)
            ' The password is protected for the current Windows user and Base64-encoded to fit in
            ' XML.
            writer.WriteElementString("password", Convert.ToBase64String(ProtectedData.Protect(Encoding.UTF8.GetBytes(password), Nothing, DataProtectionScope.CurrentUser)))
            writer.WriteEndElement()
            writer.WriteEndDocument()
        End Using
        ' Takes everything after "Auth=" to the end of the response, including any trailing line
        ' break.
        AuthCode = r.Substring(pos, r.Length - pos)
        Return AuthCode
    End Function

    Public Shared Function GetToken()
        ' Returns the raw response body of a GET with no payload.
        Return WRequest("https://www.google.com/reader/api/0/token", "GET", "")
    End Function

    ''' <summary>
    ''' "unread" adds kept-unread and removes read in one request, while "unstarred" only removes
    ''' starred. An unknown status returns an empty string without sending anything.
    ''' </summary>
    Public Shared Function ChangeArticleState(ByVal id, ByVal status) As String
        Select Case status
            Case "read"
                Return WRequest("https://www.google.com/reader/api/0/edit-tag?client=scroll", "POST", "i=" & id & "&a=user/-/state/com.google/read&async=true&T=" & Reader.Token)
            Case "unread"
                Return WRequest("https://www.google.com/reader/api/0/edit-tag?client=scroll", "POST", "i=" & id & "&a=user/-/state/com.google/kept-unread&r=user/-/state/com.google/read&async=true&T=" & Reader.Token)
            Case "starred"
                Return WRequest("https://www.google.com/reader/api/0/edit-tag?client=scroll", "POST", "i=" & id & "&a=user/-/state/com.google/starred&async=true&T=" & Reader.Token)
            Case "unstarred"
                Return WRequest("https://www.google.com/reader/api/0/edit-tag?client=scroll", "POST", "i=" & id & "&r=user/-/state/com.google/starred&async=true&T=" & Reader.Token)
            Case Else
                Return ""
        End Select
    End Function

    Public Shared Function EmailValide(ByVal mail_address As String) As Boolean
        Dim pattern As String = "^([a-zA-Z0-9_\-\.]+)@((\[[0-9]{1,3}" & "\.[0-9]{1,3}\.[0-9]{1,3}\.)|(([a-zA-Z0-9\-]+" & "\.)+))([a-zA-Z]{2,4}|[0-9]{1,3})(\]?)$"
        Dim reg As New Regex(pattern, RegexOptions.IgnoreCase)
        Return reg.IsMatch(mail_address)
    End Function

    Public Shared Function UnixTimestampToDateTime(ByVal UnixTimeStamp As Long) As DateTime
        Dim Unixtime As New DateTime(1970, 1, 1, 0, 0, 0)

        ' The input is in milliseconds; / yields a Double, so fractions survive, and 1500 becomes
        ' 00:00:01.5 on 1970-01-01, with Kind Unspecified.
        Return Unixtime.AddSeconds(UnixTimeStamp / 1000)
    End Function

    Public Shared Function AtomToRssConvert(ByVal atomDoc As XmlDocument) As XmlDocument
        'Does Atom feed have a name space declared?
        Dim titleNode As XmlNode = Nothing
        Dim uriNode As XmlNode = Nothing
        Dim descriptionNode As XmlNode = Nothing
        Dim namespaceMgr As New XmlNamespaceManager(atomDoc.NameTable)
        ' The older Atom namespace is tried first; if no title is found under it, the prefix is
        ' rebound below to the 2005 namespace.
        namespaceMgr.AddNamespace("atom", "http://purl.org/atom/ns#")
        Dim xmlStream As New MemoryStream()
        Dim feedWriter As New XmlTextWriter(xmlStream, Nothing)
        feedWriter.Formatting = Formatting.Indented

        'Our main 3 retrieved values
        Dim feedTitle As String = ""
        Dim feedUri As String = ""
        Dim description As String = ""

        Try
            'get news site title (from first entry)
            titleNode = atomDoc.SelectSingleNode("//atom:title", namespaceMgr)
            If titleNode Is Nothing Then
                'Try as if a new feed type
                namespaceMgr.RemoveNamespace("atom", "http://purl.org/atom/ns#")
                namespaceMgr.AddNamespace("atom", "http://www.w3.org/2005/Atom")
            End If

            ' "//" returns the first title in document order, which is the feed's own title when
            ' it comes before the entries.
            titleNode = atomDoc.SelectSingleNode("//atom:title", namespaceMgr)
            If Not titleNode Is Nothing Then
                feedTitle = titleNode.InnerText
            End If
            'get URI
            uriNode = atomDoc.SelectNodes("//atom:link/@href", namespaceMgr)(2)
            If Not uriNode Is Nothing Then
                feedUri = uriNode.InnerText
            End If

            'get description
            descriptionNode = atomDoc.SelectSingleNode("//atom:tagline", namespaceMgr)
            If Not descriptionNode Is Nothing Then
                description = descriptionNode.InnerText
            End If
            ' Checked after tagline, so a subtitle overrides it when both exist.
            descriptionNode = atomDoc.SelectSingleNode("//atom:subtitle", namespaceMgr)
            If Not descriptionNode Is Nothing Then
                description = descriptionNode.InnerText
            End If

            ' Entries are written inside this feed element, which stays open until after the loop.
            feedWriter.WriteStartElement("object")
            'create the feed
            feedWriter.WriteStartElement("feed")
            'feed title
            feedWriter.WriteElementString("title", feedTitle)
            'feed uri
            feedWriter.WriteElementString("link", feedUri)
            'feed description
            feedWriter.WriteElementString("description", description)
            'feed language - set to english but could get this 
            'from the atom:lang attribute from the get go with a little more work
            feedWriter.WriteElementString("language", "en-US")

            'now ready to get all the Atom entries
            Dim atomEntries As XmlNodeList
            ' Collects entries at any depth, not only direct children of the root.
            atomEntries = atomDoc.SelectNodes("//atom:entry", namespaceMgr)

            'error checking
            If atomEntries Is Nothing Then
                Throw New FormatException("Atom feed is not in expected format. ")
            End If

            'Variables for GR specific feed elements
            Dim id As String = String.Empty
            Dim title As String = String.Empty
            Dim link As String = String.Empty
            Dim site As String = String.Empty
            Dim source As String = String.Empty
            Dim content As String = String.Empty
            Dim author As String = String.Empty
            Dim readStatus As String = String.Empty
            Dim pubDate As String = String.Empty
            Dim pubDateAdded As String = String.Empty
            Dim entryLabel As String = String.Empty
            Dim crawlDate As Date


            ' Fields that can be absent are reset on each pass so that values do not carry over
            ' between entries; link and content are assigned on every path.
            For i As Integer = 0 To atomEntries.Count - 1
                id = String.Empty
                title = String.Empty
                site = String.Empty
                source = String.Empty
                author = String.Empty
                pubDate = String.Empty
                entryLabel = String.Empty
                ' The crawl timestamp attribute is required: a missing or non-numeric value throws
                ' into the outer handler, which ends the program.
                pubDateAdded = atomEntries(i).Attributes("gr:crawl-timestamp-msec").InnerText
                crawlDate = UnixTimestampToDateTime(CLng(pubDateAdded))
                ' Converting from UTC to UTC keeps the value but sets Kind to Utc, so
                ' ToUniversalTime below leaves it unshifted instead of treating it as local time.
                crawlDate = TimeZoneInfo.ConvertTimeFromUtc(crawlDate, TimeZoneInfo.Utc)

                uriNode = atomEntries(i).SelectSingleNode("atom:id", namespaceMgr)
                If Not uriNode Is Nothing Then
                    id = uriNode.InnerText
                End If

                'n.b. initialised as "unread" if content var is
                'unread / read flag is not present at all it would
                'appear that it was read - not so with GR it has to
                'be explicit to stay unread.
                readStatus = "unread"
                ' A category whose label is "read" marks the entry read. A term containing "label"
                ' keeps its last path segment, so "user/1/label/Tech" gives "Tech", and the last
                ' such category wins. A category with a label but no term attribute throws.
                Dim feedLabelNodes As XmlNodeList = atomEntries(i).SelectNodes("atom:category", namespaceMgr)
                For Each feedLabelNode As XmlNode In feedLabelNodes
                    If feedLabelNode.Attributes("label") IsNot Nothing Then
                        If feedLabelNode.Attributes("label").InnerText = "read" Then
                            readStatus = "read"
                        End If
                        If InStr(feedLabelNode.Attributes("term").InnerText, "label") > 0 Then
                            entryLabel = feedLabelNode.Attributes("term").InnerText
                            entryLabel = entryLabel.Substring(entryLabel.LastIndexOf("/") + 1, entryLabel.Length - entryLabel.LastIndexOf("/") - 1)
                        End If
                    End If
                Next

                uriNode = atomEntries(i).SelectSingleNode("atom:title", namespaceMgr)
                If Not uriNode Is Nothing Then
                    title = uriNode.InnerText
                End If

                Try
                    ' If no alternate link exists, SelectSingleNode returns Nothing and reading
                    ' Attributes throws, so the catch falls back to the first link; an entry with
                    ' no link at all fails there too.
                    link = atomEntries(i).SelectSingleNode("atom:link[@rel='alternate']", namespaceMgr).Attributes("href").InnerText
                Catch ex As Exception
                    link = atomEntries(i).SelectSingleNode("atom:link", namespaceMgr).Attributes("href").InnerText
                End Try

                ' Full content is preferred, the summary is the fallback, and otherwise the value
                ' is empty.
                uriNode = atomEntries(i).SelectSingleNode("atom:content", namespaceMgr)
                If Not uriNode Is Nothing Then
                    content = uriNode.InnerText
                Else
                    uriNode = atomEntries(i).SelectSingleNode("atom:summary", namespaceMgr)
                    If Not uriNode Is Nothing Then
                        content = uriNode.InnerText
                    Else
                        content = ""
                    End If

                End If

                uriNode = atomEntries(i).SelectSingleNode("atom:author", namespaceMgr)
                If Not uriNode Is Nothing Then
                    author = uriNode.InnerText
                End If

                uriNode = atomEntries(i).SelectSingleNode("atom:source", namespaceMgr)
                If Not uriNode Is Nothing Then
                    ' A source element must carry gr:stream-id, otherwise reading its InnerText
                    ' throws.
                    source = uriNode.Attributes("gr:stream-id").InnerText
                    titleNode = uriNode.SelectSingleNode("atom:title", namespaceMgr)
                    If Not titleNode Is Nothing Then
                        site = titleNode.InnerText
                    End If
                End If

                uriNode = atomEntries(i).SelectSingleNode("atom:issued", namespaceMgr)
                If Not uriNode Is Nothing Then
                    pubDate = uriNode.InnerText
                End If

                'Re-check the updated element first if present
                'or go with the pubdate.
                uriNode = atomEntries(i).SelectSingleNode("atom:updated", namespaceMgr)
                If Not uriNode Is Nothing Then
                    pubDate = uriNode.InnerText
                End If

                'write out the article to our RSS feed
                'Add RSS item
                feedWriter.WriteStartElement("entry")

                'Add retrieved values
                'New id
                feedWriter.WriteElementString("id", id)
                'newReadStatus State
                feedWriter.WriteElementString("readstatus", readStatus)
                'label
                feedWriter.WriteElementString("label", entryLabel)
                'title
                feedWriter.WriteElementString("title", title)
                'New URI For Article
                feedWriter.WriteElementString("link", link)

                ' An entry without issued or updated gets the default DateTime written as text,
                ' which the next line parses back in the current culture.
                If pubDate.Length < 1 Then
                    pubDate = New DateTime().ToString
                End If

                'pub date- if it was present
                feedWriter.WriteElementString("pubDate", Convert.ToDateTime(pubDate).ToUniversalTime().ToString("ddd, dd MMM yyyy HH:mm:ss G\MT"))
                ' "G\MT" escapes the month letter so "GMT" appears literally, and the day and
                ' month names follow the current culture, giving for example "Thu, 01 Jan 1970
                ' 00:00:01 GMT".
                feedWriter.WriteElementString("pubDateAdded", Convert.ToDateTime(crawlDate).ToUniversalTime().ToString("ddd, dd MMM yyyy HH:mm:ss G\MT"))


                'author of the article
                feedWriter.WriteElementString("author", author)

                'site - id 
                feedWriter.WriteElementString("site", site)

                'source URI, not necessarily the site URI
                feedWriter.WriteElementString("source", source)

                'New description, might just be the content
                feedWriter.WriteElementString("content", content)

                feedWriter.WriteEndElement()
            Next

            'Finished creating the new RSS feed as a string
            feedWriter.WriteEndElement()
            ' Flushing and closing first ensures every buffered byte is in the MemoryStream;
            ' ToArray still works after the stream is closed.
            feedWriter.Flush()
            feedWriter.Close()

            'Create a new clean XML document
            Dim rssDoc As New XmlDocument()

            'Load the xml into the XmlDocument
            Dim rssData As String = System.Text.Encoding.UTF8.GetString(xmlStream.ToArray())
            ' The bytes are decoded as UTF-8 and parsed again, so the caller gets a fresh
            ' XmlDocument instead of the writer's output.
            rssDoc.LoadXml(rssData)
            Return rssDoc

        Catch ex As Exception
            ' End terminates the whole application after the message, so a failed conversion never
            ' returns to the caller.
            MessageBox.Show("Erreur lors la conversion d'ATOM vers XML." + ex.Message)
            End
        End Try
    End Function


End Class
