Public Class ServiceTests

    <Fact>
    Public Sub LiveTrafficNearPositionDepartureAndDestination()
        Dim f As Form1 = Start(Settings(1, Path.Combine(Data, "flight.log"), 25, -1, 33, -1))
        f.Button1.PerformClick()
        ' Map tab, live traffic on: the flights around the own position (EHAM), with airline names.
        f.TabControl1.SelectedIndex = 11
        f.CheckBox9.Checked = True
        Assert.Equal("KL1002,BA430,U28851,AF1241", Rows(f.FlightsList, 6))
        Assert.Equal("KLM,British Airways,easyJet,Air France", Rows(f.FlightsList, 8))
        Dim marks = f.GMapControl1.Overlays.SelectMany(Function(o) o.Markers).ToList
        Dim planes = Function() f.GMapControl1.Overlays.First(Function(o) o.Id = "planes").Markers.Take(4)
        Assert.Equal({"PH-BXA", "G-EUUB", "G-UZHA", "F-HBNA"}, planes().Select(Function(m) m.Tag))
        Assert.Equal(4, marks.Where(Function(m) m.Tag Is Nothing AndAlso m.Size.Width = 20).Count) ' logos, 20x20
        Assert.Equal(4, marks.OfType(Of GMapMarkerText).Count)
        ' Highlight by destination (AMS): BA430 and AF1241 get a blue mark.
        f.ComboBox2.SelectedIndex = 1
        Assert.Equal({False, True, False, True}, planes().Select(Function(m) Blue(m)))
        f.TextBox5.Text = "BAW430"
        f.Button6.PerformClick()
        Assert.Equal(Color.Yellow, f.TextBox5.BackColor)
        f.TextBox5.Text = "XYZ"
        f.Button6.PerformClick()
        Assert.Equal(Color.LightGray, f.TextBox5.BackColor)

        ' Live tab: around the departure runway (EGLL 27R); a row click shows its photo or the no-photo image.
        f.TabControl1.SelectedIndex = 7
        f.CheckBox5.Checked = True
        f.Button2.PerformClick()
        Assert.Equal("BA432,BA429,EI155,LH905", Rows(f.FlightsList, 6))
        ' The button holds the departure airport, whose flights fill the boards.
        Assert.Equal("EGLL", f.Button2.Text)
        Assert.Equal("BA432,EI155,BA429,LH905", Rows(f.ArrivalList, 0) & "," & Rows(f.DepartureList, 0))
        ' "Departures EGLL" stands over ArrivalList (flights leaving), "Arrivals EGLL" over DepartureList.
        Assert.Equal({"Departures EGLL", "Arrivals EGLL"}, {f.Label22.Text, f.Label21.Text})
        Assert.InRange(f.ArrivalList.Top - f.Label22.Top, 1, 30)
        Assert.InRange(f.DepartureList.Top - f.Label21.Top, 1, 30)
        ' A click on a plane on the map shows its photo (G-EUUA), a click on that shows it large.
        f.TabControl1.SelectedIndex = 11
        Dim plane = planes().First(Function(m) CStr(m.Tag) = "G-EUUA")
        f.GMapControl1.Position = plane.Position
        f.GMapControl1.Zoom = 14
        f.GMapControl1.Refresh()
        Raise(f.GMapControl1, "OnMouseClick", Mouse(plane.LocalPosition.X + 5, plane.LocalPosition.Y + plane.Size.Height - 5))
        Dim grey = Function(c As Control) MapTests.Shot(c).GetPixel(c.Width \ 2, c.Height \ 2) = Color.FromArgb(211, 211, 211)
        Assert.True(grey(f.PictureBox6))
        Assert.Equal(f.PictureBox6.Width * 100 \ 160, f.PictureBox6.Height)
        Raise(f.PictureBox6, "OnMouseDown", Mouse(2, 2))
        Assert.True(f.PictureBox8.Visible AndAlso grey(f.PictureBox8))
        f.TabControl1.SelectedIndex = 7
        Dim photo = Function(row As Integer)
                        f.FlightsList.SelectedItems.Clear()
                        f.FlightsList.Items(row).Selected = True
                        Raise(f.FlightsList, "OnMouseUp", Mouse(2, 2))
                        Dim pic As Bitmap = Fld(f, "TrafficPhotoBitmap")
                        Return pic.GetPixel(pic.Width \ 2, pic.Height \ 2).A
                    End Function
        Assert.Equal(255, photo(0)) ' G-EUUA
        Assert.Equal(f.PictureBox5.Width * 100 \ 160, f.PictureBox5.Height) ' the photo is 160x100
        Assert.Equal(0, photo(1))
        Assert.Equal(New Size(16, 16), f.PictureBox5.Image.Size)
        ' Around the destination runway (EHAM 18R), then "Here" (the own position, after Destination).
        f.CheckBox5.Checked = False
        f.CheckBox7.Checked = True
        f.Button10.PerformClick()
        Assert.Equal("BA430,AF1241", Rows(f.FlightsList, 6))
        f.CheckBox7.Checked = False
        ' "Here": the own position's traffic, kept to the airport last looked up (LHR).
        f.Button11.PerformClick()
        Assert.Equal("KL1002,BA430", Rows(f.FlightsList, 6))
    End Sub

    ''' <summary>Whether a map mark as drawn has blue in it.</summary>
    Shared Function Blue(m As GMap.NET.WindowsForms.GMapMarker) As Boolean
        Dim b As New Bitmap(m.Size.Width, m.Size.Height)
        Using g = Graphics.FromImage(b)
            g.TranslateTransform(-m.LocalPosition.X, -m.LocalPosition.Y)
            m.OnRender(g)
        End Using
        Return Enumerable.Range(0, b.Width * b.Height).Select(Function(i) b.GetPixel(i Mod b.Width, i \ b.Width)).Any(Function(c) c.B > c.R + 100 AndAlso c.B > c.G + 100)
    End Function

    <Fact>
    Public Sub SimBriefDocumentsRouteImagesAndPlanText()
        Dim f As Form1 = Start(Settings(15, "nobody"))
        f.TabControl1.SelectedIndex = 10
        f.Button12.PerformClick()
        Assert.Equal({"Username not known"}, Messages)

        f = Start(Settings())
        f.TabControl1.SelectedIndex = 10
        f.Button12.PerformClick()
        Assert.Equal({"EGLLEHAM_PDF_1700000000.pdf", "EGLLEHAM_MSFS_1700000000.pln"}, f.ListBox2.Items.Cast(Of String))
        Assert.Equal({"EGLLEHAM_route.gif", "EGLLEHAM_profile.gif"}, f.ListBox5.Items.Cast(Of String))
        ' The route image is 240x160, the profile 240x80; > and < step round.
        Assert.Equal(160, f.PictureBox7.Image.Height)
        For Each st In {(f.Button15, 80), (f.Button15, 160), (f.Button14, 80)}
            st.Item1.PerformClick()
            Assert.Equal(st.Item2, f.PictureBox7.Image.Height)
        Next
        Dim plan = f.TextBox7.Text
        Assert.StartsWith("BAW123  EGLL-EHAM  A320 G-EUUA" & vbCrLf, plan)
        f.TextBox8.Text = "25000"
        Dim first = plan.IndexOf("25000")
        For Each at In {first, plan.IndexOf("25000", first + 1), first}
            f.Button16.PerformClick()
            Assert.Equal(at, f.TextBox7.SelectionStart)
        Next
        f.Button22.PerformClick()
        Assert.Equal(plan.IndexOf("[ATC FLIGHT PLAN]"), f.TextBox7.SelectionStart)
        Assert.Equal("[ATC F", f.TextBox7.SelectedText)
    End Sub

    <Fact>
    Public Sub AboutBoxAndUpdateCheck()
        Dim same = Environment.GetEnvironmentVariable("C_SAME_VERSION")
        If same <> "" Then
            ' The second run of this test (below), against a server that has the program's version,
            ' then one that gives no answer.
            Dim f0 As Form1 = Start(Settings())
            f0.ToolStripMenuItem6.PerformClick()
            Assert.Equal({"You have the latest version."}, Messages)
            File.Delete(Path.Combine(same, "version.txt"))
            Messages.Clear()
            f0.ToolStripMenuItem6.PerformClick()
            Assert.StartsWith("Error: ", Messages.Single)
            Return
        End If
        Dim f As Form1 = Start(Settings())
        Dim about = ""
        OnForm("Infor", Sub(d)
                             about = DirectCast(d, Infor).Label2.Text
                             d.Close()
                         End Sub)
        f.AboutToolStripMenuItem.PerformClick()
        Assert.StartsWith("Version 4.67 ", about)
        Press = "Yes" ' the download page's browser fails here; the window stays
        f.ToolStripMenuItem6.PerformClick()
        Assert.Equal({"Update is available:4.70" & vbCrLf & vbCrLf & "Download update?"}, Messages)
        Assert.True(f.Visible)

        ' STUB_SERVER is read once a process, so this test runs again in a process of its own for the
        ' same-version case, against a second server whose version.txt says 4.67.
        Dim dat = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "c-" & Guid.NewGuid.ToString)).FullName
        File.WriteAllText(Path.Combine(dat, "version.txt"), "4.67")
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        Dim port = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
        Dim exe = Path.GetFullPath(Path.Combine(Data, "../../../stubs/Server/bin/Debug/net48/Server.exe"))
        Dim srv = Process.Start(New ProcessStartInfo("mono", $"""{exe}"" {port} ""{dat}""") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Try
            srv.StandardOutput.ReadLine() ' it listens
            Dim run As New ProcessStartInfo("mono", "xunit.console.exe MelleDor.Tests.dll -noappdomain -method MelleDor.ServiceTests.AboutBoxAndUpdateCheck") With {
                .UseShellExecute = False, .RedirectStandardOutput = True, .WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory}
            run.EnvironmentVariables("STUB_SERVER") = "https://127.0.0.1:" & port
            run.EnvironmentVariables("C_SAME_VERSION") = dat
            Dim p = Process.Start(run)
            Dim out = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Assert.True(p.ExitCode = 0, out)
        Finally
            srv.Kill()
            Directory.Delete(dat, True)
        End Try
    End Sub

    <Fact>
    Public Sub AirportAirlineAndRunwayLookups()
        Dim f As Form1 = Start(Settings())
        Assert.Equal("#EHAM,52.3086,4.7639,", f.get_dest("EHAM"))
        Assert.True(String.IsNullOrEmpty(f.get_dest("ZZZZ")))
        Assert.Equal("LHR", f.get_iata("EGLL"))
        Assert.Equal("", f.get_iata("ZZZZ"))
        Assert.Equal("Amsterdam Schiphol", f.get_iata_name("AMS"))
        Assert.Equal("XYZ", f.get_iata_name("XYZ"))
        ' Airline by the flight number's two-letter code; a three-letter code is not looked up.
        Assert.Equal("KLM", f.get_airline2("KL1002"))
        Assert.Equal("Aer Lingus", f.get_airline2("EI155"))
        Assert.Equal("", f.get_airline2("BAW432"))
        Assert.Equal("", f.get_airline2("ZZ1"))
        ' Runway threshold "lat/lon/heading" from the labels' airport and runway.
        f.Label6.Text = "Dep:EGLL 27R"
        f.Label7.Text = "Dest:EHAM 18R"
        Assert.Equal("51.4776/-0.4332/270", f.get_ap_latlon(0))
        Assert.Equal("52.3622/4.7119/181", f.get_ap_latlon(1))
        ' A runway missing from the file falls back to the one below it (22 for 23).
        f.Label7.Text = "Dest:EHAM 23"
        Assert.Equal("52.3138/4.7971/221", f.get_ap_latlon(1))
        f.Label6.Text = "Dep:EGLL 05"
        Assert.True(String.IsNullOrEmpty(f.get_ap_latlon(0)))
        Assert.Equal(Color.Red, f.CheckBox11.ForeColor)
    End Sub

    <Fact>
    Public Sub TrafficFilter()
        Dim feed = File.ReadAllText(Path.Combine(Data, "feed.json"))
        Dim f As Form1 = Start(Settings())
        ' Light types, P types, gliders, A1 types and records without a flight are left out.
        f.add_flight_rows(feed, "LHR")
        Assert.Equal("BA432,LH905,FR1234", Rows(f.FlightsList, 6))
        Assert.Equal("British Airways,Lufthansa,Ryanair", Rows(f.FlightsList, 8))
        ' Boards of LHR: flight, the other airport's name, airline.
        Assert.Equal("BA432|Amsterdam Schiphol|British Airways", Rows(f.ArrivalList, -1))
        Assert.Equal("LH905|Frankfurt|Lufthansa", Rows(f.DepartureList, -1))
        ' The departure or destination runway view shows every type.
        f.CheckBox7.Checked = True
        f.add_flight_rows(feed, "")
        Assert.Equal("BA432,LH905,FR1234,GB1,PA1,GL1,HL1", Rows(f.FlightsList, 6))
        f.CheckBox7.Checked = False
        f.add_flight_rows("{""bounds"":[1,0,0,1],""total"":0}", "")
        Assert.Equal("NO LIVE TRAFFIC", Rows(f.FlightsList, 8))

        ' En route (the flight is cruising): only aircraft above 1000 ft.
        f = Start(Settings(1, Path.Combine(Data, "cruise.log")))
        f.Button1.PerformClick()
        f.add_flight_rows(feed, "")
        Assert.Equal("LH905,FR1234", Rows(f.FlightsList, 6))
        Assert.Equal("en route", f.Label24.Text)
    End Sub
End Class
