' Turns a weather report into cloud and fog records for clouds, pulls flight details out of a log
' text into labels, buttons and combo items, and colours key words in textbox1. It also paints
' stored bitmaps into picture boxes, replots the map, and on each timer tick re-reads the current
' log file and redraws the route. Shared form fields such as busy, curf, wpbat, curx/cury and the
' bitmaps tie these steps together. plot_map and Timer1_Tick set busy back to False before they
' leave, and get_flight_info does nothing while Timer1 is enabled.
Imports System.IO
Imports System.Text.RegularExpressions

Partial Public Class Form1
    Inherits Form

    ''' <summary>
    ''' Builds s1 as "kind,height,rain#" records: kind 1 to 4 are few, sct, bkn and ovc layers, and
    ''' kind 5 is fog or mist with k as its code. It then passes each record to clouds. Once "tempo"
    ''' is seen, sky stays True, so later layers are not recorded and tempo tokens collect in gts
    ''' instead.
    ''' </summary>
    Sub parse_weather(ByVal s1 As String)
        Dim tokens() As String, cvis As Integer, j As Integer, h As String, k As Integer, cld() As String, tmp As Integer, z As Integer
        Dim msk As Boolean, rain As Integer, mnlayer As Integer
        s1 = Replace(s1, vbLf, "")
        tokens = Split(LCase(s1), " ")
        s1 = ""
        cvis = -1
        mnlayer = 10000
        rain = 0
        msk = False
        Dim sky As Boolean, rmk As Boolean, gts As String
        For j = 0 To UBound(tokens)
            h = tokens(j)
            If h = "" Then Continue For
            If h = "tempo" Then sky = True
            If h = "cavok" Then cvis = 10000
            If h = "rmk" Then rmk = True ' maybe squal stuff !!!
            If h = "$" Then
                rmk = False
                MsgBox("End of RMK")
            End If
            ' Tokens after "rmk" are skipped until a "$" token turns remarks off again.
            If rmk Then Continue For ' is remark
            If InStr(h, "sq") > 0 Then MsgBox("Squal")
            If InStr(h, "/") > 0 Then
                ' A leading "m" in slash tokens becomes a minus sign, so m05/m10 splits into -05
                ' and -10.
                h = Replace(h, "m", "-")
                cld = Split(h, "/")
                If sky Then gts &= h & vbCrLf ' is tempo
            End If
            If h.Substring(0, 1) = "q" Or h.Substring(0, 1) = "a" Then cld = Split(h, "/")
            ' Plain digits or an "sm" token count as visibility; statute miles are multiplied by
            ' 5280, so a value of 10 becomes 52800.
            If Regex.IsMatch(h, "^[0-9 ]+$") Or InStr(h, "sm") > 0 Then ' vis
                cvis = dec_(h)
                If InStr(h, "sm") > 0 Then cvis = cvis * 5280
                If sky Then gts &= h & vbCrLf ' is tempo
            End If

            If InStr(h, "kt") > 0 Then
                If sky Then
                    gts &= h & vbCrLf ' is tempo
                Else
                    ' Drops "kt" and reads from the fourth character, so 27015kt passes "15" to
                    ' dec_.
                    h = h.Substring(0, Len(h) - 2)
                    z = dec_(Mid(h, 4))
                End If
            End If
            If InStr(h, "sn") > 0 Then msk = True
            If InStr(h, "dz") > 0 Then rain = 1
            ' Rain is set only while it is still 0: drizzle 1, light 2, moderate 3, heavy or after
            ' snow 4, and negative with thunder. Each recorded layer resets it, so precipitation
            ' attaches to the next record written.
            If InStr(h, "ra") > 0 And rain = 0 Then
                If InStr(h, "-") > 0 Then
                    rain = 2
                ElseIf InStr(h, "+") > 0 Then
                    rain = 4
                Else
                    rain = 3
                End If
                If msk Then rain = 4
                If InStr(h, "ts") > 0 Then
                    rain = -rain
                    MsgBox("thunder")
                End If
            End If

            ' Later checks override earlier ones: plain fg gives 3, bc gives 1, pr or vc gives 2,
            ' any other fog token gives 5, and br gives 4.
            If InStr(h, "fg") > 0 Then
                k = 5 ' low vis
                If h = "fg" Then k = 3
                If InStr(h, "bc") > 0 Then k = 1
                If InStr(h, "pr") > 0 Or InStr(h, "vc") > 0 Then k = 2
                s1 &= 5 & "," & k & "," & rain & "#"
            End If
            If h = "br" Then
                k = 4
                s1 &= 5 & "," & k & "," & rain & "#"
            End If
            ' Cuts tokens like bkn030cb to bkn030, so Mid from the fourth character yields the
            ' height digits "030".
            If Len(h) > 6 Then h = h.Substring(0, 6)
            If InStr(tokens(j), "few") > 0 And sky = False Then
                k = dec_(Mid(h, 4))
                If k > tmp Then tmp = k
                s1 &= 1 & "," & k & "," & rain & "#"
                rain = 0
            End If
            If InStr(tokens(j), "sct") > 0 And sky = False Then
                k = dec_(Mid(h, 4))
                If k > tmp Then tmp = k
                s1 &= 2 & "," & k & "," & rain & "#"
                rain = 0
            End If
            If InStr(tokens(j), "bkn") > 0 And sky = False Then
                k = dec_(Mid(h, 4))
                If k < mnlayer Then mnlayer = k
                If k > tmp Then tmp = k
                s1 &= 3 & "," & k & "," & rain & "#"
                rain = 0
            End If
            If InStr(tokens(j), "ovc") > 0 And sky = False Then
                k = dec_(Mid(h, 4))
                If k < mnlayer Then mnlayer = k
                If k > tmp Then tmp = k
                s1 &= 4 & "," & k & "," & rain & "#"
                rain = 0
            End If
        Next
        If s1 = "" Then
            clouds(0, 900, 10000, 0)
        Else
            tokens = Split(s1, "#")
            ' tmp is the highest layer in hundreds of feet. The top is that plus 1000 ft, or 6000
            ' ft if the highest layer is below 5000 ft. For example, ovc250 gives 26000.
            If tmp < 50 Then
                tmp = 60
            Else
                tmp += 10
            End If
            If UBound(tokens) > 0 Then
                ' The last split element is the empty text after the final "#", so the loop starts
                ' one earlier and runs backwards. For example, "few020 bkn050" calls
                ' clouds(3,5000,6000,0) first and then clouds(1,2000,6000,0).
                For k = UBound(tokens) - 1 To 0 Step -1
                    cld = Split(tokens(k), ",")
                    clouds(dec_(cld(0)), dec_(cld(1)) * 100, tmp * 100, dec_(cld(2)))
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Works only on the text after "FLIGHT INFORMATION". It fills labels through get_txt, converts
    ''' the airports with get_iata and get_dest, and sorts the aircraft type into ptyp. Any runtime
    ''' error continues at the next statement.
    ''' </summary>
    Sub get_flight_info(ByVal s1 As String)
        Dim j As Long, s As String, k As String, msg As String = ""
        On Error GoTo err11
        If Timer1.Enabled Then Exit Sub
        j = InStr(s1, "FLIGHT INFORMATION")
        Label7.Text = "Dest:"
        Label6.Text = "Dep:"
        Label8.Text = "Route:"
        Label11.Text = "Callsign:"
        If j > 0 Then
            s = Mid(s1, j + 18)
            s = Replace(s, vbCr, "")
            Dim arr = Split(s, vbLf)
            Dim i As Integer
            msg = get_txt(s, "Arrival Runway")
            destin = Trim(get_txt(s, "Destination"))
            Label7.Text = "Dest:" & destin & msg
            trafdst = get_iata(destin)
            ComboBox2.Items(1) = trafdst
            dest = get_dest(destin)
            k = Trim(get_txt(s, "Departure"))
            dept = k
            msg = get_txt(s, "Departure Runway")
            Label6.Text = "Dep:" & k & msg
            Button7.Text = "Chk Web GSX " & k
            Button9.Text = "Chk Web GSX " & destin
            trafdep = get_iata(k)
            ComboBox2.Items(2) = trafdep
            k = get_txt(s, "route Raw")
            Label8.Text = "Route:" & k
            k = get_txt(s, "Callsign")
            Label11.Text = "Callsign:" & k
            callnmb = get_clnmb(Trim(k))
            k = get_txt(s, "Aircraft Type")
            Label15.Text = "Type:" & k
            ' The checks run in order and the last match wins: A38/B74 give 3, wide bodies give 2,
            ' BE gives 5, AT, DH or a leading F give 1, and CR or E14 give 4.
            ptyp = 0
            If InStr(k, "A38") > 0 Or InStr(k, "B74") > 0 Then ptyp = 3
            If InStr(k, "B77") > 0 Or InStr(k, "B78") > 0 Or InStr(k, "B76") > 0 Or InStr(k, "B75") > 0 Then ptyp = 2
            If InStr(k, "A33") > 0 Then ptyp = 2
            If InStr(k, "A35") > 0 Then ptyp = 2
            If k.Substring(0, 2) = "BE" Then ptyp = 5
            If InStr(k, "AT") > 0 Or InStr(k, "DH") > 0 Or k.Substring(0, 1) = "F" Then ptyp = 1 ' dash8, atr, fokker = turbo
            If InStr(k, "CR") > 0 Or InStr(k, "E14") > 0 Then ptyp = 4

            If ptyp = 0 Then
                k = Trim(k)
                ' Prefixing a comma makes the code match from the start of a list entry. Unmatched
                ' codes are then tried by their first three characters and finally by their first
                ' two.
                If InStr("," & "AC11,AEST,B350,G115,TOBA,TRIN,SPIT,C172,C182,SF25,C25M,C152,G12T,M20T,CH60,BE20,ESCP,SR20,TBM9,AS29,EFOX,AR11,T206,PIVI,BR23,SIRA,AAT3,TB20,D428,SR22,TL30,HR20,TBM8,C82T,P06T", "," & k) > 0 Then
                    ptyp = 5
                Else
                    k = k.Substring(0, 3)
                    If InStr(",WT9,C42,D11,NG5,C42,FK9", "," & k) > 0 Then ' padep
                        ptyp = 5
                    Else
                        k = k.Substring(0, 2)
                        If InStr(",BE,DA,DR,RV,C1,C2,C3,CM,EV,PA,DV,VL,P1,P2,P3,P4,T1,T2,T3,T4,T5", "," & k) > 0 Then ptyp = 5
                    End If
                End If
            End If

            msg = ""
            ' Copies lines with a blank line between them and stops after the line containing
            ' "information end". Only the lowercased copy in arr is tested, so msg keeps the
            ' original case.
            For i = 0 To UBound(arr)
                msg &= arr(i) & vbCrLf & vbCrLf
                arr(i) = LCase(arr(i))
                If InStr(arr(i), "information end") > 0 Then Exit For
            Next
            textbox1.Text = msg
            exp = False
            ' Matching "perimental" catches both "Experimental" and "experimental".
            If InStr(msg, "perimental") > 0 Then exp = True
            cap(curf)
            highlight("STAR", 1)
            highlight("Trans", 2)
            highlight("SID", 0)
            highlight("Arrival Runway", 1)
            highlight("Departure Runway", 0)
            ' Adding a space after the colon makes arr(1) the first word of the value, so
            ' "Dep:EGLL 27L" puts "EGLL" on Button2.
            arr = Split(Replace(Label6.Text, ":", ": "))
            If UBound(arr) > 0 Then Button2.Text = arr(1)
            arr = Split(Replace(Label7.Text, ":", ": "))
            If UBound(arr) > 0 Then Button10.Text = arr(1)
        End If
        Exit Sub
err11:
        Resume Next
    End Sub

    ''' <summary>
    ''' Colours every case-sensitive occurrence of ss in turn: aa 1 is cyan, 0 is light green and 2
    ''' is yellow. Other values only set the text to black. The search resumes after each match, so
    ''' matches never overlap.
    ''' </summary>
    Sub highlight(ByVal ss As String, ByVal aa As Byte)
        Dim j As Long, i As Long = 1
        Do
            j = InStr(CInt(i), textbox1.Text, ss)
            If j > 0 Then
                textbox1.SelectionStart = j - 1
                textbox1.SelectionLength = ss.Length
                Select Case aa
                    Case 1
                        textbox1.SelectionBackColor = Color.Cyan
                    Case 0
                        textbox1.SelectionBackColor = Color.LightGreen
                    Case 2
                        textbox1.SelectionBackColor = Color.Yellow
                End Select
                textbox1.SelectionColor = Color.Black
                i = j + Len(ss)
            Else : Exit Do
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Returns the text from the first character whose code is below 65 (digits, space and
    ''' punctuation), so "BAW123" gives "123". With no such character it returns Nothing.
    ''' </summary>
    Function get_clnmb(ByVal s3 As String) As String
        Dim j As Integer
        For j = 1 To Len(s3)
            If Asc(Mid(s3, j, 1)) < 65 Then Return Mid(s3, j)
        Next
    End Function


    ''' <summary>
    ''' Tries a case-sensitive match first, then a case-insensitive one. It returns the rest of that
    ''' line after its first colon, with CR removed, so "Callsign: BAW123" gives " BAW123". It
    ''' returns "" when the label is absent or an error occurs.
    ''' </summary>
    Function get_txt(ByVal s1 As String, ByVal s2 As String) As String
        Dim j As Long, s As String = ""
        Try
            j = InStr(s1, s2)
            If j = 0 Then j = InStr(UCase(s1), UCase(s2))
            If j > 0 Then
                s = Mid(s1, j)
                j = InStr(s, vbLf)
                If j > 0 Then
                    s = s.Substring(0, j - 1)
                End If
                j = InStr(s, ":")
                If j > 0 Then s = Mid(s, j + 1)
                s = Replace(s, vbCr, "")
            End If
        Catch ex As Exception
        End Try
        Return s
    End Function

    ''' <summary>
    ''' Looks after "contact" for the first "1". With aa 0 it returns the text before it, minus the
    ''' one character just before the "1". Otherwise it returns the word that starts at the "1". For
    ''' " London Control 132.840, bye" these give " London Control" and "132.840", since commas are
    ''' removed.
    ''' </summary>
    Function get_contact(ByVal s1 As String, ByVal aa As Byte) As String
        On Error GoTo err11
        Dim s As String = ""
        Dim j As Integer = InStr(LCase(s1), "contact")
        If j > 0 Then
            s1 = Mid(s1, j + 7)
            j = InStr(s1, "1")
            If j > 0 Then
                If aa = 0 Then
                    s = s1.Substring(0, j - 2)
                Else
                    Dim ss = Mid(s1, j)
                    j = InStr(ss, " ")
                    If j > 0 Then ss = ss.Substring(0, j - 1)
                    s = ss
                End If
            End If
        End If
        s = Replace(s, ",", "")
        Return s
err11:
        Resume Next
    End Function

    ''' <summary>
    ''' PictureBox9 covers the map while plot_gmap and plot_chart redraw from the current position.
    ''' Any error calls disable_timer and jumps to cont1, so the overlay, busy flag, cursor and
    ''' Graphics are reset on every path.
    ''' </summary>
    Sub plot_map(ByVal aa As Boolean)
        Label23.Visible = False
        Label24.Visible = False
        If busy Then
            Timer1.Enabled = False
            Timer1.Stop()
            busy = False
        End If
        If busy Or wpbat = "" Then Exit Sub
        PictureBox9.Left = GMapControl1.Left
        PictureBox9.Top = GMapControl1.Top
        PictureBox9.Visible = True

        Dim g As Graphics = Graphics.FromImage(SecondaryChartBitmap)
        SetCursorWait()
        has_map = False
        On Error GoTo err11
        has_map = True

        plat2 = cury
        plon2 = curx
        plot_gmap()

        ' Remembers the position just plotted in lasty/lastx.
        lasty = cury
        lastx = curx
        If wpbat <> "" Then plot_chart()
        Label19.Text = "Missing Liveries: " & AllFlightsList.Items.Count

cont1:
        PictureBox9.Visible = False
        drg = False
        busy = False
        copy_map()
        SetCursorDefault()
        g.Dispose()
        Exit Sub
err11:
        disable_timer()
        Resume cont1

    End Sub

    ''' <summary>
    ''' Removes "+", lowercases, replaces "to" with "hv" and keeps the first two characters, so
    ''' "TOM" looks for hv.png. It returns the file name only if the file exists under
    ''' system\imgs\lgs, and Nothing otherwise.
    ''' </summary>
    Function get_logo(ByVal ss As String) As String
        Dim j As String
        ss = Replace(ss, "+", "")
        ss = LCase(ss)
        If ss = "" Then Exit Function
        ss = Replace(ss, "to", "hv")
        j = LCase(ss.Substring(0, 2)) & ".png"
        Dim j0 = Application.StartupPath & "\system\imgs\lgs\" & j
        If Dir(j0) = "" Then Exit Function
        Return j
    End Function

    ''' <summary>
    ''' Each paint handler draws its stored bitmap at the control's top-left corner. Handlers with a
    ''' Nothing check skip drawing until their bitmap exists.
    ''' </summary>
    Private Sub PictureBox7_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox7.Paint
        If Not SimBriefImageBitmap Is Nothing Then e.Graphics.DrawImage(SimBriefImageBitmap, 0, 0)
    End Sub

    Private Sub PictureBox1_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox1.Paint
        e.Graphics.DrawImage(SecondaryChartBitmap, 0, 0)
    End Sub

    Private Sub PictureBox2_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox2.Paint
        e.Graphics.DrawImage(RouteChartBitmap, 0, 0)
    End Sub

    Private Sub PictureBox3_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox3.Paint
        e.Graphics.DrawImage(BarChartBitmap, 0, 0)
    End Sub

    Private Sub PictureBox4_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox4.Paint
        If Not LegendBitmap Is Nothing Then e.Graphics.DrawImage(LegendBitmap, 0, 0)
    End Sub
    Private Sub PictureBox6_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox6.Paint
        If Not PhotoThumbnailBitmap Is Nothing Then e.Graphics.DrawImage(PhotoThumbnailBitmap, 0, 0)
    End Sub

    Private Sub PictureBox8_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox8.Paint
        If Not LargePhotoBitmap Is Nothing Then e.Graphics.DrawImage(LargePhotoBitmap, 0, 0)
    End Sub

    ''' <summary>
    ''' The window title adds "(EXP)" for experimental flight plans, then the version and the file
    ''' path.
    ''' </summary>
    Sub cap(ByVal f As String)
        Dim cap1 = "TALTAREX Log Scanner "
        If exp Then cap1 &= "(EXP) "
        cap1 &= curvers & f
        Text = cap1
    End Sub


    ''' <summary>
    ''' q picks the colour and font. Values not listed, and case 1, keep purple Arial 8. For
    ''' runways, labels starting with R or L are magenta and others red.
    ''' </summary>
    Public Sub DrawStr(ByVal g As Graphics, ByVal x As Single, ByVal y As Single, ByVal sn As String, ByVal q As Integer)
        On Error GoTo err11
        Dim f1 As System.Drawing.Font = New Font("Arial", 8, FontStyle.Regular)
        Dim b1 As SolidBrush = New SolidBrush(System.Drawing.Color.Purple)
        Dim f0 As System.Drawing.Font = f1, b0 As SolidBrush = b1
        Select Case q
            Case 1 ' waypoints
                b1 = New SolidBrush(System.Drawing.Color.Purple)
            Case 2 ' other
                b1 = New SolidBrush(System.Drawing.Color.Black)
            Case 3 ' local rnav
                b1 = New SolidBrush(System.Drawing.Color.Blue)
            Case 4 ' dist from destin
                b1 = New SolidBrush(System.Drawing.Color.DarkCyan)
            Case 5 ' label tag
                f1 = New Font("Arial", 10, FontStyle.Bold)
                b1 = New SolidBrush(System.Drawing.Color.Green)
            Case 8 ' linker ! tag
                f1 = New Font("Arial", 8, FontStyle.Bold)
                b1 = New SolidBrush(System.Drawing.Color.Blue)
            Case 9 ' runway
                If sn.Substring(0, 1) = "R" Or sn.Substring(0, 1) = "L" Then
                    b1 = New SolidBrush(System.Drawing.Color.Magenta)
                Else
                    b1 = New SolidBrush(System.Drawing.Color.Red)
                End If
        End Select
        g.DrawString(sn, f1, b1, x, y)
        f1.Dispose()
        b1.Dispose()
        ' A category that chose its own font or brush leaves the first ones to dispose too.
        If Not f0 Is f1 Then f0.Dispose()
        If Not b0 Is b1 Then b0.Dispose()
        Exit Sub
err11:
        Resume Next
    End Sub

    ''' <summary>
    ''' Returns the third colon-separated field, so "12:34:56" gives 56. It returns 0 when that
    ''' field is missing or not numeric, because the exception is caught.
    ''' </summary>
    Public Function GetSeconds(ByVal Stamp As String) As Long
        Dim Stampparts() As String = Split(Stamp, ":")
        GetSeconds = 0
        Try
            GetSeconds = Stampparts(2)
        Catch ex As Exception
        End Try
        Return GetSeconds
    End Function

    ''' <summary>
    ''' An interval under 10000 ms stops the timer through disable_timer without reading anything.
    ''' Otherwise each tick reparses curf, recalculates and replots the route, checks traffic and
    ''' stores the file size.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        If busy Then Exit Sub
        On Error GoTo err11
        If Timer1.Interval < 10000 Then
            Timer1.Enabled = False
            Timer1.Enabled = True
            Timer1.Stop()
            disable_timer()
            busy = False
            Exit Sub
        End If
        Call SetCursorWait()

        Dim fLength As Long
        Dim fs = New FileInfo(curf)
        fLength = fs.Length
        copy_map()
        parse_log(curf, 0)
        calc_route(0)
        add_route_rows()
        plot_route()
        chk_traffic(False)
        _fileSizeBytes = fLength
        If wpbat <> "" Then
            ' Label2 shows the previous position before curx/cury take the new plon/plat.
            Label2.Text = cury & "/" & curx
            curx = plon
            cury = plat

        End If
        SetCursorDefault()
        busy = False
        ProgressBar1.Value = 0
        Exit Sub
err11:
        disable_timer()
        SetCursorDefault()
        busy = False
        Resume Next

    End Sub

    ''' <summary>
    ''' Fields are set before InitializeComponent. Maximum bounds start at -180 and minimum bounds
    ''' at 180, so the first real coordinate replaces both. The column sorters are attached after
    ''' the list views exist, and ExtractLogos runs last.
    ''' </summary>
    Public Sub New()
        _logData = ""
        curf = ""
        gsx_text = ""
        _recentFiles = New String(7) {}
        parking = ""
        SelectedListIndex = -1
        _stripPattern = """"
        scrntraf = False
        lastClickTime = DateTime.MinValue
        mapid = 0
        not_bold = False
        maxlona = -180.0F
        maxlata = -180.0F
        minlona = 180.0F
        minlata = 180.0F
        planes = New List(Of Plane)()
        wplist = New List(Of Waypoint)()
        InitializeComponent()
        lvwColumnSorter = New ListViewColumnSorter()
        AllFlightsList.ListViewItemSorter = lvwColumnSorter
        lvwFlightsSorter = New ListViewColumnSorter()
        FlightsList.ListViewItemSorter = lvwFlightsSorter
        ExtractLogos()
    End Sub
End Class
