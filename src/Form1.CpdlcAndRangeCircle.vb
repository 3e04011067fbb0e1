' Turns the message log into readable CPDLC text, looks up runway coordinates from data files
' under the startup folder's system directory, and draws a range circle with a dashed
' reciprocal-heading line on the map. get_ap_latlon returns "lat/lon" or "lat/lon/heading" and
' also stores the runway heading in _runwayHeading2, which plot_10mcircle reads, so the lookup
' must run before that field is used. The two large data files are read once and kept in ap_latlon
' and start24. The remaining handlers step through flight-plan entries, reset the search position
' and switch the map between departure and destination.
Imports System.IO.Ports
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.MapProviders
Imports System.IO.Compression
Imports System.Drawing.Drawing2D


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub GMapControl1_OnMapZoomChanged() Handles GMapControl1.OnMapZoomChanged
        Label26.Visible = False
        ' CInt rounds the fractional zoom to the nearest integer, with halves going to the even
        ' value, so 12.5 is stored as 12.
        mapzoom = CInt(GMapControl1.Zoom)
    End Sub
    Public Function get_cpdlc() As String
        ' On any error the failing statement is skipped and the loop carries on, so a bad line
        ' does not end the scan.
        On Error GoTo 1
        Dim coms As String()
        If _logText.Contains(vbCrLf) Then coms = Split(_logText, vbCrLf) Else coms = Split(_logText, vbLf)

        ' With fewer than two lines the function returns Nothing rather than text.
        If UBound(coms) < 1 Then Exit Function
        Dim i, ii As Integer
        Dim logrec, txt, curtime As String
        curtime = ""
        Dim ir As Integer = UBound(coms)
        For i = 0 To ir

            ' A time taken from a "[lat" line is held until the next message line, then written
            ' once in front of it and cleared.
            If InStr(coms(i), "[lat") > 0 Then curtime = get_time(coms(i))

            logrec = LCase(coms(i))
            If Not logrec.Contains("raw") And logrec.Contains("message:") Then
                ' The text is cut at the first colon in the line, not necessarily the one in
                ' "message:".
                ii = InStr(coms(i), ":")
                If ii > 0 Then
                    coms(i) = Mid(coms(i), ii + 1)
                    If Not curtime = "" Then
                        txt = txt & curtime & vbTab

                        curtime = ""
                    End If
                    txt = txt & coms(i) & vbCrLf & vbCrLf
                End If
            End If
            ' This test is case-sensitive and runs on the line after any trimming above, so the
            ' line can be added a second time in parentheses.
            If InStr(coms(i), "CPDLC:") > 0 And InStr(coms(i), " not ") > 0 Then txt = txt & "(" & coms(i) & ")" & vbCrLf & vbCrLf
        Next i
        txt = Replace(txt, "@", " ")
        txt = Replace(txt, "..", "")


        get_cpdlc = txt
        Exit Function
1:
        Resume Next
    End Function
    Public Sub plot_10mcircle()
        On Error GoTo err0
        ' Reading the runway also sets _runwayHeading2, which the centreline below uses.
        Dim mainac_pos As String = get_ap_latlon(1)
        If mainac_pos = "" Then Exit Sub
        Dim coms As String() = Split(mainac_pos, "/")
        Dim lat As Double = dec_(coms(0))
        Dim lon As Double = dec_(coms(1))

        mls = dec_(TextBox10.Text)
        ' Values below 1, including text that does not parse, are raised to 1 and written back to
        ' the box.
        If mls < 1 Then
            mls = 1
            TextBox10.Text = nocoms(mls)
        End If

        Dim radius_nm As Double = mls
        Dim center As New PointLatLng(lat, lon)
        ' The box value is multiplied by 1.60934 to give the radius passed on as kilometres, so 10
        ' becomes 16.0934.
        Dim radius_km As Double = radius_nm * 1.60934
        Dim circlePoints As List(Of PointLatLng) = CreateCircle(center, radius_km, 100)
        Dim circleRoute As New GMapRoute(circlePoints, "radiusRoute")
        circleRoute.Stroke = New Pen(Color.DarkGreen, 2)
        Dim overlay As New GMapOverlay("circleRouteOverlay")

        circleRoute.Stroke.DashPattern = New Single() {4, 2}
        ' Each call adds a new overlay and leaves earlier ones in place.
        GMapControl1.Overlays.Add(overlay)
        overlay.Routes.Add(circleRoute)
        Dim newpos As String
        ' This is the reciprocal of the runway heading, for example 50 becomes 230 and 270 becomes
        ' 90.
        newpos = (_runwayHeading2 + 180) Mod 360
        Label28.Text = "R:" & nocoms(Math.Round(dec_(newpos), 1)) & Chr(176)
        ' The far end lies 50 km away on that bearing, and the dashed line is drawn from there to
        ' the runway point.
        newpos = GetNewCoordinates(lat, lon, dec_(newpos), 50)
        coms = Split(newpos, ",")
        Dim point1 As New PointLatLng(dec_(coms(0)), dec_(coms(1)))
        Dim point2 As New PointLatLng(lat, lon)
        Dim lineRoute As New GMapRoute(New List(Of PointLatLng) From {point1, point2}, "segment1")
        lineRoute.Stroke = New Pen(Color.Black, 2)
        lineRoute.Stroke.DashPattern = New Single() {4, 2}
        overlay.Routes.Add(lineRoute)
        GMapControl1.Refresh()
        Exit Sub
err0:
        Resume Next
    End Sub
    Private Function CreateCircle(center As PointLatLng, radiusKm As Double, segments As Integer) As List(Of PointLatLng)
        Dim points As New List(Of PointLatLng)
        Dim R As Double = 6371 ' Earth's radius in km
        ' Running i from 0 to segments gives segments + 1 points, so the last point equals the
        ' first and the route closes.
        For i As Integer = 0 To segments
            Dim angle As Double = (i / segments) * 2 * Math.PI

            ' Calculate point on circle
            Dim lat As Double = center.Lat + (radiusKm / R) * (180 / Math.PI) * Math.Sin(angle)
            ' The angular radius in degrees is radiusKm / 6371 × 180/π, so 16.0934 km gives about
            ' 0.1447°. Dividing the longitude offset by cos(lat) widens it away from the equator,
            ' giving about 0.2894° at latitude 60.
            Dim lon As Double = center.Lng + (radiusKm / R) * (180 / Math.PI) * Math.Cos(angle) / Math.Cos(center.Lat * Math.PI / 180)

            points.Add(New PointLatLng(lat, lon))
        Next
        Return points
    End Function
    Private Function LatLonToPixel(ByVal lat As Double, ByVal lon As Double, ByVal zoom As Integer) As PointF
        Dim p = New PointF()
        ' These are Web Mercator world pixels. At zoom 0 the world is 256 px wide, so latitude 0,
        ' longitude 0 maps to (128, 128).
        Dim mapSize As Double = 256 * Math.Pow(2, zoom)
        Dim x As Double = (lon + 180) / 360 * mapSize
        Dim y As Double = (0.5 - Math.Log((1 + Math.Sin(lat * Math.PI / 180)) / (1 - Math.Sin(lat * Math.PI / 180))) / (4 * Math.PI)) * mapSize
        p = New PointF(x, y)
        Return p
    End Function


    Public Function get_ap_latlon(aa As Integer) As String

        On Error GoTo err0

        Dim rnm As String
        ' The label text is read as "<something>: <airport> <runway>", and the space added after
        ' the colon makes index 1 the airport code and index 2 a runway such as "05R".
        If aa = 0 Then rnm = Label6.Text Else rnm = Label7.Text
        rnm = Replace(rnm, ":", ": ")
        Dim coms As String() = Split(rnm, " ")
        If UBound(coms) < 1 Then Exit Function
        Dim rn As String = coms(2)
        If rn = "" Then Exit Function
        Dim p As String = ""
        Dim n As String = ""
        rn = rn.Replace("R", "").Replace("L", "").Replace("C", "")
        n = rn
        Dim src As String = Application.StartupPath & "\system\apY24"
        Dim str As String = ""
        If coms(2).Contains("R") Then p = "R"
        If coms(2).Contains("L") Then p = "L"
        ' If more than one side letter appears, the last test that matches decides the letter.
        If coms(2).Contains("C") Then p = "C"

        Dim coms2() As String
        ' For this airport the records are separated by "#", with the number in field 0, the
        ' heading in field 1 and the coordinates in fields 3 and 4. No heading is added to the
        ' result, and CheckBox11 is not marked when nothing matches.
        If coms(1) = "LTFM" Then
            src = Application.StartupPath & "\system\LTFM"
            str = loadtext(src)
            coms2 = Split(str, "#")
            Dim i As Integer
            For i = 1 To UBound(coms2)
                coms = Split(coms2(i), ",")
                If coms(0) = rn Then
                    _runwayHeading2 = dec_(coms(1))
                    get_ap_latlon = nocoms(coms(3)) & "/" & nocoms(coms(4))
                    Exit For
                End If
            Next
            Exit Function
        End If

        If ap_latlon = "" Then
            str = loadtext(src)
            ap_latlon = str
        Else
            str = ap_latlon
        End If

        Dim ri As Long = InStr(str, "," & coms(1) & ",")
        If ri = 0 Then Exit Function
        ' Finds the start of the line that holds the airport code. Mid then takes that line up to
        ' the comma before the code, which becomes the key for the runway file. If the match is on
        ' the first line there is no preceding CRLF, and rn keeps the stripped runway number.
        Dim ccx As Long = InStrRev(str, vbCrLf, ri)
        If ccx > 0 Then
            ccx = ccx + 2
            rn = Mid(str, ccx, Math.Abs(ccx - ri))

        End If

        src = Application.StartupPath & "\system\sY24"
        If start24 = "" Then
            str = loadtext(src)
            start24 = str
        Else
            str = start24
        End If


        Dim t, ii As Integer
        Dim parts As String()
        ' Splitting on CRLF plus the key means every piece after index 0 starts inside a line that
        ' began with the key.
        coms2 = Split(str, vbCrLf & rn)
        ii = 0
        Do
            For t = 1 To UBound(coms2)

                ri = InStr(coms2(t), vbCrLf)
                If ri > 0 Then coms2(t) = coms2(t).Substring(0, ri - 1)
                parts = Split(coms2(t), ",")

                ' A one-character designator is padded, so "5" becomes "05". "5R" is already two
                ' characters and stays as it is.
                If parts(1).Length = 1 Then parts(1) = "0" & parts(1)
                If coms(2) = parts(1) Then
                    _runwayHeading2 = dec_(parts(2))
                    ' The result is built as field 6, field 5 and then field 2, the heading. If a
                    ' record has too few fields, the failing assignment is skipped because of
                    ' Resume Next.
                    get_ap_latlon = nocoms(parts(6)) & "/" & nocoms(parts(5)) & "/" & nocoms(parts(2))
                    ii = -1
                    Exit For
                End If
            Next
            If ii = -1 Then Exit Do
            ' At most three passes: the second and third search the runways one below and one
            ' above, with the same side letter, and after the third the loop ends whether or not a
            ' record matched.
            If ii = 1 Then
                coms(2) = (dec_(n) + 1).ToString("00") & p
                ii = -1
            Else
                ' For 05R the three passes try 05R, 04R and then 06R.
                coms(2) = (dec_(n) - 1).ToString("00") & p
                ii = 1
            End If
        Loop
        If get_ap_latlon = "" Then
            ' The checkbox text is turned red when no runway record matched.
            CheckBox11.ForeColor = Color.Red
        End If
        Exit Function

err0:
        Resume Next
    End Function
    ' Function to calculate new coordinates based on bearing and distance
    Public Function GetNewCoordinates(ByVal lat As Double, ByVal lon As Double, ByVal bearing As Double, ByVal distance As Double) As String
        Dim R As Double = 6371 ' Earth's radius in kilometers
        Dim latRad As Double = lat * Math.PI / 180 ' Convert latitude to radians
        Dim lonRad As Double = lon * Math.PI / 180 ' Convert longitude to radians
        Dim bearingRad As Double = bearing * Math.PI / 180 ' Convert bearing to radians
        ' The distance is in kilometres, so 111.195 km is about 0.01745 rad, or 1°. Going east
        ' from (0, 0) by that distance gives about (0, 1).
        Dim distRad As Double = distance / R ' Convert distance to radians

        ' Calculate new coordinates
        Dim newLatRad As Double = Math.Asin(Math.Sin(latRad) * Math.Cos(distRad) + Math.Cos(latRad) * Math.Sin(distRad) * Math.Cos(bearingRad))
        Dim newLonRad As Double = lonRad + Math.Atan2(Math.Sin(bearingRad) * Math.Sin(distRad) * Math.Cos(latRad), Math.Cos(distRad) - Math.Sin(latRad) * Math.Sin(newLatRad))
        ' Convert new coordinates back to degrees
        Dim newLat As Double = newLatRad * 180 / Math.PI
        Dim newLon As Double = newLonRad * 180 / Math.PI
        ' plot_10mcircle splits this result on the comma, so the comma must remain the separator.
        Return nocoms(newLat) & "," & nocoms(newLon)
    End Function
    Private Sub Button22_Click(sender As Object, e As EventArgs) Handles Button22.Click
        _searchStart = 1
        srch_simbr("[ATC F", False)
    End Sub

    Private Sub TextBox8_TextChanged(sender As Object, e As EventArgs) Handles TextBox8.TextChanged
        ' Editing the search text resets the start position so the next search begins at 1.
        _searchStart = 1
    End Sub

    Private Sub PlayerLogToolStripMenuItem_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        sima += 1
        ' The index wraps round the list: with 3 items it goes from 2 back to 0. With an empty
        ' list it is set to 0.
        If sima > ListBox5.Items.Count - 1 Then sima = 0
        plot_simbrief(sima)
    End Sub

    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click
        sima -= 1
        ' The index wraps from 0 to the last item. With an empty list it becomes -1.
        If sima < 0 Then sima = ListBox5.Items.Count - 1
        plot_simbrief(sima)
    End Sub

    Private Sub Button13_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub FlightListView_MouseDown(sender As Object, e As MouseEventArgs) Handles FlightListView.MouseDown
        If e.Button = MouseButtons.Right Then
            ' Records that the context menu was opened from the flight list before it is shown at
            ' the click point.
            _menuSource = 3
            menu1.Show(FlightListView, e.Location)
        End If
    End Sub

    Private Sub TabPage9_Click(sender As Object, e As EventArgs) Handles TabPage9.Click

    End Sub


    Private Sub ItemListView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ItemListView.SelectedIndexChanged

    End Sub

    Private Sub PictureBox5_Paint_1(sender As Object, e As PaintEventArgs) Handles PictureBox5.Paint
        ' The stored bitmap is drawn at the top-left corner each time the box repaints.
        e.Graphics.DrawImage(TrafficPhotoBitmap, 0, 0)
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        If curf = "" Then Exit Sub
        Label24.Text = "Departure"
        Label26.Visible = False
        disable_timer()
        maptp = 3
        enroute = 0
        _newFlight = True
        ' The mode flags are set before calc_route and plot_map run.
        calc_route(3)
        plot_map(False)
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs)
        If curf = "" Then Exit Sub
        Label24.Text = "Destination"
        maptp = 1
        disable_timer()
        ' The airport position is looked up once and kept in aprad. It is "lat/lon…", so cs(0)
        ' becomes cury and cs(1) becomes curx.
        If aprad = "" Then aprad = get_ap_latlon(1)
        If aprad = "" Then Exit Sub
        Dim cs As String() = Split(aprad, "/")
        cury = CSng(dec_(cs(0)))
        curx = CSng(dec_(cs(1)))
        Label26.Visible = False
        calc_route(1)
        plot_map(False)
        enroute = 0
    End Sub
End Class
