' Map-style menu handlers store a style number in mapid, redraw through plot_gmap and keep one
' style checked. Other handlers switch tabs, toggle map overlays, and save or reload flight logs
' in the archpth folder. get_gsx turns the GSX lines of the log named by curf into an indented
' report for GsxRichTextBox, gsx_text and two labels. get_parking fills the parking list from a
' GSX file it reads into the shared parking field; get_parkingsystem then reads that field and
' also rewrites it.
Option Strict Off

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Unchecks every style entry and then checks the sender, so only one style shows as checked.
    ''' Every entry in the dropdown must be a ToolStripMenuItem, because the loop casts each one.
    ''' </summary>
    Private Sub Map_Click(sender As Object, e As EventArgs) _
            Handles OpenstreetToolStripMenuItem.Click, OpencycleToolStripMenuItem.Click

        Dim mitem As ToolStripMenuItem = sender
        For Each m1 As ToolStripMenuItem In MapStyleToolStripMenuItem.DropDownItems
            m1.Checked = False
        Next
        mitem.Checked = True
    End Sub

    Private Sub OpenstreetToolStripMenuItem_Click(sender As Object, e As EventArgs) _
        Handles OpenstreetToolStripMenuItem.Click
        ' mapid must be set before plot_gmap so the redraw uses the new style.
        mapid = 0
        plot_gmap()
        Map_Click(sender, e)
    End Sub

    Private Sub OpencycleToolStripMenuItem_Click(sender As Object, e As EventArgs) _
        Handles OpencycleToolStripMenuItem.Click
        mapid = 1
        plot_gmap()
        Map_Click(sender, e)
    End Sub

    Private Sub WorldTopoToolStripMenuItem_Click(sender As Object, e As EventArgs)
        mapid = 9
        plot_gmap()
    End Sub


    Private Sub WorldStreetToolStripMenuItem_Click(sender As Object, e As EventArgs)
        mapid = 10
        plot_gmap()
    End Sub

    Private Sub ReliefToolStripMenuItem_Click(sender As Object, e As EventArgs)
        mapid = 11
        plot_gmap()
    End Sub

    Private Sub Button6_Click_1(sender As Object, e As EventArgs)

    End Sub

    Private Sub Label29_Click(sender As Object, e As EventArgs) Handles Label29.Click
        ' tabs is set to the same value as the selected index so the two stay in step.
        tabs = 6
        TabControl1.SelectedIndex = 6
    End Sub

    Private Sub Label29_MouseMove(sender As Object, e As MouseEventArgs) Handles Label29.MouseMove
        Label29.Cursor = Cursors.Hand

    End Sub

    Private Sub Label19_MouseMove(sender As Object, e As MouseEventArgs) Handles Label19.MouseMove
        Label19.Cursor = Cursors.Hand
    End Sub

    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click
        ' The map tab holds the large profile chart.
        tabs = 11
        TabControl1.SelectedIndex = 11
    End Sub

    ''' <summary>
    ''' Builds a default name of the form archpth\yyyy-MM-dd(DEP-DEST).log from the departure and
    ''' destination labels. For example, "Dep: EGLL" and "Dest: KJFK" give "(EGLL-KJFK)" and the
    ''' name ends in ".log".
    ''' </summary>
    Private Sub ToolStripMenuItem2_Click_2(sender As Object, e As EventArgs) Handles ToolStripMenuItem2.Click
        ' archive log

        Try
            ' Nothing is archived while _logData is empty.
            If _logData = "" Then
                MsgBox("No data.")
                Exit Sub
            End If
            If Dir(archpth, vbDirectory) = "" Or archpth = "" Then
                MsgBox("No archive folder found. Check Tools,Options")
                Exit Sub
            End If

            ' The timer is stopped before the dialog opens, and this method never restarts it.
            stop_timer()
            Dim s1 As String = "", s2 As String
            s1 = archpth & "\" & Date.Now.ToString("yyyy-MM-dd")
            s2 = Label6.Text 'dep
            If s2 <> "" Then
                s2 = Replace(s2, "Dep:", "")
                s2 = Replace(s2, " ", "")
                ' "Dep: ABCD 12" becomes "ABCD12" and then "ABCD"; a shorter text is kept whole.
                s2 = Mid(s2, 1, 4)
                s1 &= "(" & s2
            End If
            s2 = Label7.Text 'dest
            If s2 <> "" Then
                s2 = Replace(s2, "Dest:", "")
                s2 = Replace(s2, " ", "")
                s2 = Mid(s2, 1, 4)
                s1 &= "-" & s2 & ")"
            End If
            s1 &= ".log"

            With SaveFileDialog1
                .Title = "Archive Log"
                .Filter = "Log Files| *.log"
                .FileName = s1
                .InitialDirectory = archpth
                .OverwritePrompt = True
                .AddExtension = True
            End With
            If SaveFileDialog1.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                s1 = SaveFileDialog1.FileName
                If s1 <> "" Then
                    Application.DoEvents()
                    savetext(s1, _logText)
                    ' Dir returns an empty string when the file does not exist after savetext,
                    ' which means the save failed.
                    If Dir(s1) = "" Then
                        MsgBox("Not Saved : '" & s1 & "'")
                    End If
                End If
            End If

        Catch ex As Exception
            ' Any exception is only shown in a message box, and the timer stays stopped.
            MsgBox("Error: " & ex.Message)

        End Try

    End Sub

    Private Sub ToolStripMenuItem7_Click_1(sender As Object, e As EventArgs) Handles ToolStripMenuItem7.Click
        'LOAD LOG 

        Dim f As String = ""

        stop_timer()
        ' From here on, a failing statement is skipped and the next one runs, so a bad log still
        ' goes through the later steps.
        On Error Resume Next

        With OpenFileDialog1
            .Title = "Archive Log"
            .Filter = "Log Files| *.log"
            .FileName = f
            .InitialDirectory = archpth
            .AddExtension = True
        End With

        If OpenFileDialog1.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            f = OpenFileDialog1.FileName

            disable_timer()

            If Dir(f) = "" Then
                MsgBox("Cannot find log")
                Exit Sub
            End If
            ' The order matters: curf is set and the flight is reset, then the log is parsed, the
            ' route is calculated, the map is drawn and the menus are rebuilt.
            curf = f
            new_flgt()
            _lastListCount = 0
            parse_log(f, 0)
            calc_route(0)
            plot_map(False)
            sort_menu(f)
            updatemenus()

        End If

    End Sub

    Private Sub MapStyleToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MapStyleToolStripMenuItem.Click

    End Sub

    ''' <summary>
    ''' ToolStripMenuItem8 to ToolStripMenuItem13 map to style numbers 2 to 7, and items 15 and 16
    ''' reuse 10 and 11.
    ''' </summary>
    Private Sub ToolStripMenuItem13_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem13.Click
        mapid = 6
        plot_gmap()
        Map_Click(sender, e)
    End Sub

    Private Sub ToolStripMenuItem11_Click_1(sender As Object, e As EventArgs) Handles ToolStripMenuItem11.Click
        mapid = 5
        plot_gmap()
        Map_Click(sender, e)
    End Sub

    Private Sub ToolStripMenuItem12_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem12.Click
        mapid = 7
        plot_gmap()
        Map_Click(sender, e)
    End Sub

    Private Sub ToolStripMenuItem8_Click_1(sender As Object, e As EventArgs) Handles ToolStripMenuItem8.Click
        mapid = 2
        plot_gmap()
        Map_Click(sender, e)
    End Sub

    Private Sub ToolStripMenuItem9_Click_1(sender As Object, e As EventArgs) Handles ToolStripMenuItem9.Click
        mapid = 3
        plot_gmap()
        Map_Click(sender, e)
    End Sub

    Private Sub ToolStripMenuItem10_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem10.Click
        mapid = 4
        plot_gmap()
        Map_Click(sender, e)
    End Sub

    Private Sub ToolStripMenuItem16_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem16.Click
        mapid = 11
        plot_gmap()
        Map_Click(sender, e)

    End Sub

    Private Sub ToolStripMenuItem15_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem15.Click
        mapid = 10
        plot_gmap()
        Map_Click(sender, e)

    End Sub

    Private Sub PictureBox9_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox9.Paint

        ' Nothing is painted until TrafficPhotoBitmap is set.
        If TrafficPhotoBitmap Is Nothing Then Exit Sub
        e.Graphics.DrawImage(MapSnapshot, 0, 0)

    End Sub


    Private Sub CheckBox10_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox10.CheckedChanged
        ' Each overlay check box makes the same two calls, copy_map and then plot_map(False).
        copy_map()
        plot_map(False)
    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        copy_map()
        plot_map(False)
    End Sub

    Private Sub CheckBox9_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox9.CheckedChanged
        Try
            ' A live lookup runs only when there is no flight plan, the box is being checked and
            ' plat is non-zero. The position is sent as "lat/lon"; for example, plat 51.5 and plon
            ' -0.1 give "51.5/-0.1".
            If _flightPlan = "" And CheckBox9.Checked And plat <> 0 Then
                Dim pos As String = plat & "/" & plon
                get_live(pos)
                If _flightPlan = "" Then
                    MsgBox("No commercial aircraft")
                End If
            Else
            End If
            ' The map is redrawn whether the box was checked or cleared.
            copy_map()
            plot_map(False)

        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        End Try
    End Sub

    Private Sub PictureBox10_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox10.MouseDown
        disable_timer()
    End Sub

    Private Sub Button6_Click_2(sender As Object, e As EventArgs)
        ' The wait cursor stays up while the log is parsed.
        SetCursorWait()
        get_gsx()
        SetCursorDefault()
    End Sub

    Sub get_gsx()
        Dim mm As String, l1 As String, jj As String
        Dim s1, s2 As String, i As Long
        Dim param() As String
        Dim splt() As String
        Dim s3 As String, s4 As String
        Dim j As Integer, s5 As Integer, msg As String
        Dim newline As Boolean = True


        msg = loadtext(curf)
        ' With Resume Next as the handler, any failing line is skipped and the next one runs. This
        ' includes reading splt(i + j) past the end of the array.
        On Error GoTo nogsx
        Label32.Text = "-- not available --"
        ' InStr returns 0 when the text is absent, so a log with no "GSX" anywhere produces only
        ' the notice.
        i = InStr(msg, "GSX")
        If i = 0 Then
            GsxRichTextBox.Text = "No GSX data found"
            Exit Sub
        End If
        msg = Replace(msg, "Current GSX Menu Options: ", "")
        msg = Replace(msg, "Suffix:NONE", "")

        ' The log is split on CRLF, so lines separated by LF alone stay together as one entry.
        splt = Split(msg, vbCrLf)
        msg = ""

        ' The loop starts at index 1, so the first line is never examined. The inner loops also
        ' move i forward, so lines they have already used are not visited again.
        For i = 1 To UBound(splt)
            ' The label takes the text from "gate " if present, otherwise from "stand". Failing
            ' both, it starts 12 characters after "services at", just past the word and its space.
            ' For example, "services at EGLL" gives "EGLL".
            j = InStr(splt(i), "services at")
            If j > 0 Then
                splt(i) = Replace(splt(i), "none", "")
                s5 = InStr(splt(i), "gate ")
                If s5 > 0 Then
                    Label32.Text = UCase(Mid(splt(i), s5))
                Else
                    s5 = InStr(splt(i), "stand")
                    If s5 > 0 Then
                        Label32.Text = UCase(Mid(splt(i), s5))
                    Else
                        Label32.Text = UCase(Mid(splt(i), j + 12))
                    End If
                End If
            End If
            ' parse dep tab
            If InStr(splt(i), "time:") > 0 And (InStr(splt(i), "GSX:") = 0 Or InStr(splt(i), "[GSX]") > 0) Then
                ' The first comma field without its first character becomes the pending timestamp
                ' l1. It is written once, before the next new GSX line, and then cleared.
                param = Split(splt(i), ",")
                l1 = Mid(param(0), 2)
            End If
            If (InStr(splt(i), "GSX:") > 0) Or InStr(splt(i), "[GSX]") > 0 Then
                ' A line already contained anywhere in msg is skipped. Its pending timestamp then
                ' stays held for a later line.
                If InStr(msg, splt(i)) = 0 Then  'skip duplicates
                    If l1 <> "" Then
                        ' newline adds one blank line before the next timestamp and is then reset.
                        ' The inner loops set it again when they end at a GSX line.
                        If newline = True Then
                            msg &= vbCrLf
                            newline = False
                        End If
                        msg &= "  " & l1 & vbCrLf
                        l1 = ""
                    End If
                    j = InStr(splt(i), "itle:")
                    ' "ecute" matches both "Execute" and "execute" lines, which are wrapped in "**
                    ' **" markers.
                    If InStr(splt(i), "ecute") > 0 Then
                        'add dep script
                        splt(i) = "** " & splt(i) & " **"
                    End If
                    msg &= vbCrLf & vbTab & splt(i) & vbCrLf

                    If InStr(splt(i), "Gate Assignment") > 0 And InStr(splt(i), "ompleted") = 0 Then
                        j = 1
                        Do 'loop through gate detail
                            ' Under Option Strict Off, the bare InStr result counts as True
                            ' whenever it is non-zero.
                            If InStr(splt(i + j), "Didn't") > 0 Or InStr(splt(i + j), "metars") Then
                                i = i + (j - 1)
                                Exit Do
                            End If
                            If (InStr(splt(i + j), "GSX:") > 0) Or InStr(splt(i + j), "[GSX]") > 0 Then
                                i = i + (j - 1)
                                msg &= vbCrLf
                                newline = True
                                Exit Do
                            End If

                            If InStr(splt(i + j), "time:") > 0 Then
                                i = i + (j - 1)
                                Exit Do
                            End If
                            If InStr(LCase(splt(i + j)), "script") > 0 Then
                                i = i + (j - 1)
                                Exit Do
                            End If
                            ' A bracketed line that is not a GSX line is added without an indent
                            ' and ends the detail.
                            If InStr(splt(i + j), "[") > 0 And InStr(splt(i + j), "GSX") = 0 Then
                                msg &= vbCrLf & splt(i + j)
                                i = i + (j - 1)
                                Exit Do
                            End If
                            msg &= vbCrLf & vbTab & "   " & splt(i + j)
                            ' s4 also collects the detail lines for Label35 and the highlighting.
                            s4 &= vbTab & "   " & splt(i + j) & vbCrLf
                            If InStr(splt(i + j), "Next ") > 0 Then
                                msg &= vbCrLf
                            End If

                            j += 1
                            If i + j > UBound(splt) Then
                                Exit Do
                            End If
                        Loop
                        ' Continue For skips the Setting and time-out checks for the gate line.
                        Continue For
                    End If
                End If

                ' scripts
                If InStr(splt(i), "Setting") > 0 Then
                    ' s3 collects "Setting" lines and is passed to set_gsx_highlights.
                    s3 &= splt(i) & vbCrLf
                End If
                ' timedout
                If InStr(splt(i), "timed out") > 0 Then
                    msg &= vbCrLf
                End If
            Else

                ' A menu title line is followed by its options, numbered from 0 using j - 1. For
                ' example, options on the next two lines appear as "0 ..." and "1 ...".
                If InStr(splt(i), "Menu Title") > 0 Then
                    msg &= vbCrLf & vbTab & vbTab & "- " & splt(i) & " -" & vbTab & vbCrLf
                    j = 1
                    s5 = i
                    Do
                        ' On Setting, ATIS or Player, the loop exits without moving i. The For
                        ' then revisits the option lines, but they only matter if they match a
                        ' check.
                        If InStr(splt(i + j), "Setting") > 0 Then
                            msg &= vbCrLf
                            Exit Do
                        End If
                        If InStr(splt(i + j), "Menu") > 0 Then
                            msg &= vbCrLf & vbTab & splt(i + j)
                            i = i + (j - 1)
                            Exit Do
                        End If
                        If InStr(splt(i + j), "ATIS") > 0 Then
                            Exit Do
                        End If
                        If InStr(splt(i + j), "Didn't") > 0 Then
                            i = i + (j - 1)
                            Exit Do
                        End If
                        If (InStr(splt(i + j), "GSX:") > 0) Or InStr(splt(i), "[GSX]") > 0 Then
                            i = i + (j - 1)
                            msg &= vbCrLf
                            newline = True
                            Exit Do
                        End If
                        If InStr(splt(i + j), "time:") > 0 Then
                            i = i + (j - 1)
                            Exit Do
                        End If
                        If InStr(splt(i + j), "Player") > 0 Then
                            Exit Do
                        End If
                        If InStr(splt(i + j), "[") > 0 And (InStr(splt(i + j), "GSX") = 0 Or InStr(splt(i + j), "[GSX]") > 0) Then
                            msg &= vbCrLf & splt(i + j)
                            i = i + (j - 1)
                            Exit Do
                        End If
                        msg &= vbCrLf & vbTab & "   " & j - 1 & " " & splt(i + j)
                        If InStr(splt(i + j), "Next ") > 0 Then
                            msg &= vbCrLf
                        End If

                        j += 1
                        If i + j > UBound(splt) Then
                            Exit Do
                        End If
                    Loop
                    msg &= vbCrLf
                End If

            End If
        Next
        ' The output is kept in gsx_text as well as shown.
        msg = Replace(msg, "[GSX]", "")
        GsxRichTextBox.Text = msg
        gsx_text = msg
        ' Tabs are removed from the gate detail, and an empty result shows the placeholder.
        s4 = Replace(s4, vbTab, "")
        If s4 = "" Then s4 = "-- not available --"
        Label35.Text = s4
        set_gsx_highlights(s4, s3)

        ' If a search term is present, the search runs again over the new text.
        If Trim(TextBox2.Text) <> "" Then search_txt(5)

        ' Exit Sub stops the normal path from running into the error handler.
        Exit Sub
nogsx:
        Resume Next
    End Sub

    Private Sub Button7_Click_1(sender As Object, e As EventArgs) Handles Button7.Click

        If dept = "" Then Exit Sub
        ' EscapeDataString encodes the departure code, while the literal "+" joins it to "GSX".
        ' For example, "EGLL" gives q=EGLL+GSX.
        Dim url As String = "https://flightsim.to/search/?q=" & Uri.EscapeDataString(dept) & "+GSX"
        Try
            ' A failure to open the browser is ignored.
            Process.Start(url)
        Catch ex As Exception

        End Try

    End Sub


    Private Sub ListBox1_MouseDown(sender As Object, e As MouseEventArgs) Handles ListBox1.MouseDown

        Dim f As String
        If ListBox1.SelectedIndex < 0 Then Exit Sub
        ' The chosen file name is joined to the gsxpth folder.
        f = gsxpth & "\" & ListBox1.SelectedItem.ToString
        get_parking(f)

    End Sub

    Sub get_parking(f As String)

        Dim ss As String
        Dim splt() As String
        Dim j As Integer
        Dim ss1 As String
        ' The file text goes into the shared parking field, which get_parkingsystem then reads and
        ' rewrites.
        parking = loadtext(f)
        ListBox3.Items.Clear()
        ' The lazy pattern captures each [section] name. Only names containing "gate", "parking",
        ' "ramp" or "none" are kept, and the match is case-sensitive.
        For Each m As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(parking, "\[(.*?)\]")

            ss = m.Groups(1).Value
            If InStr(ss, "gate") = 0 And InStr(ss, "parking") = 0 And InStr(ss, "ramp") = 0 And InStr(ss, "none") = 0 Then
                Continue For
            End If
            ss = ss & ":" & get_parkingsystem(ss)
            ss = Replace(ss, "gate", "Gate")
            ss = Replace(ss, "park", "Park")
            ' Single letters with whitespace on both sides are uppercased. For example, "Gate a
            ' 12" becomes "Gate A 12".
            ss1 = System.Text.RegularExpressions.Regex.Replace(ss, "(?<=\s)[a-zA-Z](?=\s)", Function(mm) mm.Value.ToUpper())
            splt = Split(ss1, " ")
            ' A first word shorter than four characters is uppercased whole.
            If Len(splt(0)) < 4 Then
                ss1 = UCase(splt(0)) & Mid(ss1, Len(splt(0)) + 1)
            End If
            j = InStr(ss1, ":")
            If j > 1 Then
                ' The character just before the first colon is uppercased. For example, "gate a
                ' 12b: marshaller (jetway)" ends up as "Gate A 12B: marshaller (jetway)".
                Mid(ss1, j - 1, 1) = UCase(Mid(ss1, j - 1, 1))
            End If
            ListBox3.Items.Add(ss1)
        Next
    End Sub

    ''' <summary>
    ''' Takes the text after the first occurrence of the section name and cuts it just past the "["
    ''' of the next gate, parking or ramp section. It then reads the parkingsystem value up to the
    ''' end of its line. If the name is not found, or there is no parkingsystem key, the result is
    ''' Nothing, which the caller appends as empty text.
    ''' </summary>
    Function get_parkingsystem(s1 As String) As String
        Dim splt() As String
        Dim ss As String
        Dim i As Integer
        Dim m2() As String
        ' This rewrites the shared parking text on every call, turning " =" into "=".
        parking = Replace(parking, " =", "=")
        splt = Split(parking, s1)
        If UBound(splt) = 0 Then
            Exit Function
        End If
        For Each m As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(splt(1), "\[(.*?)\]")
            ss = m.Groups(1).Value
            If InStr(ss, "gate") = 0 And InStr(ss, "parking") = 0 And InStr(ss, "ramp") = 0 Then
                Continue For
            End If
            Exit For
        Next
        i = InStr(splt(1), ss)
        If i = 0 Or ss = "" Then
        Else
            ' InStr is 1-based, so the first i - 1 characters still include the "[" before the
            ' next section name.
            splt(1) = splt(1).Substring(0, i - 1)
        End If
        If splt(1) = "" Then
            MsgBox("oops")
        Else
            m2 = Split(splt(1), "parkingsystem")
            If UBound(m2) = 0 Then Exit Function
            i = InStr(m2(1), vbCrLf)
            If i > 0 Then
                m2(1) = m2(1).Substring(0, i - 1)
            End If
            m2(1) = Replace(m2(1), "=", "")

            If InStr(m2(1), "Marshal") > 0 Then
                ss = " marshaller "
                ' Spacing after "=" is removed so that "hasjetway= 1" also matches. Any value
                ' containing "Marshal" becomes " marshaller ", with "(jetway)" added when the
                ' section has a jetway.
                splt(1) = Replace(splt(1), "= 1", "=1")
                If InStr(splt(1), "hasjetway=1") > 0 Then ss &= "(jetway)"
            Else
                ss = m2(1)
            End If
            ' Any "]" in the result becomes ":".
            ss = Replace(ss, "]", ":")
            get_parkingsystem = ss
        End If
    End Function


    Private Sub PictureBox11_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox11.MouseDown
        SetCursorWait()
        ' The GSX file list is refreshed before the log is parsed again.
        get_gsx_files()
        get_gsx()
        SetCursorDefault()
    End Sub

    Private Sub PictureBox11_Click(sender As Object, e As EventArgs) Handles PictureBox11.Click

    End Sub
End Class
