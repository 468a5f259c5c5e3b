' Stand-in for the download site's FTP and web server that QuickRoute's upload macro talks to
' (www.routedownloads.example, which stubs/setup maps to this machine in /etc/hosts). Both listen on
' the Address setting and serve the Folder setting: FTP on port 21 checks USER and PASS against the
' FtpUser and FtpPassword settings and stores what STOR sends; on port 80 a GET of
' <folder>/set_development_version.php?version=a.b.c records the version in that folder's
' development_version.txt, and a GET of <folder>/ shows the page: that version and the files there.
' It runs until it is stopped (kill).
Imports System.Configuration
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Module RouteDownloads
    Private ReadOnly Settings As Specialized.NameValueCollection = ConfigurationManager.AppSettings
    Private ReadOnly Address As IPAddress = IPAddress.Parse(Settings("Address"))
    Private ReadOnly Root As String = Path.GetFullPath(Settings("Folder"))
    Private Const VersionFile As String = "development_version.txt"
    Private Const Timeout As Integer = 30000

    Sub Main()
        Directory.CreateDirectory(Path.Combine(Root, "quickroute", "download"))
        Dim ftpListener As New TcpListener(Address, 21)
        Dim webListener As New TcpListener(Address, 80)
        ftpListener.Start()
        webListener.Start()
        Console.WriteLine("routedownloads: FTP and web server on " & Address.ToString() & ", folder " & Root)
        Dim webThread As New Thread(Sub() Serve(webListener, AddressOf Http))
        webThread.IsBackground = True
        webThread.Start()
        Serve(ftpListener, AddressOf Ftp)
    End Sub

    ''' <summary>Takes one connection at a time; one that fails or stays silent past the timeout is
    ''' dropped.</summary>
    Private Sub Serve(ByVal listener As TcpListener, ByVal handler As Action(Of TcpClient))
        Do
            Using client As TcpClient = listener.AcceptTcpClient()
                client.ReceiveTimeout = Timeout
                client.SendTimeout = Timeout
                Try
                    handler(client)
                Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is SocketException
                    Console.WriteLine("routedownloads: " & ex.Message)
                End Try
            End Using
        Loop
    End Sub

    ''' <summary>The file or folder under Root for a site path, or Nothing when it would leave Root.</summary>
    Private Function Local(ByVal sitePath As String) As String
        Dim full As String = Path.GetFullPath(Path.Combine(Root, sitePath.TrimStart("/"c)))
        Return If(full = Root OrElse full.StartsWith(Root & "/"), full, Nothing)
    End Function

    Private Sub Ftp(ByVal client As TcpClient)
        Dim reader As New StreamReader(client.GetStream(), Encoding.UTF8)
        Dim writer As New StreamWriter(client.GetStream(), New UTF8Encoding(False)) With {.AutoFlush = True, .NewLine = vbCrLf}
        Dim user As String = Nothing
        Dim loggedIn As Boolean = False
        Dim data As TcpListener = Nothing
        writer.WriteLine("220 routedownloads FTP server ready.")
        For count As Integer = 1 To 100
            Dim line As String = reader.ReadLine()
            If line Is Nothing Then Exit For
            Dim space As Integer = line.IndexOf(" "c)
            Dim verb As String = If(space < 0, line, line.Substring(0, space)).ToUpperInvariant()
            Dim arg As String = If(space < 0, "", line.Substring(space + 1))
            Dim target As String = If(arg.StartsWith("/"), arg, "/" & arg)
            Console.WriteLine("ftp: " & If(verb = "PASS", "PASS ...", line))
            If verb = "USER" Then
                user = arg
                loggedIn = False
                writer.WriteLine("331 Password required for " & arg & ".")
            ElseIf verb = "PASS" Then
                loggedIn = user = Settings("FtpUser") AndAlso arg = Settings("FtpPassword")
                writer.WriteLine(If(loggedIn, "230 User logged in.", "530 Login incorrect."))
            ElseIf verb = "QUIT" Then
                writer.WriteLine("221 Goodbye.")
                Exit For
            ElseIf Not loggedIn Then
                writer.WriteLine("530 Please login with USER and PASS.")
            ElseIf verb = "PWD" Then
                ' No CWD is handled, so the working directory is always the root, and every STOR
                ' path is resolved from the served folder.
                writer.WriteLine("257 ""/"" is the current directory.")
            ElseIf verb = "TYPE" Then
                writer.WriteLine("200 Type set to " & arg & ".")
            ElseIf verb = "PASV" Then
                If data IsNot Nothing Then data.Stop()
                data = New TcpListener(Address, 0)
                data.Start()
                Dim port As Integer = CType(data.LocalEndpoint, IPEndPoint).Port
                writer.WriteLine("227 Entering Passive Mode (" & Address.ToString().Replace("."c, ","c) & "," & (port \ 256) & "," & (port Mod 256) & ").")
            ElseIf verb = "STOR" Then
                Dim file As String = Local(target)
                If data Is Nothing Then
                    writer.WriteLine("425 Use PASV first.")
                ElseIf file Is Nothing OrElse Not Directory.Exists(Path.GetDirectoryName(file)) Then
                    writer.WriteLine("553 " & arg & ": Could not create file.")
                Else
                    writer.WriteLine("150 Opening data connection for " & arg & ".")
                    If data.Server.Poll(Timeout * 1000, SelectMode.SelectRead) Then
                        Using connection As TcpClient = data.AcceptTcpClient(), output As FileStream = IO.File.Create(file)
                            connection.ReceiveTimeout = Timeout
                            connection.GetStream().CopyTo(output)
                        End Using
                        writer.WriteLine("226 Transfer complete.")
                    Else
                        writer.WriteLine("425 Can't open data connection.")
                    End If
                End If
                If data IsNot Nothing Then data.Stop()
                data = Nothing
            Else
                ' Any other verb, including the standard FTP commands PORT, CWD, LIST and RETR,
                ' gets 502. A client can therefore log in, open a passive data port and upload,
                ' but cannot list or download.
                writer.WriteLine("502 " & verb & " not implemented.")
            End If
        Next
        If data IsNot Nothing Then data.Stop()
    End Sub

    Private Sub Http(ByVal client As TcpClient)
        Dim reader As New StreamReader(client.GetStream(), Encoding.ASCII)
        Dim request As String = reader.ReadLine()
        For count As Integer = 1 To 100
            If String.IsNullOrEmpty(reader.ReadLine()) Then Exit For
        Next
        If request Is Nothing Then Return
        Console.WriteLine("web: " & request)
        Dim parts() As String = request.Split(" "c)
        Dim status As String = "404 Not Found"
        Dim body As String = "Not found."
        ' Only GET is handled. Any other method, such as HEAD or POST, gets the same 404 reply as
        ' a missing page, and the request headers are read past and ignored.
        If parts.Length = 3 AndAlso parts(0) = "GET" AndAlso parts(1).StartsWith("/") Then
            Dim url As New Uri(New Uri("http://localhost/"), parts(1))
            Dim sitePath As String = Uri.UnescapeDataString(url.AbsolutePath)
            Dim folder As String = Local(sitePath.Substring(0, sitePath.LastIndexOf("/"c) + 1))
            If folder Is Nothing OrElse Not Directory.Exists(folder) Then
                ' Not found.
            ElseIf sitePath.EndsWith("/set_development_version.php") Then
                Dim version As String = ""
                For Each pair As String In url.Query.TrimStart("?"c).Split("&"c)
                    If pair.StartsWith("version=") Then version = Uri.UnescapeDataString(pair.Substring(8))
                Next
                If version = "" Then
                    status = "400 Bad Request"
                    body = "No version given."
                Else
                    IO.File.WriteAllText(Path.Combine(folder, VersionFile), version)
                    status = "200 OK"
                    body = "Development version set to " & WebUtility.HtmlEncode(version) & "."
                End If
            ElseIf sitePath.EndsWith("/") Then
                Dim page As New StringBuilder("<html><body><h1>" & WebUtility.HtmlEncode(sitePath) & "</h1>")
                Dim versionPath As String = Path.Combine(folder, VersionFile)
                If IO.File.Exists(versionPath) Then page.Append("<p>Development version: " & WebUtility.HtmlEncode(IO.File.ReadAllText(versionPath)) & "</p>")
                page.Append("<ul>")
                Dim files() As String = Directory.GetFiles(folder)
                Array.Sort(files, StringComparer.Ordinal)
                For Each file As String In files
                    If Path.GetFileName(file) <> VersionFile Then page.Append("<li>" & WebUtility.HtmlEncode(Path.GetFileName(file)) & " (" & New FileInfo(file).Length & " bytes)</li>")
                Next
                status = "200 OK"
                body = page.Append("</ul></body></html>").ToString()
            End If
        End If
        Dim content() As Byte = Encoding.UTF8.GetBytes(body)
        Dim head() As Byte = Encoding.ASCII.GetBytes("HTTP/1.1 " & status & vbCrLf & "Content-Type: text/html; charset=utf-8" & vbCrLf & "Content-Length: " & content.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
        client.GetStream().Write(head, 0, head.Length)
        client.GetStream().Write(content, 0, content.Length)
    End Sub
End Module
