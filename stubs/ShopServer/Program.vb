' Stand-in for the IxraZo shop-list web server: a small HTTP server that really stores and
' serves shop files for the program's "Online" menus (update check, synchronise, send to
' user, check messages), since the real server cannot be had.
'
' Run:  mono ShopServer.exe <port> <dataFolder>
' Listens on http://localhost:<port>/ and http://127.0.0.1:<port>/ only, one request at a
' time, until killed; prints one line per request.
'
' Data folder layout:
'   users.txt                          one account per line "user:password" (blank lines and
'                                      lines starting with # are ignored; user names match
'                                      case-insensitively, passwords exactly)
'   version.xml                        served as-is for GET /version.xml (404 when missing)
'   files/<name>                       served for GET /files/<name> (e.g. the update package)
'   users/<user>/shops/<name>.spdcd    the user's uploaded shops
'   users/<user>/shops/<name>.date     last upload date of that shop, yyyy-MM-ddTHH:mm:ss (UTC)
'   users/<user>/mailbox/<yyyyMMddHHmmss>_<sender>_<name>.spdcd   shops sent by other users
'
' Endpoints: /version.xml, /files/<name>, /mailbox.aspx, /checksync.aspx,
' /DownloadSpdcd.aspx, /upload.aspx, /lists.aspx and /.
Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Text
Imports System.Globalization
Imports System.Collections.Generic

Public Class Reply
    Public Status As Integer = 200
    Public ContentType As String = "text/plain; charset=utf-8"
    Public Body As Byte() = New Byte() {}
    Public DownloadName As String ' sets Content-Disposition when not Nothing
End Class

Public Module Program
    Private DataDir As String
    Private ReadOnly Utf8 As New UTF8Encoding(False)
    Private ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    Private Const DateFormat As String = "yyyy-MM-dd'T'HH:mm:ss"

    Public Function Main(args As String()) As Integer
        Dim port As Integer
        If args.Length < 2 OrElse Not Integer.TryParse(args(0), port) OrElse port < 1 OrElse port > 65535 Then
            Console.Error.WriteLine("usage: mono ShopServer.exe <port> <dataFolder>")
            Return 2
        End If
        DataDir = Path.GetFullPath(args(1))
        Directory.CreateDirectory(DataDir)
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://localhost:" & port & "/")
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        Console.WriteLine("ShopServer listening on http://localhost:{0}/ data={1}", port, DataDir)
        Console.Out.Flush()
        Do
            Dim ctx As HttpListenerContext = listener.GetContext()
            Try
                Handle(ctx)
            Catch ex As Exception
                Console.WriteLine("error while answering: " & ex.Message)
                Console.Out.Flush()
            End Try
        Loop
    End Function

    Private Sub Handle(ctx As HttpListenerContext)
        Dim req As HttpListenerRequest = ctx.Request
        Dim rawUrl As String = req.RawUrl
        Dim q As Integer = rawUrl.IndexOf("?"c)
        Dim urlPath As String = FormData.UrlDecode(If(q >= 0, rawUrl.Substring(0, q), rawUrl))
        Dim p As FormData = Nothing
        Dim r As Reply
        Try
            p = FormData.Read(rawUrl, req.ContentType, If(req.HasEntityBody, req.InputStream, Nothing))
            r = Route(req.HttpMethod.ToUpperInvariant(), urlPath, p)
        Catch ex As Exception
            r = Text(500, "Error: " & ex.Message)
        End Try
        Dim resp As HttpListenerResponse = ctx.Response
        resp.StatusCode = r.Status
        resp.ContentType = r.ContentType
        If r.DownloadName IsNot Nothing Then
            resp.AddHeader("Content-Disposition", "attachment; filename=""" & r.DownloadName & """")
        End If
        resp.ContentLength64 = r.Body.Length
        resp.OutputStream.Write(r.Body, 0, r.Body.Length)
        resp.OutputStream.Close()
        ' passwords are not logged: only method, path, user and outcome
        Dim who As String = ""
        If p IsNot Nothing Then
            Dim u As String = If(p.Item("user") <> "", p.Item("user"), p.Item("HidUserName"))
            If u <> "" Then who = " user=" & u
        End If
        Console.WriteLine("{0} {1} {2}{3} -> {4} ({5} bytes)", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss", Inv),
                          req.HttpMethod, urlPath, who, r.Status, r.Body.Length)
        Console.Out.Flush()
    End Sub

    Private Function Route(method As String, urlPath As String, p As FormData) As Reply
        Dim lower As String = urlPath.ToLowerInvariant()
        If lower = "/version.xml" Then Return SendFile(Path.Combine(DataDir, "version.xml"), "text/xml; charset=utf-8", Nothing)
        If lower.StartsWith("/files/") Then
            Dim name As String = SafeName(urlPath.Substring(7))
            If name = "" Then Return Text(404, "Error: not found")
            Return SendFile(Path.Combine(DataDir, "files", name), "application/octet-stream", name)
        End If
        Select Case lower
            Case "/", "/index.html", "/default.aspx" : Return Home()
            Case "/mailbox.aspx" : Return Mailbox(p)
            Case "/checksync.aspx" : Return CheckSync(p)
            Case "/downloadspdcd.aspx" : Return Download(p)
            Case "/upload.aspx"
                If method <> "POST" Then Return Text(405, "Error: upload.aspx expects a POST")
                Return Upload(p)
            Case "/lists.aspx" : Return Lists(p)
        End Select
        Return Text(404, "Error: not found: " & urlPath)
    End Function

    ' ---------- replies ----------
    Private Function Text(status As Integer, s As String) As Reply
        Return New Reply With {.Status = status, .Body = Utf8.GetBytes(s)}
    End Function

    Private Function Html(title As String, inner As String) As Reply
        Dim s As String = "<!DOCTYPE html>" & vbLf & "<html><head><meta charset=""utf-8""><title>" & Enc(title) &
                          "</title></head>" & vbLf & "<body>" & vbLf & "<h1>" & Enc(title) & "</h1>" & vbLf & inner & "</body></html>" & vbLf
        Return New Reply With {.ContentType = "text/html; charset=utf-8", .Body = Utf8.GetBytes(s)}
    End Function

    Private Function SendFile(fullPath As String, contentType As String, downloadName As String) As Reply
        If Not File.Exists(fullPath) Then Return Text(404, "Error: not found: " & Path.GetFileName(fullPath))
        Return New Reply With {.ContentType = contentType, .Body = File.ReadAllBytes(fullPath), .DownloadName = downloadName}
    End Function

    Private Function Enc(s As String) As String
        Return WebUtility.HtmlEncode(s)
    End Function

    Private Function Esc(s As String) As String
        Return Uri.EscapeDataString(s)
    End Function

    ' ---------- accounts and folders ----------
    ' A file name with no folder part (after the last / or \); "" for "." and "..".
    Private Function SafeName(s As String) As String
        Dim n As String = If(s, "")
        Dim i As Integer = n.LastIndexOfAny(New Char() {"/"c, "\"c})
        If i >= 0 Then n = n.Substring(i + 1)
        Try
            n = Path.GetFileName(n)
        Catch ex As ArgumentException
            Return ""
        End Try
        If n = "." OrElse n = ".." Then Return ""
        Return n
    End Function

    ' Accounts read anew at each request, so users.txt can be edited while running.
    Private Function LoadUsers() As Dictionary(Of String, String)
        Dim users As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim f As String = Path.Combine(DataDir, "users.txt")
        If Not File.Exists(f) Then Return users
        For Each line As String In File.ReadAllLines(f)
            Dim t As String = line.Trim()
            If t = "" OrElse t.StartsWith("#") Then Continue For
            Dim i As Integer = t.IndexOf(":"c)
            If i <= 0 Then Continue For
            Dim u As String = t.Substring(0, i).Trim()
            If SafeName(u) = u AndAlso Not users.ContainsKey(u) Then users(u) = t.Substring(i + 1).Trim()
        Next
        Return users
    End Function

    ' The account's name as written in users.txt, or Nothing when unknown.
    Private Function KnownUser(name As String) As String
        For Each u As String In LoadUsers().Keys
            If String.Equals(u, name, StringComparison.OrdinalIgnoreCase) Then Return u
        Next
        Return Nothing
    End Function

    ' The account's name when user and password match, else Nothing.
    Private Function Authenticate(user As String, pwd As String) As String
        Dim users = LoadUsers()
        Dim u As String = KnownUser(user)
        If u Is Nothing OrElse users(u) <> pwd Then Return Nothing
        Return u
    End Function

    Private Function BadAccount() As Reply
        Return Text(403, "Error: unknown user or wrong password")
    End Function

    Private Function UserFolder(user As String, sub_ As String) As String
        Return Path.Combine(Path.Combine(Path.Combine(DataDir, "users"), user), sub_)
    End Function

    Private Function SortedFiles(folder As String, pattern As String) As String()
        If Not Directory.Exists(folder) Then Return New String() {}
        Dim names As String() = Directory.GetFiles(folder, pattern)
        For i As Integer = 0 To names.Length - 1
            names(i) = Path.GetFileName(names(i))
        Next
        Array.Sort(names, StringComparer.Ordinal)
        Return names
    End Function

    ' ---------- endpoints ----------
    Private Function Home() As Reply
        Return Html("IxraZo shop-list server (stand-in)",
                    "<p>Stand-in for the IxraZo shop-list web server. It stores the shops that IxraZo uploads " &
                    "and serves them back; see /lists.aspx?user=..&amp;pwd=.. for your shops.</p>" & vbLf)
    End Function

    ' user, pwd, action=count|display
    Private Function Mailbox(p As FormData) As Reply
        Dim user As String = Authenticate(p.Item("user"), p.Item("pwd"))
        If user Is Nothing Then Return BadAccount()
        Dim msgs As String() = SortedFiles(UserFolder(user, "mailbox"), "*")
        Select Case p.Item("action").ToLowerInvariant()
            Case "count"
                Return Text(200, msgs.Length.ToString(Inv))
            Case "display", ""
                Dim sb As New StringBuilder()
                sb.Append("<p>" & msgs.Length & " message(s).</p>" & vbLf)
                sb.Append("<table border=""1"">" & vbLf & "<tr><th>From</th><th>Shop</th><th>Date (UTC)</th></tr>" & vbLf)
                For Each m As String In msgs
                    ' <yyyyMMddHHmmss>_<sender>_<name>.spdcd
                    Dim parts As String() = Path.GetFileNameWithoutExtension(m).Split(New Char() {"_"c}, 3)
                    Dim sender As String = "?", shop As String = m, stamp As String = ""
                    Dim d As DateTime
                    If parts.Length = 3 AndAlso DateTime.TryParseExact(parts(0), "yyyyMMddHHmmss", Inv, DateTimeStyles.None, d) Then
                        stamp = d.ToString("yyyy-MM-dd HH:mm:ss", Inv) : sender = parts(1) : shop = parts(2)
                    End If
                    Dim link As String = "/DownloadSpdcd.aspx?file=mailbox&file2dnl=" & Esc(m) & "&user=" & Esc(user) & "&pwd=" & Esc(p.Item("pwd"))
                    sb.Append("<tr><td>" & Enc(sender) & "</td><td><a href=""" & Enc(link) & """>" & Enc(shop) & "</a></td><td>" & Enc(stamp) & "</td></tr>" & vbLf)
                Next
                sb.Append("</table>" & vbLf)
                Return Html("Mailbox of " & user, sb.ToString())
        End Select
        Return Text(400, "Error: unknown action " & p.Item("action"))
    End Function

    ' user, name (no password): last upload date and file name of that shop.
    Private Function CheckSync(p As FormData) As Reply
        Dim user As String = KnownUser(p.Item("user"))
        Dim name As String = SafeName(p.Item("name"))
        Dim syncDate As String = "0001-01-01T00:00:00", fileName As String = ""
        If user IsNot Nothing AndAlso name <> "" Then
            Dim shops As String = UserFolder(user, "shops")
            Dim dateFile As String = Path.Combine(shops, name & ".date")
            If File.Exists(Path.Combine(shops, name & ".spdcd")) AndAlso File.Exists(dateFile) Then
                syncDate = File.ReadAllText(dateFile).Trim()
                fileName = name & ".spdcd"
            End If
        End If
        Dim xml As String = "<?xml version=""1.0""?>" & vbLf & "<SyncRep>" & vbLf &
                            "  <SyncDate>" & System.Security.SecurityElement.Escape(syncDate) & "</SyncDate>" & vbLf &
                            "  <File>" & System.Security.SecurityElement.Escape(fileName) & "</File>" & vbLf & "</SyncRep>" & vbLf
        Return New Reply With {.ContentType = "text/xml; charset=utf-8", .Body = Utf8.GetBytes(xml)}
    End Function

    ' file=session|mailbox, file2dnl, user, pwd
    Private Function Download(p As FormData) As Reply
        Dim user As String = Authenticate(p.Item("user"), p.Item("pwd"))
        If user Is Nothing Then Return BadAccount()
        Dim folder As String
        Select Case p.Item("file").ToLowerInvariant()
            Case "session", "" : folder = UserFolder(user, "shops")
            Case "mailbox" : folder = UserFolder(user, "mailbox")
            Case Else : Return Text(400, "Error: unknown file kind " & p.Item("file"))
        End Select
        Dim name As String = SafeName(p.Item("file2dnl"))
        If name = "" Then Return Text(404, "Error: no file named")
        Return SendFile(Path.Combine(folder, name), "application/octet-stream", name)
    End Function

    ' POST multipart: HidUserName, HidPAssword, [destinataire], compress, one file part.
    Private Function Upload(p As FormData) As Reply
        Dim user As String = Authenticate(p.Item("HidUserName"), p.Item("HidPAssword"))
        If user Is Nothing Then Return BadAccount()
        If p.Files.Count = 0 Then Return Text(400, "Error: no file received")
        Dim part As FilePart = p.Files(0)
        Dim name As String = Path.GetFileNameWithoutExtension(SafeName(part.FileName))
        If name = "" Then Return Text(400, "Error: the uploaded file has no name")
        Dim data As Byte() = part.Data
        If p.Item("compress").Trim().Equals("True", StringComparison.OrdinalIgnoreCase) Then
            Try
                Using gz As New GZipStream(New MemoryStream(data), CompressionMode.Decompress), ms As New MemoryStream()
                    gz.CopyTo(ms)
                    data = ms.ToArray()
                End Using
            Catch ex As Exception
                Return Text(400, "Error: " & part.FileName & " is not gzip data (" & ex.Message & ")")
            End Try
        End If
        Dim now As DateTime = DateTime.UtcNow
        now = New DateTime(now.Ticks - now.Ticks Mod TimeSpan.TicksPerSecond, DateTimeKind.Utc)
        Dim dateText As String = now.ToString(DateFormat, Inv)

        If Not p.Has("destinataire") Then
            Dim shops As String = UserFolder(user, "shops")
            Directory.CreateDirectory(shops)
            File.WriteAllBytes(Path.Combine(shops, name & ".spdcd"), data)
            File.WriteAllText(Path.Combine(shops, name & ".date"), dateText)
            Return Text(200, "[LastUpdate=" & dateText & "] " & name & " saved")
        End If

        Dim recipient As String = KnownUser(p.Item("destinataire").Trim())
        If recipient Is Nothing Then Return Text(404, "Error: unknown recipient " & p.Item("destinataire"))
        Dim box As String = UserFolder(recipient, "mailbox")
        Directory.CreateDirectory(box)
        Dim baseName As String = now.ToString("yyyyMMddHHmmss", Inv) & "_" & user & "_" & name
        Dim target As String = Path.Combine(box, baseName & ".spdcd")
        Dim n As Integer = 2
        While File.Exists(target) ' same second, same shop: keep both
            target = Path.Combine(box, baseName & "-" & n & ".spdcd")
            n += 1
        End While
        File.WriteAllBytes(target, data)
        Return Text(200, "[LastUpdate=" & dateText & "] " & name & " sent to " & recipient)
    End Function

    ' user, pwd: the user's shops with their last upload dates.
    Private Function Lists(p As FormData) As Reply
        Dim user As String = Authenticate(p.Item("user"), p.Item("pwd"))
        If user Is Nothing Then Return BadAccount()
        Dim shops As String = UserFolder(user, "shops")
        Dim sb As New StringBuilder()
        Dim files As String() = SortedFiles(shops, "*.spdcd")
        sb.Append("<p>" & files.Length & " shop(s).</p>" & vbLf)
        sb.Append("<table border=""1"">" & vbLf & "<tr><th>Shop</th><th>Last upload (UTC)</th></tr>" & vbLf)
        For Each f As String In files
            Dim shop As String = Path.GetFileNameWithoutExtension(f)
            Dim dateFile As String = Path.Combine(shops, shop & ".date")
            Dim stamp As String = If(File.Exists(dateFile), File.ReadAllText(dateFile).Trim(), "")
            Dim link As String = "/DownloadSpdcd.aspx?file=session&file2dnl=" & Esc(f) & "&user=" & Esc(user) & "&pwd=" & Esc(p.Item("pwd"))
            sb.Append("<tr><td><a href=""" & Enc(link) & """>" & Enc(shop) & "</a></td><td>" & Enc(stamp) & "</td></tr>" & vbLf)
        Next
        sb.Append("</table>" & vbLf)
        Return Html(user, sb.ToString())
    End Function
End Module
