' Pulls error reports out of the loaded log or copies the BeyondATC log, fetches an aircraft photo
' by registration from planespotters.net, and turns traffic and "No livery" lines of the loaded
' log into rows of AllFlightsList. Form state ties the handlers together: curf and _logData hold
' the current log, _columnSet and _logVersion decide which parsers may run, and
' TrafficPhotoBitmap, PhotoThumbnailBitmap and LargePhotoBitmap keep the drawn photos. Menu
' handlers first check that a log or route is present, then hand off to get_errors, traffic_flg,
' plot_map or a save dialog. traffic_flg cuts the log into traffic sections and then calls
' no_livery to fill the list.
Imports System.Net
Imports System.IO
Imports System.Security.Cryptography
Imports System.Math
Imports System.Net.Mail
Imports GMap.NET.WindowsForms
Imports GMap.NET
Partial Public Class Form1
    Inherits Form

    ''' <summary>
    ''' With aa = 0, reads file f, builds a numbered list of the text between each " understanding!"
    ''' and the next "Parameter", adds the log from the first "error dialog" (or "crash") up to
    ''' "refreshing", saves it to system\currentlog_error.txt and opens it. With aa = 1 the f
    ''' argument is replaced by the BeyondATC log path and the file is copied to a place the user
    ''' picks. Any exception ends in a message box.
    ''' </summary>
    Sub get_errors(ByVal f As String, ByVal aa As Integer)
        Try
            Dim e, s1, st As String
            Dim ss As String = ""
            If aa = 0 Then
                Dim s() As String
                Dim i, i2 As Integer
                st = loadtext(f)
                s1 = LCase(st)
                ' s(0) is the text before the first marker, so the loop starts at 1. Example: "a
                ' understanding! x Parameter y" gives s(1) = " x Parameter y", cut to " x ", added
                ' as "1)  x ". Pieces without "Parameter" are skipped but still use up their
                ' number.
                s = Split(st, " understanding!")
                For i = 1 To UBound(s)
                    i2 = InStr(s(i), "Parameter")
                    If i2 > 0 Then
                        s(i) = s(i).Substring(0, i2 - 1)
                        ss = ss & i & ") " & s(i)
                    End If
                Next
                ' The search runs on the lowercased copy but the position is applied to st, which
                ' works because LCase keeps the length.
                i = InStr(s1, "error dialog")
                If i = 0 Then i = InStr(s1, "crash")
                If i = 0 Then
                    MsgBox("Contains no error report")
                    Exit Sub
                End If
                f = Application.StartupPath & "\system\currentlog_error.txt"
                ' Mid is 1-based, so st now starts exactly at the matched phrase.
                st = Mid(st, i)
                i = InStr(LCase(st), "refreshing")
                If i > 0 Then st = st.Substring(0, i - 1)
                st = ss & st
                savetext(f, st)
                Process.Start(f)
            Else
                f = "BeyondATC.log"
                If pthbatc = "" Then pthbatc = get_pthbatc()
                ' The BeyondATC log is found by swapping "player" for "BeyondATC" in the cached
                ' pthbatc path, which get_pthbatc fills only when still empty.
                f = Replace(pthbatc, "player", "BeyondATC")
                If f = "" Or Dir(f) = "" Then
                    MsgBox("Cannot find " & f)
                    Exit Sub
                End If
                With SaveFileDialog1
                    .Title = "Save BeyondATC Log"
                    .Filter = "Beyond ATC Logs| *.log"
                    .FileName = ftrim(f, 1)
                    .InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                    .OverwritePrompt = True
                    .AddExtension = True
                End With
                If SaveFileDialog1.ShowDialog = DialogResult.OK Then
                    e = SaveFileDialog1.FileName
                    If e = "" Then Exit Sub
                    ' Overwrite is allowed here because the dialog already asked the user
                    ' (OverwritePrompt).
                    IO.File.Copy(f, e, True)
                End If
            End If
        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Needs a loaded log in curf; otherwise get_errors would read an empty path.
    ''' </summary>
    Private Sub CurrentLogToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CurrentLogToolStripMenuItem.Click
        If curf = "" Then
            MsgBox("No log loaded")
            Exit Sub
        End If
        get_errors(curf, 0)
    End Sub
    Private Sub Form1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        ' Backspace sets backspaced.
        If e.KeyChar = vbBack Then
            backspaced = True
        End If
    End Sub
    ''' <summary>
    ''' Redraws the map only once symalt has a value.
    ''' </summary>
    Private Sub CheckBox6_MouseUp(sender As Object, e As MouseEventArgs) Handles CheckBox6.MouseUp
        If symalt = "" Then Exit Sub
        plot_map(True)
    End Sub
    ''' <summary>
    ''' Empties all eight recent-file slots and blanks the matching menu texts.
    ''' </summary>
    Private Sub ClearAllToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ClearAllToolStripMenuItem.Click
        Try
            Dim i As Integer
            For i = 0 To 7
                _recentFiles(i) = ""
            Next
            Men1ToolStripMenuItem.Text = _recentFiles(0)
            Men2ToolStripMenuItem.Text = _recentFiles(1)
            Men3ToolStripMenuItem.Text = _recentFiles(2)
            Men4ToolStripMenuItem.Text = _recentFiles(3)
            Men5ToolStripMenuItem.Text = _recentFiles(4)
            Men6ToolStripMenuItem.Text = _recentFiles(5)
            Men7ToolStripMenuItem.Text = _recentFiles(6)
            Men8ToolStripMenuItem.Text = _recentFiles(7)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub BeyondATClogToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BeyondATClogToolStripMenuItem.Click
        ' aa = 1 makes get_errors ignore the file name passed here and build the path from
        ' pthbatc.
        get_errors("Beyondatc.log", 1)
    End Sub
    Private Sub TrafficAtDepartureToolStripMenuItem_Click(sender As Object, e As EventArgs)
        ' Logs with column set 81 are refused, as the message says traffic exists only in older
        ' logs.
        If _columnSet = 81 Then
            MsgBox("Traffic only in older logs")
            Exit Sub
        End If
        traffic_flg(0)
    End Sub
    ''' <summary>
    ''' aa = 0 splits the log on "Ground traffic" and cuts each section at "Arrival traffic"; aa = 1
    ''' does the reverse. Each section is also cut at "Traffic Spawner:x", sections mentioning
    ''' "removed" are skipped, and no_livery then fills the flight list. The wait cursor is reset
    ''' after the Try, so it also comes back when an exception is swallowed.
    ''' </summary>
    Sub traffic_flg(ByVal aa As Integer)
        If curf = "" Then
            MsgBox("No data")
            Exit Sub
        End If
        Try
            Dim s() As String
            Dim dt1 As String = _logData
            Dim i As Integer
            Dim ss1 As String = ""
            Dim ss As String
            SetCursorWait()

            Dim ss2 As Long

            ' Cutting at "WebSocket Server stopped" and then at "Memory Statistics" keeps shutdown
            ' text out of the last section; the second search runs on the already shortened text.
            ss2 = InStr(dt1, "WebSocket Server stopped")
            If ss2 > 0 Then dt1 = dt1.Substring(0, ss2 - 1)
            ss2 = InStr(dt1, "Memory Statistics")
            If ss2 > 0 Then dt1 = dt1.Substring(0, ss2 - 1)
            ' Lets the form repaint so the wait cursor shows before the splitting starts.
            Application.DoEvents()
            Application.DoEvents()
            If aa = 1 Then
                s = Split(dt1, "Arrival traffic")
                ss = "Ground traffic"
            Else
                s = Split(dt1, "Ground traffic")
                ss = "Arrival traffic"
            End If

            ' s(0) holds the text before the first section header and is skipped.
            For i = 1 To UBound(s)
                ss2 = InStr(s(i), ss)
                If ss2 > 0 Then s(i) = s(i).Substring(0, ss2 - 1)
                ss2 = InStr(s(i), "Traffic Spawner:x")
                If ss2 > 0 Then s(i) = s(i).Substring(0, ss2 - 1)
                ss2 = InStr(s(i), "removed")
                If ss2 > 0 Then Continue For

                Select Case aa
                    Case 0
                        ss1 = ss1 & parsetraf(s(i), aa) & vbCrLf
                    Case 1
                        ss1 = ss1 & parsetraf(s(i), aa) & vbCrLf
                End Select
            Next
            no_livery()
        Catch ex As Exception
        End Try
        SetCursorDefault()
    End Sub
    ''' <summary>
    ''' Loads the planespotters.net page for reg, finds the first img tag whose https address
    ''' contains reg, downloads that image and draws it by aa: 0 into PictureBox5, 1 into
    ''' PictureBox6, 2 into PictureBox8. Only the first matching image is used. reg2 keeps the last
    ''' registration asked for.
    ''' </summary>
    Sub show_pic(ByVal aa As Integer, ByVal reg As String)
        Dim it As Integer
        Dim sa() As String
        Dim ss2 As Long
        Dim m As Single = 0.0
        Dim mm As Long
        Dim client As New WebClient()

        ' Any failing statement jumps to L2, whose Resume Next carries on with the statement after
        ' the one that failed.
        On Error GoTo L2
        Dim f As String
        Dim b() As Byte
        reg2 = reg
        Dim bc As New Bitmap(100, 100)
        Dim ms As System.IO.MemoryStream


        Dim url2, urz As String

        url2 = "https://www.planespotters.net/photos/reg/" & reg
        ' A blank registration shows the no-photo placeholder and stops before any request is
        ' made.
        If Trim(reg) = "" Then
            MsgBox("Registration unavailable.")
            ShowNoPhoto()
            client.Dispose()
            Exit Sub
        End If

        SetCursorWait()
        Dim ms2 = CreateObject("ADODB.Stream")
        Dim request = CreateObject("Microsoft.XMLHTTP")
        With request
            ' False makes the request synchronous, so send blocks until the page has arrived.
            .Open("GET", url2, False)
        End With
        Application.DoEvents()
        request.send
        Application.DoEvents()
        ' Only a 200 response is parsed; any other status shows the placeholder.
        If Err.Number = 0 And request.Status = 200 Then
            ms2.Type = 1
            ms2.Open
            ms2.Write(request.ResponseBody)
            f = request.responseText
            sa = Split(f, "<img ")
            ' Fewer than two pieces means the page has no img tag at all.
            If UBound(sa) < 1 Then
                SetCursorDefault()
                ShowNoPhoto()
                client.Dispose()
                Exit Sub
            End If

            SetCursorWait()
            For it = 1 To UBound(sa)
                ss2 = InStr(sa(it), "</div")
                If ss2 > 0 Then
                    sa(it) = sa(it).Substring(0, ss2 - 1)
                    ss2 = InStr(sa(it), "https")
                    If ss2 > 0 Then
                        sa(it) = Mid(sa(it), ss2)
                        ss2 = InStr(sa(it), """")
                        If InStr(sa(it), reg) = 0 Then ss2 = 0
                        If ss2 > 0 Then
                            sa(it) = sa(it).Substring(0, ss2 - 1)
                            urz = sa(it)
                            b = client.DownloadData(urz)
                            ms = New MemoryStream(b)
                            bc = System.Drawing.Image.FromStream(ms)
                            Application.DoEvents()

                            Select Case aa
                                Case 0
                                    ' m is the width ratio and mm the height that keeps the
                                    ' aspect. Example: a 1200x800 photo in a 300-wide box gives m
                                    ' = 4 and mm = 200, so the bitmap is 300x200 and sca is 1.
                                    m = bc.Width / PictureBox5.Width
                                    ' A zero-width image would make m zero and the next division
                                    ' fail, so m falls back to 1.
                                    If m = 0 Then m = 1
                                    mm = bc.Height / m
                                    Dim formGraphic As Graphics = Me.CreateGraphics()
                                    TrafficPhotoBitmap = New Bitmap(PictureBox5.Width, mm, formGraphic)
                                    formGraphic.Dispose()
                                    Dim oGraphic3 As Graphics = Graphics.FromImage(TrafficPhotoBitmap)
                                    Dim sca As Single = PictureBox5.Width / TrafficPhotoBitmap.Width
                                    oGraphic3.DrawImage(bc, New Rectangle(0, 0, TrafficPhotoBitmap.Width * sca,
                                                TrafficPhotoBitmap.Height * sca))
                                    oGraphic3.Dispose()
                                    ' The box grows or shrinks to the scaled photo height so
                                    ' nothing is cut off or padded.
                                    PictureBox5.Height = TrafficPhotoBitmap.Height * sca
                                    PictureBox5.Refresh()
                                Case 1
                                    ' Same sizing as mode 0, for the thumbnail box; the image is
                                    ' decoded a second time from ms for drawing.
                                    m = bc.Width / PictureBox6.Width
                                    If m = 0 Then m = 1
                                    mm = bc.Height / m
                                    PhotoThumbnailBitmap = New Bitmap(PictureBox6.Width, mm, Me.CreateGraphics())
                                    Dim oGraphic2 As Graphics = Graphics.FromImage(PhotoThumbnailBitmap)
                                    Dim sca As Single = PictureBox6.Width / PhotoThumbnailBitmap.Width
                                    oGraphic2.DrawImage(System.Drawing.Image.FromStream(ms), New Rectangle(0, 0, PhotoThumbnailBitmap.Width * sca,
                                                PhotoThumbnailBitmap.Height * sca))
                                    PictureBox6.Height = PhotoThumbnailBitmap.Height * sca
                                    PictureBox6.Refresh()
                                Case 2
                                    ' Mode 2 takes its aspect from PictureBox6's current size,
                                    ' which mode 1 sets. Example: a 300x200 thumbnail and a
                                    ' 600-high PictureBox1 give m = 1/3, so PictureBox8 becomes
                                    ' 900x600.
                                    If PictureBox1.Height > PictureBox6.Height Then
                                        PictureBox8.Height = PictureBox1.Height
                                        m = PictureBox6.Height / PictureBox1.Height
                                        PictureBox8.Width = PictureBox6.Width / m
                                        PictureBox8.Top = PictureBox1.Top + (PictureBox1.Height - PictureBox8.Height) / 2
                                    Else
                                        ' When PictureBox1 is not taller, the scale comes from
                                        ' PictureBox1's height over the photo height instead.
                                        m = PictureBox1.Height / bc.Height
                                        PictureBox8.Width = PictureBox6.Width / m
                                        PictureBox8.Top = Me.Height - PictureBox1.Height - 20
                                    End If
                                    If m = 0 Then m = 1

                                    ' The box is hidden while it is moved and redrawn, then shown
                                    ' at 276.
                                    PictureBox8.Visible = False
                                    PictureBox8.Left = PictureBox1.Left + (PictureBox1.Width - PictureBox8.Width) / 2
                                    ' This overrides the Top set above and bottom-aligns
                                    ' PictureBox8 inside PictureBox1's area.
                                    PictureBox8.Top = PictureBox1.Top + PictureBox1.Height - PictureBox8.Height
                                    LargePhotoBitmap = New Bitmap(PictureBox8.Width, PictureBox8.Height)
                                    Dim oGraphic8 As Graphics = Graphics.FromImage(LargePhotoBitmap)
                                    oGraphic8.DrawImage(bc, New Rectangle(0, 0, LargePhotoBitmap.Width,
                                                LargePhotoBitmap.Height))
                                    oGraphic8.Dispose()
                                    PictureBox8.Refresh()
                                    PictureBox8.Visible = True
                            End Select
                            bc.Dispose()
                            ' Leaves the loop after the first image drawn.
                            GoTo L1
                        End If
                    End If
                End If
            Next
L1:

        Else
            ShowNoPhoto()
        End If
        ' Releases the COM objects and the WebClient on the success and not-found paths alike.
        ms2 = Nothing
        request = Nothing
        client.Dispose()
        SetCursorDefault()
        Exit Sub
L2:
        Resume Next
    End Sub

    ''' <summary>
    ''' Turns one traffic section into a comma-separated record starting with "#". Returns "" when a
    ''' marker is missing or an exception occurs.
    ''' </summary>
    Function parsetraf(ByVal ss As String, ByVal aa As Integer) As String
        parsetraf = ""
        '1) Red Eye (Airline AAL2450) departing from KSLC RW 34L with livery  for an IFR flight to KLAX, cruising FL 45
        '2) departing from KSLC therefore removed 
        '3) Delta Air Lines Boeing B77W was seen arriving at KLAX 25L with illegal parking at RW:y10 after an IFR flight from KSLC 34L. at its gate.
        '1) The plane with liv 262 and rf 262 with liv Pacific Southwest Airways (Airline PSA1817), id 1373286 and type x is heading to KFAR destination at 2-31-11 remaining distance: 164 NM, and cruising FL 46
        '2) The plane with liv 262 and reg N325UA is heading to KSLC destination at 0-24-7 remaining distance: 645 NM, and cruising FL 200
        '3) The plane with liv Alaska Airlines and reg N645AS is heading to KFAT  destination at 0-6-42 remaining distance: 131 NM, and cruising FL 28
        Try
            Dim sf, sf2 As String
            Dim i As Integer
            Select Case aa
                Case 1
                    ' Trace for the second sample above: the first field is "The plane ", "with
                    ' liv " (9 characters) is skipped, the second field is "262 and reg N325UA is
                    ' ", and after "heading to" the rest up to "remaining" is " KSLC destination
                    ' at 0-24-7 ".
                    i = InStr(ss, "with liv")
                    If i = 0 Then Exit Function
                    sf = ss.Substring(0, i - 1)
                    sf2 = "#" & sf & ","
                    ss = Mid(ss, i + 9)
                    i = InStr(ss, "heading to")
                    If i = 0 Then Exit Function
                    sf = ss.Substring(0, i - 1)
                    sf2 = sf2 & sf & ","
                    ss = Mid(ss, i + 10)
                    i = InStr(ss, "remaining")
                    If i = 0 Then Exit Function
                    ss = ss.Substring(0, i - 1)

                    ss = Replace(ss, "destination", "")
                    ss = Replace(ss, "complete", "")
                    Dim sa() As String

                    ' With "destination" removed, splitting on "-" gives " KSLC  at 0", "24" and
                    ' "7 ", so the record ends ", KSLC  at 0,24,7 ". Fewer than two dashes makes
                    ' sa(1) or sa(2) throw, and the function returns "".
                    sa = Split(ss, "-")
                    sf2 = sf2 & sa(0) & "," & sa(1) & "," & sa(2)
                    parsetraf = sf2
                Case 0
                    i = InStr(ss, "with ")
                    If i = 0 Then Exit Function
                    sf = ss.Substring(0, i - 1)
                    ' The first five characters of the text before "with " are dropped.
                    sf = Mid(sf, 6)
                    sf2 = "#" & sf & ","
                    ss = Mid(ss, i + 5)
                    i = InStr(ss, "at its")
                    If i = 0 Then Exit Function
                    sf = ss.Substring(0, i - 1)
                    sf2 = sf2 & sf & ","
                    ' Skips 13 characters starting at "at its".
                    ss = Mid(ss, i + 13)
                    ' When the rest contains "ation", that text is removed and the remainder goes
                    ' in a later field, after an empty one; otherwise it becomes the third field.
                    If InStr(ss, "ation") > 0 Then
                        ss = Replace(ss, "ation", "")
                        sf2 = sf2 & "," & ss
                    Else
                        sf2 = sf2 & ss & ","
                    End If
                    parsetraf = sf2
            End Select

        Catch ex As Exception
        End Try
    End Function
    Private Sub TrafficAtDestinationToolStripMenuItem_Click(sender As Object, e As EventArgs)
        ' Same column-set check as the departure handler, then reads arrival sections.
        If _columnSet = 81 Then
            MsgBox("Traffic only in older logs")
            Exit Sub
        End If
        traffic_flg(1)
    End Sub
    Private Sub ToolStripMenuItem8_Click(sender As Object, e As EventArgs)
        ' Replots only when the latest SimBrief plan loaded and both SimBriefWaypoints and wpbat
        ' are filled; ticking CheckBox4 makes that route part of the plot.
        If get_latest_simbrief() = True Then
            If SimBriefWaypoints = "" Or wpbat = "" Then Exit Sub
            CheckBox4.Checked = True
            plot_map(True)
        End If
    End Sub
    ''' <summary>
    ''' Saves the FSLTL route text in logdat as an .fsrt file, opening in the logs folder below the
    ''' program.
    ''' </summary>
    Private Sub ToolStripMenuItem9_Click(sender As Object, e As EventArgs)
        If logdat = "" Then
            MsgBox("No FSLTL route found")
            Exit Sub
        End If
        Dim fn As String = Application.StartupPath & "\logs"
        Try
            ' Dir with the Directory attribute returns "" when the folder is absent, so the folder
            ' is created before the dialog points at it.
            If Dir(fn, FileAttribute.Directory) = "" Then CreateFolder(fn)

            With SaveFileDialog1
                .Title = "Save Route"
                .Filter = "FSLTL Route Files| *.fsrt"
                .FileName = "*.fsrt"
                .InitialDirectory = Application.StartupPath & "\logs"
                .OverwritePrompt = True
                .AddExtension = True
            End With
            If SaveFileDialog1.ShowDialog = DialogResult.OK Then
                fn = SaveFileDialog1.FileName
                If fn = "" Then Exit Sub
                File.WriteAllText(fn, logdat)
            End If
        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        End Try
    End Sub
    Private Sub CheckBox7_MouseUp(sender As Object, e As MouseEventArgs)
        get_traffic(0)
    End Sub
    Private Sub AllFlightsList_DoubleClick(sender As Object, e As EventArgs) Handles AllFlightsList.DoubleClick
        Dim i0 As Integer = -1
        Try
            Dim i As Integer
            With AllFlightsList
                ' Finds the first selected row, then clears the selection.
                For i = 0 To .Items.Count - 1
                    If .Items(i).Selected Then
                        i0 = i
                        Exit For
                    End If
                Next
                .SelectedItems.Clear()
            End With
            If i0 < 0 Then Exit Sub
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' With "time:" present, takes the text after it up to the first "]" or an earlier ",", trims
    ''' it and drops everything up to the first space. Example: "[time: d1 12:03:04]" yields
    ''' "12:03:04".
    ''' </summary>
    Function get_time(ByVal s2 As String) As String ' time part of record
        Dim i As Integer
        Dim ss As String = ""
        i = InStr(s2, "time:")
        If i > 0 Then
            Dim ss2 As String
            ss = Mid(s2, i + 5)
            i = InStr(ss, "]")
            Dim j As Integer
            j = InStr(ss, ",")
            ' When "]" is missing, i stays 0, the comma test fails, and the whole rest is kept.
            If j > 0 And j < i Then i = j
            If i > 0 Then
                ss = ss.Substring(0, i - 1)
            End If
            ss = Trim(ss)
            ' With no space InStr gives 0, so Mid starts at 1 and keeps the whole string.
            ss2 = Mid(ss, InStr(ss, " ") + 1)
            ss = ss2
        Else
            Dim sx() As String
            ' Without "time:", the third space-separated word of the first comma field is used;
            ' that field needs at least three words.
            sx = Split(s2, ",")
            If InStr(sx(0), " ") > 0 Then
                Dim sa() As String
                sa = Split(sx(0), " ")

                ss = sa(2) 'Time in sim
            End If
        End If
        get_time = ss
    End Function
    ''' <summary>
    ''' For log version 1 only, splits the log on "No livery", keeps the first line of each piece,
    ''' and adds a row for each piece that names a "type": aircraft type, first word, phase and a
    ''' location text. Errors go to L0, which resumes at the next statement.
    ''' </summary>
    Sub no_livery()
        Dim it As Integer
        On Error GoTo L0
        Dim s() As String
        Dim i As Integer
        Dim n As String
        Dim i2 As Integer
        Dim phase As Integer
        Dim si() As String
        i2 = InStr(_logData, vbCrLf)
        If i2 > 0 Then
            s = Split(_logData, vbCrLf)
        Else
            s = Split(_logData, vbLf)
        End If
        If _logVersion = 1 Then
            ' it counts the rows added here and indexes the new item, so rows line up only when
            ' the list is empty when adding starts.
            get_lvcolumns(8)
            i2 = InStr(_logData, "No livery")
            If i2 > 0 Then
                s = Split(_logData, "No livery")
                For i = 1 To UBound(s)
                    n = s(i)

                    n = Replace(n, "found for", "")
                    i2 = InStr(n, vbLf)
                    If i2 > 0 Then
                        n = Trim(n.Substring(0, i2 - 1))
                    End If
                    phase = -1
                    ' The keywords are checked in order and each match cuts n further, so the last
                    ' one found sets the phase. Example: "N1 departing KSLC type B738" becomes
                    ' "KSLC type B738" with phase 0, giving the row B738, KSLC, Departing.
                    i2 = InStr(n, "departing")
                    If i2 > 0 Then
                        n = Mid(n, i2 + 9)
                        phase = 0
                    End If
                    i2 = InStr(n, "traffic")
                    If i2 > 0 Then
                        n = Mid(n, i2 + 7)
                        phase = 1
                    End If
                    i2 = InStr(n, "arriving")
                    If i2 > 0 Then
                        n = Mid(n, i2 + 8)
                        phase = 2
                    End If
                    n = Trim(n)
                    si = Split(n, " ")

                    Dim fi() As String
                    Dim n2 As String
                    If InStr(n, "type") > 0 Then
                        n2 = Trim(Mid(n, InStr(n, "type") + 5))

                        fi = Split(n2, " ")
                        AllFlightsList.Items.Add(fi(0))
                        AllFlightsList.Items(it).SubItems.Add(si(0))
                        ' The location text is the part after "from", replaced by the part after
                        ' "heading", replaced by the part from " at", whichever is found last.
                        i2 = InStr(n, "from")
                        If i2 > 0 Then
                            n2 = Mid(n, i2 + 5)
                        End If
                        i2 = InStr(n, "heading")
                        If i2 > 0 Then
                            n2 = Mid(n, i2 + 8)
                        End If
                        i2 = InStr(n, " at")
                        If i2 > 0 Then
                            n2 = Mid(n, i2)
                        End If
                        If phase = 0 Then n = "Departing"
                        If phase = 1 Then n = "Enroute"
                        If phase = 2 Then n = "Arriving"
                        AllFlightsList.Items(it).SubItems.Add(n)
                        AllFlightsList.Items(it).SubItems.Add(n2)
                        it = it + 1
                    Else
                        Continue For
                    End If
                Next
            End If
        End If
        Exit Sub
L0:
        Resume Next
    End Sub
End Class
