Imports System.Xml
Imports System.Text.RegularExpressions
Imports System.Security.Cryptography

Namespace Global.WindowsApplication
Partial Public Class functions

    ''' <summary>
    ''' Shared key sent as the api_key parameter by GetFeedDetails, MakeHotList and ChangeItemState.
    ''' No method in this class assigns it, so it must be set before any of those are called; on
    ''' success DoLogin returns the matching value.
    ''' </summary>
    Public Shared APIKey As String

    ''' <summary>
    ''' Perform a query Rest
    ''' </summary>
    ''' <param name="URL">WebService URL</param>
    ''' <param name="method">Method "POST" or "GET"</param>
    ''' <param name="POSTdata">Http query content</param>
    ''' <returns>Response Content</returns>
    Public Shared Function WRequest(ByVal URL As String, ByVal method As String, ByVal POSTdata As String) As String

        ' Stays empty unless a 200 response is read, so a non-OK status, an exception and an empty
        ' body all look the same to callers.
        Dim responseData As String = ""

        Try
            Dim hwrequest As System.Net.HttpWebRequest = System.Net.WebRequest.Create(URL & "?" & POSTdata)
            hwrequest.Accept = "*/*"
            hwrequest.UserAgent = "http_requester/0.1"
            ' Timeout is in milliseconds, so 60000 allows 60 seconds for getting the request
            ' stream and the response.
            hwrequest.Timeout = 60000
            hwrequest.Method = method

            ' A body is written only when method is exactly "POST"; for any other method the data
            ' travels in the query string alone.
            If hwrequest.Method = "POST" Then
                hwrequest.ContentType = "application/x-www-form-urlencoded"
                ' ASCII encoding turns any character outside ASCII into '?', so POSTdata should
                ' already be URL-encoded ASCII.
                Dim encoding As New System.Text.ASCIIEncoding 'Use UTF8Encoding for XML data
                Dim postByteArray() As Byte = encoding.GetBytes(POSTdata)
                ' ContentLength has to be set before GetRequestStream and must equal the number of
                ' bytes written, or the request fails.
                hwrequest.ContentLength = postByteArray.Length
                Dim postStream As System.IO.Stream = hwrequest.GetRequestStream()
                postStream.Write(postByteArray, 0, postByteArray.Length)
                ' Closing the request stream completes the body, which must happen before
                ' GetResponse.
                postStream.Close()
            End If

            ' GetResponse throws WebException for 4xx and 5xx statuses, so those reach the catch
            ' rather than the status check below.
            Dim hwresponse As System.Net.HttpWebResponse = hwrequest.GetResponse()

            ' Only a 200 status has its body read; other success codes such as 204 leave the
            ' result empty.
            If hwresponse.StatusCode = System.Net.HttpStatusCode.OK Then
                Dim sr As System.IO.StreamReader = New System.IO.StreamReader(hwresponse.GetResponseStream())
                responseData = sr.ReadToEnd()
            End If

            hwresponse.Close()

        Catch e As Exception

            ' Timeouts, DNS errors, bad URLs and error statuses all end here and yield an empty
            ' string.
            responseData = ""

        End Try

        Return responseData

    End Function

    ''' <summary>
    ''' Return MD5 hash of string
    ''' </summary>
    ''' <param name="input">Input string</param>
    ''' <returns>String MD5 hash</returns>
    Public Shared Function MD5(ByVal input As String) As String

        ' Produces the MD5 digest of the UTF-8 bytes of input as 32 lowercase hex characters.
        Dim md5Hasher As New Security.Cryptography.MD5CryptoServiceProvider()

        Dim dataToHash As Byte() = System.Text.Encoding.UTF8.GetBytes(input)
        Dim data As Byte() = md5Hasher.ComputeHash(dataToHash)

        Dim sBuilder As New System.Text.StringBuilder()

        ' Each of the 16 digest bytes is formatted with "x2", which pads to two digits, so byte 10
        ' becomes "0a".
        Dim i As Byte
        For Each i In data
            sBuilder.Append(i.ToString("x2").ToLower)
        Next

        Return sBuilder.ToString()

    End Function

    ''' <summary>
    ''' User login 
    ''' </summary>
    ''' <param name="server">User server</param>
    ''' <param name="mail">User mail</param>
    ''' <param name="password">User password</param>
    ''' <returns>Login result</returns>
    Public Shared Function DoLogin(ByVal server As String, ByVal mail As String, ByVal password As String) As String

        'Log
        Dim xmlLog As New XmlDocument
        Dim apiKey As String = MD5(mail & ":" & password)
        ' The server URL gets a trailing slash, and WRequest turns the data into the query
        ' "api&api_key=<hash>".
        Dim ResponseData As String = WRequest(server & "/", "POST", "api" & "&api_key=" & apiKey)

        Try

            Dim jsonSerializer As New System.Web.Script.Serialization.JavaScriptSerializer()
            ' The response must be a JSON object whose values deserialize to strings. An empty
            ' response, other JSON, or a missing "auth" key throws here and ends in "KO".
            Dim resultTypedArray As Dictionary(Of String, String) = jsonSerializer.Deserialize(Of Dictionary(Of String, String))(ResponseData)
            Dim auth_response As String = resultTypedArray("auth").ToString()

            'Login KO
            If auth_response = "0" Then
                ' "403" means the server answered but rejected the credentials, unlike "KO" for
                ' any error; every auth value other than "0" is treated as success.
                Return "403"
            End If

            ' The credentials file under %AppData%\<ProductName> is written only when it does not
            ' exist yet, so a later login with other credentials leaves the stored file unchanged.
            If Not System.IO.File.Exists(IO.Path.Combine(Environ("AppData"), Application.ProductName, Reader.user_info_file)) Then
                If Not System.IO.Directory.Exists(IO.Path.Combine(Environ("AppData"), Application.ProductName)) Then
                    System.IO.Directory.CreateDirectory(Environ("AppData") & "\" & Application.ProductName)
                End If

                ' Builds <user> with server, email, password and language children in that order;
                ' language is the current culture name, such as "fr-FR".
                xmlLog.LoadXml("<user></user>")

                Dim xmlServerURL As XmlElement = xmlLog.CreateElement("server")
                xmlServerURL.InnerText = server

                Dim xmlEmail As XmlElement = xmlLog.CreateElement("email")
                xmlEmail.InnerText = mail

                Dim xmlPassword As XmlElement = xmlLog.CreateElement("password")
                xmlPassword.InnerText = password

                Dim xmlLanguage As XmlElement = xmlLog.CreateElement("language")
                xmlLanguage.InnerText = System.Globalization.CultureInfo.CurrentCulture.ToString()

                xmlLog.DocumentElement.AppendChild(xmlServerURL)
                xmlLog.DocumentElement.AppendChild(xmlEmail)
                xmlLog.DocumentElement.AppendChild(xmlPassword)
                xmlLog.DocumentElement.AppendChild(xmlLanguage)

                ' The whole XML string is encrypted and base64-encoded, so reading it back needs
                ' Decrypt with the same passphrase, salt and IV.
                Dim crypted_xml As String = Encrypt(xmlLog.InnerXml)

                ' StreamWriter creates the file or overwrites it; the base64 text is written as a
                ' single line.
                Dim xmlWrite As New System.IO.StreamWriter(Environ("AppData") & "\" & Application.ProductName & "\" & Reader.user_info_file)
                xmlWrite.WriteLine(crypted_xml)
                xmlWrite.Close()
            End If

            ' On success the caller gets the MD5 key.
            DoLogin = apiKey

        Catch e As Exception

            ' Any exception yields "KO", including a file or directory write failure after the
            ' server accepted the login.
            DoLogin = "KO"

        End Try

    End Function

    ''' <summary>
    ''' Builds &lt;response&gt;&lt;items/&gt;&lt;/response&gt; and fills it by splitting the
    ''' comma-separated ids into batches of 50, sending one GetFeedDetails request per batch. For
    ''' 120 ids, nbToQuery is 2 and nbRest is 20, giving batches of indexes 0–49, 50–99 and 100–119.
    ''' </summary>
    Public Shared Function GetFeedXML(ByVal elementsIds As String, ByVal nodeItem As String) As XmlDocument

        Dim xmlResponse As New XmlDocument

        'Declare
        Dim xmlDeclaration As XmlDeclaration = xmlResponse.CreateXmlDeclaration("1.0", Nothing, Nothing)
        xmlResponse.AppendChild(xmlDeclaration)

        'Create elements
        Dim xmlRoot As XmlElement = xmlResponse.CreateElement("response")
        xmlResponse.AppendChild(xmlRoot)

        Dim xmlItemsRoot As XmlElement = xmlResponse.CreateElement("items")

        xmlRoot.AppendChild(xmlItemsRoot)

        Try

            ' An empty elementsIds splits into one empty element, so qtyIds is 1 and one request
            ' is sent with an empty with_ids.
            Dim arrIds As String() = elementsIds.Split(",")
            Dim listIds As String = ""

            Dim qtyIds As Integer = arrIds.Count
            ' Integer division gives the number of full batches of 50, and Mod gives the size of
            ' the final partial batch.
            Dim nbToQuery As Integer = qtyIds \ 50
            Dim nbRest As Integer = qtyIds Mod 50
            Dim xmlNodes As XmlNodeList

            If nbToQuery > 0 Then

                For idxWith As Integer = 0 To nbToQuery - 1

                    listIds = ""

                    ' i is 1-based. For idxWith 1 it runs from 51 to 100 and reads arrIds(50)
                    ' through arrIds(99).
                    For i As Integer = 1 + (50 * idxWith) To 50 + (50 * idxWith)

                        If listIds <> "" Then
                            listIds = listIds & ","
                        End If

                        listIds = listIds & arrIds(i - 1)

                    Next

                    ' The returned nodes belong to the XmlDocument built in GetFeedDetails, so
                    ' each must be deep-copied with ImportNode before it can be appended here.
                    xmlNodes = GetFeedDetails(listIds)

                    For Each xmlNode1 As XmlNode In xmlNodes
                        Dim importNode1 As XmlNode = xmlResponse.ImportNode(xmlNode1, True)
                        ' DocumentElement("items") uses the element indexer, which returns the
                        ' first child element named items.
                        xmlResponse.DocumentElement("items").AppendChild(importNode1)
                    Next

                Next

            End If

            If nbRest > 0 Then

                listIds = ""

                ' The remainder starts at the 0-based index right after the last full batch and
                ' runs to the end of the array.
                For idxWith As Integer = nbToQuery * 50 To qtyIds - 1

                    If listIds <> "" Then
                        listIds = listIds & ","
                    End If

                    listIds = listIds & arrIds(idxWith)

                Next

                xmlNodes = GetFeedDetails(listIds)

                For Each xmlNode1 As XmlNode In xmlNodes
                    Dim importNode1 As XmlNode = xmlResponse.ImportNode(xmlNode1, True)
                    xmlResponse.DocumentElement("items").AppendChild(importNode1)
                Next

            End If

        Catch ex As Exception
            ' Errors include an unparsable server response raised by GetFeedDetails. The document
            ' is still returned with the items appended before the failure.
            MessageBox.Show(My.Resources._code_error_fetch_items_db & " " & ex.Message)
        End Try

        Return xmlResponse

    End Function

    ''' <summary>
    ''' Requests the items with the given ids as XML and adds feed and group details from Reader's
    ''' shared arrays to each &lt;item&gt;. The returned nodes are edited in place.
    ''' </summary>
    Public Shared Function GetFeedDetails(ByVal listIds As String) As XmlNodeList

        Dim xmlResponse As New XmlDocument

        Dim feedName As String = ""
        Dim feedURL As String = ""
        Dim groupId As String = ""
        Dim groupName As String = ""
        Dim is_spark As String = ""

        ' The ids go unbatched into with_ids, so callers choose the batch size.
        Dim xmlResponse_LID As String = WRequest(Reader.serverURL & "/", "POST", "api=xml&items&with_ids=" & listIds & "&api_key=" & APIKey)
        ' LoadXml is outside the try, so an empty or malformed response throws to the caller
        ' instead of showing the message box below.
        xmlResponse.LoadXml(xmlResponse_LID)

        Dim listNodes As XmlNodeList
        ' The XPath is relative to the root element, so it selects <item> elements inside <items>
        ' directly under the root.
        listNodes = xmlResponse.DocumentElement.SelectNodes("items/item")

        'List all items
        Try

            For Each xmlNode As XmlNode In listNodes

                ' These values are reset for every item, so an item whose feed is not found gets
                ' empty fields rather than the previous item's values.
                feedName = ""
                feedURL = ""
                groupId = ""
                groupName = ""
                is_spark = ""
                ' An item without <feed_id> makes InnerText throw. The catch then stops
                ' processing, and later items are returned without the added fields.
                Dim fluxId As String = xmlNode.SelectSingleNode("feed_id").InnerText
                Dim detailElm As Integer

                ' A linear search over the feeds, where the first feed with a matching id wins and
                ' ends the loop.
                For detailElm = 0 To UBound(Reader.ArrFeedsGroup)
                    If Reader.ArrFeedsGroup(detailElm).id = fluxId Then

                        feedName = Reader.ArrFeedsGroup(detailElm).name
                        feedURL = Reader.ArrFeedsGroup(detailElm).url
                        is_spark = Reader.ArrFeedsGroup(detailElm).is_spark

                        ' The feed's id_group is matched against the subscription ids; when none
                        ' matches, group_id and group_name stay empty.
                        For subDetail As Integer = 0 To UBound(Reader.ArrSubscriptionsGroup)
                            If Reader.ArrFeedsGroup(detailElm).id_group = Reader.ArrSubscriptionsGroup(subDetail).id Then
                                groupId = Reader.ArrSubscriptionsGroup(subDetail).id
                                groupName = Reader.ArrSubscriptionsGroup(subDetail).name
                                Exit For
                            End If
                        Next

                        Exit For
                    End If

                Next

                ' Five elements are appended to every item, even when empty: feed_name, feed_url,
                ' is_spark, group_id and group_name.
                Dim feedName_Node As XmlElement = xmlResponse.CreateElement("feed_name")
                feedName_Node.InnerText = feedName
                xmlNode.AppendChild(feedName_Node)

                Dim feedURL_Node As XmlElement = xmlResponse.CreateElement("feed_url")
                feedURL_Node.InnerText = feedURL
                xmlNode.AppendChild(feedURL_Node)

                Dim is_spark_Node As XmlElement = xmlResponse.CreateElement("is_spark")
                is_spark_Node.InnerText = is_spark
                xmlNode.AppendChild(is_spark_Node)

                Dim groupId_Node As XmlElement = xmlResponse.CreateElement("group_id")
                groupId_Node.InnerText = groupId
                xmlNode.AppendChild(groupId_Node)

                Dim groupName_Node As XmlElement = xmlResponse.CreateElement("group_name")
                groupName_Node.InnerText = groupName
                xmlNode.AppendChild(groupName_Node)

            Next

        Catch ex As Exception
            MessageBox.Show(My.Resources._code_error_fetch_item_details_db & " " & ex.Message)
        End Try

        ' The nodes still belong to this method's local XmlDocument, which is why GetFeedXML and
        ' MakeHotList import them.
        Return listNodes

    End Function

    ''' <summary>
    ''' Fetches the link list and copies each &lt;link&gt; into a new &lt;response&gt;&lt;links&gt;
    ''' document. The link's items, enriched by GetFeedDetails, are then nested inside that copied
    ''' link.
    ''' </summary>
    Public Shared Function MakeHotList() As XmlDocument

        Dim xmlResponse As New XmlDocument
        Dim xmlHotlinks As New XmlDocument

        'Declare
        Dim xmlDeclaration As XmlDeclaration = xmlHotlinks.CreateXmlDeclaration("1.0", Nothing, Nothing)
        xmlHotlinks.AppendChild(xmlDeclaration)

        'Create elements
        Dim xmlRoot As XmlElement = xmlHotlinks.CreateElement("response")
        xmlHotlinks.AppendChild(xmlRoot)

        Dim xmlHotLinksRoot As XmlElement = xmlHotlinks.CreateElement("links")
        xmlRoot.AppendChild(xmlHotLinksRoot)

        Dim cchaineIds As String
        Dim listItems As XmlNodeList
        Dim listNodes As XmlNodeList
        ' An empty or invalid reply makes LoadXml below throw outside the try, and the exception
        ' reaches the caller.
        Dim xmlItems_Hot As String = WRequest(Reader.serverURL & "/", "POST", "api=xml&links" & "&api_key=" & APIKey)

        xmlResponse.LoadXml(xmlItems_Hot)

        listItems = xmlResponse.DocumentElement.SelectNodes("links/link")

        'Get all items Hotlinks
        Try

            For Each xmlNode As XmlNode In listItems

                ' All of a link's item ids go into one GetFeedDetails request, with no batching of
                ' 50 as in GetFeedXML.
                cchaineIds = xmlNode.SelectSingleNode("item_ids").InnerText
                Dim importNode As XmlNode = xmlHotlinks.ImportNode(xmlNode, True)
                ' The link is appended before its items are fetched, so LastChild below refers to
                ' this link.
                xmlHotlinks.DocumentElement.SelectSingleNode("links").AppendChild(importNode)

                listNodes = GetFeedDetails(cchaineIds)

                For Each xmlNodeItem As XmlNode In listNodes
                    Dim xmlNodeItem_Local As XmlNode = xmlHotlinks.ImportNode(xmlNodeItem, True)
                    ' Appending to LastChild makes each item a child of the link element that was
                    ' just copied.
                    xmlHotlinks.DocumentElement.SelectSingleNode("links").LastChild. _
                        AppendChild(xmlNodeItem_Local)
                Next

            Next

        Catch ex As Exception
            MessageBox.Show(My.Resources._code_error_generating_hotlist & " " & ex.Message)
        End Try

        Return xmlHotlinks

    End Function

    ''' <summary>
    ''' Change an item status
    ''' </summary>
    ''' <param name="id">Item id</param>
    ''' <param name="status">New state</param>
    ''' <returns>Change status result</returns>
    Public Shared Function ChangeItemState(ByVal id, ByVal status) As String

        Dim response As String
        ' Milliseconds since 1970-01-01 by the UTC clock, added to the query as a bare parameter
        ' with no name.
        Dim time_now As Long = CLng((System.DateTime.UtcNow - New DateTime(1970, 1, 1)).TotalMilliseconds)

        ' Only the four exact lowercase statuses send a request; anything else leaves response
        ' empty, the parse below fails, and "KO" is returned.
        Select Case status
            Case "read"
                response = WRequest(Reader.serverURL & "/", "POST", "api" & "&manage=statuses&mark=item&as=read&id=" & id & "&" & time_now & "&api_key=" & APIKey)
            Case "unread"
                response = WRequest(Reader.serverURL & "/", "POST", "api" & "&manage=statuses&mark=item&as=unread&id=" & id & "&" & time_now & "&api_key=" & APIKey)
            Case "saved"
                response = WRequest(Reader.serverURL & "/", "POST", "api" & "&manage=statuses&mark=item&as=saved&id=" & id & "&" & time_now & "&api_key=" & APIKey)
            Case "unsaved"
                response = WRequest(Reader.serverURL & "/", "POST", "api" & "&manage=statuses&mark=item&as=unsaved&id=" & id & "&" & time_now & "&api_key=" & APIKey)
            Case Else
                response = ""
        End Select

        Try
            Dim jsonSerializer As New System.Web.Script.Serialization.JavaScriptSerializer()
            Dim resultTypedArray As Dictionary(Of String, String) = jsonSerializer.Deserialize(Of Dictionary(Of String, String))(response)
            Dim auth_response As String = resultTypedArray("auth").ToString()

            ' Only an auth value of "1" counts as success; an error, a missing key, or any other
            ' value gives "KO".
            If auth_response = "1" Then
                Return "OK"
            Else
                Return "KO"
            End If
        Catch e As Exception
            Return "KO"
        End Try

    End Function

    ''' <summary>
    ''' Find tree node by path
    ''' </summary>
    ''' <param name="treeView">Treeview</param>
    ''' <param name="path">Search path</param>
    ''' <returns>Treeview node</returns>
    Public Shared Function TreeviewGetNodeByPath(ByVal treeView As TreeView, ByVal path As String) As TreeNode
        ' Nodes.Find matches node keys (Name), not text, and searches all levels.
        ' AddFullPathToTreeView uses full paths as keys, so a full path finds those nodes.
        Dim foundNodes() As TreeNode = treeView.Nodes.Find(path, True)
        If foundNodes.Count > 0 Then
            Return foundNodes(0)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Find tree node by Tag
    ''' </summary>
    ''' <param name="parentCollection">Treeview</param>
    ''' <param name="tag">Search tag</param>
    ''' <returns>Treeview node</returns>
    Public Shared Function TreeviewGetNodeByTag(ByVal parentCollection As TreeNodeCollection, ByVal tag As String) As TreeNode
        ' Depth-first, pre-order search: a node is checked before its children, and the first node
        ' whose Tag equals tag is returned, or Nothing.
        Dim foundNode As TreeNode = Nothing

        For Each Node As TreeNode In parentCollection
            If Node.Tag = tag Then
                foundNode = Node
            ElseIf Node.GetNodeCount(False) > 0 Then
                ' A match found in a subtree is kept, and the loop exits on the next line, so
                ' later siblings are not searched.
                foundNode = TreeviewGetNodeByTag(Node.Nodes, tag)
            End If

            If Not foundNode Is Nothing Then Exit For
        Next

        Return foundNode
    End Function

    ''' <summary>
    ''' Create node by path
    ''' </summary>
    ''' <param name="treeView">Treeview</param>
    ''' <param name="path">Creation path</param>
    ''' <returns>True or False</returns>
    Public Shared Function AddFullPathToTreeView(ByRef treeView As System.Windows.Forms.TreeView, ByVal strPath As String) As Boolean
        ' Returns False without changing anything when there is no usable view or the path is
        ' empty.
        If IsNothing(treeView) OrElse treeView.IsDisposed OrElse strPath = "" Then
            Return False
        End If

        Dim arrFolders() As String = strPath.Split("\"c)
        ' A path with a single segment is added at the root with key and text equal to the path,
        ' unless a node with that key exists at any level. These nodes get no Tag.
        If Not strPath.Contains("\") Or arrFolders.Length <= 1 Then
            If treeView.Nodes.Find(strPath, True).Length > 0 Then
                Return False
            Else
                treeView.Nodes.Add(strPath, strPath)
                Return True
            End If
        Else
            Dim tn As TreeNode = Nothing
            ' Each key is the parent's FullPath plus "\" plus the segment. With the default
            ' PathSeparator, "A\B\C" yields keys "A", "A\B" and "A\B\C". Existing nodes are
            ' reused, and the result is True even if nothing was added.
            Dim strPathKey As String = arrFolders(0)
            Dim tns() As TreeNode

            For i As Integer = 0 To arrFolders.Length - 1
                If Not tn Is Nothing Then strPathKey = tn.FullPath + "\" + arrFolders(i)
                tns = treeView.Nodes.Find(strPathKey, True)
                If tns.Length <= 0 Then
                    If tn Is Nothing Then
                        tn = treeView.Nodes.Add(strPathKey, arrFolders(i))
                    Else
                        tn = tn.Nodes.Add(strPathKey, arrFolders(i))
                    End If
                    ' Only newly created nodes get their segment name as Tag, which is what
                    ' TreeviewGetNodeByTag searches.
                    tn.Tag = arrFolders(i)
                Else
                    tn = tns(0)
                End If
            Next
            Return True
        End If
    End Function

    ''' <summary>
    ''' Check if mail is valid
    ''' </summary>
    ''' <param name="mail_address">Mail address</param>
    ''' <returns>True or False</returns>
    Shared Function MailIsValid(ByVal mail_address As String) As Boolean
        Dim oRegex As New Regex("^([a-zA-Z0-9_\-\.]+)@((\[[0-9]{1,3}\." & _
    "[0-9]{1,3}\.[0-9]{1,3}\.)|(([a-zA-Z0-9\-]+\.)+))([a-zA-Z]{2,4}|[0-9]{1,3})(\]?)$", RegexOptions.IgnoreCase)
        Return oRegex.IsMatch(mail_address)
    End Function

    ''' <summary>
    ''' Check if url is valid
    ''' </summary>
    ''' <param name="url">Url address</param>
    ''' <returns>True or False</returns>
    Shared Function UrlIsValid(ByVal url As String) As Boolean
        If url.ToLower.StartsWith("www.") Then
            url = "http://" & url
        End If
        Dim webRes As System.Net.HttpWebResponse = Nothing

        Try
            Dim webReq As System.Net.HttpWebRequest = System.Net.WebRequest.Create(url)
            ' Sends a real request and blocks until a response arrives or the default
            ' HttpWebRequest timeout of 100 seconds passes. 4xx and 5xx statuses throw, so they
            ' count as invalid.
            webRes = webReq.GetResponse
            UrlIsValid = True
        Catch ex As Exception
            UrlIsValid = False
        Finally
            ' The response is closed whether or not the check succeeded, which releases the
            ' connection.
            If Not webRes Is Nothing Then webRes.Close()
        End Try
    End Function

    ''' <summary>
    ''' Return hostname
    ''' </summary>
    ''' <param name="sURL">Url</param>
    ''' <returns>Domain name</returns>
    Shared Function ExtractDomainFromURL(ByVal sURL As String) As String
        Dim sPattern As String = "://(?<host>([a-z\d][-a-z\d]*[a-z\d]\.)*[a-z][-a-z\d]+[a-z])"

        Dim oRegEx As Regex = New Regex(sPattern)
        If oRegEx.IsMatch(sURL) Then
            Return oRegEx.Match(sURL).Result("${host}")
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Convert timestamp to DateTime
    ''' </summary>
    ''' <param name="unixTimeStamp">Timestamp</param>
    ''' <returns>DateTime</returns>
    Public Shared Function TimestampToDateTime(ByVal UnixTimeStamp As Long) As DateTime

        ' The epoch is marked UTC, so adding seconds and calling ToLocalTime shifts by the
        ' machine's zone. For example, 86400 is 2 January 1970 00:00 UTC shown in local time.
        Dim unixStartTime As DateTime = New DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)
        Return unixStartTime.AddSeconds(UnixTimeStamp).ToLocalTime()

    End Function

    ''' <summary>
    ''' Convert DateTime to Timestamp
    ''' </summary>
    ''' <param name="dt">Input DateTime</param>
    ''' <returns>Timestamp Value</returns>
    Public Shared Function DateToTimestamp(ByVal dt As DateTime) As Long
        ' Subtraction ignores DateTimeKind, so dt is counted from 1970-01-01 in whatever clock it
        ' is expressed in. Pass a UTC DateTime to get a UTC timestamp. CLng rounds fractional
        ' seconds to the nearest whole, with halves going to even.
        Dim dtUnix As DateTime = New DateTime(1970, 1, 1)
        Dim tsUnix As TimeSpan = dt - dtUnix
        Return CLng(tsUnix.TotalSeconds)
    End Function

    ''' <summary>
    ''' Sort alphabetic array
    ''' </summary>
    ''' <param name="ArrString">Input array</param>
    ''' <returns>Output array sorted</returns>
    Public Shared Function SortAlpha(ByVal ArrString As Object) As Object

        ' Bubble sort done in place with late-bound comparisons. Arrays are reference types, so
        ' the caller's array is reordered as well as returned.
        Dim i As Integer
        Dim j As Integer
        Dim T As String

        ' Each pass moves the largest value among positions 0..i to position i. ["b","a","c"]
        ' becomes ["a","b","c"] after the first pass. An empty array or one with a single element
        ' skips the loop.
        For i = UBound(ArrString) To 1 Step -1
            For j = 0 To i - 1
                If ArrString(j) > ArrString(j + 1) Then
                    T = ArrString(j)
                    ArrString(j) = ArrString(j + 1)
                    ArrString(j + 1) = T
                End If
            Next
        Next

        Return ArrString

    End Function

    ''' <summary>
    ''' Convert encoding entities to text
    ''' </summary>
    ''' <param name="e_txt">Encoded html text</param>
    ''' <returns>Text</returns>
    Public Shared Function ReplaceHtmlEntities(ByVal e_txt As String) As String
        ' Maps each named entity to its decimal Unicode code point, which ChrW turns into the
        ' character below.
        Dim ht As New Hashtable()
        ht.Add("&quot;", "34")
        ht.Add("&apos;", "39")
        ht.Add("&amp;", "38")
        ht.Add("&lt;", "60")
        ht.Add("&gt;", "62")
        ht.Add("&nbsp;", "160")
        ht.Add("&iexcl;", "161")
        ht.Add("&curren;", "164")
        ht.Add("&cent;", "162")
        ht.Add("&pound;", "163")
        ht.Add("&yen;", "165")
        ht.Add("&brvbar;", "166")
        ht.Add("&sect;", "167")
        ht.Add("&uml;", "168")
        ht.Add("&copy;", "169")
        ht.Add("&ordf;", "170")
        ht.Add("&laquo;", "171")
        ht.Add("&not;", "172")
        ht.Add("&shy;", "173")
        ht.Add("&reg;", "174")
        ht.Add("&trade;", "8482")
        ht.Add("&macr;", "175")
        ht.Add("&deg;", "176")
        ht.Add("&plusmn;", "177")
        ht.Add("&sup2;", "178")
        ht.Add("&sup3;", "179")
        ht.Add("&acute;", "180")
        ht.Add("&micro;", "181")
        ht.Add("&para;", "182")
        ht.Add("&middot;", "183")
        ht.Add("&cedil;", "184")
        ht.Add("&sup1;", "185")
        ht.Add("&ordm;", "186")
        ht.Add("&raquo;", "187")
        ht.Add("&frac14;", "188")
        ht.Add("&frac12;", "189")
        ht.Add("&frac34;", "190")
        ht.Add("&iquest;", "191")
        ht.Add("&times;", "215")
        ht.Add("&divide;", "247")
        ht.Add("&Agrave;", "192")
        ht.Add("&Aacute;", "193")
        ht.Add("&Acirc;", "194")
        ht.Add("&Atilde;", "195")
        ht.Add("&Auml;", "196")
        ht.Add("&Aring;", "197")
        ht.Add("&AElig;", "198")
        ht.Add("&Ccedil;", "199")
        ht.Add("&Egrave;", "200")
        ht.Add("&Eacute;", "201")
        ht.Add("&Ecirc;", "202")
        ht.Add("&Euml;", "203")
        ht.Add("&Igrave;", "204")
        ht.Add("&Iacute;", "205")
        ht.Add("&Icirc;", "206")
        ht.Add("&Iuml;", "207")
        ht.Add("&ETH;", "208")
        ht.Add("&Ntilde;", "209")
        ht.Add("&Ograve;", "210")
        ht.Add("&Oacute;", "211")
        ht.Add("&Ocirc;", "212")
        ht.Add("&Otilde;", "213")
        ht.Add("&Ouml;", "214")
        ht.Add("&Oslash;", "216")
        ht.Add("&Ugrave;", "217")
        ht.Add("&Uacute;", "218")
        ht.Add("&Ucirc;", "219")
        ht.Add("&Uuml;", "220")
        ht.Add("&Yacute;", "221")
        ht.Add("&THORN;", "222")
        ht.Add("&szlig;", "223")
        ht.Add("&agrave;", "224")
        ht.Add("&aacute;", "225")
        ht.Add("&acirc;", "226")
        ht.Add("&atilde;", "227")
        ht.Add("&auml;", "228")
        ht.Add("&aring;", "229")
        ht.Add("&aelig;", "230")
        ht.Add("&ccedil;", "231")
        ht.Add("&egrave;", "232")
        ht.Add("&eacute;", "233")
        ht.Add("&ecirc;", "234")
        ht.Add("&euml;", "235")
        ht.Add("&igrave;", "236")
        ht.Add("&iacute;", "237")
        ht.Add("&icirc;", "238")
        ht.Add("&iuml;", "239")
        ht.Add("&eth;", "240")
        ht.Add("&ntilde;", "241")
        ht.Add("&ograve;", "242")
        ht.Add("&oacute;", "243")
        ht.Add("&ocirc;", "244")
        ht.Add("&otilde;", "245")
        ht.Add("&ouml;", "246")
        ht.Add("&oslash;", "248")
        ht.Add("&ugrave;", "249")
        ht.Add("&uacute;", "250")
        ht.Add("&ucirc;", "251")
        ht.Add("&uuml;", "252")
        ht.Add("&yacute;", "253")
        ht.Add("&thorn;", "254")
        ht.Add("&yuml;", "255")
        ht.Add("&OElig;", "338")
        ht.Add("&oelig;", "339")
        ht.Add("&Scaron;", "352")
        ht.Add("&scaron;", "353")
        ht.Add("&Yuml;", "376")
        ht.Add("&circ;", "710")
        ht.Add("&tilde;", "732")
        ht.Add("&ensp;", "8194")
        ht.Add("&emsp;", "8195")
        ht.Add("&thinsp;", "8201")
        ht.Add("&zwnj;", "8204")
        ht.Add("&zwj;", "8205")
        ht.Add("&lrm;", "8206")
        ht.Add("&rlm;", "8207")
        ht.Add("&ndash;", "8211")
        ht.Add("&mdash;", "8212")
        ht.Add("&lsquo;", "8216")
        ht.Add("&rsquo;", "8217")
        ht.Add("&sbquo;", "8218")
        ht.Add("&ldquo;", "8220")
        ht.Add("&rdquo;", "8221")
        ht.Add("&bdquo;", "8222")
        ht.Add("&dagger;", "8224")
        ht.Add("&Dagger;", "8225")
        ht.Add("&hellip;", "8230")
        ht.Add("&permil;", "8240")
        ht.Add("&lsaquo;", "8249")
        ht.Add("&rsaquo;", "8250")
        ht.Add("&euro;", "8364")

        ' Matches '&', then 2–6 letters or digits, then ';'. The Hashtable lookup is
        ' case-sensitive, so "&AMP;" is matched but left unchanged. Numeric forms such as "&#233;"
        ' never match because of the '#'.
        Dim reg As Regex = New Regex("&[a-zA-Z0-9]{2,6}\;", RegexOptions.IgnoreCase)
        If reg.IsMatch(e_txt) Then
            Dim match As Match

            For Each match In reg.Matches(e_txt)
                ' Matches come from the original text, and Replace swaps every occurrence of an
                ' entity at once. "&amp;lt;" therefore becomes "&lt;" and is not decoded a second
                ' time.
                If ht.ContainsKey(match.Value) Then e_txt = Replace(e_txt, match.Value, ChrW(CInt(ht.Item(match.Value))))
            Next
        End If

        Return e_txt
    End Function

    ''' <summary>
    ''' Encrypt the given plaintext.
    ''' </summary>
    ''' <param name="plainText">The plaintext to be encrypted.</param>
    ''' <returns>Encrypted plaintext.</returns>
    Public Shared Function Encrypt(ByVal plainText As String) As String

        ' Encrypts with Rijndael in CBC mode. The key is derived from the passphrase and salt with
        ' Rfc2898DeriveBytes, and the IV is the ASCII bytes of a fixed string. All four values
        ' must match those in Decrypt exactly, or stored data cannot be read back.
        Dim passPhrase As String = "YOUR_PASSPHRASE"
        Dim saltValue As String = "mySaltValue"
        Dim initVector As String = "@1B2c3D4e5F6g7H8"
        ' A size of 256 bits asks the derivation for 32 bytes of key.
        Dim keySize As Int32 = 256

        ' keyBytes is passed as the IV argument of CreateEncryptor, so its length must equal the
        ' 16-byte default block size; the key comes from keyBits.
        Dim keyBytes As Byte() = System.Text.Encoding.ASCII.GetBytes(initVector)
        Dim saltValueBytes As Byte() = System.Text.Encoding.ASCII.GetBytes(saltValue)
        Dim plainTextBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(plainText)

        Dim password As New Rfc2898DeriveBytes(passPhrase, saltValueBytes)
        Dim keyBits As Byte() = password.GetBytes(keySize \ 8)

        Dim symmetricKey As New RijndaelManaged()
        ' CBC uses the default PKCS7 padding, so the ciphertext is a whole number of 16-byte
        ' blocks, always at least one.
        symmetricKey.Mode = CipherMode.CBC

        Dim encryptor As ICryptoTransform = symmetricKey.CreateEncryptor(keyBits, keyBytes)

        Dim memoryStream As New IO.MemoryStream
        Dim cryptoStream As New CryptoStream(memoryStream, _
                                             encryptor, _
                                             CryptoStreamMode.Write)

        cryptoStream.Write(plainTextBytes, 0, plainTextBytes.Length)
        ' FlushFinalBlock writes the padded last block; reading the MemoryStream before this call
        ' would lose it.
        cryptoStream.FlushFinalBlock()

        Dim cipherTextBytes As Byte() = memoryStream.ToArray()

        memoryStream.Close()
        cryptoStream.Close()

        ' Base64 keeps the binary ciphertext safe to write as a text line.
        Dim cipherText As String = Convert.ToBase64String(cipherTextBytes)

        Return cipherText

    End Function

    ''' <summary>
    ''' Decrypt the given cipher text.
    ''' </summary>
    ''' <param name="cipherText">The cipher text to be decrypted.</param>
    ''' <returns>Decrypted plaintext.</returns>
    Public Shared Function Decrypt(ByVal cipherText As String) As String

        ' Reverses Encrypt: it decodes the base64, derives the same key and IV, and decrypts
        ' through a read-mode CryptoStream.
        Dim passPhrase As String = "YOUR_PASSPHRASE"
        Dim saltValue As String = "mySaltValue"
        Dim initVector As String = "@1B2c3D4e5F6g7H8"
        Dim keySize As Int32 = 256

        Dim keyBytes As Byte() = System.Text.Encoding.ASCII.GetBytes(initVector)
        Dim saltValueBytes As Byte() = System.Text.Encoding.ASCII.GetBytes(saltValue)

        ' Invalid base64 throws FormatException, and nothing here catches it.
        Dim cipherTextBytes As Byte() = Convert.FromBase64String(cipherText)

        Dim password As New Rfc2898DeriveBytes(passPhrase, saltValueBytes)
        Dim keyBits As Byte() = password.GetBytes(keySize \ 8)

        Dim symmetricKey As New RijndaelManaged()
        symmetricKey.Mode = CipherMode.CBC

        Dim decryptor As ICryptoTransform = symmetricKey.CreateDecryptor(keyBits, keyBytes)
        Dim memoryStream As New IO.MemoryStream(cipherTextBytes)

        Dim cryptoStream As New CryptoStream(memoryStream, _
                                             decryptor, _
                                             CryptoStreamMode.Read)

        ' The buffer is sized to the ciphertext, which is enough because padding makes the
        ' plaintext shorter than the ciphertext.
        Dim plainTextBytes(cipherTextBytes.Length - 1) As Byte

        ' A single Read fills the buffer, and the returned count marks where the real plaintext
        ' ends after padding is removed.
        Dim decryptedByteCount As Integer = cryptoStream.Read(plainTextBytes, _
                                                              0, _
                                                              plainTextBytes.Length)

        memoryStream.Close()
        cryptoStream.Close()

        ' Only decryptedByteCount bytes are decoded, so the unused tail of the buffer is not
        ' included in the string.
        Dim plainText As String = System.Text.Encoding.UTF8.GetString(plainTextBytes, _
                                                                      0, _
                                                                      decryptedByteCount)

        Return plainText

    End Function

End Class
End Namespace
