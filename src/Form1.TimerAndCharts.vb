' Drives the refresh timer, the log loading and the charts drawn next to the map. The start/stop
' button takes a map snapshot with copy_map, requires lets_go to succeed when no waypoints are
' loaded, and then toggles Timer1 in do_timer, which reads the interval from the ComboBox1 text.
' plot_chart reads whbat, a '#'-joined list of 'lat,lon,altitude,label' entries. It spaces those
' points by cumulative great-circle distance from get_distance, draws the altitude profile into
' two bitmaps, and calls plot_barchart, which draws one bar per '#'-separated entry of
' WaypointFlightList. Profile markers come from finding each waypoint's coordinates in
' WaypointFlightList and reading its level with get_flwp. plot_legend draws the colour key for the
' profile's altitude bands.
Imports System.IO
Imports System.Resources
Imports System.Math
Imports System.Globalization.CultureInfo
Imports System.Net.Mail
Imports System.Windows.Forms.ListView
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ProgressBar


Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' When no waypoint data is loaded (wpbat empty), lets_go(0) must return True before the timer
    ''' is touched, and a False return leaves the timer as it was. Any error here, including one
    ''' raised inside do_timer, is passed over by Resume Next, and execution continues at the
    ''' following statement.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        On Error GoTo eh
        copy_map()
        If wpbat = "" Then
            If lets_go(0) = False Then
                Exit Sub
            End If
        End If
        ' This is a second test rather than an Else, because lets_go(0) above runs first. If wpbat
        ' is still empty after it, the click neither starts nor stops the timer. On a start,
        ' do_timer(0) calls lets_go(0) once more.
        If wpbat <> "" Then
            do_timer(0)
        End If
        Exit Sub
eh:
        Resume Next
    End Sub

    ''' <summary>
    ''' Renders the current GMapControl1 view into MapSnapshot at the control's own size. If
    ''' creating the Bitmap fails, for example at a zero size, the previous MapSnapshot stays in
    ''' place and the remaining steps still run.
    ''' </summary>
    Sub copy_map()
        On Error GoTo eh
        MapSnapshot = New Bitmap(GMapControl1.Width, GMapControl1.Height)
        If MapSnapshot IsNot Nothing Then
            GMapControl1.DrawToBitmap(MapSnapshot, New System.Drawing.Rectangle(0, 0, MapSnapshot.Width, MapSnapshot.Height))
        End If
        PictureBox9.Invalidate()
        PictureBox9.Visible = False
        Exit Sub
eh:
        Resume Next
    End Sub
    ''' <summary>
    ''' Toggles the refresh timer, using Button8's caption as the state: 'Stop Timer' means it is
    ''' running. Stopping also clears busy and unlocks ComboBox1. With aa = 0, a start first
    ''' requires lets_go(0) to return True; any other aa skips that check.
    ''' </summary>
    Sub do_timer(aa As Integer)
        If Button8.Text = "Stop Timer" Then
            PictureBox10.Visible = False
            Timer1.Stop()
            Timer1.Enabled = False
            busy = False
            ComboBox1.Enabled = True
            Button8.ForeColor = Color.Black
            Button8.Text = "Start Timer"
        Else
            Dim ap As String = ""
            ap = ComboBox1.Text
            If aa = 0 Then If lets_go(0) = False Then Exit Sub
            ' The interval is parsed from the ComboBox1 text: '5 min' gives 5 * 60 * 1000 = 300000
            ' ms and '30 sec' gives 30000 ms. Text containing neither unit leaves Timer1.Interval
            ' at its previous value.
            If InStr(ap, "min") > 0 Then
                ap = Replace(ap, " min", "")
                Timer1.Interval = (dec_(ap) * 60 * 1000)
            Else
                If InStr(ap, "sec") > 0 Then
                    ap = Replace(ap, "sec", "")
                    ap = Trim(ap)
                    Timer1.Interval = (dec_(ap) * 1000)
                End If
            End If

            ' Below 10 ms the interval is reset to 10000 ms and the timer stays off with the
            ' button still reading 'Start Timer', so the user can pick again.
            If Timer1.Interval < 10 Then
                Timer1.Interval = 10000
                Timer1.Enabled = False
                PictureBox10.Visible = False
            Else
                ' Starting clears ImportPending and the accumulated logdat text, locks ComboBox1
                ' so the interval cannot change while the timer runs, and resets ProgressBar1.
                ' busy is raised and lowered inside this block, so it is False again when the sub
                ' returns.
                busy = True
                ImportPending = False
                logdat = ""
                Timer1.Enabled = True
                Timer1.Start()
                ComboBox1.Enabled = False
                Button8.ForeColor = Color.Red
                Button8.Text = "Stop Timer"
                PictureBox10.Visible = True
                busy = False
                ProgressBar1.Value = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stops the timer and restores the idle controls as the stop branch of do_timer does, but
    ''' leaves busy unchanged.
    ''' </summary>
    Sub disable_timer()
        Timer1.Stop()
        PictureBox10.Visible = False
        Timer1.Enabled = False
        ComboBox1.Enabled = True
        Button8.Text = "Start Timer"
        Button8.ForeColor = Color.Black
    End Sub


    Private Sub CheckBox3_MouseUp(sender As Object, e As MouseEventArgs) Handles CheckBox3.MouseUp
    End Sub

    Private Sub CheckBox3_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox3.CheckedChanged
        plot_route()
    End Sub

    ''' <summary>
    ''' Loads a Player.log. aa = 0 uses the configured pthbatc path, and aa = 1 uses the
    ''' 'Player-prev' file beside it, so logs\Player.log becomes logs\Player-prev.log. When pthbatc
    ''' is empty, the path from get_pthbatc() must exist or the sub stops with a message. After the
    ''' file check it runs new_flgt, parse_log, calc_route(0) and plot_map(False), in that order,
    ''' with the cursor already reset to the default.
    ''' </summary>
    Sub get_player(ByVal aa As Integer)
        Dim ss As String = ""
        SetCursorWait()
        Try
            If pthbatc = "" Then
                ss = get_pthbatc()
                If Dir(ss) = "" Then
                    MsgBox("Your 'Player.log' file not found. Go Tools,Options")
                    SetCursorDefault()
                    Exit Sub
                End If
            End If

            Select Case aa
                Case 0 : ss = pthbatc
                Case 1
                    ss = pthbatc
                    ' Only the file name is changed; "Player" in a folder name is kept.
                    ss = Mid(ss, 1, Len(ss) - Len(Path.GetFileName(ss))) & Replace(Path.GetFileName(ss), "Player", "Player-prev")
            End Select
            If Dir(ss) = "" Then
                SetCursorDefault()
                MsgBox("File not found. Check Tools,Options" & vbCrLf & vbCrLf & ss)
                Exit Sub
            Else
                SetCursorDefault()
                new_flgt()
                parse_log(ss, 0)
                calc_route(0)
                plot_map(False)
            End If
        Catch ex As Exception
            SetCursorDefault()
            MsgBox("Error: " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Takes a fresh map snapshot, shows PictureBox9 only while plot_route runs, and hides it again
    ''' afterwards.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox2.CheckedChanged
        copy_map()
        PictureBox9.Visible = True
        plot_route()
        PictureBox9.Visible = False
    End Sub

    Private Sub RadioButton1_MouseUp(sender As Object, e As MouseEventArgs) Handles RadioButton1.MouseUp
        plot_legend(1)
    End Sub

    Private Sub RadioButton2_MouseUp(sender As Object, e As MouseEventArgs) Handles RadioButton2.MouseUp
        plot_legend(2)
    End Sub
    ''' <summary>
    ''' Draws a nine-row colour key into LegendBitmap for PictureBox4. aa = 1 gives the altitude
    ''' bands used for plot_chart's line colours; any other value gives the second scale. Each label
    ''' gets a '+' suffix, as in '30 000+', so a row reads as the lower bound of its band.
    ''' </summary>
    Sub plot_legend(ByVal aa As Byte)
        LegendBitmap = New Bitmap(PictureBox4.Width, PictureBox4.Height)
        Dim g4 As Graphics = Graphics.FromImage(LegendBitmap)
        Dim fillbrush As SolidBrush
        Dim yr As Single
        Dim lgtxt As String = ""
        g4.Clear(Color.White)
        g4.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        ControlPaint.DrawBorder(g4, PictureBox4.ClientRectangle, Color.LightGray, ButtonBorderStyle.Solid)
        For I = 1 To 9
            yr = PictureBox4.Height - (PictureBox4.Height / 9 * (I - 1))
            If aa = 1 Then
                Select Case I
                    Case 1
                        fillbrush = New SolidBrush(Color.DarkBlue)
                        lgtxt = "38 000"
                    Case 2
                        lgtxt = "30 000"
                        fillbrush = New SolidBrush(Color.Blue)
                    Case 3
                        lgtxt = "20 000"
                        fillbrush = New SolidBrush(Color.FromArgb(54, 181, 228))
                    Case 4
                        lgtxt = "10 000"
                        fillbrush = New SolidBrush(Color.Cyan)
                    Case 5
                        lgtxt = "7 000"
                        fillbrush = New SolidBrush(Color.DarkGreen)
                    Case 6
                        lgtxt = "3 000"
                        fillbrush = New SolidBrush(Color.FromArgb(80, 237, 64))
                    Case 7
                        lgtxt = "1 000"
                        fillbrush = New SolidBrush(Color.Yellow)
                    Case 8
                        lgtxt = "1 00"
                        fillbrush = New SolidBrush(Color.White)
                    Case 9
                        lgtxt = "0"
                        fillbrush = New SolidBrush(Color.Black)
                End Select
            Else
                Select Case I
                    Case 1
                        fillbrush = New SolidBrush(Color.DarkMagenta)
                        lgtxt = "500"
                    Case 2
                        lgtxt = "400"
                        fillbrush = New SolidBrush(Color.FromArgb(209, 27, 255))
                    Case 3
                        lgtxt = "280"
                        fillbrush = New SolidBrush(Color.FromArgb(114, 10, 244))
                    Case 4
                        lgtxt = "250"
                        fillbrush = New SolidBrush(Color.FromArgb(9, 62, 224))
                    Case 5
                        lgtxt = "220"
                        fillbrush = New SolidBrush(Color.FromArgb(128, 128, 255))
                    Case 6
                        lgtxt = "180"
                        fillbrush = New SolidBrush(Color.FromArgb(72, 215, 254))
                    Case 7
                        lgtxt = "135"
                        fillbrush = New SolidBrush(Color.FromArgb(179, 249, 252))
                    Case 8
                        lgtxt = "20"
                        fillbrush = New SolidBrush(Color.FromArgb(80, 237, 64))
                    Case 9
                        lgtxt = "0"
                        fillbrush = New SolidBrush(Color.White)
                End Select
            End If
            lgtxt = lgtxt & "+"
            Dim Arect As New Rectangle(10, (PictureBox4.Height - yr + 4), 20, 10)
            g4.FillRectangle(fillbrush, Arect)
            g4.DrawRectangle(Pens.Black, 10, PictureBox4.Height - yr + 4, 20, 10)
            DrawStr(g4, 40, PictureBox4.Height - yr + 4, lgtxt, 2)
        Next
        PictureBox4.Invalidate()
        g4.Dispose()
    End Sub

    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged
        plot_route()
    End Sub

    Private Sub Label11_Click(sender As Object, e As EventArgs) Handles Label11.Click

    End Sub

    ''' <summary>
    ''' Great-circle distance by the spherical law of cosines: the central angle in degrees is
    ''' multiplied by 60 nautical miles per degree and by 1.1515, which gives statute miles.
    ''' Example: two equator points one degree of longitude apart give acos(cos 1°) = 1°, and 60 *
    ''' 1.1515 = 69.09. The parameters are ordered lat1, lat2, lon1, lon2, not as one pair per
    ''' point. For nearly identical points rounding can push the cosine above 1, where Math.Acos
    ''' returns NaN rather than raising an error.
    ''' </summary>
    Function get_distance(ByVal lat1 As Single, ByVal lat2 As Single, ByVal lon1 As Single, ByVal lon2 As Single) As Double
        On Error GoTo eh
        Dim dist As Double
        Dim latr1 As Double = PI * lat1 / 180
        Dim latr2 As Double = PI * lat2 / 180
        Dim theta As Double = lon1 - lon2
        Dim thetar As Double = PI * theta / 180
        dist = Math.Sin(latr1) * Math.Sin(latr2) + Math.Cos(latr1) * Math.Cos(latr2) * Math.Cos(thetar)
        dist = Math.Acos(dist)
        dist = dist * 180 / Math.PI
        dist = dist * 60 * 1.1515
        get_distance = dist
        Exit Function
eh:
        Resume Next
    End Function
    ''' <summary>
    ''' Redraws the altitude profile into RouteChartBitmap for PictureBox2, and the same profile
    ''' scaled to PictureBox1 into SecondaryChartBitmap. calc_route runs first: with mode 5 on tab
    ''' 3, otherwise with 5, 4 or 6 for RadioButton3, 4 or 5, and map_ok stays True if none is
    ''' checked. Both bitmaps are replaced before whbat is tested, so an empty whbat leaves them as
    ''' new, unpainted bitmaps and skips plot_barchart.
    ''' </summary>
    Sub plot_chart()
        Dim lat1 As Single
        Dim lon1 As Single
        Dim totdist As Single
        Dim thisdist As Double
        Dim maxfl As Integer
        Dim wps() As String
        Dim wp As Integer
        Dim ln() As String
        Dim x1 As Single
        Dim y1 As Single
        Dim linepen As Pen = New Pen(Brushes.DarkRed, 4)
        ' A replaced pen is disposed only after the next one is made, so the new pen never reuses
        ' its handle.
        Dim oldpen As Pen
        Dim flval As Long
        Dim flevc As Integer
        Dim flnum As String
        Dim linewidth2 As Integer = 3
        Dim map_ok As Boolean = True
        Dim lfl As String = ""
        Dim lwp As String = ""
        Dim x1b As Double
        Dim y1b As Double
        Dim lon1b As Double
        Dim lat1b As Double
        On Error GoTo eh
        RouteChartBitmap = New Bitmap(PictureBox2.Width, PictureBox2.Height)
        SecondaryChartBitmap = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        If tabs = 3 Then
            map_ok = calc_route(5)
        Else
            If RadioButton3.Checked = True Then
                map_ok = calc_route(5)
            ElseIf RadioButton4.Checked = True Then
                map_ok = calc_route(4)
            ElseIf RadioButton5.Checked = True Then
                map_ok = calc_route(6)
            End If
        End If
        If whbat = "" Then Exit Sub
        If map_ok = False Then PictureBox2.Invalidate()
        ' Strips the '[lat:' and 'lon:' tags and the space after '$' from WaypointFlightList. Its
        ' entries can then be matched by the '#lat,lon' text searched for below and split cleanly
        ' on '$' in get_flwp and plot_barchart. Repeating these replacements on later calls
        ' changes nothing further.
        WaypointFlightList = Replace(WaypointFlightList, "[lat:", "")
        WaypointFlightList = Replace(WaypointFlightList, "lon:", "")
        WaypointFlightList = Replace(WaypointFlightList, "$ ", "$")
        wps = Split(whbat, "#")
        Dim gr As Graphics = Graphics.FromImage(RouteChartBitmap)
        SetCursorWait()
        Dim gr1 As Graphics = Graphics.FromImage(SecondaryChartBitmap)
        SetCursorWait()
        gr.Clear(Color.FromArgb(237, 233, 233))
        gr1.Clear(Color.FromArgb(237, 233, 233))
        Dim ndist(UBound(wps)) As Double
        ' In this first pass, ndist(wp) is the cumulative distance from the first waypoint
        ' (ndist(0) is 0), and maxfl becomes the highest altitude, which scales the vertical axis.
        ' A segment whose distance is not above zero, including NaN, adds nothing, so repeated
        ' points share one x position. Neither loop reads the last element of the '#' split.
        For wp = 0 To UBound(wps) - 1
            ln = Split(wps(wp), ",")
            If CDbl(ln(2)) > maxfl Then maxfl = CInt(ln(2))
            If wp > 0 Then
                thisdist = get_distance(ln(0), lat1, ln(1), lon1)
                If thisdist > 0 Then totdist += thisdist
                ndist(wp) = totdist
            End If
            ' Here lat1 and lon1 hold the previous waypoint's coordinates; the drawing loop below
            ' reuses the same variables for the previous point's pixel position.
            lat1 = ln(0)
            lon1 = ln(1)
        Next
        plot_barchart()
        Dim wdth As Long = PictureBox2.Width - 60
        Dim wdth1 As Integer = PictureBox1.Width - 60
        ' Drawing needs at least two waypoints and a route length above zero, because totdist
        ' divides every x position.
        If UBound(wps) > 1 And totdist > 0 Then
            For wp = 0 To UBound(wps) - 1
                If wps(wp) <> "" Then
                    ln = Split(wps(wp), ",")
                    flval = InStr(WaypointFlightList, "#" & nocoms(ln(0)) & "," & nocoms(ln(1)))
                    ' x runs from 30 to 30 + (width - 60), leaving 30 px margins. On a 660 px box
                    ' a point halfway along the route lands at 30 + 0.5 * 600 = 330.
                    x1 = 30 + ((ndist(wp) / totdist) * wdth)
                    x1b = 30 + ((ndist(wp) / totdist) * wdth1)
                    ' A grey vertical marker and its level label from get_flwp are drawn only
                    ' where the waypoint's coordinates appear in WaypointFlightList and both
                    ' differ from the previous waypoint's, so a repeated position gets one marker.
                    ' lwp keeps the previous latitude and lfl the previous longitude.
                    If flval > 0 And ln(0) <> lwp And ln(1) <> lfl Then
                        flnum = get_flwp(flval)
                        DrawStr(gr, x1 - 16, 2, flnum, 2)
                        DrawStr(gr1, x1b - 16, 2, flnum, 2)
                        Dim p1 As New Point(CInt(x1), 20)
                        Dim p2 As New Point(CInt(x1), PictureBox2.Height - 20)
                        oldpen = linepen
                        linepen = New Pen(Color.FromArgb(200, 200, 200), 2)
                        oldpen.Dispose()
                        gr.DrawLine(linepen, p1, p2)
                        p1 = New Point(CInt(x1b), 20)
                        p2 = New Point(CInt(x1b), PictureBox2.Height - 20)
                        oldpen = linepen
                        linepen = New Pen(Color.FromArgb(200, 200, 200), 2)
                        oldpen.Dispose()
                        gr1.DrawLine(linepen, p1, p2)
                    End If
                    lwp = ln(0)
                    lfl = ln(1)
                    ' y = H - 30 - (altitude / maxfl) * (H - 60). With H = 200 and maxfl = 36000,
                    ' an altitude of 18000 lands at 200 - 30 - 70 = 100. An altitude whose dec_
                    ' value is not positive sits on the baseline at H - 30.
                    If dec_(ln(2)) > 0 Then
                        y1 = (PictureBox2.Height - 30 - ((ln(2) / maxfl) * (PictureBox2.Height - 60)))
                        y1b = (PictureBox1.Height - 30 - ((ln(2) / maxfl) * (PictureBox1.Height - 60)))
                    Else
                        y1 = (PictureBox2.Height - 30)
                        y1b = (PictureBox1.Height - 30)
                    End If
                    ' From the second point on, a segment joins the previous pixel (lon1, lat1 now
                    ' hold x and y) to this one, coloured by this point's altitude. For example,
                    ' 35000 falls in the band above 30000 and is drawn blue. The same pen then
                    ' draws the matching segment on the secondary chart.
                    If wp > 0 Then
                        Dim p1 As New Point(lon1, lat1)
                        Dim p2 As New Point(x1, y1)
                        flevc = CInt(ln(2))
                        oldpen = linepen
                        If flevc > 37900 Then
                            linepen = New Pen(Brushes.DarkBlue, linewidth2)
                        ElseIf flevc > 30000 Then
                            linepen = New Pen(Brushes.Blue, linewidth2)
                        ElseIf flevc > 19999 Then
                            linepen = New Pen(Color.FromArgb(64, 191, 238), linewidth2)
                        ElseIf flevc > 10000 Then
                            linepen = New Pen(Brushes.Cyan, linewidth2)
                        ElseIf flevc > 3000 Then
                            If flevc > 6900 Then
                                linepen = New Pen(Color.DarkGreen, linewidth2)
                            Else
                                linepen = New Pen(Color.FromArgb(80, 237, 64), linewidth2)
                            End If
                        ElseIf flevc > 1000 Then
                            linepen = New Pen(Brushes.Yellow, linewidth2)
                        ElseIf flevc > 10 Then
                            linepen = New Pen(Brushes.White, linewidth2)
                        Else
                            linepen = New Pen(Brushes.Black, linewidth2)
                        End If
                        oldpen.Dispose()
                        gr.DrawLine(linepen, p1, p2)
                        p1 = New Point(lon1b, lat1b)
                        p2 = New Point(x1b, y1b)
                        gr1.DrawLine(linepen, p1, p2)
                    End If
                    ' Altitude and the ln(3) text are written for the first point, and then only
                    ' when the point is more than 20 px across from the previous one, so close
                    ' points do not overprint.
                    If wp = 0 Or Abs(x1 - lon1) > 20 Then
                        DrawStr(gr, x1 - 16, y1 - 16, ln(2), 1)
                        DrawStr(gr, x1 - 16, y1 + 2, ln(3), 1)
                        DrawStr(gr1, x1b - 16, y1b - 16, ln(2), 1)
                        DrawStr(gr1, x1b - 16, y1b + 2, ln(3), 1)

                    End If
                    ' This point's pixel positions are kept for the next segment and for the 20 px
                    ' label-spacing test.
                    lon1 = x1
                    lat1 = y1
                    lon1b = x1b
                    lat1b = y1b
                End If
            Next
        End If
        ' Only the last pen is still undisposed here, since each earlier one was disposed when it
        ' was replaced.
        gr.Dispose()
        gr1.Dispose()
        linepen.Dispose()
        PictureBox2.Invalidate()
        PictureBox1.Invalidate()
        SetCursorDefault()
        Exit Sub
eh:
        Resume Next
    End Sub

    ''' <summary>
    ''' Draws one bar per WaypointFlightList entry after the first '#' into BarChartBitmap for
    ''' PictureBox3, with heights scaled against maxh. Each entry's text after '$' is read as a
    ''' level: after 'FL' the number is multiplied by 100, so 'FL350' gives dec_('350') * 100, and
    ''' other text is taken as a plain value. A zero reuses the previous bar's height.
    ''' </summary>
    Sub plot_barchart()
        Dim wps() As String
        Dim wp As Integer
        Dim ln() As String
        Dim x1 As Integer
        Dim h As Integer
        Dim xinc As Single
        Dim barwidth As Integer
        Dim lastfl As Integer
        On Error GoTo eh
        BarChartBitmap = New Bitmap(PictureBox3.Width, PictureBox3.Height)
        Dim gr3 As Graphics = Graphics.FromImage(BarChartBitmap)
        SetCursorWait()
        gr3.Clear(Color.FromArgb(237, 233, 233))
        gr3.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        If WaypointFlightList = "" Then gr3.Dispose() : Exit Sub
        wps = Split(WaypointFlightList, "#")
        ' The horizontal step is the usable width divided by UBound(wps). With a 360 px box and
        ' UBound 5, xinc = 300 / 5 = 60, and the bars are 54 px wide (90%), leaving 6 px gaps.
        If UBound(wps) > 1 Then
            xinc = (PictureBox3.Width - 60) / (UBound(wps))
        Else
            xinc = PictureBox3.Width - 60
        End If
        barwidth = CInt(xinc * 0.9)
        For wp = 1 To UBound(wps)
            ln = Split(wps(wp), "$")
            Dim flpos As Integer = InStr(ln(1), "FL")
            If flpos > 0 Then
                ln(1) = Mid(ln(1), flpos + 2)
                h = CInt(dec_(ln(1)) * 100)
            Else
                h = dec_(ln(1))
            End If
            If h = 0 Then h = lastfl
            lastfl = h
            Dim ht As Long = (h / maxh) * (PictureBox3.Height - 60)
            x1 = ((wp - 1) * xinc) + 30
            gr3.FillRectangle(Brushes.SkyBlue, x1, PictureBox3.Height - ht - 30, barwidth, ht)
            gr3.DrawRectangle(Pens.Black, x1, PictureBox3.Height - ht - 30, barwidth, ht)
            ' The label is the level text after any 'FL' prefix, drawn just below the bar's
            ' baseline.
            DrawStr(gr3, x1 + (barwidth * 0.3), PictureBox3.Height - 30, ln(1), 2)
        Next
        gr3.Dispose()
        PictureBox3.Invalidate()
        Exit Sub
eh:
        Resume Next
    End Sub

    ''' <summary>
    ''' i is the 1-based position of a '#' in WaypointFlightList, as returned by InStr in
    ''' plot_chart. The entry after it is cut at the next '#' and split on '$', and the field after
    ''' the first '$' is returned up to its first space. For example, '#1.5,2.5$FL350 abc' gives
    ''' 'FL350'.
    ''' </summary>
    Function get_flwp(ByVal i As Long) As String
        Dim s1 As String
        s1 = Mid(WaypointFlightList, i + 1)
        i = InStr(s1, "#")
        If i > 0 Then s1 = s1.Substring(0, i - 1)
        Dim ln() As String = Split(s1, "$")
        i = InStr(ln(1), " ")
        get_flwp = ln(1)
        If i > 0 Then get_flwp = ln(1).Substring(0, i - 1)
    End Function

    ''' <summary>
    ''' Finds the entry after the '#' at position i as get_flwp does, but splits it on '£' and uses
    ''' the number after it as a row index into AtisList.
    ''' </summary>
    Sub get_fltxt(ByVal i As Long)
        Dim s1 As String
        s1 = Mid(WaypointFlightList, i + 1)
        i = InStr(s1, "#")
        If i > 0 Then s1 = s1.Substring(0, i - 1)
        Dim ln() As String = Split(s1, "£")
        Dim ii As Integer = dec_(ln(1))
        s1 = AtisList.Items(ii).SubItems(4).Text
    End Sub
    Private Sub Label4_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub RadioButton4_MouseUp(sender As Object, e As MouseEventArgs) Handles RadioButton4.MouseUp
        plot_chart()
    End Sub

    Private Sub RadioButton5_MouseUp(sender As Object, e As MouseEventArgs) Handles RadioButton5.MouseUp
        plot_chart()
    End Sub

    Private Sub PictureBox3_Click(sender As Object, e As EventArgs) Handles PictureBox3.Click

    End Sub

    Private Sub CheckBoxLine_CheckedChanged(sender As Object, e As EventArgs)


    End Sub

    Private Sub CheckBoxLine_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub RadioButton3_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton3.CheckedChanged

    End Sub

    Private Sub RadioButton4_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton4.CheckedChanged

    End Sub

    ''' <summary>
    ''' SelectedListIndex ends as the index of the first selected RouteList item, or -1 when no item
    ''' is selected.
    ''' </summary>
    Private Sub RouteList_Click(sender As Object, e As EventArgs) Handles RouteList.Click
        SelectedListIndex = -1
        Try
            For i As Integer = 0 To RouteList.Items.Count - 1
                If RouteList.Items(i).Selected = True Then
                    SelectedListIndex = i
                    Exit For
                End If
            Next i
            If SelectedListIndex > -1 Then
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing while plat is 0. Checking the box requires get_latest_simbrief to return True
    ''' and SimBriefWaypoints to be non-empty; an empty result unchecks the box again. Unchecking
    ''' only redraws the route.
    ''' </summary>
    Private Sub CheckBox4_MouseUp(sender As Object, e As MouseEventArgs) Handles CheckBox4.MouseUp
        Try
            If plat = 0 Then Exit Sub
            If CheckBox4.Checked = True Then
                If get_latest_simbrief() = False Then Exit Sub
                If SimBriefWaypoints = "" Then
                    CheckBox4.Checked = False
                    Exit Sub
                End If
            End If
            plot_route()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Button11_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub MenuStrip1_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles MenuStrip1.ItemClicked

    End Sub

    ''' <summary>
    ''' Lets the user pick a .log or .txt file and passes the chosen path to get_errors with mode 0.
    ''' The dialog starts in pthlog when deflpth is set and in cur_dir otherwise. Cancelling does
    ''' nothing, and any exception is shown in a message box.
    ''' </summary>
    Private Sub OpenLogToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles OpenLogToolStripMenuItem1.Click
        Try
            Dim str As String
            Dim dbstr As String
            With OpenFileDialog1
                .Title = "Open File"
                .Filter = "Logs| *.log|Text Files|*.txt"
                If .FilterIndex = 1 Then
                    .FileName = "*.log"
                Else
                    .FileName = "*.txt"
                End If

                If deflpth = True Then
                    str = pthlog
                Else
                    str = cur_dir
                End If
                .InitialDirectory = str
                .CheckFileExists = True
            End With
            If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                dbstr = OpenFileDialog1.FileName
                get_errors(dbstr, 0)

            End If
        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        End Try
    End Sub
End Class
