' Turns the flight log text and the message list into route data for the map and the route table.
' calc_route cuts the raw log in _logData to the leg chosen by its mode and splits it into
' position records. It packs them into the '#'-separated strings wpbat and whbat, and sets the map
' centre, last position, heading and zoom. add_route_rows copies qualifying AtisList rows into
' RouteList and the parallel wplist, and get_atis pulls an airport name and METAR text out of one
' message. clear_cache empties the GMap.NET tile cache on disk, and state passes between these
' methods and the rest of Form1 through form fields rather than parameters.
Imports MelleDor.Form1
Imports GMap.NET
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Management.Instrumentation
Imports System.Threading
Imports GMap.NET.MapProviders
Imports System.Data.SqlClient
Imports System.Globalization
Imports Microsoft.Win32


Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports System.Drawing
Imports System.Drawing.Drawing2D


Partial Public Class Form1
    Inherits Form

    ''' <summary>
    ''' Parses _logData into route strings for mode aa and returns False when the chosen leg or its
    ''' position records cannot be found. Modes 0 and 5 use the whole log, 1 starts near the first
    ''' approach, arrival or descent text, and 4 starts at the first descent. Modes 3 and 6 keep the
    ''' part before descent and before the last climb. Modes below 4 attach instruction text to each
    ''' record, while 4 and above get bare positions.
    ''' </summary>
    Public Function calc_route(ByVal aa As Byte) As Boolean

        Dim s1 As String
        Dim x1 As String
        Dim s() As String
        Dim y1 As Integer
        Dim x As Integer
        Dim y As Integer
        Dim z As Integer
        Dim s9 As String = ""
        Dim lon1 As Single
        Dim alt1 As Single
        Dim maxlat As Single = -180
        Dim minlat As Single = 180
        Dim maxlon As Single = -180
        Dim minlon As Single = 180
        Dim avlat As Single = 0
        Dim imnm As Boolean
        Dim ss() As String
        Dim cin As String
        Dim cin1() As String
        Dim s7 As String
        Dim s3 As String = ""

        ' An empty log is not a failure: the function returns True without touching any route
        ' field.
        calc_route = True
        If _logData = "" Then Exit Function
        ' Any runtime error below jumps to err, which disables the timer and resumes at the next
        ' statement, so a bad record skips a step rather than aborting the parse.
        On Error GoTo err

        s1 = _logData

        If _newFlight = True And curspd > 100 Then enroute = -1

        ' Any current speed above 100 marks the flight as en route (-1), whether or not it is new.
        If curspd > 100 Then enroute = -1


        Select Case aa
            Case 0, 5

            Case 1
                x = InStr(s1, " Approach")
                If x = 0 Then x = InStr(s1, "Arrival")
                If x = 0 Then x = InStr(s1, "desce")
                If x > 0 Then

                    ' Backs up to the "[" before the arrival keyword and 10 characters further (at
                    ' most to the start of the log), so the position record just before it is
                    ' included.
                    alt1 = InStrRev(s1, "[", x)
                    If alt1 > 0 Then
                        s1 = Mid(s1, Math.Max(alt1 - 10, 1))
                    Else
                        s1 = Mid(s1, x)
                    End If

                Else
                    ' Mode 1 is the only mode that tells the user when its starting keyword is
                    ' missing; mode 4 fails silently.
                    MsgBox("Arrival Not found")
                    calc_route = False
                    Exit Function
                End If
            Case 4
                x = InStr(s1, "desce")
                If x > 0 Then
                    s1 = Mid(s1, x)
                Else
                    calc_route = False
                    Exit Function
                End If

            Case 3, 6
                x = InStr(s1, "desce")
                ' Substring(0, x) with InStr's 1-based x keeps everything before the first descent
                ' text plus its first character; the same cut at the last climb then drops that
                ' climb and everything after it.
                If x > 0 Then s1 = s1.Substring(0, x)

                y = InStrRev(s1, "climb")
                If y > 0 Then s1 = s1.Substring(0, y)
        End Select


        ' Records are split on '[lat' when present, else on bare 'lat'. Only logs with neither are
        ' split on '[time', and imnm then selects the time-based field layout below.
        If InStr(s1, "[lat") > 0 Then

            s = Split(s1, "[lat")
            imnm = False

        Else

            If InStr(s1, "lat") > 0 Then

                s = Split(s1, "lat")


            Else
                s = Split(s1, "[time")
                imnm = True

            End If
        End If

        ' Piece 0 is the text before the first marker, so fewer than two pieces means there is no
        ' position record at all.
        If UBound(s) < 1 Then
            calc_route = False
            Exit Function
        End If

        ' Starts at 1 to skip that leading text. Only pieces containing both 'lon:' and 'lastfix'
        ' contribute; a piece without 'lastfix' is passed over.
        For x = 1 To UBound(s)

            If s(x).Contains("lon:") Then

                y = InStr(LCase(s(x)), "lastfix")

                If y = 0 Then

                    y = InStr(LCase(s(x)), "lastfix")

                Else

                    If y > 0 Then

                        ' The coordinate part before 'lastfix' is kept with its 'lon' and 'alt'
                        ' labels removed, leaving comma-separated numbers that the field loops
                        ' below index by position.
                        x1 = s(x).Substring(0, y - 1)
                        x1 = Replace(x1, "lon", "")
                        x1 = Replace(x1, "alt", "")

                        s9 = s9 & x1

                    Else

                    End If

                    s(x) = Mid(s(x), y + 3)

                    ' Instruction text follows '[Instruction]' (13 characters) or, failing that,
                    ' 'Voice Key' (9 characters); each Mid skips exactly the marker.
                    z = InStr(s(x), "[Instruction]")

                    If z = 0 Then
                        z = InStr(s(x), "Voice Key")
                        If z > 0 Then s(x) = Mid(s(x), z + 9)
                    Else
                        s(x) = Mid(s(x), z + 13)
                    End If

                    ' s7 becomes 'XXX' only when neither marker was found, tagging the record as
                    ' having no instruction. A record with no marker and no line feed ends the
                    ' whole loop.
                    s7 = "XXX"
                    If z = 0 Then
                        z = InStr(s(x), vbLf)
                    Else
                        s7 = ""
                    End If


                    If z = 0 Then Exit For

                    If aa < 4 Then

                        ' For modes below 4, the instruction is cut at its first line feed and
                        ' blanked if it mentions the transponder. It is appended after a '£' so
                        ' later code can split the position from the text.
                        z = InStr(s(x), vbLf)
                        If z > 0 Then s(x) = s(x).Substring(0, z - 1)
                        If InStr(s(x), "transponder") > 0 Then s(x) = ""

                        s9 = s9 & "£" & s7 & s(x) & vbCrLf

                        y1 = y1 + 1

                    Else

                        s9 = s9 & vbCrLf
                        y1 = y1 + 1

                    End If

                    If InStr(s9, "transponder") > 0 Then MsgBox(s(x))
                    ' The counter caps the output at 101 records.
                    If y1 > 100 Then Exit For

                End If

            End If

        Next

        ' Removing labels and every colon turns, for example, 'lat:51.2' into '51.2'; colons
        ' inside instruction text are lost too.
        s9 = Replace(s9, "lat:", "")
        s9 = Replace(s9, ":", "")

        s9 = Replace(s9, "spd ", "")

        ' imnm is Boolean and True compares equal to -1 here, so this branch handles only logs
        ' split on '[time'. Fields 1 to 5 are lat, lon, altitude, heading and speed, and field 0
        ' is a prefix whose second space-separated word becomes the label.
        If imnm = -1 Then
            whbat = ""

            wpbat = ""
            s9 = Replace(s9, "hdg ", "")

            s = Split(s9, vbCr)

            For x = 0 To UBound(s)

                ss = Split(s(x), ",")

                ' At least six fields are needed because speed is field 5.
                If UBound(ss) > 4 Then


                    If dec_(ss(1)) < minlat Then minlat = dec_(ss(1))
                    If dec_(ss(1)) > maxlat Then maxlat = dec_(ss(1))
                    If dec_(ss(2)) < minlon Then minlon = dec_(ss(2))
                    If dec_(ss(2)) > maxlon Then maxlon = dec_(ss(2))

                    If dec_(ss(3)) > maxh Then maxh = dec_(ss(3))
                    ' For mode 3, lon1 and avlat keep the first record's latitude and longitude,
                    ' despite their names; they later become plat and plon.
                    If aa = 3 And avlat = 0 Then
                        avlat = dec_(ss(2))
                        lon1 = dec_(ss(1))

                    End If

                    cin1 = Split(s(x), "£")

                    If UBound(cin1) > 0 Then
                        cin = cin1(1)

                    Else
                        cin = ""
                    End If

                    cin1 = Split(ss(0), " ")

                    If UBound(cin1) > 0 Then
                        s3 = cin1(1)

                    Else

                        s3 = ""

                    End If

                    ' Each wpbat record is lat£lon£alt£speed£label£instruction followed by '#',
                    ' while whbat keeps only lat,lon,alt,speed#. Int drops the fractional part of
                    ' the speed.
                    wpbat = wpbat & nocoms(ss(1)) & "£" & nocoms(ss(2)) & "£" & nocoms(ss(3)) & "£" & nocoms(Int(ss(5))) & "£" & s3 & "£" & cin & "#"

                    ' plat, plon and plang are overwritten on every record, so after the loop they
                    ' hold the last one.
                    plang = dec_(ss(4))
                    plat = dec_(ss(1))
                    plon = dec_(ss(2))

                    If s(x) <> "" Then

                        If UBound(ss) > 4 Then


                            whbat = whbat & nocoms(ss(1)) & "," & nocoms(ss(2)) & "," & nocoms(ss(3)) & "," & nocoms(Int(ss(5))) & "#"

                        End If



                    End If

                End If

            Next
            ' ss still holds the last line split inside the loop; when it has enough fields, the
            ' last position is set again from it.
            If UBound(ss) > 3 Then

                ss(3) = Mid(ss(4), 5)
                plang = dec_(ss(4))
                plat = dec_(ss(1))
                plon = dec_(ss(2))

            End If

        Else

            ' Here records are split on CrLf with fields lat, lon, alt, heading text, speed and
            ' trailing label text.
            s = Split(s9, vbCrLf)
            ' Full waypoint strings are built for modes below 4 or while the timer runs. Otherwise
            ' only whbat is built, and the function returns before the map centre and zoom are
            ' touched.
            If aa < 4 Or Timer1.Enabled = True Then

                wpbat = ""
                maxh = 0

                For x = 0 To UBound(s)

                    If s(x) <> "" Then
                        ss = Split(s(x), ",")
                        If UBound(ss) > 3 Then

                            ' Records with a zero latitude or longitude are left out of both the
                            ' bounds and wpbat.
                            If (ss(0) <> 0 And ss(1) <> 0) Then

                                If dec_(ss(0)) < minlat Then minlat = dec_(ss(0))
                                If dec_(ss(0)) > maxlat Then maxlat = dec_(ss(0))
                                If dec_(ss(1)) < minlon Then minlon = dec_(ss(1))
                                If dec_(ss(1)) > maxlon Then maxlon = dec_(ss(1))

                                If dec_(ss(2)) > maxh Then maxh = dec_(ss(2))

                                If aa = 3 And avlat = 0 Then
                                    avlat = dec_(ss(1))
                                    lon1 = dec_(ss(0))

                                End If

                                cin1 = Split(s(x), "£")
                                If UBound(cin1) > 0 Then
                                    cin = cin1(1)

                                Else
                                    cin = ""

                                End If

                                ' Spaces in the instruction become '%' so they survive the space
                                ' removal on wpbat and are restored at the end.
                                cin = Replace(cin, " ", "%")

                                ' The label is the text after 'day' plus one more character, taken
                                ' from field 6, or from field 5 when field 6 lacks 'day'. If the
                                ' whole line contains 'day', the label is instead taken from the
                                ' line up to the next '£', and it is empty when no '£' follows.
                                s3 = ss(6)

                                If InStr(s3, "day") = 0 Then s3 = ss(5)

                                cin1 = Split(s3, "£")
                                s3 = cin1(0)
                                z = InStr(s3, "day")

                                If z > 0 Then s3 = Mid(s3, z + 4)
                                z = InStr(s(x), "day")

                                If z > 0 Then

                                    s3 = Mid(s(x), z + 4)
                                    z = InStr(s3, "£")
                                    If z > 0 Then s3 = s3.Substring(0, z - 1) Else s3 = ""

                                End If

                                wpbat = wpbat & ss(0) & "£" & ss(1) & "£" & ss(2) & "£" & nocoms(Int(ss(4))) & "£" & s3 & "£" & cin & "#"

                            End If

                        End If

                    End If

                Next
                ' While the timer runs, whbat is rebuilt from the same records, including those
                ' with zero coordinates.
                If Timer1.Enabled = True Then

                    whbat = ""
                    For x = 0 To UBound(s)

                        If s(x) <> "" Then

                            ss = Split(s(x), ",")

                            If UBound(ss) > 3 Then

                                whbat = whbat & nocoms(ss(0)) & "," & nocoms(ss(1)) & "," & nocoms(ss(2)) & "," & nocoms(Int(ss(4))) & "#"

                            End If
                        End If
                    Next

                    whbat = Replace(whbat, " ", "")

                End If
            Else
                whbat = ""
                For x = 0 To UBound(s)

                    If s(x) <> "" Then
                        ss = Split(s(x), ",")
                        If UBound(ss) > 3 Then
                            whbat = whbat & nocoms(ss(0)) & "," & nocoms(ss(1)) & "," & nocoms(ss(2)) & "," & nocoms(Int(ss(4))) & "#"

                        End If

                    End If

                Next

                whbat = Replace(whbat, " ", "")
                calc_route = True

                Exit Function

            End If

            wpbat = Replace(wpbat, " ", "")

            If Not ss Is Nothing Then

                If UBound(ss) > 2 Then

                    ' The last record's heading is read from the text after 'hdg' in field 3, and
                    ' that record's position becomes the current aircraft position.
                    z = InStr(ss(3), "hdg")

                    If z > 0 Then

                        ss(3) = Mid(ss(3), z + 3)
                        plang = dec_(ss(3))
                        plat = dec_(ss(0))
                        plon = dec_(ss(1))

                    End If

                End If

            End If

        End If

        ' Puts back the instruction spaces that were protected as '%'.
        wpbat = Replace(wpbat, "%", " ")

        ' Mode 3 places the aircraft at the first recorded position instead of the last.
        If aa = 3 Then

            plat = lon1
            plon = avlat

        End If

        Dim xx As Single = Math.Abs(maxlat - minlat)
        Dim yy As Single = Math.Abs(maxlon - minlon)

        ' The map centre is the middle of the bounding box; for example, latitudes 50 to 54 give
        ' cury 52. With no usable record, the starting sentinels leave a span of 360, which the
        ' zoom logic below maps to 2.
        cury = minlat + (xx / 2)
        curx = minlon + (yy / 2)
        lasty = cury
        lastx = curx

        ' Mode 0 points lasty/lastx at the last known aircraft position rather than the box
        ' centre.
        If aa = 0 Then
            lasty = plat
            lastx = plon
        End If

        Dim m As Single = yy

        If xx > m Then m = xx

        If _newFlight = True Then
            Select Case aa
                Case 0, 1

                    ' In VB True is -1, so this gives 8 for mode 0 and 9 for mode 1, and a larger
                    ' span then lowers the zoom. For example, a 6-degree span passes the >5 test,
                    ' giving 6, and mode 1 then adds one, giving 7.
                    mapzoom = 8 + (-(aa = 1))

                    If m > 2 Then mapzoom = 7
                    If m > 5 Then mapzoom = 6
                    If m > 11 Then mapzoom = 5
                    If m > 25 Then mapzoom = 4
                    If m > 50 Then mapzoom = 3
                    If m > 150 Then mapzoom = 2

                Case 2
                    If wpbat <> "" Then
                        cury = lasty
                        curx = lastx
                    End If

                Case 3
                    mapzoom = 12
            End Select

            If aa = 1 Then mapzoom += 1

        End If

        ' Modes below 4 also call get_traffic when CheckBox9 is checked.
        If aa < 4 And CheckBox9.Checked = True Then get_traffic(aa)

        Exit Function
err:

        ' Every runtime error stops the timer before execution resumes at the following statement.
        disable_timer()

        Resume Next

    End Function

    ''' <summary>
    ''' Each AtisList row whose column 6 has text and is not coloured White or RGB(220,220,220) adds
    ''' one RouteList row and one Waypoint, in the same order; ATIS rows are skipped. The label is
    ''' 'ATC' for a yellow column 1, a parsed callsign for a LightGray column 6, 'Me' when column 0
    ''' has no '.', and column 0's text otherwise.
    ''' </summary>
    Public Sub add_route_rows()

        Dim x As Integer
        Dim y As Integer
        Dim s7 As String
        Dim dat As String
        Dim aa As Integer
        Dim elev As Long
        Dim prev As Integer

        On Error GoTo err

        ' While the timer runs, an unchanged AtisList count is taken to mean nothing new, and the
        ' rebuild is skipped.
        If Timer1.Enabled = True Then

            If _lastListCount = AtisList.Items.Count Then Exit Sub

            _lastListCount = AtisList.Items.Count

        End If

        ' traffic becomes a '#'-separated callsign list; a callsign is appended only if it does
        ' not already appear in the string.
        traffic = ""
        get_lvcolumns(6)

        With AtisList

            ' An empty AtisList returns before wplist is cleared, so RouteList and wplist keep
            ' their contents.
            If .Items.Count = 0 Then Exit Sub

            RouteList.SelectedItems.Clear()

            wplist.Clear()

            For x = 0 To .Items.Count - 1

                If .Items(x).SubItems(6).ForeColor <> Color.White And .Items(x).SubItems(6).Text <> "" Then

                    If .Items(x).SubItems(6).ForeColor <> Color.FromArgb(220, 220, 220) Then

                        If .Items(x).SubItems(1).ForeColor = Color.Yellow Then

                            RouteList.Items.Add("ATC")

                        Else

                            If .Items(x).SubItems(6).ForeColor = Color.LightGray Then

                                s7 = parse_call(Trim(.Items(x).SubItems(6).Text), 0)

                                _lastCallsign = Trim(.Items(x).SubItems(6).Text)

                                If InStr(traffic, s7) = 0 Then traffic = traffic & s7 & "#"

                                RouteList.Items.Add(s7)

                            Else

                                ' ATIS rows are skipped before any RouteList row or Waypoint is
                                ' added, which keeps the two collections parallel.
                                If InStr(.Items(x).SubItems(0).Text, "ATIS") > 0 Then Continue For

                                If InStr(.Items(x).SubItems(0).Text, ".") = 0 Then

                                    RouteList.Items.Add("Me")

                                Else

                                    RouteList.Items.Add(.Items(x).SubItems(0).Text)

                                End If

                            End If

                        End If

                        dat = .Items(x).SubItems(3).Text
                        dat = Replace(dat, ":", "")

                        ' Altitude and speed are parsed with dec_, and a speed below 1 is stored
                        ' as 0.
                        elev = dec_(.Items(x).SubItems(4).Text) 'alt

                        aa = dec_(.Items(x).SubItems(5).Text) 'tas

                        If aa < 1 Then aa = 0

                        wplist.Add(New Waypoint With {.Time = dat, .Altitude = elev, .Speed = aa})

                        ' y is used as the index of the row just added in this pass, so the
                        ' sub-items land on that row only when RouteList had no rows before the
                        ' loop.
                        If .Items(x).SubItems.Count > 2 Then
                            RouteList.Items(y).SubItems.Add(.Items(x).SubItems(3).Text)
                        Else
                            RouteList.Items(y).SubItems.Add("--")

                        End If

                        If .Items(x).SubItems(4).Text <> "" Then
                            RouteList.Items(y).SubItems.Add(elev)
                        Else
                            RouteList.Items(y).SubItems.Add("")
                        End If

                        If elev < prev And prev > 500 And elev > 0 And prev > 0 Then

                        End If

                        prev = elev

                        If .Items(x).SubItems(5).Text <> "" Then RouteList.Items(y).SubItems.Add(aa) Else RouteList.Items(y).SubItems.Add("")
                        ' The message text column is filled for rows whose column 0 has no '.', or
                        ' for every row when _columnSet is 81; other rows show '---'.
                        If InStr(.Items(x).SubItems(0).Text, ".") = 0 Or _columnSet = 81 Then
                            RouteList.Items(y).SubItems.Add(.Items(x).SubItems(6).Text)
                        Else
                            RouteList.Items(y).SubItems.Add("---")
                        End If

                        y += 1

                    End If

                End If
            Next

        End With

        If RouteList.Items.Count > 0 Then

            RouteList.EnsureVisible(RouteList.Items.Count - 1)

        End If

        Exit Sub
err:

        ' Errors are ignored and the next statement runs.
        Resume Next

    End Sub

    ''' <summary>
    ''' Returns 'name#metar', just the name when there is no METAR, or an empty string. The name is
    ''' the title-cased text between the last ' to' and 'airport': 'cleared to MAIN FIELD airport'
    ''' gives ' Main Field', keeping the leading space. The METAR part runs from the last 'METAR' to
    ''' the first '.', with its first letter capitalised; it is shown in a message box and written
    ''' into Label29.
    ''' </summary>
    Public Function get_atis(ByVal s1 As String) As String

        Dim x As Integer
        Dim s As String
        get_atis = ""

        x = InStr(s1, "airport")

        If x > 0 Then

            ' x - 2 also drops the character just before 'airport', normally a space.
            s = s1.Substring(0, x - 2)
            x = InStrRev(s, " to")

            If x > 0 Then

                s = Mid(s, x + 3)

            End If

            get_atis = CultureInfo.CurrentCulture.TextInfo.ToTitleCase(s.ToLower())

        End If

        x = InStrRev(s1, "METAR")

        If x > 0 Then

            s = Mid(s1, x + 5)
            MsgBox(s)

            x = InStr(s, ".")
            If x > 0 Then s = s.Substring(0, x - 1)
            ' CChar takes only the first character of s, which is upper-cased and joined to the
            ' rest.
            If s <> "" Then s = Char.ToUpper(CChar(s)) & s.Substring(1)

            Label29.Text = "Atis: " & get_atis & " " & s

            get_atis = get_atis & "#" & s

        End If


    End Function

    Public Sub PictureBox1_MouseWheel(sender As Object, e As MouseEventArgs)

    End Sub

    ''' <summary>
    ''' Tries to delete each file in the current user's GMap.NET tile cache folder,
    ''' Gmap.net\TileDBv5\en under AppData\Local. Read-only flags are cleared first. A file that can
    ''' be opened exclusively is deleted directly; any other is handed to a batch file running 'del
    ''' /F'. Exceptions are swallowed.
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining Or Runtime.CompilerServices.MethodImplOptions.NoOptimization)>
    Public Sub clear_cache(aa As Integer)

        ' The Replace collapses doubled backslashes in the built path.
        Dim dir_ As String = "c:\users\" + SystemInformation.UserName + "\appdata\local\Gmap.net\TileDBv5\en\"
        dir_ = Replace(dir_, "\\", "\")

        ' A missing cache folder means there is nothing to clear.
        If Dir(dir_, vbDirectory) = "" Then Exit Sub

        Dim fileSystem = My.Computer.FileSystem
        Dim contents = fileSystem.GetFiles(dir_)

        Try

            If contents.Count > 0 Then

                ' Iterate through each file and delete it
                For Each filePath As String In contents

                    ' Get the file attributes
                    Dim attributes As System.IO.FileAttributes = System.IO.File.GetAttributes(filePath)

                    ' Check if the file is write-protected
                    If (attributes And System.IO.FileAttributes.ReadOnly) = System.IO.FileAttributes.ReadOnly Then

                        ' The file is write-protected, remove the read-only attribute
                        attributes = attributes And Not System.IO.FileAttributes.ReadOnly
                        System.IO.File.SetAttributes(filePath, attributes)

                    End If

                    ' Check if the file is not locked before attempting to delete it
                    If File.Exists(filePath) AndAlso Not IsFileLocked(filePath) Then

                        ' Delete the file without displaying any messages to the user
                        Try
                            ' DoEvents keeps the form responding between deletions.
                            Application.DoEvents()

                            System.IO.File.Delete(filePath)
                        Catch ex As Exception

                        End Try

                    Else

                        ' The file is locked, so delete it through a batch file
                        If Dir(dir_, FileAttribute.Normal) <> "" Then

                            Dim cmd As String
                            ' % is doubled because a batch file treats single % signs as variable
                            ' expansion, and the quotes keep paths with spaces intact.
                            cmd = "del /F " & Chr(34) & Replace(filePath, "%", "%%") & Chr(34)
                            ' dir_ now holds the batch file path, so later Dir checks in this loop
                            ' test that file rather than the cache folder.
                            dir_ = Application.StartupPath + "/clear-cache.bat"
                            savetext(dir_, cmd)
                            Application.DoEvents()
                            System.Diagnostics.Process.Start(dir_)

                        End If

                    End If

                Next

                Application.DoEvents()

            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Treats a file as locked when it cannot be opened read-write with no sharing. Only
    ''' IOException counts, so other exceptions, such as access denial, reach clear_cache's outer
    ''' Try, which ends the loop.
    ''' </summary>
    Private Function IsFileLocked(ByVal filePath As String) As Boolean

        Try
            Using fileStream As FileStream = File.Open(filePath, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
                ' The file is not locked, let's close the stream.
            End Using

            Return False
        Catch ex As IOException
            Return True

        End Try

    End Function

    ''' <summary>
    ''' A right-click records 1 in _menuSource and opens menu1 at the cursor; any button press also
    ''' ends an active search.
    ''' </summary>
    Private Sub AtisList_MouseDown(sender As Object, e As MouseEventArgs) Handles AtisList.MouseDown

        If (e.Button = MouseButtons.Right) Then

            _menuSource = 1
            Me.menu1.Show(Me.AtisList, e.Location)

        End If

        Dim yy As Integer
        ' After a search, column 6 (the searched text) gets its background reset, and its text
        ' colour is copied from column 1.
        If _searchActive = True Then
            AtisList.SelectedItems.Clear()
            _searchActive = False

            With AtisList

                For Each ss As ListViewItem In .Items
                    For yy = 6 To 6
                        ss.SubItems(yy).BackColor = Color.FromArgb(49, 51, 56)
                        ss.SubItems(yy).ForeColor = ss.SubItems(1).ForeColor
                    Next
                Next

            End With

        End If

    End Sub

    ''' <summary>
    ''' Shows the sender's text. The TryCast gives Nothing for a sender that is not a
    ''' ContextMenuStrip.
    ''' </summary>
    Private Sub MyMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        MessageBox.Show(sender.ToString)

        Dim menuItem As ContextMenuStrip = TryCast(sender, ContextMenuStrip)

        If Not menuItem Is Nothing Then

        End If

    End Sub


End Class
