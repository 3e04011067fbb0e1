' Reads a tab-separated log file into the AtisList list view and colours each row by its leading
' type letter. Selected rows are also copied into ContactList, where a colour carried from row to
' row marks the flight phase. Along the way it collects unique values into ListBox4 and builds
' taxi route text in TextBox3 or TextBox6, depending on whether a landing or welcome message has
' been seen. The remaining functions convert slippy-map tile numbers to latitude and longitude,
' and there are small menu handlers.
Imports System.IO
Imports System.Drawing.Imaging
Imports System.ComponentModel
Imports Microsoft.Win32
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports GMap.NET.MapProviders
Imports System.IO.Compression

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills AtisList, ContactList, ListBox4 and the taxi text boxes from the file at f, and
    ''' AtisList must be empty on entry because y starts at 0. Any runtime error jumps to fin, whose
    ''' Resume Next continues at the statement after the failing one. A row with too few fields
    ''' therefore loses only the steps that index missing fields, and the import goes on.
    ''' </summary>
    Sub import_csv(f As String)
        ' try to open a file and, if it exists, import into the listview
        On Error GoTo fin
        Dim tx, coms() As String
        curf = f
        SetCursorWait()
        ListBox4.Items.Clear()
        ProgressBar1.Value = 10
        tx = loadtext(f)
        SetCursorDefault()
        ProgressBar1.Value = 20

        get_lvcolumns(1)
        get_lvcolumns(2)
        get_lvcolumns(3)
        get_lvcolumns(4)
        get_lvcolumns(6)
        get_lvcolumns(7)
        cap(f)

        ' Lines must end in CRLF. The loop starts at 1 and stops before the last element, so the
        ' first line and the final piece are skipped; e.g. a header plus three rows ending in CRLF
        ' splits into five elements (UBound 4), and rows 1 to 3 are read.
        coms = Split(tx, vbCrLf)
        Dim x, p As Long
        Dim y, ui As Integer
        Dim s As String
        Dim qt As Boolean
        Dim apron As String
        Dim cols() As String
        ' These are declared outside the loop, so the colour chosen for one ContactList row
        ' carries over to later rows until another keyword changes it.
        Dim rbg As Byte = 180
        Dim gbg As Byte = 180
        Dim bbg As Byte = 150

        Dim atc() As String
        Dim atc2, colr As Boolean
        Dim aphons As String = ""
        With AtisList
            For x = 1 To UBound(coms) - 1
                colr = False
                cols = Split(coms(x), vbTab)
                ' y must equal the index of the item just added. It starts at 0, so the list has
                ' to be empty before the loop, and it follows the item count, so a blank line that
                ' adds no item does not move it.
                .Items.Add(cols(1))
                .Items(y).UseItemStyleForSubItems = False
                .Items(y).SubItems.Add(cols(2))
                .Items(y).SubItems.Add(cols(3))
                ' A five-field row puts the turn from get_turn (or a blank) in column 3 and the
                ' message in column 4. A longer row takes columns 3 and 4 straight from fields 4
                ' and 5, so every item ends with five columns.
                If UBound(cols) = 4 Then
                    If InStr(cols(4), "turn ") > 0 Then
                        .Items(y).SubItems.Add(get_turn(cols(4)))
                    Else
                        .Items(y).SubItems.Add("")
                    End If
                    .Items(y).SubItems.Add(cols(4))
                Else
                    .Items(y).SubItems.Add(cols(4))
                    .Items(y).SubItems.Add(cols(5))
                End If

                ' Type "t" rows are copied to ContactList even when yescols is False; the other
                ' copying types need yescols.
                If cols(0) = "t" Then
                    colr = True
                End If
                If yescols = True Then
                    .Items(y).SubItems(0).ForeColor = Color.LightGreen
                    .Items(y).SubItems(3).ForeColor = Color.FromArgb(105, 186, 244)
                    ' Only y, o, r and t set colr. The v and c types only recolour, and w adds its
                    ' own ContactList row here.
                    Select Case cols(0)
                        Case "y"
                            .Items(y).SubItems(1).ForeColor = Color.Yellow
                            .Items(y).SubItems(4).ForeColor = Color.Yellow
                            colr = True
                        Case "v"
                            .Items(y).SubItems(1).ForeColor = Color.Violet
                            .Items(y).SubItems(4).ForeColor = Color.Violet
                        Case "o"
                            .Items(y).SubItems(1).ForeColor = Color.Orange
                            .Items(y).SubItems(4).ForeColor = Color.Orange
                            colr = True
                        Case "c"
                            .Items(y).SubItems(1).ForeColor = Color.Cyan
                            .Items(y).SubItems(4).ForeColor = Color.Cyan
                        Case "r"
                            .Items(y).SubItems(1).ForeColor = Color.OrangeRed
                            .Items(y).SubItems(4).ForeColor = Color.OrangeRed
                            colr = True
                        Case "t"
                            .Items(y).SubItems(1).ForeColor = Color.FromArgb(245, 228, 162)
                            .Items(y).SubItems(4).ForeColor = Color.FromArgb(245, 228, 162)
                            colr = True
                        Case "w"
                            ' possible atc stuff
                            ContactList.Items.Add(cols(1))
                            ' ui starts at 0 and counts only the rows added in this call, so it
                            ' matches ContactList indices only when ContactList starts empty.
                            ContactList.Items(ui).SubItems.Add(cols(2))

                            If InStr(cols(1), "metar") > 0 Then
                                ContactList.Items(ui).SubItems.Add(cols(3))
                                ContactList.Items(ui).SubItems.Add("---")
                                ContactList.Items(ui).SubItems.Add(cols(4))

                            End If
                            ui = ui + 1
                    End Select
                End If
                If colr = True Then
                    ContactList.Items.Add(" ")
                    ContactList.Items(ui).UseItemStyleForSubItems = False
                    ContactList.Items(ui).SubItems.Add(cols(1))
                    cols(2) = Replace(cols(2), "Snapshot:", "")
                    ' After "Snapshot:" is removed, the first two comma-separated parts become
                    ' columns 2 and 3; e.g. "Snapshot:X,Y" gives "X" and "Y".
                    atc = Split(cols(2), ",")
                    ContactList.Items(ui).SubItems.Add(atc(0))
                    ContactList.Items(ui).SubItems.Add(atc(1))
                    ' The duplicate check is a substring search in aphons, which concatenates
                    ' every value already listed, so a value is skipped if it appears anywhere
                    ' inside the earlier ones.
                    If InStr(aphons, atc(0)) = 0 Then
                        ListBox4.Items.Add(atc(0))
                        aphons = aphons & atc(0)
                    End If
                    ContactList.Items(ui).SubItems.Add(cols(4))
                    If InStr(ContactList.Items(ui).SubItems(1).Text, "Approach") > 0 Then
                        rbg = 100
                        gbg = 248
                        bbg = 215
                    End If
                    ' gbg is 180 only before any other colour has been chosen, so " FL" sets this
                    ' colour only near the start of the log.
                    If gbg = 180 And InStr(ContactList.Items(ui).SubItems(4).Text, " FL") > 0 Then
                        rbg = 169
                        gbg = 249
                        bbg = 120
                    End If
                    If InStr(ContactList.Items(ui).SubItems(4).Text, "cleared for take") > 0 Then
                        rbg = 162
                        gbg = 245
                        bbg = 236
                    End If
                    If InStr(ContactList.Items(ui).SubItems(1).Text, "Departure") > 0 Then
                        rbg = 162
                        gbg = 245
                        bbg = 236
                    End If
                    ' A descend instruction switches to the descent colour only while the
                    ' takeoff/departure colour (gbg 245) is active; "ready for descent" applies it
                    ' from any state.
                    If gbg = 245 And InStr(ContactList.Items(ui).SubItems(4).Text, "descend") > 0 Then
                        rbg = 100
                        gbg = 170
                        bbg = 248
                    End If
                    If InStr(ContactList.Items(ui).SubItems(4).Text, "ready for descent") > 0 Then
                        rbg = 100
                        gbg = 170
                        bbg = 248
                    End If
                    If InStr(ContactList.Items(ui).SubItems(4).Text, "to land") > 0 Then
                        qt = True : atc2 = True
                    End If
                    If InStr(ContactList.Items(ui).SubItems(4).Text, "elcome to") > 0 Then
                        qt = True : atc2 = True
                    End If
                    ' qt is never reset, so once a landing or welcome message is seen, every later
                    ' ContactList row gets this colour regardless of the tests above.
                    If qt = True Then
                        rbg = 245
                        gbg = 228
                        bbg = 162
                    End If
                    ' Per-subitem colours show only because UseItemStyleForSubItems was set False
                    ' when the row was added.
                    ContactList.Items(ui).SubItems(0).ForeColor = Color.FromArgb(rbg, gbg, bbg)
                    ContactList.Items(ui).SubItems(1).ForeColor = Color.FromArgb(rbg, gbg, bbg)
                    ContactList.Items(ui).SubItems(2).ForeColor = Color.FromArgb(rbg, gbg, bbg)
                    ContactList.Items(ui).SubItems(3).ForeColor = Color.FromArgb(rbg, gbg, bbg)
                    ContactList.Items(ui).SubItems(4).ForeColor = Color.FromArgb(rbg, gbg, bbg)
                    ui = ui + 1
                End If

                ' s is lowercased for the taxi and landing tests. atc2 also persists across rows,
                ' so all taxi text after the first landing clearance or welcome goes to TextBox6.
                s = LCase(.Items(y).SubItems(4).Text)
                If InStr(s, "clear to land") > 0 Then
                    atc2 = True
                End If
                If InStr(s, "welcome") > 0 Then atc2 = True

                If (InStr(s, "taxi via") > 0 Or InStr(s, "taxi at") > 0) And cols(0) = "t" Then
                    apron = cols(4)
                    p = InStr(s, "taxi at")
                    ' InStr and Mid are both 1-based, so the text from "taxi at" onward is kept;
                    ' e.g. "Hold, taxi at A" gives p = 7 and apron "taxi at A".
                    If p > 0 Then apron = Mid(apron, p)
                    If atc2 = True Then
                        ' "Taxi" is the box's placeholder. The first route replaces it, prefixed
                        ' with the label text and a colon, and later routes are appended after a
                        ' space.
                        If TextBox6.Text = "Taxi" Then
                            TextBox6.Text = Label7.Text & ":" & apron
                        Else
                            TextBox6.Text = TextBox6.Text & " " & apron
                        End If
                    Else
                        If TextBox3.Text = "Taxi" Then
                            TextBox3.Text = Label6.Text & ":" & apron
                        Else
                            TextBox3.Text = TextBox3.Text & " " & apron
                        End If
                    End If

                End If

                y = .Items.Count
            Next
        End With
        add_timeline_rows()
        get_issues()
showcols:
        SetCursorDefault()
        ' On the normal path the progress bar is reset, and Exit Sub keeps execution from falling
        ' into the error handler.
        ProgressBar1.Value = 0
        Exit Sub
fin:
        Resume Next
    End Sub

    ''' <summary>
    ''' Inverse Web Mercator: latitude = atan(sinh(pi*(1 - 2y/2^zoom))), with sinh built from two
    ''' exponentials. For zoom 1, tile row 1 gives an angle of 0 and a result of 0°. Row 0 gives
    ''' about 85.05°, the projection's northern limit.
    ''' </summary>
    Function get_lat(zoom As Integer, ytil As Double) As Double
        ' get latitude from tile
        Dim angle, lat, sh, tmp1, tmp2 As Double
        angle = Math.PI * (1 - 2 * ytil / (2 ^ zoom))
        tmp1 = Math.Exp(angle)
        tmp2 = Math.Exp(-angle)
        sh = (tmp1 - tmp2) / 2

        ' get the radian value of the latitude
        lat = Math.Atan(sh)

        ' convert the latitude radian value to
        ' decimal degrees
        Return lat * 180 / Math.PI

    End Function

    ''' <summary>
    ''' The parameters are untyped, so they are late-bound Objects, and the 2^zoom tile columns span
    ''' 360°. For zoom 2, tile column 1 gives 1/4*360 - 180 = -90. The Single return keeps about
    ''' seven significant digits.
    ''' </summary>
    Function get_lon(zoom, xtil) As Single
        'Function get the longitude from a tile.
        Dim n As Long
        n = 2 ^ zoom
        Return ((xtil / n) * 360.0) - 180.0
    End Function

    Private Sub menu1_Opening(sender As Object, e As CancelEventArgs) Handles menu1.Opening

    End Sub

    ''' <summary>
    ''' The Copy menu command delegates entirely to copy_rows.
    ''' </summary>
    Private Sub Copy_Click(sender As Object, e As EventArgs) Handles Copy.Click
        copy_rows()
    End Sub
End Class
