Imports System.IO
Imports System.IO.Compression
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.MapProviders

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Sub roger(ByVal f As Object)

        Dim fname As String = f

        ' The result always goes to this fixed file, which parse_log reads back. f is still the
        ' source read below.
        fname = Application.StartupPath & "\system\tmp.log"
        ' Any error jumps to the end. The old tmp.log is already deleted by then, so the caller
        ' finds no file to read.
        On Error GoTo noo
        If System.IO.File.Exists(fname) = True Then Kill(fname)

        Dim t As String = loadtext(f)

        ' CRLF is listed before LF so a Windows line break gives one split, not an extra empty
        ' line.
        Dim sl() As String = t.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.None)
        Dim il As New List(Of String)

        For i As Integer = 0 To sl.Count - 1
            Dim current As String = sl(i)
            ' Check if current line is a Waypoint
            If current.Contains("[Waypoint") Then
                ' Check if the next two lines exist
                If i + 2 < sl.Count Then
                    Dim nextLine As String = sl(i + 1)
                    Dim lineAfterNext As String = sl(i + 2)
                    ' Check if nextLine starts with "[Player" and lineAfterNext contains "[Waypoint"
                    Dim startsWithPlayer As Boolean = nextLine.StartsWith("[Player")
                    Dim containsWaypoint As Boolean = lineAfterNext.Contains("[Waypoint")
                    ' If both conditions match stacked names, skip them
                    If startsWithPlayer AndAlso containsWaypoint Then
                        'In einem VA Flug kam: "<Player-Name> [Waypoint] [GS Hold(6) ... [Waypoint] ... [Player"   -> soll rausgeworfen werden.
                        i += 2
                        Continue For
                    Else
                        'Irgendwo fehlten beim VA Flug die Waypoints
                        il.Add(current)
                        il.Add(nextLine)
                        il.Add(lineAfterNext)
                        ' The three lines are kept as they are, and the third is not tested again
                        ' as the start of another triple.
                        i += 2
                        Continue For
                    End If
                End If
            End If
            il.Add(current) ' Add non-matching lines to the filtered list
        Next

        ' Remove duplicate lines using a HashSet
        Dim seen As New HashSet(Of String)
        Dim uniqueLines As New List(Of String)
        ' Repeats anywhere in the file are removed, not only neighbouring ones. The first
        ' occurrence and the order are kept, so only the first blank line survives.
        For Each line As String In il
            If Not seen.Contains(line) Then
                seen.Add(line) ' Add to the HashSet if not already present
                uniqueLines.Add(line) ' Add to the output list if it's the first occurrence
            End If
        Next

        File.WriteAllLines(fname, uniqueLines)

noo:
    End Sub

    Public Sub parse_log(ByVal f As String, ByVal aa As Integer)

        Dim rr As Boolean
        On Error GoTo err1

        curf = f 'curr.file
        Dim g As Long
        Dim ls As String
        Dim srch As String
        oldlog = False
        has_map = False

        Label15.ForeColor = Color.Black
        ShowNoPhoto()

        SetCursorWait()
        CheckBox11.ForeColor = Color.Black

        'Sorter für ListViews
        lvwColumnSorter = New ListViewColumnSorter()
        AllFlightsList.ListViewItemSorter = lvwColumnSorter
        lvwFlightsSorter = New ListViewColumnSorter()
        FlightsList.ListViewItemSorter = lvwFlightsSorter

        'Listview for METAR/TAFs
        get_lvcolumns(2)
        get_lvcolumns(3)
        'Listview for Instructions by ATC
        get_lvcolumns(9)
        'Listview for Errors
        get_lvcolumns(7)
        'Listview for Week.log
        get_lvcolumns(10)
        'Listview for Licences
        get_lvcolumns(11)
        'Listview for CPDLC
        get_lvcolumns(13)

        'bat3.4 Logs, add x-waypoints
        roger(curf)
        f = Application.StartupPath & "\system\tmp.log"
        Dim s As String = loadtext(f)

        If s = "" Then SetCursorDefault() : Exit Sub

        ProgressBar1.Value = 10

        _logText = s
        _columnSet = 81
        If InStr(s, "Ground traf") > 0 Then _columnSet = 8
        get_lvcolumns(_columnSet)

        If s = "" Then
            SetCursorDefault()
            Exit Sub
        End If

        g = InStr(s, "Traffic density")
        Dim jj As Integer = 0
        If g = 0 Then
            g = InStr(s, "[Traffic] Settings:")
            ' Skips the 10 characters of "[Traffic] " so the label starts at "Settings:".
            jj = 10
        End If
        ls = "Traffic Density:"
        If g > 0 Then
            ls = Mid(s, g + jj)

            g = InStr(ls, vbLf)
            If g > 0 Then ls = ls.Substring(0, g - 1)
        End If
        Label5.Text = ls


        ' The first letter is left out so both "Available" and "available" match. The Mid below
        ' steps back one character to take it in, and the label line capitalises it.
        g = InStr(s, "vailable liveries")
        ls = "Available liveries"
        If g > 0 Then
            ls = Mid(s, g - 1)
            g = InStr(ls, vbLf)
            If g > 0 Then ls = ls.Substring(0, g - 1)
        End If
        Label20.Text = UCase(ls.Substring(0, 1)) & Mid(ls, 2)

        ProgressBar1.Value = 20

        'OwnCoordinates, Simconnect, ReadySet, SimBrief
        cap(f)

        ListBox4.Items.Clear()

        TextBox3.Text = "Taxi"
        TextBox6.Text = "Taxi"

        'Latest flightplan from Simbrief
        get_latest_simbrief()

        'Flightplan from Simbrief
        get_flight_info(s)

        'Get METARs
        get_metar(s)

        'Coordinates
        g = InStr(LCase(s), "voice key")
        g = InStr(LCase(s), "lat:")
        If g = 0 Then g = InStr(LCase(s), "[time")    ' bat-4.1.0 log exact coordinates

        ' Without coordinates, a log with CPDLC messages still fills its list. Otherwise the user
        ' may open it as text.
        If g = 0 Then
            ProgressBar1.Value = 0
            Call disable_timer()
            srch = get_cpdlc()
            If srch <> "" Then
                add_timeline_rows()
                TabControl1.SelectedIndex = 2   'Insert, bat-4.7.0+
                tabs = 4
                SetCursorDefault()
                Exit Sub
            End If

            g = MsgBox("No Coordinates found." & vbCrLf & vbCrLf & "Check possible Crash Report" & vbCrLf & vbCrLf & "Open file as text?",
                       vbYesNo)
            If g = vbNo Then SetCursorDefault() : Exit Sub
            _logData = s
            f = Application.StartupPath & "\system\1.txt"
            savetext(f, s)
            System.Diagnostics.Process.Start(f)
            SetCursorDefault()
            ProgressBar1.Value = 0
            Exit Sub
        End If
        ' _logData starts at the first coordinate record, at its "[" where it has one ("[lat:" or
        ' "[time"), so calc_route's Split on "[lat" keeps that first position.
        If g > 1 AndAlso Mid(s, g - 1, 1) = "[" Then g -= 1
        _logData = Mid(s, g)
        SetCursorWait()
        s = Replace(s, vbCr, "")
        add_atc_rows(s, rr, aa) 'rr: alle 10 lines, aa: 1=startup
        If oldlog = True Then MsgBox("Old log type no longer supported.")
        add_timeline_rows() 'METAR/TAFs/ATIS

        'messages sent
        If _logData.Length > loglength Then
            add_route_rows()
            loglength = _logData.Length
        End If

        'Startup, etc
        get_issues()

        'What traffic is flying
        traffic_flg(0)

        ProgressBar1.Value = 0

        'if log is opened during flight, otherwise its filled on start
        If tabs = 12 Then get_gsx()

        SetCursorDefault()
        Exit Sub

err1:
        perr = True
        ' A failing statement sets perr and execution goes on with the next one, so later steps
        ' still run after an earlier one fails.
        Resume Next

    End Sub

    ''' <summary>
    ''' Returns altitude and speed joined by a comma, lower-cased. Example: "ALT: 35000, SPD: 280,
    ''' HDG: 90" gives "35000,280". With no speed, or no comma after it, the result is "35000,".
    ''' With no "alt:", or no comma after it, Nothing is returned.
    ''' </summary>
    Public Function get_alt_spd(ByVal s3 As String) As String

        Dim g As Integer
        Dim as1 As String, as2 As String, as3 As String
        g = InStr(LCase(s3), "alt:")
        If g > 0 Then
            ' g + 5 skips "alt:" and the one character after it.
            as1 = Mid(LCase(s3), g + 5)
            g = InStr(as1, ",")
            If g > 0 Then
                as2 = as1.Substring(0, g - 1) & ","
                g = InStr(LCase(s3), "spd:")
                If g > 0 Then
                    as1 = Mid(LCase(s3), g + 5)
                    g = InStr(as1, ",")
                    If g > 0 Then
                        as3 = as1.Substring(0, g - 1)
                        as2 = as2 & as3
                    Else
                        Return as2
                    End If
                End If
                Return as2
            End If
        End If

        Return as2

    End Function


    Public Sub guess_callsign(ByVal s2 As String)

        'add callsign for campaign
        Dim i As Integer
        Dim s3() As String = Split(s2, "[Instruction]")
        If UBound(s3) < 1 Then s3 = Split(s2, vbLf)

        Dim y1 As Boolean
        ' Starting at 1 skips the text before the first "[Instruction]", or the first line. The
        ' first block with one of the words sets callsign to the text before the first comma of
        ' its first line. If none matches, callsign keeps its old value.
        For i = 1 To UBound(s3)
            If InStr(s3(i), "correct") > 0 Then y1 = True
            If InStr(s3(i), "readback") > 0 Then y1 = True
            If InStr(s3(i), "approved") > 0 Then y1 = True
            If InStr(s3(i), "identified") > 0 Then y1 = True
            If InStr(s3(i), "radar") > 0 Then y1 = True
            If y1 = True Then
                Dim xx5() As String = Split(s3(i), vbLf)
                Dim xx() As String = Split(xx5(0), ",")
                callsign = xx(0)
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' A text with "spoken" only stores the ATIS letter in info. For example, "information Bravo."
    ''' gives "Bravo". A later METAR row carries that letter.
    ''' </summary>
    Public Sub list_atis(ByVal s3 As String)

        Dim i As Integer
        s3 = Replace(s3, "..", ".")
        i = InStrRev(s3, "spoken")
        If i > 0 Then
            i = InStr(s3, "information")
            If i > 0 Then
                s3 = Mid(s3, i)
                Dim xx() As String = Split(s3, " ")
                info = xx(1)
                info = Replace(info, ".", "")
            End If
        Else
            'METAR
            i = InStrRev(s3, "METAR")
            If i = 0 Then Exit Sub
            ' Skips "METAR" and the character after it, keeping the report from the last "METAR"
            ' onward.
            s3 = Mid(s3, i + 6)

            'old Lv
            With Me.AtisList
                .Items.Add("ATIS")
                ' Rows are addressed by _atisRowCount, so it must equal the item count of AtisList
                ' before each add.
                .Items(_atisRowCount).SubItems.Add("") 'callsign
                .Items(_atisRowCount).SubItems.Add(info) 'ATIS information
                .Items(_atisRowCount).SubItems.Add("") 'COM1
                .Items(_atisRowCount).SubItems.Add("") 'COM2
                .Items(_atisRowCount).SubItems.Add("") 'altitude
                .Items(_atisRowCount).SubItems.Add(s3) 'ATIS
                _atisRowCount += 1
            End With
        End If

    End Sub
End Class
