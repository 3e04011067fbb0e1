' Event handlers and helpers of the main form that connect the log views, the GMap.NET map control
' and the helper dialogs. Clicking a parking-spot entry pulls that spot's key=value block out of
' the shared parking text and shows it, colour-highlighted, in Form3. Other handlers filter the
' current log (curf) for error lines, export the AtisList rows to a text file, and open files or
' web searches. Map handlers choose a tile provider from mapid, add overlays and markers to
' GMapControl1, and redraw through get_live, copy_map and plot_map whenever a related checkbox or
' combo box changes. Several routines use On Error Resume Next or a Resume label, so a failing
' statement is skipped and the rest of the routine still runs.
Imports System.Drawing.Text
Imports System.IO
Imports System.Net.Mail
Imports System.Runtime.InteropServices
Imports GMap.NET
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports System.IO.Compression
Imports System.Threading
Imports System.Data.SqlTypes
Imports System.Math
Imports System.ComponentModel
Imports System.Security.Principal
Imports System.Threading.Thread
Imports Microsoft.Win32

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Taltarex Logs v1.0.0.0



    Private Sub ListBox3_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBox3.MouseDown

        'Selected item from ListBox3 (parking spots)

        If ListBox3.SelectedIndex < 0 Then Exit Sub
        Dim s, tx1, p0, models As String
        Dim a2(), lns() As String
        Dim d, p, q As Integer
        Dim r As Double

        ' Only the text before the first colon of the entry is used. It becomes the Form3 caption
        ' and is searched case-insensitively in parking, so "A12: ..." looks up "a12" and the
        ' block starts at the first match.
        a2 = Split(ListBox3.SelectedItem.ToString, ":")
        Form3.Text = a2(0)
        On Error Resume Next
        ' If no match is found, s is never filled and Form3 still opens with an empty text box.
        ' Under On Error Resume Next, a failing statement below is skipped instead of ending the
        ' handler.
        d = InStr(LCase(parking), LCase(a2(0)))
        If d > 0 Then
            s = Mid(parking, d)
            ' Pipes get spaces around them, and "= " is collapsed to "=", so the later Split on
            ' "=" yields values with no leading blank.
            s = Replace(s, "|", " | ")
            s = Replace(s, "= ", "=")
            ' Bracketed sections are stripped one at a time, re-searching from the start after
            ' each removal. Cutting stops at the first section whose text contains "gate",
            ' "parking", "ramp" or "none", so only the selected spot's keys remain.
            Do
                d = InStr(s, "[")
                If d > 0 Then
                    p = InStr(d, s, "]")
                    If p > 0 Then
                        tx1 = Mid(s, d, p - d + 1)
                        If InStr(tx1, "gate") > 0 Then
                            s = s.Substring(0, d - 1)
                            Exit Do
                        End If
                        If InStr(tx1, "parking") > 0 Then
                            s = s.Substring(0, d - 1)
                            Exit Do
                        End If
                        If InStr(tx1, "none") > 0 Then
                            s = s.Substring(0, d - 1)
                            Exit Do
                        End If
                        If InStr(tx1, "ramp") > 0 Then
                            s = s.Substring(0, d - 1)
                            Exit Do
                        End If
                        ' Replace removes every copy of this bracketed section, not just the first
                        ' one. The loop then searches again from the start of the shortened text.
                        s = Replace(s, tx1, "")
                    Else
                        Exit Do
                    End If
                Else
                    Exit Do
                End If
            Loop

            ' The text is rebuilt line by line. Lines without "=" are dropped, while every
            ' key=value line is kept, whether or not its value contains a dot.
            lns = Split(s, vbCrLf)
            s = ""
            tx1 = ""
            For p = 0 To UBound(lns)
                a2 = Split(lns(p), "=")
                If UBound(a2) > 0 Then
                    ' Only values without a dot are checked for pushback, parkingsystem and
                    ' pushbacklabels. Dotted values such as coordinates are copied unchanged.
                    If InStr(a2(1), ".") = 0 Then
                        If lns(p).Contains("pushback=") And a2(0) = "pushback" Then
                            ' write detailed pushback explanation
                            r = Val(a2(1))
                            Select Case r
                                Case 0
                                    p0 = "no"
                                Case 1
                                    p0 = "Left"
                                Case 2
                                    p0 = "Right"
                                Case 3
                                    p0 = "Left & Right"
                                Case 4
                                    p0 = "Straight"
                            End Select

                            ' For example, "pushback=3" becomes "pushback=3 (Left & Right)". The
                            ' whole rewritten line is kept in p0 so the same text can be
                            ' highlighted later.
                            lns(p) = a2(0) + "=" + a2(1) + " (" + p0 + ")"
                            p0 = lns(p)
                        End If
                        s = s + lns(p) + vbCrLf
                        ' tx1 and models hold the last parkingsystem and pushbacklabels values
                        ' seen. They are used below to build exact highlight strings.
                        If a2(0).Contains("parkingsystem") Then
                            tx1 = a2(1)
                        End If
                        If a2(0).Contains("pushbacklabels") Then
                            models = a2(1)
                        End If
                    Else
                        s = s + lns(p) + vbCrLf
                    End If
                End If
            Next
        End If

        lns = Split(s, vbCrLf)
        With Form3
            ' not_bold is toggled around the HighlightAll calls. Only the parkingsystem and
            ' pushbacklabels highlights run with it False, and it is reset to False once the
            ' dialog closes.
            not_bold = True
            .ConfigTextBox.ForeColor = Color.White
            .ConfigTextBox.Text = s
            .ConfigTextBox.SelectionStart = 0
            .ConfigTextBox.ScrollToCaret()
            For p = 0 To UBound(lns)
                ' Every line containing "pos" is tinted light grey before the key highlights are
                ' applied.
                If InStr(lns(p), "pos") > 0 Then HighlightAll(Form3.ConfigTextBox, lns(p), Color.FromArgb(200, 200, 200))
            Next
            not_bold = False
            HighlightAll(.ConfigTextBox, "parkingsystem=" + tx1, Color.Cyan)
            HighlightAll(.ConfigTextBox, "pushbacklabels=" + models, Color.Yellow)
            not_bold = True
            If p0 <> "" Then HighlightAll(.ConfigTextBox, p0, Color.Yellow)
            HighlightAll(.ConfigTextBox, "undergroundrefueling=1", Color.Pink)
            HighlightAll(.ConfigTextBox, "undergroundrefueling=0", Color.Pink)
            HighlightAll(.ConfigTextBox, "nopassengerbus=0", Color.Pink)
            HighlightAll(.ConfigTextBox, "nopassengerstairs", Color.Pink)
            HighlightAll(.ConfigTextBox, "hasjetway", Color.Cyan)
            ' ShowDialog blocks until Form3 is closed, so not_bold stays True for as long as the
            ' dialog is open.
            .ShowDialog()
        End With
        not_bold = False
    End Sub

    Private Sub Label34_MouseDown(sender As Object, e As MouseEventArgs)
        'dummy

    End Sub


    Private Sub SeeAllErrorsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SeeAllErrorsToolStripMenuItem.Click

        all_errors()

    End Sub

    ''' <summary>
    ''' Filters the current log, case-insensitively, for lines containing "error" or "exception".
    ''' The matches overwrite system\1.txt under the startup folder, and that file is then opened
    ''' with the shell's default handler. An empty log, or a log with no matches, only shows a
    ''' message.
    ''' </summary>
    Public Sub all_errors()

        Dim s, pth, a() As String, p As Integer

        s = loadtext(curf)
        If s = "" Then MsgBox("No log data.") : Exit Sub
        a = Split(s, vbCrLf)
        s = ""
        For p = 0 To UBound(a)
            If InStr(LCase(a(p)), "error") > 0 Or InStr(LCase(a(p)), "exception") > 0 Then s = s & a(p) + vbCrLf
        Next
        If s = "" Then MsgBox("No errors found In log.") : Exit Sub
        pth = Application.StartupPath & "\system\1.txt"
        savetext(pth, s)
        Try
            ' Any failure to launch a viewer is caught, so the menu click itself never fails.
            Process.Start(pth)
        Catch ex As Exception
        End Try

    End Sub

    Private Sub ListBox1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles ListBox1.MouseDoubleClick

        'Open selected file in editor
        Dim s1 As String

        If ListBox1.SelectedItem Is Nothing Then Exit Sub
        ' The item text is treated as a file name relative to the gsxpth folder.
        s1 = gsxpth + "\" + ListBox1.SelectedItem.ToString

        ' Shell does not like path names with spaces so enclose in quotes
        Shell("NOTEPAD.EXE """ + s1 + """", AppWinStyle.NormalFocus)

    End Sub
    Private Sub AtisList_MouseClick(sender As Object, e As MouseEventArgs) Handles AtisList.MouseClick

        'Selected item from AtisList (ATC)

        Dim l1 As Integer

        l1 = AtisList.SelectedIndices(0)

    End Sub

    Private Sub GSXMapperToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GSXMapperToolStripMenuItem.Click
        Dim url As String

        ' Opens the page in the system's default browser. Launch errors are swallowed.
        url = "https://www.simtools-home.example/flightsim/gsx.html"
        Try
            Process.Start(url)
        Catch ex As Exception
        End Try

    End Sub
    Private Sub CSVToolStripMenuItem_Click(sender As Object, e As EventArgs)

        export()

    End Sub
    Private Sub PictureBox4_Click(sender As Object, e As EventArgs) Handles PictureBox4.Click

    End Sub
    Private Sub Button6_Click_3(sender As Object, e As EventArgs) Handles Button6.Click

        chk_traffic(True)

    End Sub
    ''' <summary>
    ''' Marks on the map every aircraft whose call-sign field contains the text in TextBox5. aa is
    ''' True when the user asked, so an empty box shows a prompt; when aa is False, an empty box
    ''' just returns. Errors resume at the next statement rather than leaving the routine.
    ''' </summary>
    Public Sub chk_traffic(aa As Boolean)
        Dim fnd As Boolean

        On Error GoTo L0

        TextBox5.BackColor = Color.White

        ' check visual traffic
        If GMapControl1.Overlays.Contains(overlayFR) = True Then
            GMapControl1.Overlays.Remove(overlayFR)
            overlayFR.Clear()
        End If

        If TextBox5.Text = "" Then
            If aa = True Then MsgBox("Add Call Sign")
            Exit Sub
        End If

        ' _flightPlan holds aircraft records separated by "$", and entry 0 is skipped. Each record
        ' is split on "#": fields 0 and 1 are latitude and longitude, read through dec_, and field
        ' 5 holds the call sign.
        Dim aircrfts() As String = Split(_flightPlan, "$")
        ' add call sign on map
        overlayFR = New GMapOverlay("circleRouteOverlay")
        GMapControl1.Overlays.Add(overlayFR)
        For i As Integer = 1 To UBound(aircrfts)

            Dim f() As String = Split(aircrfts(i), "#")

            ' This is a substring match, so "BAW" matches both "BAW123" and "XBAW1".
            If InStr(f(5), TextBox5.Text) > 0 Then

                Dim gmapMarker As New PointLatLng(dec_(f(0)), dec_(f(1)))

                Dim im As Image = Image.FromFile(Application.StartupPath + "/system/imgs/rc.png")
                ' The icon is drawn at its own size onto a canvas 1.5 times larger. For example, a
                ' 20x20 icon sits in the top-left corner of a 30x30 bitmap, with an empty margin
                ' to the right and below.
                Dim im2 As New Bitmap(CInt(im.Width * 1.5), CInt(im.Height * 1.5))
                Dim nGraphics As Graphics = Graphics.FromImage(im2)
                nGraphics.DrawImage(im, 0, 0)
                nGraphics.Dispose()
                im.Dispose()
                Dim marker_image As New GMarkerGoogle(gmapMarker, im2)

                ' Shifting by minus a third of the canvas, -10,-10 for a 30x30 bitmap, puts the
                ' 20x20 icon's centre at 10,10 exactly on the aircraft position.
                marker_image.Offset = New System.Drawing.Point(-im2.Width \ 3, -im2.Height \ 3)

                overlayFR.Markers.Add(marker_image)
                fnd = True

            End If
        Next
        ' The box turns yellow when at least one marker was added, and light grey when nothing
        ' matched.
        If fnd = True Then TextBox5.BackColor = Color.Yellow Else TextBox5.BackColor = Color.LightGray
        GMapControl1.Refresh()
        Exit Sub
L0:
        Resume Next
    End Sub


    Private Sub TextBox5_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox5.KeyPress

        TextBox5.BackColor = Color.White

    End Sub

    Private Sub CheckBox5_MouseUp(sender As Object, e As MouseEventArgs) Handles CheckBox5.MouseUp
        ' CheckBox5 and CheckBox7 act as a pair: each clears the other, then refetches live data
        ' for "lat/lon" taken from cury/curx and redraws the map.
        CheckBox7.Checked = False
        get_live(CStr(cury) + "/" + CStr(curx))
        plot_map(False)
    End Sub

    Private Sub CheckBox7_MouseUp_1(sender As Object, e As MouseEventArgs) Handles CheckBox7.MouseUp
        CheckBox5.Checked = False
        get_live(CStr(cury) + "/" + CStr(curx))
        plot_map(False)
    End Sub

    ''' <summary>
    ''' Writes the AtisList rows as tab-separated text, even though the file uses a .csv extension.
    ''' The output is a seven-column header followed by sub-items 0 to 6 of each row. Both log data
    ''' and at least one row are required.
    ''' </summary>
    Public Sub export()

        ' save Listview logs as CSV - stream writer does not save as expected...
        Dim sc As String = "", pth As String = "", l As Integer, i As Integer


        If _logData = "" Or _logData = "" Then MsgBox("No data") : Exit Sub
        sc = ""

        If AtisList.Items.Count = 0 Then MsgBox("No log found") : Exit Sub
        pth = Application.StartupPath & "\logs"
        On Error GoTo L0
        ' Creates the logs folder when it is missing, so the dialog can open there.
        If Dir(pth, FileAttribute.Directory) = "" Then CreateFolder(pth)
        With SaveFileDialog1
            .Title = "Save Log as CSV"
            .Filter = "CSV Files| *.csv"
            ' The suggested file name is derived from curf through ftrim with ".log" removed.
            pth = ftrim(curf, 1)
            pth = Replace(pth, ".log", "")
            .InitialDirectory = Application.StartupPath & "\logs"
            .FileName = pth
            .OverwritePrompt = True
            .AddExtension = True
        End With
        If SaveFileDialog1.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
        pth = SaveFileDialog1.FileName
        With AtisList
            If pth <> "" Then

                sc = "Frequency" + vbTab + "Voice" + vbTab + "FL" + vbTab + "Time" + vbTab + "Alt" + vbTab + "Speed" + vbTab + "Instrunction" + vbCrLf

                For l = 0 To .Items.Count - 1
                    For i = 0 To 6
                        sc += .Items.Item(l).SubItems(i).Text
                        ' A tab follows the first six columns and a line break ends the seventh,
                        ' so each row ends up on its own line.
                        If i < 6 Then
                            sc += vbTab
                        Else
                            sc += vbCrLf
                        End If
                    Next
                Next

                savetext(pth, sc)
            End If
        End With
        Exit Sub
L0:
        Resume Next
    End Sub
    Private Sub CSVToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles CSVToolStripMenuItem1.Click
        export()
    End Sub
    Private Sub Panel1_MouseDown(sender As Object, e As MouseEventArgs)
        'dummy
    End Sub

    Private Sub Button9_Click_1(sender As Object, e As EventArgs) Handles Button9.Click

        'Search flightsim.to for destination GSX package

        Dim url As String

        ' The destination code plus "GSX" form the search terms. Nothing opens when destin is
        ' empty.
        url = "https://flightsim.to/search/?q=" + destin + "+GSX"

        If destin = "" Then Exit Sub
        Try
            Process.Start(url)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Colours fixed status phrases in GsxRichTextBox, then each line of gate in pale yellow and
    ''' each line of sel in light green.
    ''' </summary>
    Sub set_gsx_highlights(gate As String, sel As String)

        'Call from draw
        Dim x() As String, i As Integer
        HighlightAll(GsxRichTextBox, "Execute Gate Assignment Flow for gate:", Color.LightBlue)
        HighlightAll(GsxRichTextBox, "Execute Pushback Flow", Color.LightBlue)
        HighlightAll(GsxRichTextBox, "Setting Menu choice to", Color.LightGreen)
        HighlightAll(GsxRichTextBox, "Could not find", Color.Orange)
        HighlightAll(GsxRichTextBox, "not found", Color.OrangeRed)
        HighlightAll(GsxRichTextBox, "Pushback selection timed out", Color.Orange)
        HighlightAll(GsxRichTextBox, "Found gate menu", Color.FromArgb(255, 80, 233))


        If gate <> "" Then

            x = Split(gate, vbCrLf)

            ' The loop stops one short of the last piece. For gate = "A1" + vbCrLf + "A2" +
            ' vbCrLf, the pieces are "A1", "A2" and "", and only A1 and A2 are highlighted.
            For i = 0 To UBound(x) - 1
                HighlightAll(GsxRichTextBox, x(i), Color.FromArgb(255, 233, 130))
            Next
        End If

        If sel <> "" Then
            x = Split(sel, vbCrLf)
            For i = 0 To UBound(x) - 1
                HighlightAll(GsxRichTextBox, x(i), Color.LightGreen)
            Next
        End If



    End Sub
    Private Sub CheckBox11_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox11.CheckedChanged

        ' A change to the checkbox recopies the map and redraws it.
        copy_map()
        plot_map(False)
    End Sub
    Private Sub GMapControl1_OnTileLoadComplete(ByVal elapsedMilliseconds As Long) Handles GMapControl1.OnTileLoadComplete

    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox2.SelectedIndexChanged

        ' SelectedIndex is -1 when the selection is cleared. That case is ignored, so deprt keeps
        ' its previous value.
        If ComboBox2.SelectedIndex = -1 Then
            Exit Sub
        End If

        deprt = ComboBox2.SelectedIndex

        copy_map()
        plot_map(False)
    End Sub
    Private Sub Label14_Click(sender As Object, e As EventArgs) Handles Label14.Click

    End Sub

    Private Sub PictureBox8_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox8.MouseDown
        PictureBox8.Visible = False
    End Sub

    ''' <summary>
    ''' Loads the log saved before the current one. The path to player.log is looked up once and
    ''' cached in pthbatc.
    ''' </summary>
    Private Sub ToolStripMenuItem17_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem17.Click

        ' load the previous log
        Dim s1 As String, pth As String

        Dim r As String = ""
        On Error Resume Next
        If pthbatc = "" Then
            r = get_pthbatc()
            pthbatc = r
        End If

        ' The path is lowercased first because Replace is case-sensitive. For example,
        ' "...\Player.log" becomes "...\player.log" and then "...\player-prev.log".
        r = LCase(pthbatc)
        r = Replace(r, "player.log", "player-prev.log")

        If Dir(r) = "" Then MsgBox("No previous log found+" + r) : Exit Sub
        s1 = loadtext(r)
        pth = r
        curf = pth
        ' Flight state and _lastListCount are reset before parse_log, so the older file is parsed
        ' from its start. The route is then recalculated and redrawn in that order.
        new_flgt()
        _lastListCount = 0
        parse_log(pth, 0)
        calc_route(0)
        plot_map(False)

    End Sub
    Private Sub ToolStripMenuItem14_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem14.Click

        ' In plot_gmap's provider list, mapid 9 selects the ArcGIS World Topo tiles.
        mapid = 9
        plot_gmap()
        Map_Click(sender, e)

    End Sub
    Private Sub PictureBox6_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox6.MouseDown

        ' If the enlarged picture is visible, the first click only hides it. Otherwise the picture
        ' for reg2 is shown, if there is one.
        If PictureBox8.Visible = True Then PictureBox8.Visible = False : Exit Sub
        If reg2 = "" Then Exit Sub
        show_pic(2, reg2)

    End Sub

    Private Sub CheckBox5_CheckedChanged(sender As Object, e As EventArgs)

        'dummy

    End Sub

    Private Sub GMapControl1_OnMarkerEnter(item As GMapMarker) Handles GMapControl1.OnMarkerEnter
        GMapControl1.Cursor = System.Windows.Forms.Cursors.Hand
    End Sub
    ''' <summary>
    ''' Adds a text marker at lat/lng. It reuses the map's first overlay, whatever that overlay is,
    ''' and creates "textOverlay" only when the map has no overlays at all. aa is stored in the
    ''' shared field tx before the marker is built.
    ''' </summary>
    Public Sub PlotText(gmap As GMapControl, lat As Double, lng As Double, text As String, aa As Integer)

        'plots text and small circle as marker
        Dim textOverlay As GMapOverlay = Nothing
        Dim textMarker As GMapMarkerText
        Dim mPosition As PointLatLng

        If gmap.Overlays.Count = 0 Then
            textOverlay = New GMapOverlay("textOverlay")
            gmap.Overlays.Add(textOverlay)
        Else
            textOverlay = gmap.Overlays(0)
        End If

        tx = aa
        mPosition = New PointLatLng(lat, lng)
        textMarker = New GMapMarkerText(mPosition, text)
        textOverlay.Markers.Add(textMarker)
        gmap.Refresh()

    End Sub
    Private Sub RouteList_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RouteList.MouseClick

        'plot selected route on route tab

        SelectedListIndex = -1

        Try
            For i As Integer = 0 To RouteList.Items.Count - 1
                If RouteList.Items(i).Selected = True Then
                    SelectedListIndex = i
                    Exit For
                End If
            Next

            If SelectedListIndex > -1 Then

                'draw track

                plot_route()


            End If
        Catch ex As Exception
            'dummy
        End Try

    End Sub

    ''' <summary>
    ''' Sets the tile provider and the zoom limits, then draws the route. wpbat must split on "#"
    ''' into at least three parts, or the user is told that no route exists.
    ''' </summary>
    Public Sub plot_gmap()

        Dim a() As String, b() As String, lng1, lat1, lng2, lat2 As Double, xc, yc As Double

        a = Split(wpbat, "#")
        If UBound(a) < 2 Then MsgBox("Route Not found") : Exit Sub
        On Error GoTo L0
        b = Split(a(1), "£")
        lng1 = dec_(b(1))
        lat1 = dec_(b(1))

        b = Split(a(UBound(a) - 1), "£")
        lng2 = dec_(b(1))
        lat2 = dec_(b(1))

        xc = (lng1 + lng2) / 2
        yc = (lat1 + lat1) / 2

        yc = cury
        xc = curx

        ' A mapid outside 0 to 11 leaves the current provider unchanged.
        Select Case mapid
            Case 0 ' OpenStreetMap
                GMapControl1.MapProvider = GMapProviders.OpenStreetMap
            Case 1 ' OpenCycleLandscapeMapProvider
                GMapControl1.MapProvider = OpenCycleLandscapeMapProvider.Instance
            Case 2 ' bing
                GMapControl1.MapProvider = BingMapProvider.Instance
            Case 3 ' BingSatelliteMapProvider
                GMapControl1.MapProvider = BingSatelliteMapProvider.Instance
            Case 4 ' BingHybridMapProvider
                GMapControl1.MapProvider = BingHybridMapProvider.Instance
            Case 5 ' terrain google
                GMapControl1.MapProvider = GoogleTerrainMapProvider.Instance
            Case 6 ' hybrid
                GMapControl1.MapProvider = GoogleHybridMapProvider.Instance
            Case 7 ' GoogleSatelliteMapProvider
                GMapControl1.MapProvider = GoogleSatelliteMapProvider.Instance
            Case 8 ' GoogleMapProvider
                GMapControl1.MapProvider = GoogleMapProvider.Instance
            Case 9 ' ArcGIS topo
                GMapControl1.MapProvider = ArcGIS_World_Topo_MapProvider.Instance
            Case 10
                GMapControl1.MapProvider = ArcGIS_World_Street_MapProvider.Instance
            Case 11
                GMapControl1.MapProvider = ArcGIS_World_Shaded_Relief_MapProvider.Instance

        End Select

        ' The map is recentred on curx/cury only for a new flight. Clearing the flag lets later
        ' redraws keep the user's pan.
        If _newFlight = True Then GMapControl1.Position = New PointLatLng(yc, xc)
        _newFlight = False

        GMapControl1.MinZoom = 1
        GMapControl1.MaxZoom = 16
        GMapControl1.Zoom = mapzoom
        ' Each call adds another overlay named "routes" to the control.
        Dim circleRouteOverlay = New GMapOverlay("routes")
        GMapControl1.Overlays.Add(circleRouteOverlay)

        plot_route()

        Exit Sub
L0:
        Resume Next
    End Sub

    Private Sub GMapControl1_MouseMove(sender As Object, e As MouseEventArgs) Handles GMapControl1.MouseMove

        ' track lat long as mouse moves over gmap

        Dim x, y As Double, x1, y1 As Double
        x = GMapControl1.FromLocalToLatLng(e.X, e.Y).Lat 'lat
        y = GMapControl1.FromLocalToLatLng(e.X, e.Y).Lng 'long
        ' Rounding to five decimals, 51.477928 becomes 51.47793, which is roughly metre precision.
        x1 = Math.Round(x, 5)
        y1 = Math.Round(y, 5)
        Label2.Text = Convert.ToString(x1) + " " + Convert.ToString(y1)

    End Sub
    Private Sub GMapControl1_OnMarkerClick(item As GMapMarker, e As MouseEventArgs) Handles GMapControl1.OnMarkerClick

        Dim had_timer As Boolean
        Dim i As Integer

        ' A click with no marker jumps straight to the end of the handler.
        If item Is Nothing = True Then GoTo L0

        ' Clicks within three seconds of the last accepted click are ignored.
        If (DateTime.Now - lastClickTime).TotalMilliseconds < 3000 Then Exit Sub
        lastClickTime = DateTime.Now

        had_timer = Timer1.Enabled
        ' Any running timer is stopped while the marker is inspected, and the user is told when
        ' that happened.
        disable_timer()
        If had_timer = True Then MsgBox("Timer disabled")

        Dim s1 As String = item.Tag 'item

        ' A marker without a Tag also compares equal to "" in VB, so it exits here too.
        If s1 = "" Then Exit Sub

        s1 = Replace(s1, "XXX", "")
        s1 = Replace(s1, vbCr, "")
        s1 = Replace(s1, vbLf, "")

        Label26.Left = GMapControl1.Left + e.X
        Label26.Top = e.Y - 10
        ' The first character selects the action. "%" refreshes live traffic, "-" is stripped and
        ' only shown, and any other tag is looked up in sub-item 4 of the route list.
        If s1.Substring(0, 1) <> "-" And s1.Substring(0, 1) <> "%" Then
            ' find the item on the route list (active or passed)

            For i = 0 To RouteList.Items.Count - 1
                ' All rows are reset to black on white first, so that only the matched row is
                ' highlighted.
                RouteList.Items.Item(i).BackColor = Color.White
                RouteList.Items.Item(i).ForeColor = Color.Black
            Next
            For i = 0 To RouteList.Items.Count - 1
                If RouteList.Items.Item(i).SubItems.Count > 4 Then
                    If InStr(RouteList.Items.Item(i).SubItems(4).Text, s1) > 0 Then
                        RouteList.Items.Item(i).BackColor = Color.FromArgb(0, 120, 215)
                        RouteList.Items.Item(i).ForeColor = Color.White
                        RouteList.EnsureVisible(i)
                        Exit For
                    End If
                End If
            Next

        Else

            If s1.Substring(0, 1) = "%" Then
                ' update traffic
                s1 = Mid(s1, 2)

                ' For example, the tag "%51.5/-0.1" calls get_live("51.5/-0.1"), the same lat/lon
                ' form the checkbox handlers build, and then rebuilds the map.
                get_live(s1) : plot_gmap() : Exit Sub

            End If
            s1 = Mid(s1, 2)

        End If
        ' The cleaned tag is shown in Label26 next to the click point, and its picture is loaded
        ' through show_pic(1, ...).
        Label26.Text = s1 : PictureBox8.Visible = False : show_pic(1, s1) : Label26.Visible = True
L0:
    End Sub

    Private Sub GMapControl1_OnMapDrag() Handles GMapControl1.OnMapDrag

        ' The label is hidden during a drag because it no longer sits next to its marker.
        Label26.Visible = False

    End Sub
End Class
