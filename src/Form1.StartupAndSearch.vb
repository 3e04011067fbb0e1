' Starts up the main window and handles its file, search and layout events. The load handler
' builds controls and bitmaps, restarts the program elevated when needed, creates working folders
' and reads settings through loaddat() and lookup text files. Logs named on the command line are
' then parsed and plotted. The search code reads the tab index that TabControl1_MouseDown stores
' in tabs, and a shared counter scnt that cycles through the matches. On closing, settings are
' written by savedat() and the chart bitmaps are released.
Imports System.Security.Principal
Imports GMap.NET
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports System.IO
Imports System.Runtime.InteropServices
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim pth As String, aa As Integer

        curvers = "4.67"
        cap("")
        ' From here on, any statement that raises an error jumps to L1, whose Resume Next carries
        ' on with the following statement, so a failing step is skipped and the load does not
        ' stop.
        On Error GoTo L1

        With GMapControl1
            clear_cache(10)
            .ShowCenter = False
            .AllowDrop = True
            .CacheLocation = archpth
            .Dock = DockStyle.None
            .DragButton = Windows.Forms.MouseButtons.Left
        End With
        With PictureBox9
            .Width = GMapControl1.Width
            .Height = GMapControl1.Height
            Dim formGraphic As Graphics = Me.CreateGraphics
            ' The snapshot bitmap matches the map control's size and takes its resolution from the
            ' form's Graphics, which is disposed at once because only its settings are needed.
            MapSnapshot = New Bitmap(.Width, .Height, formGraphic)
            formGraphic.Dispose()
        End With
        ComboBox2.Items.Add("---")
        ComboBox2.Items.Add("Destination")
        ComboBox2.Items.Add("Departure")

        ' Without elevation, a second copy is started with the "runas" verb and the same
        ' arguments, which asks for UAC approval, and this copy then exits. If that start fails,
        ' the handler above skips it and the warning and exit still run.
        If Not IsRunningAsAdmin() Then
            Dim startInfo As New ProcessStartInfo() With {
                .FileName = Application.ExecutablePath,
                .Arguments = String.Join(" ", My.Application.CommandLineArgs.Select(Function(a) """" & a & """")),
                .Verb = "runas" ' Triggers UAC elevation
            }
            Process.Start(startInfo)
            MessageBox.Show("You must run this program as Administrator.", "Permission Required", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Application.Exit()
        End If
        Dim testSingle As Single = 0.5
        ' InStr turns the Single into text using the current culture, so under a culture with a
        ' comma decimal separator 0.5 becomes "0,5" and dcm becomes True.
        dcm = InStr(testSingle, ",") > 0
        KeyPreview = True
        With ComboBox1
            .Items.Add("10 sec")
            .Items.Add("15 sec")
            .Items.Add("20 sec")
            .Items.Add("30 sec")
            .Items.Add("45 sec")
            .Items.Add("1 min")
            .Items.Add("2 min")
            .Items.Add("5 min")
            .Items.Add("10 min")
            .Items.Add("20 min")
            .Items.Add("30 min")
            .Text = "10 sec"
        End With
        Me.AllowDrop = True
        ' The simbrief folder sits beside the executable and is created on first run.
        pth = Application.StartupPath & "\simbrief"
        If Dir(pth, vbDirectory) = "" Then
            CreateFolder(pth)
            Application.DoEvents()
        End If
        pth = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "/AppData/Roaming/altelin"
        ' These four bitmaps are sized to their picture boxes as they are at load time and are
        ' disposed in Form1_FormClosing.
        RouteChartBitmap = New Bitmap(PictureBox2.Width, PictureBox2.Height)
        BarChartBitmap = New Bitmap(PictureBox3.Width, PictureBox3.Height)
        LegendBitmap = New Bitmap(PictureBox4.Width, PictureBox4.Height)
        SecondaryChartBitmap = New Bitmap(PictureBox1.Width, PictureBox1.Height)

        pth = pth & "/BLS"
        _appDataPath = pth
        ' Only doubled backslashes are collapsed here; the forward slashes from the profile path
        ' stay, and Windows file APIs accept the mixed separators.
        _appDataPath = Replace(_appDataPath, "\\", "\")
        If Dir(pth, vbDirectory) = "" Then CreateFolder(pth)
        pth = Application.StartupPath & "\logs\"
        If Dir(pth, vbDirectory) = "" Then CreateFolder(pth)
        pth = _appDataPath & "\mps\"
        pth = Replace(pth, "\\", "\")
        If Dir(pth, vbDirectory) = "" Then CreateFolder(pth)
        ' mapid starts at 2 before loaddat() runs, and the Select below checks the menu item for
        ' whatever value it holds afterwards; 8 or values above 11 check no item.
        mapid = 2
        ' All eight recent-file slots are blanked before updatemenus() rebuilds the recent-files
        ' menu, and before command-line logs are added to them.
        For aa = 0 To 7
            _recentFiles(aa) = ""
        Next
        updatemenus()

        chknotepd = True
        yescols = True
        loaddat()
        ship = False
        Select Case mapid
            Case 0
                OpenstreetToolStripMenuItem.Checked = True
            Case 1
                OpencycleToolStripMenuItem.Checked = True
            Case 2
                ToolStripMenuItem8.Checked = True
            Case 3
                ToolStripMenuItem9.Checked = True
            Case 4
                ToolStripMenuItem10.Checked = True
            Case 5
                ToolStripMenuItem11.Checked = True
            Case 7
                ToolStripMenuItem12.Checked = True
            Case 6
                ToolStripMenuItem13.Checked = True
            Case 9
                ToolStripMenuItem14.Checked = True
            Case 10
                ToolStripMenuItem15.Checked = True
            Case 11
                ToolStripMenuItem16.Checked = True
        End Select

        ' The provider is set to Bing here whatever mapid holds. Of the two Mode assignments that
        ' follow, the second is the one in effect.
        GMapControl1.MapProvider = GMap.NET.MapProviders.BingMapProvider.Instance
        GMaps.Instance.Mode = GMap.NET.AccessMode.ServerOnly
        GMaps.Instance.Mode = GMap.NET.AccessMode.ServerAndCache
        ' apdat holds the airport records that get_dest searches.
        apdat = loadtext(Application.StartupPath & "\system\adat")
        PictureBox9.BringToFront()

        get_lvcolumns(1)
        get_lvcolumns(2)
        get_lvcolumns(12)
        get_lvcolumns(8)
        plot_legend(1)
        ' airports_dat is loaded before the command-line logs, as get_iata reads it for them.
        pth = Application.StartupPath & "\system\aphp"
        ' Dir returns "" for a missing file, so airports_dat stays unchanged when the file is
        ' absent.
        If Dir(pth) <> "" And pth <> "" Then
            airports_dat = loadtext(pth)

        End If
        ' An argument is either "path" or "path=value". For example, "c:\x\a.log=B2" gives the
        ' path "c:\x\a.log"; the value is not used. Only paths containing ".log" are loaded, each
        ' one as a new flight, and each is added to the recent-files menu.
        For Each s In My.Application.CommandLineArgs

            Dim ind As Integer = s.IndexOf("=")
            If ind < 0 Then
                pth = s
            Else
                pth = s.Substring(0, ind)
            End If
            ' The path is lowercased before the ".log" test, so ".LOG" also matches; Windows paths
            ' ignore case, so the file still opens.
            pth = LCase(pth)
            If pth <> "" And InStr(pth, ".log") > 0 Then
                _newFlight = True
                ' The order matters: new_flgt resets the flight, parse_log reads the file,
                ' calc_route derives the route from the parsed data, and plot_map draws it.
                new_flgt()
                parse_log(pth, 0)
                calc_route(0)
                plot_map(False)

                sort_menu(pth)
                updatemenus()
            End If


        Next

        ' pth_lts only gets the default traffic-log path in the user profile when nothing has set
        ' it, for example in loaddat().
        If pth_lts = "" Then
            pth_lts = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "\AppData\Roaming\fsltl-trafic-injector\logs\fsltl-traffic.log"

        End If
        If Trim(gsxpth) = "" Then gsxpth = "c:\users\" & SystemInformation.UserName & "\AppData\Roaming\Virtuali\GSX\MSFS"
        ' GSX files are only listed when the folder exists, so a missing GSX install leaves
        ' ListBox1 empty.
        If Dir(gsxpth, vbDirectory) <> "" Then get_gsx_files()
        Dim tt3 As Single = 0.5
        gdec = InStr(tt3, ",") > 0

        ShowNoPhoto()
        Label26.BringToFront()
        Label23.BringToFront()
        CenterToScreen()
        SetCursorDefault()
        Exit Sub

' Target of On Error GoTo L1: Resume Next continues with the statement after the one that failed.
L1:
        Resume Next
    End Sub
    ''' <summary>
    ''' Directory.CreateDirectory also creates any missing parent folders and does nothing if the
    ''' folder exists. On failure the user is told to create it by hand, and the caller continues.
    ''' </summary>
    Public Sub CreateFolder(F As String)
        On Error GoTo L0
        Directory.CreateDirectory(F)
        Exit Sub
L0:
        MsgBox("Cannot create folder" & F & vbCrLf & "Please create this folder And restart the program." & vbCrLf & "Error:" & ErrorToString())
        Resume Next
    End Sub

    ''' <summary>
    ''' Fills ListBox1 with the .ini files in gsxpth, with the first four characters of each name
    ''' uppercased; for example "egll-gates.ini" is shown as "EGLL-gates.ini". ListBox3 is cleared
    ''' as well.
    ''' </summary>
    Sub get_gsx_files()
        Dim aa() As String
        Dim ss As String
        On Error Resume Next
        ListBox1.Items.Clear()
        ListBox3.Items.Clear()
        If gsxpth = "" Then

            MsgBox("Add AppData\Roaming\Virtuali\GSX\MSFS folder Tools, Setup")
            Exit Sub
        End If
        ' With On Error Resume Next, an unreadable folder makes GetFiles fail, and the loop then
        ' finds no names, so the list stays empty.
        aa = Directory.GetFiles(gsxpth)
        For Each s As String In aa
            If InStr(LCase(s), ".ini") > 0 Then
                ss = Path.GetFileName(s)
                ss = ss.Substring(0, 4).ToUpper & Mid$(ss, 5)
                ListBox1.Items.Add(ss)
            End If

        Next
    End Sub

    Private Sub GMapControl1_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles GMapControl1.DragEnter
        ' Allow drag only if the data is a file
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub


    ''' <summary>
    ''' Dropped files are not loaded as logs. Each one is opened with its shell-associated program.
    ''' </summary>
    Private Sub GMapControl1_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles GMapControl1.DragDrop
        ' Retrieve dropped file paths
        Dim files() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())

        ' Open each dropped file
        For Each file As String In files
            ' Try to open the file
            If IO.File.Exists(file) Then
                Try
                    ' Open the file with the associated application
                    Process.Start(New ProcessStartInfo(file) With {.UseShellExecute = True})
                Catch ex As Exception
                    MessageBox.Show("Could Not open file:  " & file & vbNewLine & ex.Message)
                End Try
            End If
        Next
    End Sub
    ''' <summary>
    ''' savedat() runs before the bitmaps are released, and the timer is disposed first so that a
    ''' pending tick cannot run during shutdown.
    ''' </summary>
    Private Sub Form1_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not Timer1 Is Nothing Then
            Timer1.Dispose()

        End If
        savedat()
        SecondaryChartBitmap.Dispose()
        SecondaryChartBitmap = Nothing
        RouteChartBitmap.Dispose()
        RouteChartBitmap = Nothing
        BarChartBitmap.Dispose()
        LegendBitmap.Dispose()


    End Sub
    ''' <summary>
    ''' Looks up a code in apdat, where records are separated by "#" and fields by ",". It finds
    ''' ",code,", goes back to the record's "#", cuts the record at the next "#" and returns
    ''' "#code,field0,field1," with each value passed through nocoms. For example,
    ''' "#London,UK,EGLL,#Paris,..." with "EGLL" gives "#EGLL,London,UK,". The result is Nothing
    ''' when the code is not found or the record has fewer than two fields.
    ''' </summary>
    Function get_dest(s2 As String) As String
        Dim ll As Integer, nx As Integer
        Dim xm() As String
        Dim ss As String
        Try
            ' The commas on both sides of the code match whole fields only, so "EGL" does not
            ' match inside ",EGLL,".
            ll = InStr(apdat, "," & s2 & ",")
            If ll > 0 Then
                nx = InStrRev(apdat, "#", ll)
                If nx > 0 Then
                    ss = Mid$(apdat, nx + 1)
                    nx = InStr(ss, "#")
                    If nx > 0 Then
                        ss = ss.Substring(0, nx - 1)
                    End If

                    xm = Split(ss, ",")
                    get_dest += "#" & nocoms(s2) & "," & nocoms(xm(0)) & "," & nocoms(xm(1)) & ","
                End If
            End If
        Catch
        End Try

    End Function
    ''' <summary>
    ''' Copies the currently open log file curf to the chosen location. The copy then becomes the
    ''' current file and is shown in the caption.
    ''' </summary>
    Private Sub SaveCopyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveCopyToolStripMenuItem.Click
        Dim pth As String = ""
        If _logData = "" Then
            MsgBox("No log found")
            Exit Sub
        End If
        pth = Application.StartupPath & "\logs"

        Try

            If Dir(pth, vbDirectory) = "" Then CreateFolder(pth)
            With SaveFileDialog1
                .Title = "Save Log"

                .Filter = "Log Files| *.log"
                .FileName = curf
                .InitialDirectory = Application.StartupPath & "\logs"
                .OverwritePrompt = True
                .AddExtension = True
            End With

            If SaveFileDialog1.ShowDialog = DialogResult.OK Then
                pth = SaveFileDialog1.FileName()
                If pth <> "" Then FileCopy(curf, pth)
                curf = pth
                cap(curf)
            End If
        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The eight Men handlers map menu entries 1 to 8 onto recent-file slots 0 to 7.
    ''' </summary>
    Private Sub Men1ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Men1ToolStripMenuItem.Click
        get_menu_file(0)
    End Sub

    Private Sub Men2ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Men2ToolStripMenuItem.Click
        get_menu_file(1)
    End Sub

    Private Sub Men3ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Men3ToolStripMenuItem.Click
        get_menu_file(2)
    End Sub

    Private Sub Men4ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Men4ToolStripMenuItem.Click
        get_menu_file(3)
    End Sub

    Private Sub Men5ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Men5ToolStripMenuItem.Click
        get_menu_file(4)
    End Sub

    Private Sub Men6ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Men6ToolStripMenuItem.Click
        get_menu_file(5)
    End Sub

    Private Sub Men7ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Men7ToolStripMenuItem.Click
        get_menu_file(6)
    End Sub

    Private Sub Men8ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Men8ToolStripMenuItem.Click
        get_menu_file(7)
    End Sub

    ''' <summary>
    ''' Lays out the controls from TabControl1's size, which follows the form size less fixed
    ''' margins. Any exception stops the remaining layout steps and is ignored.
    ''' </summary>
    Private Sub Form1_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        Try
            With TabControl1

                .Height = Me.Height - .Top - 50
                AtisList.Top = 0
                TextBox6.Width = .Width - 20

                TextBox3.Width = .Width - 20
                TextBox6.Top = .Height - TextBox6.Height - 30

                TextBox3.Top = TextBox6.Top - TextBox3.Height
                AtisList.Height = TextBox3.Top - AtisList.Top
                ContactList.Height = AtisList.Height
                .Width = Me.Width - .Left - 25
                FlightListView.Height = .Height - FlightListView.Top - 30
                TimeLineList.Height = .Height - TimeLineList.Top - 30
                RouteList.Height = .Height - RouteList.Top - 30
                AllFlightsList.Height = .Height - AllFlightsList.Top - 30

                Dim hhh As Long
                hhh = .Height - PictureBox1.Top - 30
                ' PictureBox1 is only resized while the new height would exceed 50, so a very
                ' short window keeps its last height.
                If hhh > 50 Then PictureBox1.Height = .Height - PictureBox1.Top - 30

                ' plot_chart runs here so the chart is redrawn for the new PictureBox1 height; the
                ' widths set after this call take effect only at the next redraw.
                plot_chart()
                AtisList.Width = .Width - AtisList.Left - 20
                ContactList.Width = .Width - ContactList.Left - 20
                FlightListView.Width = .Width - FlightListView.Left - 20
                TimeLineList.Width = .Width - TimeLineList.Left - 20
                hhh = Me.Width - (ComboBox1.Width + Button8.Width + 40)
                ' ComboBox1 only moves right when the window leaves more than 800 pixels for it;
                ' Button8 always follows ComboBox1.
                If hhh > 800 Then ComboBox1.Left = Me.Width - (ComboBox1.Width + Button8.Width + 40)
                Button8.Left = ComboBox1.Left + ComboBox1.Width + 10
                ListBox4.Height = TextBox3.Top - ListBox4.Top
                TextBox4.Width = .Width - TextBox4.Left - 20

                RouteList.Width = TabControl1.Width - RouteList.Left - 20
                DepartureList.Width = .Width - ArrivalList.Left - 10
                ArrivalList.Width = .Width - ArrivalList.Left - 10
                TextBox7.Height = .Height - TextBox7.Top - 30
            End With
            With textbox1
                .Height = TabControl1.Height - .Top - 40
                .Width = TabControl1.Width - .Left - 20
            End With

            With RichTextOutput
                .Height = TabControl1.Height - .Top - 60
                .Width = TabControl1.Width - .Left - 20
            End With
            With GsxRichTextBox
                .Height = TabControl1.Height - .Top - 60
                .Width = TabControl1.Width - .Left - 20
            End With
            With ItemListView
                .Height = TabControl1.Height - .Top - 100
                .Width = TabControl1.Width - .Left - 20
            End With
            ListBox1.Height = TabControl1.Height - ListBox1.Top - 20
            ListBox3.Height = ListBox1.Height
        Catch ex As Exception

        End Try

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub SaveAsToolStripMenuItem_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
        Exit Sub


    End Sub

    Private Sub ToolStripMenuItem2_Click(sender As Object, e As EventArgs)

    End Sub
    ''' <summary>
    ''' With aa = 0, returns the folder part including the trailing backslash; with aa = 1, returns
    ''' the file name. For example, "c:/x/a.log" becomes "c:\x\a.log", the last "\" is at position
    ''' 5, and the results are "c:\x\" and "a.log". Any other aa returns the input unchanged.
    ''' Without a separator, 0 gives "" and 1 gives the whole string.
    ''' </summary>
    Function ftrim(s1 As String, aa As Integer) As String
        Dim ss As String = s1
        s1 = Replace(s1, "/", "\")
        Dim xx As Integer = InStrRev(s1, "\")
        Select Case aa
            Case 0
                ss = s1.Substring(0, xx)
            Case 1
                ss = Mid(s1, xx + 1)
        End Select
        Return ss
    End Function


    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        ' The comparison is evaluated first and Trim acts on its "True" or "False" text, so only a
        ' fully empty box returns focus; text made only of spaces goes on to the search.
        If Trim(TextBox2.Text = "") Then
            TextBox2.Select()
            Return
        End If
        ' tabs holds the tab index stored by TabControl1_MouseDown and picks the list to search.
        ' Tab 12 first restores the plain GSX text, so highlights from an earlier search are
        ' removed.
        Select Case tabs
            Case 1
                search_list(0)
            Case 2
                search_list(1)
            Case 3
                search_list(8)
            Case 11
                search_list(11)
            Case 12
                With GsxRichTextBox
                    .SelectionFont = GsxRichTextBox.Font
                    .ForeColor = Color.White
                    .SelectionColor = .ForeColor

                    .Text = gsx_text
                End With

                set_gsx_highlights("", "")

                search_txt(5)
        End Select

    End Sub
    ''' <summary>
    ''' Only mode 5 is handled; it marks every occurrence of TextBox2's text in the GSX box.
    ''' </summary>
    Sub search_txt(aa As Integer)
        Dim lok As String = TextBox2.Text
        Select Case aa
            Case 5
                HighlightAll(GsxRichTextBox, lok, Color.Yellow)
        End Select


    End Sub
    Private Sub TextBox2_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox2.KeyPress
        Try

            ' Enter in the search box runs the same search as Button5.
            If e.KeyChar = vbCr Then Button5.PerformClick()
        Catch

        End Try
    End Sub
    ''' <summary>
    ''' Highlights list cells that contain the search text. It scans subitems d to f of each item
    ''' and counts the matching items in b. Each call scrolls to the match with index scnt and then
    ''' advances scnt, so repeated searches step through the matches. Modes 3 to 6 and 11 keep
    ''' AtisList with g = "" and column 3, so they only reset colours and find nothing.
    ''' </summary>
    Sub search_list(aa As Integer)
        Dim a As Integer, b As Integer, e As Integer, f As Integer, fnd As Boolean
        Dim d As Integer = 3, g As String = ""
        Dim hx As Object = AtisList
        Dim str() As String
        Dim col As Integer = 1
        On Error GoTo L0
        Select Case aa
            Case 0
                col = 1
                g = LCase(Me.TextBox2.Text)
                d = 6
                f = d
            Case 20
                ' Mode 20 searches ContactList for the first comma-separated field of the selected
                ' ListBox4 entry.
                g = LCase(ListBox4.Items(ListBox4.SelectedIndex))
                str = Split(g, ",")
                g = str(0)
                d = 2
                f = d
                hx = ContactList
            Case 2
                g = LCase(Me.TextBox2.Text)
                d = 4
                f = d
                hx = ContactList
                col = 2
            Case 1
                g = LCase(Me.TextBox2.Text)
                d = 2
                f = d
                hx = TimeLineList
                col = 0
            Case 8
                g = LCase(Me.TextBox2.Text)
                d = 1
                f = 4
                hx = RouteList
                col = 0
            Case 7
                g = LCase(Me.TextBox2.Text)
                d = 0
                f = 2
                hx = AllFlightsList
                If _columnSet = 8 Then
                    col = 3
                Else
                    col = 0
                End If
            Case 11

            Case 3


            Case 4

            Case 5
            Case 6
        End Select


        g = Trim(g)

        ' _searchActive stays True after a search; this method clears it only when the list is
        ' empty.
        _searchActive = True
        Label3.Text = "Found:0"

        With hx
            If (.Items.Count < 1) Then

                _searchActive = False
                Exit Sub
            End If

            SetCursorWait()

            For Each li As ListViewItem In .Items
                fnd = False


                For a = d To f
                    If aa = 1 Then
                        ' Each cell in the range is first reset to its normal colours, so
                        ' highlights from the previous search are removed. TimeLineList (mode 1)
                        ' uses a grey background, RouteList (mode 8) uses white, and the other
                        ' lists use dark grey with the text colour of column col.
                        li.SubItems(a).BackColor = Color.FromArgb(67, 67, 67)
                        li.SubItems(a).ForeColor = Color.White
                    Else
                        If aa <> 8 Then
                            li.SubItems(a).BackColor = Color.FromArgb(49, 51, 56)
                        Else
                            li.SubItems(a).BackColor = Color.White
                        End If
                        li.SubItems(a).ForeColor = li.SubItems(col).ForeColor

                    End If

                    ' The g <> "" test is needed because InStr finds an empty string in any text,
                    ' which would highlight every cell.
                    If InStr(LCase(li.SubItems(a).Text), g) > 0 And g <> "" Then
                        li.UseItemStyleForSubItems = False
                        If aa <> 1 Then
                            li.SubItems(a).ForeColor = Color.Black
                            li.SubItems(a).BackColor = Color.Yellow
                        Else
                            li.SubItems(a).ForeColor = Color.Yellow
                        End If
                        fnd = True
                        ' b is the index of the current matching item, so only the scnt-th match
                        ' is scrolled into view.
                        If b = scnt Then
                            li.EnsureVisible()
                        End If

                    End If
                    e += 1
                Next
                If fnd = True Then b += 1
            Next
        End With

        scnt += 1
        ' Wraps the cycle: with 3 matches, scnt goes 0, 1, 2 and then back to 0. With no matches,
        ' b - 1 is -1, so scnt resets to 0.
        If scnt > b - 1 Then scnt = 0
        Label3.Text = "Found:" & b
        SetCursorDefault()
        Exit Sub
L0:
        Resume Next
    End Sub

    ''' <summary>
    ''' mls and mapp are saved before the dialog so the map is only replotted when Form2 changed
    ''' either one; shwtimer enables the timer controls.
    ''' </summary>
    Private Sub OptionsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OptionsToolStripMenuItem.Click
        Dim ml As Integer = mls
        Dim mp As Integer = mapp


        Form2.ShowDialog()
        Button8.Enabled = shwtimer
        ComboBox1.Enabled = shwtimer
        CheckBox11.Text = mls & " miles"
        If ml <> mls Or mapp <> mp Then
            plot_map(True)
        End If
    End Sub
    ''' <summary>
    ''' Returns the column 6 text of the first AtisList entry that contains every space-separated
    ''' word of s2, matched as substrings and without regard to case. It also sets reply to the
    ''' entry that follows it, or to "" when it is the last entry.
    ''' </summary>
    Function get_line(s2 As String) As String
        Dim aa As Integer, ss As String
        Dim m() As String
        Dim ax As Integer, bx As Integer
        get_line = ""
        Try
            s2 = LCase(s2)

            m = Split(s2, " ")
            With AtisList
                For aa = 0 To .Items.Count - 1
                    ss = LCase(.Items(aa).SubItems(6).Text)
                    ' bx starts at -1 and rises once for each word found, so it equals UBound(m)
                    ' only when every word matched. For example, "cleared to land" has UBound 2
                    ' and needs three hits. Empty words from double spaces always match, because
                    ' InStr finds "" at position 1.
                    bx = -1
                    For ax = 0 To UBound(m)
                        If InStr(ss, m(ax)) > 0 Then bx += 1
                    Next

                    If bx = UBound(m) Then
                        get_line = .Items(aa).SubItems(6).Text
                        If aa + 1 < .Items.Count Then reply = .Items(aa + 1).SubItems(6).Text Else reply = ""

                        Exit For
                    End If
                Next
            End With


        Catch ex As Exception

        End Try
    End Function



    Private Sub TabControl1_MouseDown(sender As Object, e As MouseEventArgs) Handles TabControl1.MouseDown
        ' Stores the tab index for Button5_Click. Tab 12 reloads the GSX data on each click, while
        ' tab 10 loads SimBrief data only while ListBox2 is still empty.
        tabs = TabControl1.SelectedIndex
        If tabs = 12 Then get_gsx()

        If tabs = 10 And ListBox2.Items.Count = 0 Then get_simbrief()


    End Sub


End Class
