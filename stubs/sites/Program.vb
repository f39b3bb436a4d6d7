' Stand-in for the two BitTorrent index sites that the program reads, share.dmhy.org and
' bt.ktxp.com, which cannot be reached here. An HTTP server on 127.0.0.1 only, port from the first
' argument; the program reaches it through http_proxy=http://127.0.0.1:PORT, so each request names
' the site in its request line and its Host header. Pages are made from sites.tsv beside this
' program (date, show, title, size, info hash), newest first, PAGE_SIZE rows a page.
Module Program

    Private Const PAGE_SIZE As Integer = 3

    Private Class Resource
        Public Id As Integer
        Public Published, Show, Title, Size, Hash As String
    End Class

    Private m_Resources As New List(Of Resource)

    Sub Main(ByVal args As String())
        For Each line As String In File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sites.tsv"), Encoding.UTF8)
            Dim fields As String() = line.Split(ControlChars.Tab)
            If fields.Length = 5 Then
                m_Resources.Add(New Resource With {.Id = m_Resources.Count + 1, .Published = fields(0), .Show = fields(1), .Title = fields(2), .Size = fields(3), .Hash = fields(4)})
            End If
        Next
        m_Resources = m_Resources.OrderByDescending(Function(r) r.Published).ToList

        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("Listening on 127.0.0.1:" & args(0))
        Do
            ' Clients are served one at a time on this thread, unlike a public web server, so an
            ' open connection that sends nothing, as HoldSites makes, blocks every later request
            ' until it closes.
            Using client As TcpClient = listener.AcceptTcpClient()
                Try
                    Serve(client.GetStream())
                Catch ex As IOException
                    ' The client went away (a cancelled download); serve the next one.
                End Try
            End Using
        Loop
    End Sub

    Private Sub Serve(ByVal stream As NetworkStream)
        Dim reader As New StreamReader(stream, Encoding.ASCII)
        Dim requestLine As String = reader.ReadLine()
        If requestLine Is Nothing Then Return
        Dim host As String = String.Empty
        Dim header As String = reader.ReadLine()
        Do While Not String.IsNullOrEmpty(header)
            If header.StartsWith("Host:", StringComparison.OrdinalIgnoreCase) Then host = header.Substring(5).Trim()
            header = reader.ReadLine()
        Loop
        Dim target As String = requestLine.Split(" "c)(1)
        Dim address As New Uri(If(target.StartsWith("/"), "http://" & host & target, target))
        Dim html As String = Respond(address)
        Console.WriteLine("{0} {1}", If(html Is Nothing, 404, 200), address)

        Dim body As Byte() = Encoding.UTF8.GetBytes(If(html, "Not Found"))
        ' Every answer is HTTP/1.0 with Connection: close, whatever the request asked for, and the
        ' method in the request line is never read.
        Dim head As String = String.Format("HTTP/1.0 {0}" & vbCrLf & "Content-Type: text/html; charset=utf-8" & vbCrLf &
                                           "Content-Length: {1}" & vbCrLf & "Connection: close" & vbCrLf & vbCrLf,
                                           If(html Is Nothing, "404 Not Found", "200 OK"), body.Length)
        Dim headBytes As Byte() = Encoding.ASCII.GetBytes(head)
        stream.Write(headBytes, 0, headBytes.Length)
        stream.Write(body, 0, body.Length)
    End Sub

    ''' <summary>The page at this address, or Nothing for a 404.</summary>
    Private Function Respond(ByVal address As Uri) As String
        Dim path As String = address.AbsolutePath
        ' Any other host, or a path not matched below, gets 404, and the /down/ torrent addresses
        ' that the search page links to have no route here.
        Select Case address.Host
            Case "share.dmhy.org"
                Dim list As Match = Regex.Match(path, "^/topics/list/page/(\d+)$")
                If list.Success Then Return DmhyList(PageOf(m_Resources, CInt(list.Groups(1).Value)))
                Dim view As Match = Regex.Match(path, "^/topics/view/(\d+)_[^/]*\.html$")
                If view.Success Then Return DmhyView(m_Resources.Find(Function(r) r.Id = CInt(view.Groups(1).Value)))
            Case "bt.ktxp.com"
                If path = "/playbill.php" Then Return KtxpPlaybill()
                If path = "/search.php" Then
                    Dim query As Dictionary(Of String, String) = QueryOf(address)
                    Dim page As Integer = 1
                    If query.ContainsKey("page") Then Integer.TryParse(query("page"), page)
                    If query.ContainsKey("keyword") Then
                        Return KtxpSearch(PageOf(m_Resources.FindAll(Function(r) r.Show = query("keyword")), page))
                    End If
                End If
        End Select
        Return Nothing
    End Function

    ''' <summary>Rows of page N (from 1), or Nothing where the page is empty.</summary>
    Private Function PageOf(ByVal rows As List(Of Resource), ByVal page As Integer) As List(Of Resource)
        If page < 1 OrElse (page - 1) * PAGE_SIZE >= rows.Count Then Return Nothing
        Return rows.Skip((page - 1) * PAGE_SIZE).Take(PAGE_SIZE).ToList
    End Function

    Private Function QueryOf(ByVal address As Uri) As Dictionary(Of String, String)
        Dim query As New Dictionary(Of String, String)
        For Each pair As String In address.Query.TrimStart("?"c).Split("&"c)
            Dim parts As String() = pair.Split("="c)
            If parts.Length = 2 Then query(parts(0)) = Uri.UnescapeDataString(parts(1).Replace("+", " "))
        Next
        Return query
    End Function

    Private Function Html(ByVal text As String) As String
        Return WebUtility.HtmlEncode(text)
    End Function

    Private Function Document(ByVal title As String, ByVal body As String) As String
        Return "<!DOCTYPE html>" & vbLf & "<html><head><meta charset=""utf-8""><title>" & Html(title) & "</title></head><body>" & vbLf & body & "</body></html>" & vbLf
    End Function

    ''' <summary>The second tbody holds the rows: the date in a span, the title link (behind a span on odd ids), the size in cell 4.</summary>
    Private Function DmhyList(ByVal rows As List(Of Resource)) As String
        If rows Is Nothing Then Return Nothing
        Dim body As New StringBuilder("<table><tbody><tr><td>公告</td></tr></tbody></table>" & vbLf)
        body.Append("<table id=""topic_list""><thead><tr><th>发布时间</th><th>分类</th><th>标题</th><th>下载</th><th>大小</th></tr></thead><tbody>" & vbLf)
        For Each r As Resource In rows
            Dim tag As String = If(r.Id Mod 2 = 1, "<span class=""tag"">" & Html(r.Show) & "</span>", String.Empty)
            body.AppendFormat("<tr><td><span>{0}</span></td><td>动画</td><td class=""title"">{1}<a href=""/topics/view/{2}_{3}.html"">{4}</a></td><td></td><td>{5}</td></tr>" & vbLf,
                              Html(r.Published), tag, r.Id, r.Hash.ToLowerInvariant, Html(r.Title), Html(r.Size))
        Next
        body.Append("</tbody></table>" & vbLf)
        Return Document("动漫花园", body.ToString)
    End Function

    Private Function DmhyView(ByVal r As Resource) As String
        If r Is Nothing Then Return Nothing
        Return Document(r.Title, "<h3>" & Html(r.Title) & "</h3>" & vbLf & "<p><a class=""magnet"" href=""magnet:?xt=urn:btih:" & r.Hash & """>磁力下载</a></p>" & vbLf)
    End Function

    Private Function KtxpPlaybill() As String
        Dim body As New StringBuilder("<dl><dt>节目单</dt>" & vbLf)
        For Each show As String In m_Resources.Select(Function(r) r.Show).Distinct
            body.AppendFormat("<dd><a href=""/search.php?keyword={0}"">{1}</a></dd>" & vbLf, Uri.EscapeDataString(show), Html(show))
        Next
        body.Append("</dl>" & vbLf)
        Return Document("极影BT", body.ToString)
    End Function

    ''' <summary>Cell 0 the date; cell 2 the torrent link, then the title; cell 3 the size.</summary>
    Private Function KtxpSearch(ByVal rows As List(Of Resource)) As String
        If rows Is Nothing Then Return Nothing
        Dim body As New StringBuilder("<table><thead><tr><th>发布时间</th><th>分类</th><th>标题</th><th>大小</th></tr></thead><tbody>" & vbLf)
        For Each r As Resource In rows
            body.AppendFormat("<tr><td>{0}</td><td>动画</td><td><a href=""/down/{1}/{2}.torrent"">种子</a><span>{3}</span></td><td>{4}</td></tr>" & vbLf,
                              Html(r.Published), r.Id, r.Hash, Html(r.Title), Html(r.Size))
        Next
        body.Append("</tbody></table>" & vbLf)
        Return Document("极影BT", body.ToString)
    End Function
End Module
