' Stand-in for the web services the program reaches: the SimBrief API and its plan files, the live-traffic
' feed, the update check and the aircraft photo site. HTTPS on 127.0.0.1 with a certificate made by openssl
' at start; every answer comes from the files of the data folder.
' Usage: mono Server.exe [port, 8443] [data folder, the data folder beside Server.exe]
Module Server
    Private _data As String
    Private _cert As X509Certificate2
    Private ReadOnly Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

    Sub Main(args As String())
        Dim port As Integer = If(args.Length > 0, CInt(args(0)), 8443)
        _data = Path.GetFullPath(If(args.Length > 1, args(1), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")))
        _cert = MakeCert(port)
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("https://127.0.0.1:" & port & " serving " & _data)
        Do
            Dim client = listener.AcceptTcpClient()
            Threading.ThreadPool.QueueUserWorkItem(Sub() Serve(client))
        Loop
    End Sub

    ''' <summary>A self-signed certificate for 127.0.0.1, made anew in the temp folder.</summary>
    Function MakeCert(port As Integer) As X509Certificate2
        Dim d = Path.Combine(Path.GetTempPath(), "stub-server-" & port)
        Directory.CreateDirectory(d)
        Dim key = Path.Combine(d, "key.pem"), crt = Path.Combine(d, "cert.pem"), pfx = Path.Combine(d, "cert.pfx")
        OpenSsl("req -x509 -newkey rsa:2048 -nodes -days 30 -subj /CN=127.0.0.1 -addext subjectAltName=IP:127.0.0.1,DNS:localhost -keyout """ & key & """ -out """ & crt & """")
        ' Older cipher names, so that mono can read the file.
        OpenSsl("pkcs12 -export -keypbe PBE-SHA1-3DES -certpbe PBE-SHA1-3DES -macalg sha1 -passout pass:stub -inkey """ & key & """ -in """ & crt & """ -out """ & pfx & """")
        Return New X509Certificate2(pfx, "stub")
    End Function

    Sub OpenSsl(args As String)
        Dim p = Process.Start(New ProcessStartInfo("openssl", args) With {.UseShellExecute = False, .RedirectStandardError = True})
        Dim err = p.StandardError.ReadToEnd()
        p.WaitForExit()
        If p.ExitCode <> 0 Then Throw New Exception("openssl " & args & ": " & err)
    End Sub

    ''' <summary>Answers one GET request and closes the connection.</summary>
    Sub Serve(client As TcpClient)
        Try
            Using ssl As New SslStream(client.GetStream())
                ssl.AuthenticateAsServer(_cert, False, Security.Authentication.SslProtocols.Tls12, False)
                Dim head = "", b As Integer
                Do Until head.EndsWith(vbCrLf & vbCrLf)
                    b = ssl.ReadByte()
                    If b < 0 Then Exit Sub
                    head &= ChrW(b)
                Loop
                Dim lines = head.Split({vbCrLf}, StringSplitOptions.None)
                Dim host = lines.First(Function(l) l.StartsWith("Host:", StringComparison.OrdinalIgnoreCase)).Substring(5).Trim()
                Dim code = 200, type = "text/plain; charset=utf-8"
                Dim body = Answer(lines(0).Split(" "c)(1), "https://" & host, code, type)
                Dim h = Text.Encoding.ASCII.GetBytes("HTTP/1.1 " & code & If(code = 200, " OK", " Not Found") & vbCrLf &
                    "Content-Type: " & type & vbCrLf & "Content-Length: " & body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                ssl.Write(h, 0, h.Length)
                ssl.Write(body, 0, body.Length)
                Console.WriteLine(lines(0) & " -> " & code)
            End Using
        Catch ex As Exception
            Console.WriteLine("error: " & ex.Message)
        Finally
            client.Close()
        End Try
    End Sub

    ''' <summary>The body for a request target; base is this server's own address as the client named it.</summary>
    Function Answer(target As String, base As String, ByRef code As Integer, ByRef type As String) As Byte()
        Dim q = target.IndexOf("?"c)
        Dim query = If(q < 0, "", target.Substring(q + 1))
        Dim p = Uri.UnescapeDataString(If(q < 0, target, target.Substring(0, q))).Replace("\", "/")
        Do While p.Contains("//")
            p = p.Replace("//", "/")
        Loop
        Dim txt As String
        If p = "/api/xml.fetcher.php" Then
            ' The user's flight plan, or an empty body for an unknown user.
            Dim f = Path.Combine(_data, "simbrief", Path.GetFileName(Arg(query, "username")) & ".xml")
            type = "application/xml"
            txt = If(File.Exists(f), File.ReadAllText(f).Replace("{base}", base), "")
        ElseIf p = "/live" Then
            type = "application/json"
            txt = Traffic(Arg(query, "bounds"))
        ElseIf p = "/updbatc" Then
            txt = File.ReadAllText(Path.Combine(_data, "version.txt")).Trim()
        ElseIf p.StartsWith("/photos/reg/") Then
            Dim reg = Path.GetFileName(p.Substring(12))
            type = "text/html"
            txt = "<html><body><h1>" & reg & "</h1>" & vbLf & If(File.Exists(Path.Combine(_data, "photos", reg & ".jpg")),
                "<div class=""photo""><img src=""" & base & "/photos/" & reg & ".jpg"" alt=""" & reg & """></div>",
                "<div>No photos of " & reg & " yet.</div>") & vbLf & "</body></html>"
        Else
            ' Any other path is a file of the data folder (plan files, images).
            Dim f = Path.Combine(_data, p.TrimStart("/"c))
            If p.Contains("..") OrElse Not File.Exists(f) Then
                code = 404
                Return {}
            End If
            type = "application/octet-stream"
            Return File.ReadAllBytes(f)
        End If
        Return Text.Encoding.UTF8.GetBytes(txt)
    End Function

    Function Arg(query As String, name As String) As String
        For Each kv In query.Split("&"c)
            If kv.StartsWith(name & "=") Then Return Uri.UnescapeDataString(kv.Substring(name.Length + 1))
        Next
        Return ""
    End Function

    ''' <summary>
    ''' The aircraft of traffic.txt inside bounds "latmax,latmin,lonmin,lonmax", as a JSON object: the bounds
    ''' first, then one array per aircraft keyed by its id, with the fields in the file's order.
    ''' </summary>
    Function Traffic(bounds As String) As String
        Dim v = bounds.Split(","c).Select(Function(x) Double.Parse(x, Inv)).ToArray()
        Dim sb As New Text.StringBuilder("{""bounds"":[" & bounds & "]")
        Dim n = 0
        For Each line In File.ReadAllLines(Path.Combine(_data, "traffic.txt"))
            Dim f = line.Split(","c)
            If line.StartsWith("#") OrElse f.Length < 18 Then Continue For
            Dim lat = Double.Parse(f(1), Inv), lon = Double.Parse(f(2), Inv)
            If lat > v(0) OrElse lat < v(1) OrElse lon < v(2) OrElse lon > v(3) Then Continue For
            Dim d As Double
            sb.Append(",""" & f(0) & """:[" & String.Join(",", f.Select(Function(x) If(Double.TryParse(x, Globalization.NumberStyles.Number, Inv, d), x, """" & x & """"))) & "]")
            n += 1
        Next
        Return sb.Append(",""total"":" & n & "}").ToString()
    End Function
End Module
