' Handles a set of menu and list commands on the main form: opening the current file as plain
' text, printing the ATC rows, checking for an update, and opening the website. It also downloads
' the latest SimBrief flight plan XML and turns it into comma-separated waypoint strings for the
' main route and the alternate. Printing is a two-step exchange: the menu handler fills txt and
' resets printline, then PrintPage consumes rows page by page through those shared fields. The
' SimBrief import saves the raw XML, fills pth_sim when empty, and gets the destination runway
' heading from get_rw. Each waypoint field is read with get_wrd.
Imports System.IO
Imports System.Drawing.Printing
Imports System.IO.Compression

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub ToolStripMenuItem5_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem5.Click

        ' An unset path and a path that Dir cannot find both stop here, with the cursor reset and
        ' the path shown.
        If curf = "" Or Dir(curf) = "" Then
            SetCursorDefault()
            MsgBox("Can't find:" + curf)
            Return
        End If
        Try
            ' The text from loadtext overwrites a fixed scratch file under system, which is then
            ' opened with the shell's default program for .txt files.
            Dim txt As String = loadtext(curf)
            Dim p As String = Application.StartupPath + "\system\1.txt"
            File.WriteAllText(p, txt)
            Process.Start(p)
        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        End Try

    End Sub

    Private Sub ToolStripMenuItem3_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem3.Click
        ' PrintPage prints the lines of txt from printline on, one ATC row a line.
        txt = rows_text(AtisList.Items)
        ' printline must be reset here because PrintPage keeps advancing it across pages and
        ' resumes from it on each call.
        printline = 0
        PrintDialog1.Document = PrintDocument1
        If PrintDialog1.ShowDialog() = DialogResult.OK Then PrintDocument1.Print()
    End Sub

    ''' <summary>
    ''' Runs once per page and draws rows until the next row would pass the bottom margin, then sets
    ''' HasMorePages so it is called again from printline. Line spacing is the height of the list's
    ''' first row. Example: with margins from 100 to 1000 and a row height of 17, the rows start at
    ''' 100, 117 and so on. The row at 967 is drawn, and the next one stops because 984+17 exceeds
    ''' 1000, so the page holds 52 rows.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim startX As Integer = e.MarginBounds.Left
        Dim startY As Integer = e.MarginBounds.Top
        Dim arr() As String = Split(txt, vbCrLf)
        Dim printFont = New Font("Arial", 8, FontStyle.Regular)

        ' Any exception just ends the page; the font is still disposed after the block.
        Try
            Do While printline < AtisList.Items.Count
                If startY + AtisList.GetItemRect(0).Height > e.MarginBounds.Bottom Then
                    e.HasMorePages = True
                    Exit Do
                End If
                e.Graphics.DrawString(arr(printline), printFont, System.Drawing.Brushes.Black, startX, startY)
                startY += AtisList.GetItemRect(0).Height
                printline += 1
            Loop
        Catch ex As Exception
        End Try
        printFont.Dispose()
    End Sub

    ''' <summary>
    ''' Tells whether callsign ends s1. A callsign containing a space is found by position and must
    ''' sit within one character of the end, but never at position 1. Example: s1 "Contact ABC 12"
    ''' (14 characters) and callsign "ABC 12" (6 characters) give position 9, and |9-8| is 1, so the
    ''' result is True.
    ''' </summary>
    Public Function chk_copil(ByVal s1 As String) As Boolean
        Dim res As Boolean = False
        Dim sarr() As String
        If InStr(callsign, " ") > 0 Then
            Dim ln As Integer = InStr(s1, callsign)
            If Math.Abs(ln - (Len(s1) - Len(callsign))) < 2 Then res = True
            If ln = 1 Then res = False
        Else
            ' A one-word callsign must equal the last space-separated word. When it also equals
            ' the second word, the result is False and s1 is shown in a message box, which
            ' includes any two-word s1 that ends with it.
            sarr = Split(s1, " ")
            If sarr(UBound(sarr)) = callsign Then res = True
            If UBound(sarr) > 0 AndAlso sarr(1) = callsign Then
                res = False
                MsgBox("Chk first " + s1)
            End If
        End If
        Return res
    End Function

    Private Sub AtisList_DrawColumnHeader(sender As Object, e As DrawListViewColumnHeaderEventArgs) Handles AtisList.DrawColumnHeader

    End Sub

    Private Sub ListBox4_MouseDown(sender As Object, e As MouseEventArgs) Handles ListBox4.MouseDown
        search_list(20)
    End Sub
    ''' <summary>
    ''' Fetches the latest version text with a blocking XMLHTTP GET; DoEvents lets the form repaint
    ''' around it. The return value stays empty on every path. aa only controls whether the "latest
    ''' version" message appears, so a call with False stays silent unless an update exists.
    ''' </summary>
    Public Function chkupd(ByVal aa As Boolean) As String
        Dim res As Integer
        res = 0

        Dim url As String = "https://www.flightsimtools.example/updbatc", vn As String
        Dim lin As String : lin = ""

        Dim objhttp As Object = CreateObject("Microsoft.XMLHTTP")
        SetCursorWait()
        Application.DoEvents()
        objhttp.Open("GET", url, False)
        Application.DoEvents()
        Try
            objhttp.send()
            ' A non-200 status goes through the same catch as a network failure, with the cursor
            ' reset.
            If objhttp.Status <> 200 Then Throw New Exception("the server answered " & objhttp.Status)
        Catch ex As Exception
            SetCursorDefault()
            MsgBox("Error: " & ex.Message)
            Return lin
        End Try

        Application.DoEvents()
        vn = objhttp.responseText

        ' The comparison uses the dec_ results of the local version and the fetched version.
        If dec_(curvers) < dec_(vn) Then
            res = MsgBox("Update is available:" + vn + vbCrLf + vbCrLf + "Download update?", MsgBoxStyle.YesNo)
            If res = MsgBoxResult.Yes Then
                url = "https://www.flightsimtools.example/osm/taltarex.html"
                Try
                    Process.Start(url)
                Catch ex As Exception
                End Try
            End If
        Else
            If aa Then MsgBox("You have the latest version.")
        End If
        SetCursorDefault()
        Return lin
    End Function

    ''' <summary>
    ''' Finds s2 in s1, then the first icao_code tag after it, and returns the text up to the next
    ''' closing tag. The 11 skipped characters are the length of "&lt;icao_code&gt;". Example: s1
    ''' "&lt;origin&gt;&lt;icao_code&gt;EGLL&lt;/icao_code&gt;" with s2 "&lt;origin&gt;" gives
    ''' "EGLL". A missing marker gives "".
    ''' </summary>
    Public Function get_icao(ByVal s1 As String, ByVal s2 As String) As String
        Dim ln As Integer, res As String
        res = ""
        ln = InStr(s1, s2)
        If ln = 0 Then Return ""
        s2 = Mid(s1, ln + Len(s2))
        ln = InStr(s2, "<icao_code>")
        If ln > 0 Then
            s2 = Mid(s2, ln + 11)
            ln = InStr(s2, "</")
            If ln > 0 Then res = s2.Substring(0, ln - 1)
        End If
        Return res
    End Function
    ''' <summary>
    ''' Returns the first word inside the first &lt;s3&gt; tag of ss, up to the next "&lt;/". Any
    ''' error leaves "".
    ''' </summary>
    Public Function get_wrd(ss As String, ByVal s3 As String) As String
        Dim res As String, ln As Integer
        res = ""
        Try
            Dim ss2() As String = Split(ss, "<" + s3 + ">")
            If UBound(ss2) > 0 Then
                Dim a As String = ss2(1)
                ln = InStr(a, "</")
                If ln > 0 Then
                    res = a.Substring(0, ln - 1)
                    res = Replace(res, "TOP OF CLIMB", "TOC")
                    res = Replace(res, "TOP OF DESCENT", "TOD")
                    ' The two phrases are shortened first so they survive the cut at the first
                    ' space: "TOP OF CLIMB" becomes "TOC", while "ABC DEF" becomes "ABC".
                    ln = InStr(res, " ")
                    If ln > 0 Then res = res.Substring(0, ln - 1)
                End If
            End If

        Catch ex As Exception

        End Try
        Return res

    End Function


    ''' <summary>
    ''' The first mouse-up after a search clears the selection and restores column 4 on every item:
    ''' a fixed dark background and the foreground of column 2. Each item therefore needs at least
    ''' five subitems.
    ''' </summary>
    Private Sub ContactList_MouseUp(sender As Object, e As MouseEventArgs) Handles ContactList.MouseUp
        Dim j As Integer
        If _searchActive Then
            ContactList.SelectedItems.Clear()
            _searchActive = False
            With ContactList
                For Each s As ListViewItem In .Items
                    For j = 4 To 4
                        s.SubItems(j).BackColor = Color.FromArgb(49, 51, 56)
                        s.SubItems(j).ForeColor = s.SubItems(2).ForeColor
                    Next
                Next
            End With
        End If

    End Sub

    Private Sub ToolStripMenuItem6_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem6.Click
        chkupd(True)
    End Sub

    Private Sub WebsiteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles WebsiteToolStripMenuItem.Click
        Dim lin As String = "https://www.flightsimtools.example/osm/taltarex.html"

        Try
            Process.Start(lin)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ToolStripMenuItem7_Click(sender As Object, e As EventArgs)
    End Sub

    ''' <summary>
    ''' Returns True only after the route string is built into SimBriefWaypoints and saved; the
    ''' alternate goes into symalt.
    ''' </summary>
    Public Function get_latest_simbrief() As Boolean
        Dim lin As String
        Dim url As String = "https://www.simbrief.com/api/xml.fetcher.php?username=" + simb

        Dim sarr() As String
        Dim p, p2_2, pt As Long, s2 As String



        Dim vn As String
        Dim lin4 As Integer
        Dim alt As String = ""

        get_latest_simbrief = False

        If Trim(simb) = "" Then
            MsgBox("Add SimBrief username in Tools,Options")
            SetCursorDefault()
            Exit Function
        End If


        ' With Resume Next, a failing statement is skipped and the function goes on. Example:
        ' without a <route> tag, sarr(1) fails, pt keeps its default of 0, and "No route found!"
        ' is shown.
        On Error GoTo starthere

        Dim objhttp As Object = CreateObject("Microsoft.XMLHTTP")
        SetCursorWait()

        Application.DoEvents()
        objhttp.Open("GET", url, False)
        Application.DoEvents()
        objhttp.send()

        Dim reso As String

        Application.DoEvents()

        reso = objhttp.responseText
        ' Status stays 0 when the request got no answer, e.g. with the network down.
        If objhttp.Status = 0 Then
            MsgBox("Error: no answer from SimBrief")
            SetCursorDefault()
            Exit Function
        End If
        ' An empty body is taken to mean SimBrief did not know the username.
        If Trim(reso) = "" Then
            MsgBox("Username not known")
            SetCursorDefault()
            Exit Function
        End If

        url = Path.Combine(Application.StartupPath, "simbrief", "latest.xml")
        savetext(url, reso)

        ' pth_sim is only filled while empty; 11 is the length of "<directory>".
        If pth_sim = "" Then
            lin4 = InStr(reso, "<directory>")
            If lin4 > 0 Then
                Dim tt As String = Mid(reso, lin4 + 11)
                lin4 = InStr(tt, "</")
                If lin4 > 0 Then
                    pth_sim = tt.Substring(0, lin4 - 1)
                End If
            End If

        End If



        vn = ""

        ' Cuts the alternate navlog out of reso so the main ident split sees only main-route
        ' fixes. Example: "A<alternate_navlog>X</alternate_navlog>B" leaves reso
        ' "A</alternate_navlog>B" and alt "<alternate_navlog>X". Without a closing tag, reso keeps
        ' only the text before the opening tag.
        lin4 = InStr(reso, "<alternate_navlog>")
        If lin4 > 0 Then
            s2 = Mid(reso, lin4)
            reso = reso.Substring(0, lin4 - 1)
            p2_2 = InStr(s2, "</alternate_navlog>")
            If p2_2 > 0 Then
                alt = s2.Substring(0, p2_2 - 1)
                reso = reso + Mid(s2, p2_2)
            End If
        End If
        _runwayHeading = get_rw(reso)
        Application.DoEvents()


        sarr = Split(reso, "<route>")

        pt = InStr(sarr(1), "</route>")
        If pt = 0 Then
            MsgBox("No route found!")
            SetCursorDefault()
            Exit Function
        End If
        sarr(1) = sarr(1).Substring(0, pt - 1)

        ' Element 0 is the text before the first ident, so the loop starts at 1. Each fix appends
        ' "#name,lat,long,altitude,fuel,". "@" marks an airport and "+" a SID/STAR fix, so
        ' "#+ABC,51.5,-0.4,5000,8000," is one such record.
        sarr = Split(reso, "<ident>")
        SimBriefWaypoints = ""
        For p = 1 To UBound(sarr)
            lin = get_wrd(sarr(p), "is_sid_star")
            ' The ident is taken up to its closing tag; the name field is the fallback.
            pt = InStr(sarr(p), "</iden")
            If pt > 0 Then
                vn = sarr(p).Substring(0, pt - 1)
            Else
                vn = get_wrd(sarr(p), "name")
            End If
            If InStr(sarr(p), ">apt<") > 0 Then
                vn = "@" & vn
            Else
                If lin = "1" Then vn = "+" & vn
            End If

            SimBriefWaypoints = SimBriefWaypoints + "#" & nocoms(vn) + ","

            vn = get_wrd(sarr(p), "pos_lat")
            SimBriefWaypoints = SimBriefWaypoints + nocoms(vn) + ","
            vn = get_wrd(sarr(p), "pos_long")
            SimBriefWaypoints = SimBriefWaypoints + nocoms(vn) + ","
            vn = get_wrd(sarr(p), "altitude_feet")
            SimBriefWaypoints = SimBriefWaypoints + nocoms(vn) + ","
            vn = get_wrd(sarr(p), "fuel_plan_onboard")
            SimBriefWaypoints = SimBriefWaypoints + nocoms(vn) + ","

        Next
        ' Alternate fixes get "~" and, for airports, a leading "*" ("*~"). They carry only name,
        ' latitude and longitude.
        symalt = ""
        If alt <> "" Then
            sarr = Split(alt, "<ident>")

            For p = 1 To UBound(sarr)
                lin = get_wrd(sarr(p), "is_sid_star")
                pt = InStr(sarr(p), "</iden")
                If pt > 0 Then
                    vn = sarr(p).Substring(0, pt - 1)
                Else
                    vn = get_wrd(sarr(p), "name")
                End If
                vn = "~" & vn
                If InStr(sarr(p), ">apt<") > 0 Then
                    vn = "*" & vn
                Else
                    If lin = "1" Then vn = "+" & vn
                End If

                symalt = symalt + "#" & nocoms(vn) + ","

                vn = get_wrd(sarr(p), "pos_lat")
                symalt = symalt + nocoms(vn) + ","
                vn = get_wrd(sarr(p), "pos_long")
                symalt = symalt + nocoms(vn) + ","
            Next
        End If
        SetCursorDefault()
        ' Only the main route string is written to simbrief.txt.
        url = Application.StartupPath + "\simbrief\simbrief.txt"
        savetext(url, SimBriefWaypoints)
        sarr = Split(reso, "<link>")
        ListBox2.Items.Clear()
        get_latest_simbrief = True
        Exit Function
starthere:
        Resume Next
    End Function
    ''' <summary>
    ''' Reads the first plan_rwy after the destination tag, drops R, L and C, and multiplies by 10.
    ''' Example: "27L" gives 270. The closing destination tag only has to exist. If an error occurs,
    ''' the result stays 0 unless already set.
    ''' </summary>
    Public Function get_rw(ByVal s1 As String) As Integer
        On Error GoTo starthere
        get_rw = 0
        Dim ln As Integer = InStr(s1, "<destin")
        If ln > 0 Then
            Dim res As String = Mid(s1, ln + 10)
            ln = InStr(res, "</dest")
            If ln > 0 Then
                Dim sarr() As String = Split(res, "<plan_rwy>")
                If UBound(sarr) > 0 Then
                    ln = InStr(sarr(1), "</")
                    If ln > 0 Then
                        res = sarr(1).Substring(0, ln - 1)
                        res = Replace(res, "R", "")
                        res = Replace(res, "L", "")
                        res = Replace(res, "C", "")
                        get_rw = dec_(res) * 10
                    End If
                End If
            End If
        End If
        Exit Function
starthere:
        Resume Next
    End Function

    Private Sub AboutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AboutToolStripMenuItem.Click
        Infor.ShowDialog()
    End Sub

End Class
