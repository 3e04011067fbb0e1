' Drives the timeline, traffic and SimBrief pages of the main form. The timeline builder copies
' CPDLC lines into ItemListView and AtisList rows into TimeLineList, giving each row an icon image
' from the system/imgs folder. Traffic lookups choose a position from the timer state, speed,
' altitude and the airport buttons, then pass a "lat/lon" string to get_live, reading airport
' coordinates from the '#'-separated apdat text. The SimBrief path reads the downloaded
' latest.xml, sorts its links into image and document lists, puts the briefing text in TextBox7
' and shows the first route or profile image. Several routines use On Error Resume Next, so a
' failing statement is skipped and the routine carries on.
Imports System.Net
Imports System.Math
Imports System.IO
Imports System.IO.Compression
Imports System.Runtime.InteropServices
Imports GMap.NET.MapProviders
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub CheckBox8_MouseUp(sender As Object, e As MouseEventArgs)
        ' The map is redrawn only while a colour filter is set.
        If _colorFilter <> "" Then plot_map(True)
    End Sub
    ''' <summary>
    ''' Scans RouteList from the bottom up, so the lowest row whose first column contains s2 wins
    ''' and its second column is returned. The match is a substring test, so "AB" also matches
    ''' "ABC". An empty list or no match returns "---".
    ''' </summary>
    Public Function get_lastmsg(s2 As String) As String
        Dim aa As String = "---"
        With RouteList
            Dim i As Integer
            For i = .Items.Count - 1 To 0 Step -1
                If InStr(.Items(i).SubItems(0).Text, s2) > 0 Then
                    aa = .Items(i).SubItems(1).Text
                    Exit For
                End If
            Next
        End With
        Return aa
    End Function
    Private Sub Button2_Click_1(sender As Object, e As EventArgs)
        SetCursorWait()
        SetCursorDefault()

    End Sub
    Private Sub Form1_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles Me.PreviewKeyDown
    End Sub

    Private Sub RouteList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles RouteList.SelectedIndexChanged

    End Sub
    Private Sub AllFlightsList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles AllFlightsList.SelectedIndexChanged

    End Sub

    Private Sub ToolStripMenuItem11_Click(sender As Object, e As EventArgs)
        open_file(1)
    End Sub

    Private Sub ListBox3_SelectedIndexChanged(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Opens the invite link with the default handler. A failure to start it is swallowed.
    ''' </summary>
    Private Sub TALTAREXDiscordToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TALTAREXDiscordToolStripMenuItem.Click
        Dim url As String
        url = "https://discord.com/invite/beyondatc"
        Try
            System.Diagnostics.Process.Start(url)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Label19_MouseDown(sender As Object, e As MouseEventArgs) Handles Label19.MouseDown
        TabControl1.SelectedIndex = 9
        ' The tabs field has to follow the selected page, because Button4_Click branches on it.
        tabs = 9
    End Sub

    Private Sub RadioButton3_MouseUp(sender As Object, e As MouseEventArgs) Handles RadioButton3.MouseUp
        plot_chart()
    End Sub

    Private Sub PreviewLogToolStripMenuItem_Click(sender As Object, e As EventArgs)
        get_player(1)
    End Sub

    ''' <summary>
    ''' Fills two lists. CPDLC text from get_cpdlc is split on CRLF, and each non-empty line becomes
    ''' an ItemListView row. Each AtisList row then becomes a TimeLineList row: a message, a heading
    ''' or a weather line. All icons go into one shared 60x50 ImageList. jn holds the position of
    ''' the next row in the list being filled, and it is reset between the two passes.
    ''' </summary>
    Private Sub add_timeline_rows()
        Dim imageList As New ImageList()

        ' With Resume Next, a missing icon file or a short source row skips only the failing
        ' statement, and the loop goes on.
        On Error GoTo eek
        get_lvcolumns(4)

        Dim radio As String = get_cpdlc()

        Dim iul, ult, tr, jn As Integer
        Dim arr As String
        Dim d As String
        Dim icon As String
        If radio <> "" Then
            Dim st() As String = Split(radio, vbCrLf)
            ult = UBound(st)
            jn = 0
            For iul = 0 To ult
                If st(iul) <> "" Then
                    ' The direction is read from the whole line before the time prefix is cut off.
                    icon = GetCpdlcDirection(st(iul))
                    tr = InStr(st(iul), vbTab)
                    If tr > 0 Then
                        ' For "12:30<TAB>WILCO", InStr gives 6, so d is "12:30" and the line keeps
                        ' "WILCO". A line with no tab gets an empty time.
                        d = st(iul).Substring(0, tr - 1)
                        st(iul) = Mid(st(iul), tr + 1)
                    Else
                        d = ""
                    End If
                    ' GetCpdlcDirection returns "In" or "out", so every non-empty line gets an
                    ' image row loaded from In.png or out.png.
                    If icon <> "" Then
                        Dim item As New ListViewItem(Application.StartupPath & "/system/imgs/" & icon & ".png")
                        imageList.ImageSize = New Size(60, 50)

                        ItemListView.SmallImageList = imageList
                        ' Images.Add returns the index of the new image, and pixels of the given
                        ' colour are keyed out as transparent.
                        item.ImageIndex = imageList.Images.Add(Image.FromFile(item.Text), Color.Transparent)

                        ItemListView.Items.Add(item)
                        ' Turning off the item style lets the per-column colours below take
                        ' effect.
                        ItemListView.Items.Item(jn).UseItemStyleForSubItems = False

                        ItemListView.Items.Item(jn).BackColor = Color.LightGray
                    End If
                    If radio = "Me" Then tr = tr - 1

                    ItemListView.Items.Item(jn).SubItems.Add(d)
                    ItemListView.Items.Item(jn).SubItems.Add(st(iul))

                    ItemListView.Items.Item(jn).SubItems.Item(0).BackColor = Color.Red
                    ItemListView.Items.Item(jn).SubItems.Item(1).ForeColor = Color.White
                    ItemListView.Items.Item(jn).SubItems.Item(1).BackColor = Color.FromArgb(67, 67, 67)
                    jn = jn + 1
                End If
            Next

        End If
        radio = ""
        jn = 0
        With AtisList
            For iul = 0 To AtisList.Items.Count - 1
                arr = .Items(iul).SubItems(6).Text
                ' Cleared for each row so that parse_call runs again on every message.
                call_sign = ""
                ' An empty first column with text in column 6 marks a message row. Any other row
                ' may be a heading or a weather line.
                If .Items(iul).SubItems(0).Text = "" And arr <> "" Then
                    radio = .Items(iul).SubItems(1).Text
                    ' Own transmissions ("Me") use icon p, or p1 when column 1 is violet; a
                    ' non-violet row shows the parsed callsign as its sender when one is found.
                    ' Other senders use icon a, or ai when column 6 is light grey.
                    If radio = "Me" Then
                        icon = "p"
                        If AtisList.Items(iul).SubItems(1).ForeColor = Color.Violet Then
                            icon = "p1" 'hoppie radio
                        Else
                            If call_sign = "" Then call_sign = parse_call(arr, 0)
                            If call_sign <> "" Then radio = call_sign
                        End If
                    Else
                        tr = 1
                        icon = "a"
                        If call_sign = "" Then call_sign = parse_call(arr, 0)
                        If AtisList.Items(iul).SubItems(6).ForeColor = Color.LightGray Then icon = "ai"
                    End If

                    If .Items(iul).SubItems.Count > 5 Then
                        Dim item As New ListViewItem(Application.StartupPath & "/system/imgs/" & icon & ".png")
                        imageList.ImageSize = New Size(60, 50)

                        TimeLineList.SmallImageList = imageList
                        item.ImageIndex = imageList.Images.Add(Image.FromFile(item.Text), Color.Transparent)

                        TimeLineList.Items.Add(item)
                        TimeLineList.Items.Item(jn).UseItemStyleForSubItems = False


                        If radio = "Me" Then tr = tr - 1

                        ' Column 3 of the source row becomes the second column, and the message
                        ' text in column 6 becomes the third.
                        TimeLineList.Items.Item(jn).SubItems.Add(.Items(iul).SubItems(3).Text)
                        TimeLineList.Items.Item(jn).SubItems.Add(.Items(iul).SubItems(6).Text)

                        TimeLineList.Items.Item(jn).SubItems.Item(1).ForeColor = Color.White
                        TimeLineList.Items.Item(jn).SubItems.Item(1).BackColor = Color.FromArgb(67, 67, 67)


                        jn = jn + 1
                    End If
                Else
                    ' A first column that dec_ reads as positive marks a heading row. It gets the
                    ' f icon, and its first two columns are placed between two runs of 50 dashes.
                    If dec_(.Items(iul).SubItems(0).Text) > 0 Then
                        TimeLineList.SmallImageList = imageList
                        Dim item As New ListViewItem(Application.StartupPath & "/system/imgs/" & "f.png")

                        imageList.ImageSize = New Size(60, 50)

                        TimeLineList.SmallImageList = imageList
                        item.ImageIndex = imageList.Images.Add(Image.FromFile(item.Text), Color.Transparent)
                        TimeLineList.Items.Add(item)
                        TimeLineList.Items.Item(jn).SubItems.Add("")
                        TimeLineList.Items.Item(jn).SubItems.Add(StrDup(50, "-") & .Items(iul).SubItems(0).Text & " " & .Items(iul).SubItems(1).Text & StrDup(50, "-"))
                        jn = jn + 1

                    ElseIf InStr(.Items(iul).SubItems(0).Text, "ATIS") > 0 Or InStr(.Items(iul).SubItems(0).Text, "metar") > 0 Then
                        Dim item As New ListViewItem(Application.StartupPath & "/system/imgs/" & "m.png")
                        imageList.ImageSize = New Size(60, 50)

                        TimeLineList.SmallImageList = imageList
                        item.ImageIndex = imageList.Images.Add(Image.FromFile(item.Text), Color.White)
                        TimeLineList.Items.Add(item)

                        TimeLineList.Items.Item(jn).SubItems.Add(.Items(iul).SubItems(1).Text)
                        TimeLineList.Items.Item(jn).SubItems.Add(.Items(iul).SubItems(6).Text)
                        jn = jn + 1
                    End If
                End If
            Next
        End With


        Exit Sub
eek:
        Resume Next
    End Sub
    ''' <summary>
    ''' Later tests override earlier ones. "REQUEST", "WILCO", "ROGER" or "STBY" give "out", but any
    ''' "(" forces "In". For example, "WILCO (FL350)" gives "In". The result is used as an icon file
    ''' name.
    ''' </summary>
    Public Function GetCpdlcDirection(s1 As String) As String
        Dim xs As String = "In"
        If InStr(s1, "REQUEST") > 0 Or InStr(s1, "WILCO") > 0 Then xs = "out"
        If InStr(s1, "ROGER") > 0 Or InStr(s1, "STBY") > 0 Then xs = "out"
        If InStr(s1, "(") > 0 Then xs = "In"
        Return xs
    End Function

    ''' <summary>
    ''' Picks a list from the current tab. cn is the first column reset and ty is the column whose
    ''' text colour is copied. Tab 1 uses AtisList from column 6, tab 33 ContactList from 4, tab 2
    ''' TimeLineList from 2, tab 7 AllFlightsList from 1, and tab 3 RouteList from 1. Every other
    ''' tab keeps AtisList from column 3.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Dim sy As Integer
        Dim bls As Boolean
        Dim cn As Integer = 3
        Dim tx As String = ""
        Dim co As Object = AtisList
        Dim ty As Integer = 1
        Select Case tabs
            Case 1
                ty = 1
                cn = 6
            Case 33
                cn = 4
                co = ContactList
                ty = 2
            Case 2
                cn = 2
                co = TimeLineList
                ty = 1
            Case 7
                cn = 1
                co = AllFlightsList
                ty = 2
            Case 3
                cn = 1
                co = RouteList
                ty = 0
            Case 4
            Case 5
            Case 6
        End Select
        _searchActive = True
        Dim s As String = ""
        Label3.Text = "Found:  0"

        Try
            With co
                ' This exits before the wait cursor is set, so an empty list leaves the cursor as
                ' it is.
                If .Items.Count < 1 Then Exit Sub
                SetCursorWait()
                For Each item As ListViewItem In .Items
                    bls = False
                    ' Resets the searched columns, from cn on, to the background of the current tab.
                    For sy = cn To co.Columns.Count - 1
                        If tabs < 2 Then
                            item.SubItems(sy).BackColor = Color.FromArgb(49, 51, 56)
                        Else
                            If tabs <> 3 Then
                                item.SubItems(sy).BackColor = Color.FromArgb(67, 67, 67)
                                ' On tab 7 the grey just set is replaced by the background of
                                ' column 2.
                                If tabs = 7 Then item.SubItems(sy).BackColor = item.SubItems(2).BackColor
                            Else
                                item.SubItems(sy).BackColor = Color.White
                            End If
                        End If
                        item.SubItems(sy).ForeColor = item.SubItems(ty).ForeColor
                    Next
                Next
            End With
        Catch ex As Exception
        End Try
        SetCursorDefault()
    End Sub

    Private Sub TimeLineList_MouseDown(sender As Object, e As MouseEventArgs) Handles TimeLineList.MouseDown
        If e.Button <> MouseButtons.Right Then Exit Sub
        ' _menuSource tells the shared context menu which list opened it; 4 means the timeline.
        _menuSource = 4
        menu1.Show(TimeLineList, e.Location)
    End Sub

    Private Sub RouteList_MouseDown(sender As Object, e As MouseEventArgs)

    End Sub

    Private Sub Button2_Click_2(sender As Object, e As EventArgs) Handles Button2.Click
        enroute = 0
        ' While Timer1 runs, get_traffic would turn any mode into live mode 0, so the arrival
        ' lookup is refused instead.
        If Timer1.Enabled = True Then
            MsgBox("Cancel timer")
            Exit Sub
        End If
        get_traffic(3)
        plot_map(False)

    End Sub

    Private Sub ListBox10_SelectedIndexChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        If Timer1.Enabled = True Then
            MsgBox("Cancel timer")
            Exit Sub
        End If
        enroute = 0
        get_traffic(1)
        plot_map(False)

    End Sub

    ''' <summary>
    ''' Resolves the mode first. While Timer1 runs, every mode becomes 0. Otherwise 0 becomes 1, and
    ''' 1 falls back to 0 above 180 speed or 3000 altitude. Past the zero check on plat/plon, modes
    ''' 0, 1 and 2 return early, either doing nothing or calling get_current_traffic(1) when
    ''' CheckBox9 is ticked. Only mode 3 reaches the airport fetch below.
    ''' </summary>
    Public Sub get_traffic(aa As Byte)
        'aa=0 use current lat lon,aa=1 origin lat lon, aa=2 test, aa=3 use current arrival


        Dim icao, pth As String
        Dim arr() As String
        Dim ll As Long
        Dim t As Integer
        get_lvcolumns(11)
        get_lvcolumns(10)
        On Error GoTo eek

        ' A zero in either coordinate means there is no position yet, so nothing is fetched.
        If plat = 0 Or plon = 0 Then Exit Sub
        If Timer1.Enabled = True Then
            aa = 0 'live data
        Else
            If aa = 0 Then
                aa = 1
            End If
        End If
        ' For example, mode 1 with curspd 250 becomes 0, a live lookup.
        If aa = 1 And (curspd > 180 Or curalt > 3000) Then aa = 0


        Select Case aa
            Case 0, 2
                If plat = 0 Or plon = 0 Then
                    arr = Split(Replace(Label7.Text, ":", ": "), " ")
                Else
                    If CheckBox9.Checked = False Then
                        Exit Sub
                    Else
                        get_current_traffic(1)
                        Exit Sub
                    End If
                End If
                icao = Button10.Text
            Case 3
                ' Adding a space after the colon makes text like "X:ABCD" split into "X:" and
                ' "ABCD".
                arr = Split(Replace(Label6.Text, ":", ": "), " ")
                icao = Button2.Text
            Case 1
                arr = Split(Replace(Label7.Text, ":", ": "), " ")
                icao = Button10.Text
                cury = plat
                curx = plon
                enroute = 0
                If plat = 0 Or plon = 0 Then
                    arr = Split(Replace(Label6.Text, ":", ": "), " ")
                Else
                    If CheckBox9.Checked = False Then
                        Exit Sub
                    Else
                        get_current_traffic(1)
                        Exit Sub
                    End If
                End If
        End Select

        If aa = 0 Or aa = 2 Then
        Else
            ' The label, split after its colon, must hold at least two words; the second (the
            ' airport) names both list headings.
            If UBound(arr) < 1 Then Exit Sub
            SetCursorWait()
            ShowNoPhoto()
            Label22.Text = "Departures " & arr(1)
            Label21.Text = "Arrivals " & arr(1)
        End If
        get_live(cury & "/" & curx) 'current
        ' If get_live leaves enroute at -1, the airport fetch is skipped.
        If enroute = -1 Then SetCursorDefault() : Exit Sub
        ' Finds the ICAO code in apdat and takes the record between the '#' before the match and
        ' the next '#'. Its first two comma fields form the path, so a record "A,B,..." gives
        ' "A/B". With no match, only the position lookup above has run.
        ll = InStr(apdat, icao)
        ' Set from the button text whether or not apdat holds the code.
        _airportCode = get_iata(icao)
        If ll > 0 Then
            t = InStrRev(apdat, "#", ll)
            If t > 0 Then
                icao = Mid(apdat, t + 1)
                t = InStr(icao, "#")
                If t > 0 Then icao = icao.Substring(0, t - 1)
                arr = Split(icao, ",")
                If UBound(arr) > 0 Then
                    pth = arr(0) & "/" & arr(1)
                    get_live(pth)
                End If
            End If
        End If


        SetCursorDefault()
        Exit Sub
eek:
        Resume Next
    End Sub
    Private Sub ListBox9_SelectedIndexChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub Button11_Click_1(sender As Object, e As EventArgs) Handles Button11.Click
        get_current_traffic(0)
        plot_map(True)
    End Sub

    Private Sub ContactList_MouseDown(sender As Object, e As MouseEventArgs) Handles ContactList.MouseDown
        If e.Button <> MouseButtons.Right Then Exit Sub
        ' 2 identifies the contact list to the shared menu.
        _menuSource = 2
        menu1.Show(ContactList, e.Location)
    End Sub

    ''' <summary>
    ''' Mode 0 first copies the aircraft position cury/curx into plat/plon, and any other mode uses
    ''' plat/plon as they stand. get_live runs only when both values are non-zero.
    ''' </summary>
    Public Sub get_current_traffic(aa As Integer)
        'use userplane lat lon
        If aa = 0 Then
            plat = cury
            plon = curx
        End If
        Dim ll As String = plat & "/" & plon
        If plat = 0 Or plon = 0 Then Exit Sub
        get_live(ll)

    End Sub

    Private Sub CheckBox9_MouseUp(sender As Object, e As MouseEventArgs) Handles CheckBox9.MouseUp
    End Sub

    ''' <summary>
    ''' A left click on a row shows the picture for column 3. The "---" placeholder is skipped.
    ''' </summary>
    Private Sub FlightsList_MouseUp(sender As Object, e As MouseEventArgs) Handles FlightsList.MouseUp
        Dim icao As String
        Dim rw As Integer
        Try
            If e.Button = MouseButtons.Right Then Exit Sub
            If FlightsList.SelectedItems.Count > 0 Then
                Dim item As ListViewItem = FlightsList.SelectedItems(0)
                rw = item.Index
                icao = FlightsList.Items(rw).SubItems(3).Text
                If icao <> "---" Then
                    show_pic(0, icao)
                End If
            End If

        Catch ex As Exception
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' The presence of imgs\lgs\fr.png marks the archive as already unpacked. ExtractToDirectory
    ''' throws when a target file already exists, so a partly unpacked folder ends in the error box.
    ''' </summary>
    Public Sub ExtractLogos()
        Dim pth As String = Application.StartupPath & "\system\lgs.zip"
        Dim pth_out As String = Application.StartupPath & "\system\imgs\"
        Dim chk As String = Application.StartupPath & "\system\imgs\lgs\fr.png"

        If Dir(chk) <> "" Then Exit Sub
        Try
            ZipFile.ExtractToDirectory(pth, pth_out)
        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        End Try
    End Sub

    Private Sub Button12_Click_1(sender As Object, e As EventArgs) Handles Button12.Click
        get_simbrief()
    End Sub
    ''' <summary>
    ''' Requires get_latest_simbrief to succeed. Links in latest.xml are cut out between
    ''' "&lt;link&gt;" and "&lt;/link". A .gif whose name holds "route" or "profile" goes to
    ''' ListBox5, and .pdf and .pln links go to ListBox2. tm collects the document links already
    ''' taken, and a link already in tm is skipped. A "_mda" document link, prefixed with pth_sim,
    ''' becomes the briefing text source.
    ''' </summary>
    Public Sub get_simbrief()
        get_lvcolumns(12)
        If get_latest_simbrief() = False Then
            SetCursorDefault()
            Exit Sub
        End If
        SetCursorWait()
        Dim tm As String
        Dim st() As String
        Dim cnt As Integer
        Dim cv As Long
        Dim pth As String = Application.StartupPath & "\simbrief\simbrief.txt"
        tm = loadtext(pth)
        st = Split(tm, "#")
        Dim txt As String = "SID"
        On Error GoTo eek
        sim_txt = ""
        pth = Application.StartupPath & "\simbrief\latest.xml"
        tm = loadtext(pth)
        st = Split(tm, "<link>")
        ListBox2.Items.Clear()
        ListBox5.Items.Clear()
        tm = ""
        pth = ""
        ' Piece 0 is the text before the first "<link>", so the loop starts at 1.
        For cnt = 1 To UBound(st)
            cv = InStr(st(cnt), "</link")
            ' When "</link" is missing, cv is 0 and Substring fails and is skipped. The cv > 0
            ' test below then drops the entry.
            txt = st(cnt).Substring(0, cv - 1)

            ' The tests below use the lower-cased copy, so extension case does not matter.
            Dim small As String = LCase(txt)
            If cv > 0 And InStr(tm, txt) = 0 Then
                If InStr(txt, ".gif") > 0 Then
                    If InStr(small, "route") > 0 Or InStr(small, "profile") > 0 Then
                        ListBox5.Items.Add(txt)
                        If pth = "" Then pth = txt

                    End If
                End If
                If InStr(small, ".txt") > 0 Or InStr(small, ".pln") > 0 Or InStr(small, ".pdf") > 0 Then
                    If InStr(small, "_mda") > 0 Then sim_txt = pth_sim & txt
                    If InStr(small, ".txt") = 0 Then
                        ListBox2.Items.Add(st(cnt).Substring(0, cv - 1))
                    End If
                    tm = tm & txt
                End If
            End If
        Next
        ' The text from an earlier briefing is deleted first. With no "_mda" link, sim_txt is
        ' empty, the download raises an error and the handler moves on, so ss.txt is missing:
        ' loadtext reports it and the sub stops before TextBox7 is filled.
        Dim client As WebClient = New WebClient()
        Kill(Application.StartupPath & "\simbrief\ss.txt")
        client.DownloadFile(sim_txt, Application.StartupPath & "\simbrief\ss.txt")
        Application.DoEvents()
        tm = loadtext(Application.StartupPath & "\simbrief\ss.txt")
        If tm = "" Then SetCursorDefault() : Exit Sub
        tm = Replace(tm, vbLf, vbCrLf)
        TextBox7.Text = tm

        ' Shows the first route or profile image.
        plot_simbrief(0)

        SetCursorDefault()
        Exit Sub
eek:
        Resume Next
    End Sub
    ''' <summary>
    ''' aa indexes ListBox5. Images are cached under _appDataPath/mps by file name and fetched from
    ''' pth_sim only when missing, so later views load from disk. An empty ListBox5 returns before
    ''' the cursor is touched.
    ''' </summary>
    Public Sub plot_simbrief(aa As Integer)
        Dim pth, fle As String
        Dim client As WebClient
        If ListBox5.Items.Count = 0 Then Exit Sub
        pth = ListBox5.Items(aa)

        fle = pth_sim & "\" & pth
        pth = _appDataPath & "/mps/" & pth
        Try

            client = New WebClient()

            If pth <> "" Then
                If Dir(pth) = "" Then
                    SetCursorWait()

                    client.DownloadFile(fle, pth)
                End If
            End If
            If Not SimBriefImageBitmap Is Nothing Then SimBriefImageBitmap.Dispose()
            SimBriefImageBitmap = New Bitmap(PictureBox7.Width, PictureBox7.Height)
            PictureBox7.SizeMode = PictureBoxSizeMode.Zoom
            ' Image.FromFile keeps the file open while the image is in use, so the cached copy
            ' cannot be replaced while it is shown; the image it replaces is disposed.
            Dim oldImage As Image = PictureBox7.Image
            PictureBox7.Image = Image.FromFile(pth)
            If Not oldImage Is Nothing Then oldImage.Dispose()

            Dim dc As Graphics = Graphics.FromImage(SimBriefImageBitmap)
            dc.DrawImage(SimBriefImageBitmap, 0, 0)
            PictureBox7.Width = SimBriefImageBitmap.Width
            PictureBox7.Height = SimBriefImageBitmap.Height
            dc.Dispose()
            PictureBox7.Invalidate()
        Catch ex As Exception
        End Try
        SetCursorDefault()
    End Sub
    Private Sub TabPage11_Click(sender As Object, e As EventArgs) Handles TabPage11.Click

    End Sub
    ''' <summary>
    ''' Offers the selected document for saving and opens it afterwards. The filter uses the text
    ''' after the first '.', so "brief.pdf" gives "pdf Files | *.pdf". A .txt path opens in Notepad
    ''' and anything else opens with its associated program. Download and launch failures are
    ''' ignored.
    ''' </summary>
    Private Sub ListBox2_DoubleClick(sender As Object, e As EventArgs) Handles ListBox2.DoubleClick
        Dim psx As WebClient
        Dim idx As Integer
        Dim path, fullpath As String

        idx = ListBox2.SelectedIndex
        path = Application.StartupPath & "\simbrief\latest.xml"
        If idx < 0 Then
            MsgBox("Select document")
            Exit Sub
        End If
        If pth_sim = "" Then Exit Sub
        psx = New WebClient()
        fullpath = pth_sim + ListBox2.Items(idx)

        Dim ett As String = Mid(ListBox2.Items(idx), InStr(ListBox2.Items(idx), ".") + 1)
        Try
            ' Creates the simbrief folder when it is missing, so the dialog's initial directory
            ' exists.
            If Dir(Application.StartupPath & "\simbrief", vbDirectory) = "" Then CreateFolder(Application.StartupPath & "\simbrief")
            With SaveFileDialog1
                .Title = "Save File"
                .Filter = ett & " Files | *." & ett
                .FileName = ListBox2.Items(idx)
                .InitialDirectory = Application.StartupPath & "\simbrief"
                .OverwritePrompt = True
                .AddExtension = True
            End With
            If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
                path = SaveFileDialog1.FileName
                If path <> "" Then
                    Try
                        psx.DownloadFile(fullpath, path)
                        If InStr(path, ".txt") > 0 Then
                            Shell("NOTEPAD.EXE """ & path & """", AppWinStyle.NormalFocus)
                        Else
                            Process.Start(path)
                        End If
                    Catch ex As Exception
                    End Try
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub


    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        ' Both strings are lower-cased, so the search ignores case. A blank query does nothing.
        Dim tm As String = LCase(TextBox7.Text)
        Dim ts As String = LCase(TextBox8.Text)
        If Trim(ts) = "" Then Exit Sub
        srch_simbr(ts, True)
    End Sub

End Class
