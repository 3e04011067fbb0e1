' Turns a raw live-traffic text feed into list rows and map markers for the main form.
' add_flight_rows splits the feed into comma-separated records, filters them, and fills
' FlightsList, ArrivalList and DepartureList; it also builds the shared _flightPlan string of
' "$"-separated, "#"-delimited records. plot_planes later reads _flightPlan, adds the user's own
' position, and draws a rotated icon marker for each record on GMapControl1. The helper functions
' look up airline and airport names in cached text tables, and the column-click handlers re-sort
' the lists.
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports System.Drawing.Drawing2D


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Clicking the column already sorted on flips the order; clicking another column sorts it
    ''' ascending. Any exception is swallowed, so a failed sort leaves the list as it was.
    ''' </summary>
    Private Sub AllFlightsList_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles AllFlightsList.ColumnClick
        Try

            If e.Column = lvwColumnSorter.SortColumn Then
                If lvwColumnSorter.Order = SortOrder.Ascending Then
                    lvwColumnSorter.Order = SortOrder.Descending
                Else
                    lvwColumnSorter.Order = SortOrder.Ascending
                End If
            Else
                lvwColumnSorter.SortColumn = e.Column
                lvwColumnSorter.Order = SortOrder.Ascending
            End If

            Me.AllFlightsList.Sort()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub FlightsList_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles FlightsList.ColumnClick
        Try

            If e.Column = lvwFlightsSorter.SortColumn Then
                ' Invert sort order
                If lvwFlightsSorter.Order = SortOrder.Ascending Then
                    lvwFlightsSorter.Order = SortOrder.Descending
                Else
                    lvwFlightsSorter.Order = SortOrder.Ascending
                End If
            Else
                ' Set new column to sort by, default to ascending order
                lvwFlightsSorter.SortColumn = e.Column
                lvwFlightsSorter.Order = SortOrder.Ascending
            End If

            ' Perform sort
            Me.FlightsList.Sort()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' s1 is the whole feed and curiata is the airport code that picks the arrival and departure
    ''' rows. Records start at index 2 of the "[" split, and fields are used by position: b(4) is
    ''' tested against 1000, b(8) is shown as the row text and drives the type filters, and b(13)
    ''' must be non-empty for the record to be listed.
    ''' </summary>
    Public Sub add_flight_rows(ByVal s1 As String, ByVal curiata As String)
        Dim sb As Long
        Dim d() As String
        Dim b() As String
        Dim c1 As String
        Dim c2 As String
        Dim e As String = ""
        Dim d0 As Integer
        Dim dw As Integer = 0
        Dim s3 As String = ""
        Dim cd As String = ""
        Dim cd1 As String = ""
        Dim d8 As String = ""
        Dim dt As Long = 0
        Dim fg As Boolean = False
        Dim q As Integer = 0
        Dim ff As Boolean = False
        ' With this handler, a runtime error on any line is skipped and execution carries on at
        ' the next statement. For example, when b(8) is one character long, Substring(0, 2) fails
        ' and that filter line simply does nothing.
        On Error GoTo ex1
        d0 = Date.Now.DayOfWeek
        Me.DepartureList.Items.Clear()
        Me.ArrivalList.Items.Clear()
        Dim s As String = ""
        Dim fn As String = ""
        Dim i2 As Integer = 0
        Dim i3 As Integer = 0
        get_lvcolumns(9)
        _flightPlan = ""
        Dim v As String = Date.Now
        Dim e9 As String = ""
        s1 = Replace(s1, _stripPattern, "")
        d = Split(s1, "[")
        For sb = 2 To UBound(d)
            ff = False
            b = Split(d(sb), ",")
            If UBound(b) > 11 Then

                ' When enroute is not -1, a record passes if either b(11) or b(12) equals
                ' _airportCode, or if no airport code is set.
                If enroute <> -1 Then

                    If b(11) = _airportCode Or b(12) = _airportCode Then
                        ff = True
                    End If
                    If _airportCode = "" Then
                        ff = True
                    End If
                Else ' enroute==true

                    ff = True   '--- na enroute select 
                End If
                ' enroute = -1 replaces the airport test: only records whose b(4) is numeric and
                ' above 1000 pass. When enroute = 0, a record with b(4) below 1000 passes whatever
                ' its airports.
                If enroute = -1 Then  'only enroute select
                    Label24.Text = "en route"
                    If IsNumeric(b(4)) AndAlso CDbl(b(4)) > 1000 Then
                        ff = True   '--- na enroute select 
                    Else
                        ff = False   '--- na enroute select 
                    End If
                Else
                    If enroute = 0 AndAlso IsNumeric(b(4)) AndAlso CDbl(b(4)) < 1000 Then  ' show all  <1000
                        ff = True   '--- na enroute select 
                    End If
                End If

                If Len(b(8)) > 0 Then
                    If b(8).Substring(0, 1) = "P" Then ff = False
                    If InStr(b(8), "GLID") > 0 Then ff = False
                    ' The search string is "," plus the first two characters of b(8), so it
                    ' matches the start of any entry. For example, "C172" gives ",C1" and is
                    ' dropped, and "AC11" gives ",AC" and is dropped too. The vbCrLf pieces only
                    ' join the string and never match.
                    If InStr(",BE,DA,DR,RV,C1,C2,C3,CM,EV,PA,AC11,G115,TOBA,TRIN,SPIT,C172,C182,SF25,DV,C25M,VL,WT9,C152," & vbCrLf & "G12T,C42,M20T,CH60,BE20,ESCP,SR20,TBM9,AS29,EFOX,AA5,D11,AR11,NG5,T206,PIVI,BR23,SIRA,C42,AAT3,TB20,D428," & vbCrLf & "SR22,TL30,HR20,TBM8,FK9,C82T,P06T", "," & b(8).Substring(0, 2)) > 0 Then ff = False
                    If b(8).Substring(0, 2) = "A1" Then ff = False
                Else
                    ff = False
                End If

                ' Either checkbox overrides every filter above, although the b(13) test below
                ' still applies.
                If CheckBox5.Checked = True Or CheckBox7.Checked = True Then
                    ff = True
                End If

                If ff = True And b(13) <> "" Then
                    FlightsList.Items.Add(b(8))
                    ' Rows are addressed by the running count q, so subitems land on the right row
                    ' only if FlightsList holds no items when the loop begins.
                    Dim sn = q
                    e9 = e9 & b(0) & "#"
                    If b(11) <> "" Then  '---tooltip 
                        ' Each record written here splits on "#" into b(1), b(2), b(3), b(4),
                        ' b(5), then b(13) joined to b(16) by a line break, then b(8), b(11),
                        ' b(12) and b(9). plot_planes reads these as d1(0) through d1(9).
                        _flightPlan = _flightPlan & "$" & b(1) & "#" & b(2) & "#" & b(3) & "#" & b(4) & "#" & b(5) & "#" & b(13) & vbCrLf & b(16) & "#" & b(8) & "#" & b(11) & "#" & b(12) & "#" & b(9)
                    Else
                    End If
                    FlightsList.Items(sn).SubItems.Add(b(4) & "/" & b(3))
                    FlightsList.Items(sn).SubItems.Add(b(5))
                    FlightsList.Items(sn).SubItems.Add(b(9))
                    FlightsList.Items(sn).SubItems.Add(b(11))
                    FlightsList.Items(sn).SubItems.Add(b(12))
                    FlightsList.Items(sn).SubItems.Add(b(13))
                    FlightsList.Items(sn).SubItems.Add(b(16))
                    FlightsList.Items(sn).SubItems.Add(get_airline2(b(13)))
                    q = q + 1
                End If
            End If
        Next

        c1 = _airportCode
        ' With no matching records, one placeholder row is added and the method returns, so
        ' ArrivalList and DepartureList stay empty after being cleared above.
        If FlightsList.Items.Count = 0 Then
            FlightsList.Items.Add("--")
            For sb = 0 To 6
                FlightsList.Items(0).SubItems.Add("---")
            Next
            FlightsList.Items(0).SubItems.Add("NO LIVE TRAFFIC")
            Exit Sub
        End If

        ' Subitem 4 holds b(11), 5 holds b(12), 6 holds b(13) and 8 holds the airline name. A row
        ' whose subitem 4 matches curiata goes to ArrivalList; otherwise a match on subitem 5
        ' sends it to DepartureList. The other airport's code is shown through get_iata_name.
        For Each item As ListViewItem In FlightsList.Items
            If item.SubItems(4).Text = curiata Or item.SubItems(5).Text = curiata Then
                If item.SubItems(4).Text = curiata Then
                    c2 = item.SubItems(6).Text
                    c1 = get_iata_name(item.SubItems(5).Text)
                    If c2 <> "" Then
                        Me.ArrivalList.Items.Add(c2)
                        ArrivalList.Items(i2).SubItems.Add(c1)
                        ArrivalList.Items(i2).SubItems.Add(item.SubItems(8).Text)
                        i2 = i2 + 1
                    End If
                Else    ' end arr
                    If item.SubItems(5).Text = curiata Then
                        c2 = item.SubItems(6).Text
                        c1 = get_iata_name(item.SubItems(4).Text)
                        If c2 <> "" Then
                            Me.DepartureList.Items.Add(c2)
                            DepartureList.Items(i3).SubItems.Add(c1)
                            DepartureList.Items(i3).SubItems.Add(item.SubItems(8).Text)
                            i3 = i3 + 1
                        End If
                    End If      ' end dep
                End If
            End If
        Next
        Exit Sub
ex1:
        Resume Next
    End Sub
    ''' <summary>
    ''' plangp is the own aircraft's heading. The method exits early while curx or cury is zero.
    ''' </summary>
    Public Sub plot_planes(ByVal plangp As Integer)
        Dim idx As String
        Dim d() As String
        Dim d1() As String
        Dim i As Integer
        Dim s1 As String = ""
        Dim ia1 As Integer = 0
        Dim spl As String
        Dim p As String = ""
        If curx = 0 Or cury = 0 Then Exit Sub
        If CheckBox9.Checked = True Then p = _flightPlan
        '--- coordinates
        p = p & "$" & cury & "#" & nocoms(curx) & "#" & nocoms(plangp)
        ' The text before the first "$" is empty, so the loop starts at index 1. The own-position
        ' record is always the last one and has only three fields.
        d = Split(p, "$")
        If UBound(d) < 1 Then Exit Sub
        On Error GoTo ex1
        ' When deprt is 1 or 2, idx holds the code that is compared with each record's d1(8). A
        ' matching plane gets a "0" drawn on its icon.
        If deprt > 0 Then
            idx = ""
            If deprt = 2 Then idx = trafdep
            If deprt = 1 Then idx = trafdst
        End If
        Dim Overlay As GMapOverlay = New GMapOverlay("planes")
        GMapControl1.Overlays.Add(Overlay)
        Dim ia As Integer = UBound(d)
        Dim b As Integer
        For b = 1 To ia
            '--- d() coordinates
            d1 = Split(d(b), "#")
            Dim ap1 As PointLatLng
            ' ia1 picks the icon file. Later tests override earlier ones, so the last matching
            ' rule wins. For example, "A388" gives 3, "DH8D" gives 1, "CRJ9" gives 4, and listed
            ' light types give 5. Anything else, such as "B738", keeps 10.
            If UBound(d1) > 5 Then
                ia1 = 10
                If d1(6).Contains("A38") Then ia1 = 3
                If d1(6).Contains("B77") Or d1(6).Contains("B78") Or d1(6).Contains("B76") Or d1(6).Contains("B75") Then ia1 = 2
                If d1(6).Contains("A33") Or d1(6).Contains("A35") Then ia1 = 2
                If d1(6).Contains("AT") Or d1(6).Contains("DH") Or d1(6).StartsWith("F") Then ia1 = 1
                If d1(6).Contains("CR") Or d1(6).Contains("E14") Then ia1 = 4
                If ia1 = 10 Then
                    Dim s5 As String = d1(6)
                    s5 = Trim(s5)
                    If InStr(",AC11,AEST,B350,G115,TOBA,TRIN,SPIT,C172,C182,SF25,C25M,C152,G12T,M20T,CH60,BE20,ESCP,SR20,TBM9,AS29,EFOX,AR11,T206,PIVI,BR23,SIRA,AAT3,TB20,D428,SR22,TL30,HR20,TBM8,C82T,P06T", "," & s5) > 0 Then
                        ia1 = 5
                    Else
                        s5 = s5.Substring(0, 3)
                        If InStr(",WT9,C42,D11,NG5,C42,FK9", "," & s5) > 0 Then
                            ia1 = 5
                        Else
                            s5 = s5.Substring(0, 2)
                            If InStr(",BE,DA,DR,RV,C1,C2,C3,CM,EV,PA,DV,VL,P1,P2,P3,P4,T1,T2,T3,T4,T5", "," & s5) > 0 Then ia1 = 5
                        End If
                    End If
                End If
            End If
            ' The three-field own-position record never enters the type block above, so it is
            ' drawn with the pp icon chosen by ptyp.
            ap1 = New PointLatLng(dec_(d1(0)), dec_(d1(1)))
            If UBound(d1) > 5 Then
                s1 = Application.StartupPath & "/system/imgs/" & ia1 & ".png"
            Else
                s1 = Application.StartupPath & "/system/imgs/pp" & ptyp & ".png"
            End If

            Dim im As Image = Image.FromFile(s1)
            Dim G As Graphics
            ' The canvas is 1.5 times the icon's size, and the rotation pivots on the original
            ' icon's centre. For a 40-pixel icon, that gives a 60-pixel bitmap turned about
            ' (20,20). The marker offset of -60\3 = -20 below then puts that pivot on the
            ' coordinate.
            Dim bitmapResult As Bitmap = New Bitmap(CInt(im.Width * 1.5F), CInt(im.Height * 1.5F))
            G = Graphics.FromImage(bitmapResult)
            Dim rotatingMatrix As Matrix = New Matrix
            i = dec_(d1(2))
            rotatingMatrix.RotateAt(dec_(CStr(i)), New PointF(CSng(im.Width / 2), CSng(im.Height / 2)))
            G.Transform = rotatingMatrix
            G.DrawImage(im, 0, 0)
            If UBound(d1) > 7 Then
                If Trim(d1(8)) = idx Then
                    G.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
                    Dim font As Font
                    font = New Font("Arial", 16, FontStyle.Bold, GraphicsUnit.Pixel)
                    Dim X As String = "0"
                    Dim sizeOfText As SizeF = G.MeasureString(X, font)
                    Dim xPos As Single = (im.Width - sizeOfText.Width) / 2
                    Dim yPos As Single = (im.Height - sizeOfText.Height) / 2
                    G.DrawString(X, font, Brushes.Blue, xPos, yPos)
                    font.Dispose()
                End If
            End If
            im.Dispose()
            G.Dispose()
            rotatingMatrix.Dispose()
            Dim btm As Bitmap = bitmapResult
            Dim Marker As GMarkerGoogle = New GMarkerGoogle(ap1, btm)
            Marker.Offset = New Point(-btm.Width \ 3, -btm.Height \ 3)
            If UBound(d1) > 4 Then
                Marker.ToolTipText = d1(6) & " " & d1(5) & " " & vbCrLf & d1(7) & "-" & d1(8) & " " & vbCrLf & d1(9) & vbCrLf & "clk Plane"
                Marker.ToolTipMode = MarkerTooltipMode.OnMouseOver
                Marker.ToolTip = New CenteredToolTip(Marker)
            End If
            Dim Overlay3 As GMapOverlay = New GMapOverlay("markers")
            Overlay3.Markers.Add(Marker)
            GMapControl1.Overlays.Add(Overlay3)
            ' Traffic markers carry d1(9) as their tag, while the own-position marker carries "%"
            ' followed by lat/lng.
            If UBound(d1) > 8 Then Marker.Tag = d1(9) Else Marker.Tag = "%" & nocoms(d1(0)) & "/" & nocoms(d1(1))
            Overlay.Markers.Add(Marker)
            ' Each logo and label is put in a new overlay. This method only ever adds overlays to
            ' GMapControl1.
            If CheckBox10.Checked = True And UBound(d1) > 4 Then
                spl = get_logo(d1(5))
                If spl <> "" Then
                    Dim Overlay1 As GMapOverlay = New GMapOverlay("markers")
                    GMapControl1.Overlays.Add(Overlay1)
                    Dim bm As New Bitmap(Application.StartupPath & "/system/imgs/lgs/" & spl)
                    Dim Marker1 As GMarkerGoogle = New GMarkerGoogle(ap1, bm)
                    Marker1.Offset = New Point(CInt(btm.Width / 5), CInt(-btm.Height / 4))
                    Overlay1.Markers.Add(Marker1)
                End If
            End If
            If UBound(d1) > 4 And CheckBox1.Checked = True Then
                Dim gTextMarker As GMapOverlay = New GMapOverlay("markerst")
                GMapControl1.Overlays.Add(gTextMarker)
                Dim textMarker As GMapMarkerText = New GMapMarkerText(ap1, d1(5))
                textMarker.Offset = New Point(10, 20)
                gTextMarker.Markers.Add(textMarker)
                GMapControl1.Refresh()
            End If
        Next
        Exit Sub
ex1:
        Resume Next
    End Sub
    ''' <summary>
    ''' The old bitmap and image are disposed only after their replacements are assigned, so
    ''' PictureBox5 never points at a disposed image.
    ''' </summary>
    Public Sub ShowNoPhoto()
        Try
            Dim nx As String
            nx = Application.StartupPath & "/system/imgs/clr.jpg"
            Dim oldBitmap As Bitmap = TrafficPhotoBitmap
            Dim oldImage As Image = PictureBox5.Image
            TrafficPhotoBitmap = New Bitmap(PictureBox5.Width, PictureBox5.Height)
            PictureBox5.SizeMode = PictureBoxSizeMode.Zoom
            PictureBox5.Image = Image.FromFile(nx)
            If oldBitmap IsNot Nothing Then oldBitmap.Dispose()
            If oldImage IsNot Nothing Then oldImage.Dispose()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The function returns "" when the code is shorter than three characters or its third
    ''' character has a code above 64. For example, "BA123" continues with the prefix "BA", but
    ''' "BAW12" stops. The first call loads the table file, XORs every character with 142, and
    ''' caches the result in airlines_dat.
    ''' </summary>
    Public Function get_airline2(ByVal s2 As String) As String
        On Error GoTo ex_

        Dim s7 As String = ""
        Dim b3() As String
        Dim mn As Long
        Dim a2() As String
        Dim s8 As String = ""
        Dim i0 As Integer
        Dim dat As String
        Dim s1 As String
        If Len(s2) < 3 Then Return s7
        If Asc(Mid(s2, 3, 1)) > 64 Then Return s7
        s1 = s2.Substring(0, 2)
        dat = Application.StartupPath & "\system\php"
        If airlines_dat = "" Then
            airlines_dat = loadtext(dat)
            For i As Integer = 1 To Len(airlines_dat)
                i0 = Asc(Mid(airlines_dat, i, 1)) Xor 142
                s8 = s8 & Chr(i0)
            Next
            System.Windows.Forms.Application.DoEvents()
            dat = Application.StartupPath & "\system\phpxr"
            airlines_dat = s8
        End If

        ' The table is split on "#" plus the two-character prefix plus ",". The text up to the
        ' next "#" is then split on commas, and the second field is returned. For example,
        ' "#BA,x,y#" gives "y".
        a2 = Split(airlines_dat, "#" & s1 & ",")
        If UBound(a2) > 0 Then
            s1 = a2(1)
            mn = InStr(s1, "#")
            If mn > 0 Then s1 = s1.Substring(0, mn - 1)
            b3 = Split(s1, ",")
            If UBound(b3) > 0 Then
                s7 = b3(1)
            End If
        End If
        Return s7
ex_:
        Resume Next
    End Function
    ''' <summary>
    ''' Every character of ic.dat is XORed with 212, and the resulting string is returned as is.
    ''' </summary>
    Public Function get_feed_url() As String
        Dim i As Integer
        Dim i1 As Integer
        Dim d As String = ""
        Dim dt As String
        Dim s As String
        dt = Application.StartupPath & "\system\imgs\ic.dat"
        s = loadtext(dt)
        For i = 1 To Len(s)
            i1 = Asc(Mid(s, i, 1))
            i1 = i1 Xor 212
            d = d & Chr(i1)
        Next
        Return d
    End Function
    Function get_iata_name(s1 As String) As String
        On Error Resume Next
        Dim i As Long
        Dim s3 As String
        Dim i3 As Long
        Dim c1() As String

        ' The match is on "#" followed by the trimmed code, so it can also hit a longer code that
        ' starts the same way. An unknown code is returned unchanged.
        i = InStr(airports_dat, "#" & Trim(s1))
        If i = 0 Then
            get_iata_name = s1
            Exit Function
        End If
        i3 = InStr(CInt(i + 1), airports_dat, "#")
        ' Abs(i - i3) - 1 is the number of characters between the two "#". For "#ABC,x,Name#", i
        ' is 1 and i3 is 12, so Mid takes 10 characters, "ABC,x,Name", and c1(2) is "Name".
        If i3 > 0 Then s3 = Mid(airports_dat, i + 1, Math.Abs(i - i3) - 1) Else Exit Function
        c1 = Split(s3, ",")
        If UBound(c1) > 1 Then get_iata_name = c1(2)
    End Function
    Function get_iata(ByVal s1 As String) As String

        Dim i As Long
        Dim s3 As String
        Dim jj As Long
        Dim d() As String

        ' Searches for "," plus s1, then walks back to the preceding "#" and takes the text in
        ' between. For "#ABC,LHR,…" and s1 "LHR", that text is "ABC", which is returned. It is
        ' returned only when it holds no comma, which means the match was the record's second
        ' field.
        i = InStr(airports_dat, "," & s1)
        If i = 0 Then
            Return ""
        Else
            jj = InStrRev(airports_dat, "#", i - 1)
            If jj > 0 Then s3 = Mid(airports_dat, (jj + 1), Math.Abs(i - jj) - 1)
            d = Split(s3, ",")
            If UBound(d) = 0 Then Return d(0)
        End If
    End Function

    ''' <summary>
    ''' The invariant culture keeps the day and month two-digit and slash-separated, whatever the
    ''' user's regional settings are.
    ''' </summary>
    Function get_date() As String
        Dim i0 As String
        On Error Resume Next
        Dim dt As Date = Date.Now
        i0 = dt.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture())
        Return i0
    End Function


End Class
