' Stand-in for a Fever API server, which can't be had here, written from the readers' calls.
' It listens on 127.0.0.1 at the port given on its command line (default 8765), serves the
' groups, feeds, items and hot links of its data file (data.xml beside it, or the second
' argument) and keeps the read and saved state in memory while it runs. It also serves the
' items' article pages (/article/ID) and a readability parser (/parser?url=...&token=...)
' that fetches the page over HTTP and answers its title, content, domain and date as JSON.
' The data file is read again when it changes; the state of the items already known stays.
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

Public Module Program
    Public Sub Main(args As String())
        Dim port As Integer = If(args.Length > 0, CInt(args(0)), 8765)
        Dim dataFile As String = If(args.Length > 1, args(1), IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data.xml"))
        Dim server As New Server(dataFile, port)
        server.Start()
        Console.WriteLine("Fever stand-in server on " & server.BaseUrl & " (sign in as " & server.Email & ")")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module

Public Class Server
    Public ReadOnly BaseUrl As String
    Private ReadOnly _dataFile As String
    Private ReadOnly _listener As New HttpListener()
    Private ReadOnly _startTime As Long = CLng((DateTime.UtcNow - New DateTime(1970, 1, 1)).TotalSeconds)
    Private ReadOnly _known As New HashSet(Of String)
    Private ReadOnly _read As New HashSet(Of String)
    Private ReadOnly _saved As New HashSet(Of String)
    Private _data As XElement
    Private _loaded As DateTime

    Public Sub New(dataFile As String, port As Integer)
        _dataFile = dataFile
        BaseUrl = "http://127.0.0.1:" & port
        _listener.Prefixes.Add(BaseUrl & "/")
        Load()
    End Sub

    Public ReadOnly Property Email As String
        Get
            Return _data.<user>.@email
        End Get
    End Property

    Public Sub Start()
        _listener.Start()
        Dim loop_ As New Threading.Thread(AddressOf Serve) With {.IsBackground = True}
        loop_.Start()
    End Sub

    Public Sub [Stop]()
        _listener.Close()
    End Sub

    Private Sub Load()
        If IO.File.GetLastWriteTimeUtc(_dataFile) = _loaded Then Return
        _loaded = IO.File.GetLastWriteTimeUtc(_dataFile)
        _data = XElement.Load(_dataFile)
        For Each item In _data.<items>.<item>
            If _known.Add(item.@id) Then
                If item.@read = "1" Then _read.Add(item.@id)
                If item.@saved = "1" Then _saved.Add(item.@id)
            End If
        Next
    End Sub

    Private Sub Serve()
        While _listener.IsListening
            Try
                Dim context As HttpListenerContext = _listener.GetContext()
                Threading.ThreadPool.QueueUserWorkItem(Sub(state) Reply(context))
            Catch ex As Exception
                Return
            End Try
        End While
    End Sub

    ' The parser fetches pages, this server's own among them, so requests are answered in parallel.
    Private Sub Reply(context As HttpListenerContext)
        Dim status As Integer = 200
        Dim type As String = "text/xml"
        Dim body As String
        Try
            Dim p As Dictionary(Of String, String) = Parameters(context.Request)
            If context.Request.Url.AbsolutePath = "/parser" Then
                type = "application/json"
                body = Parse(p, status)
            Else
                SyncLock Me
                    Load()
                    body = Answer(context.Request.Url.AbsolutePath, p, status, type)
                End SyncLock
            End If
        Catch ex As Exception
            status = 500
            type = "text/plain"
            body = ex.Message
        End Try
        Dim bytes As Byte() = Encoding.UTF8.GetBytes(body)
        context.Response.StatusCode = status
        context.Response.ContentType = type & "; charset=utf-8"
        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
        context.Response.Close()
    End Sub

    ' The parameters of the query string and of the form body; a name alone ("api") has the value "".
    Private Shared Function Parameters(request As HttpListenerRequest) As Dictionary(Of String, String)
        Dim text As String = request.Url.Query.TrimStart("?"c)
        If request.HasEntityBody Then
            Using reader As New IO.StreamReader(request.InputStream)
                text &= "&" & reader.ReadToEnd()
            End Using
        End If
        Dim result As New Dictionary(Of String, String)
        For Each pair In text.Split("&"c).Where(Function(s) s <> "")
            Dim parts As String() = pair.Split(New Char() {"="c}, 2)
            result(WebUtility.UrlDecode(parts(0))) = If(parts.Length > 1, WebUtility.UrlDecode(parts(1)), "")
        Next
        Return result
    End Function

    Private Function Answer(path As String, p As Dictionary(Of String, String), ByRef status As Integer, ByRef type As String) As String
        If path.StartsWith("/article/") Then
            Dim item As XElement = Items().FirstOrDefault(Function(i) i.@id = path.Substring(9))
            If item Is Nothing Then status = 404 : Return "No such article."
            type = "text/html"
            Return "<html><head><title>" & WebUtility.HtmlEncode(item.@title) & "</title><meta name=""date"" content=""" & Created(item).ToString("yyyy-MM-dd HH:mm:ss") & """></head><body><h1>" & WebUtility.HtmlEncode(item.@title) & "</h1>" & item.<html>.Value & "</body></html>"
        ElseIf Not p.ContainsKey("api") Then
            status = 404
            Return "Not a Fever API call."
        End If

        Dim auth As Integer = If(p.ContainsKey("api_key") AndAlso p("api_key") = MD5(_data.<user>.@email & ":" & _data.<user>.@password), 1, 0)
        ' Any value of mark is taken here as a single item id. The real Fever API also marks a
        ' whole feed or group as read with mark=feed or mark=group and a before time.
        If auth = 1 AndAlso p.ContainsKey("mark") AndAlso p.ContainsKey("id") AndAlso p.ContainsKey("as") Then Mark(p("id"), p("as"))
        ' Any api value other than xml gets only api_version and auth here. A real Fever server
        ' answers JSON with the same groups, feeds, items and id lists as the XML form.
        If p("api") <> "xml" Then
            type = "application/json"
            Return "{""api_version"":3,""auth"":" & auth & "}"
        End If

        ' A real Fever server adds last_refreshed_on_time to each authenticated answer; this stub
        ' never sends it.
        Dim response = <response><api_version>3</api_version><auth><%= auth %></auth></response>
        If auth = 0 Then Return response.ToString()
        If p.ContainsKey("groups") Then
            response.Add(<groups><%= From g In _data.<groups>.<group> Select <group><id><%= g.@id %></id><title><%= g.@title %></title></group> %></groups>)
        End If
        If p.ContainsKey("feeds") Then
            response.Add(<feeds><%= From f In _data.<feeds>.<feed> Select <feed><id><%= f.@id %></id><title><%= f.@title %></title><url><%= f.@url %></url><is_spark><%= f.@is_spark %></is_spark></feed> %></feeds>)
        End If
        If p.ContainsKey("groups") OrElse p.ContainsKey("feeds") Then
            response.Add(<feeds_groups><%= From g In _data.<groups>.<group> Select <feeds_group><group_id><%= g.@id %></group_id><feed_ids><%= g.@feeds %></feed_ids></feeds_group> %></feeds_groups>)
        End If
        If p.ContainsKey("items") Then
            Dim chosen As IEnumerable(Of XElement) = Items().OrderByDescending(Function(i) CLng(i.@id))
            If p.ContainsKey("with_ids") Then
                Dim ids As String() = p("with_ids").Split(","c)
                chosen = chosen.Where(Function(i) ids.Contains(i.@id))
            ElseIf p.ContainsKey("max_id") AndAlso CLng("0" & p("max_id")) > 0 Then
                chosen = chosen.Where(Function(i) CLng(i.@id) < CLng(p("max_id")))
            End If
            response.Add(<items><%= From i In chosen.Take(50) Select ItemXml(i) %></items>, <total_items><%= Items().Count() %></total_items>)
        End If
        If p.ContainsKey("saved_item_ids") Then response.Add(<saved_item_ids><%= IdList(_saved) %></saved_item_ids>)
        If p.ContainsKey("unread_item_ids") Then response.Add(<unread_item_ids><%= IdList(_known.Except(_read)) %></unread_item_ids>)
        If p.ContainsKey("links") Then
            response.Add(<links><%= From l In _data.<links>.<link> Select
                                    <link><id><%= l.@id %></id><feed_id><%= l.@feed_id %></feed_id><item_id><%= l.@item_id %></item_id>
                                        <temperature><%= l.@temperature %></temperature><is_item><%= l.@is_item %></is_item><is_local><%= l.@is_local %></is_local>
                                        <is_saved><%= If(_saved.Contains(l.@item_id), 1, 0) %></is_saved><title><%= l.@title %></title>
                                        <url><%= If(l.@url.StartsWith("/"), BaseUrl & l.@url, l.@url) %></url><item_ids><%= l.@item_ids %></item_ids></link> %></links>)
        End If
        Return response.ToString()
    End Function

    Private Function Items() As IEnumerable(Of XElement)
        Return _data.<items>.<item>
    End Function

    Private Function Created(item As XElement) As DateTime
        Return New DateTime(1970, 1, 1).AddSeconds(_startTime - CLng(item.@age) * 3600)
    End Function

    Private Function ItemXml(i As XElement) As XElement
        Return <item><id><%= i.@id %></id><feed_id><%= i.@feed_id %></feed_id><title><%= i.@title %></title><author><%= i.@author %></author>
                   <html><%= i.<html>.Value %></html><url><%= BaseUrl & "/article/" & i.@id %></url><is_saved><%= If(_saved.Contains(i.@id), 1, 0) %></is_saved>
                   <is_read><%= If(_read.Contains(i.@id), 1, 0) %></is_read><created_on_time><%= _startTime - CLng(i.@age) * 3600 %></created_on_time></item>
    End Function

    Private Shared Function IdList(ids As IEnumerable(Of String)) As String
        Return String.Join(",", ids.OrderByDescending(Function(id) CLng(id)))
    End Function

    Private Sub Mark(id As String, state As String)
        If Not _known.Contains(id) Then Return
        Select Case state
            Case "read" : _read.Add(id)
            Case "unread" : _read.Remove(id)
            Case "saved" : _saved.Add(id)
            Case "unsaved" : _saved.Remove(id)
        End Select
    End Sub

    ' The readability parser: fetches the page and answers its content, title, domain and date.
    Private Shared Function Parse(p As Dictionary(Of String, String), ByRef status As Integer) As String
        Dim json As New Web.Script.Serialization.JavaScriptSerializer()
        If Not p.ContainsKey("token") OrElse p("token") = "" OrElse Not p.ContainsKey("url") Then
            status = 400
            Return json.Serialize(New Dictionary(Of String, Object) From {{"error", True}, {"messages", "A url and a token are required."}})
        End If
        Dim page As String
        Try
            Using client As New WebClient() With {.Encoding = Encoding.UTF8}
                page = client.DownloadString(p("url"))
            End Using
        Catch ex As Exception
            status = 502
            Return json.Serialize(New Dictionary(Of String, Object) From {{"error", True}, {"messages", "The page could not be fetched: " & ex.Message}})
        End Try
        Dim title As String = Regex.Match(page, "<title>(.*?)</title>", RegexOptions.Singleline Or RegexOptions.IgnoreCase).Groups(1).Value
        Dim content As Match = Regex.Match(page, "<body[^>]*>(.*)</body>", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
        Return json.Serialize(New Dictionary(Of String, String) From {
            {"content", "<div>" & If(content.Success, content.Groups(1).Value, page) & "</div>"},
            {"title", WebUtility.HtmlDecode(title)},
            {"domain", New Uri(p("url")).Host},
            {"date_published", Regex.Match(page, "<meta name=""date"" content=""([^""]*)""").Groups(1).Value},
            {"url", p("url")}})
    End Function

    Private Shared Function MD5(text As String) As String
        Using hasher = System.Security.Cryptography.MD5.Create()
            Return String.Concat(hasher.ComputeHash(Encoding.UTF8.GetBytes(text)).Select(Function(b) b.ToString("x2")))
        End Using
    End Function
End Class
