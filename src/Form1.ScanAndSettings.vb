' Loads a flight log into the form's lists and map, keeps an eight-entry recent-files menu, and
' saves or restores user settings in a line-based data file. Loading from the button, the File
' menu or a recent-file entry follows the same order: reset state, parse the log into curf's data,
' calc_route, then plot_map. sort_menu, get_menu_file and updatemenus all edit the shared
' _recentFiles array, and updatemenus writes it to the eight menu items afterwards. savedat and
' loaddat share one fixed line order, so a value's position in the file decides which setting it
' restores.
Imports System.IO
Imports System.Threading
Imports System.Drawing.Drawing2D
Imports System.Security.Principal
Imports GMap.NET
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports System.Reflection
Imports System.IO.Compression
Imports Microsoft.Win32


Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        ' A running timer is stopped before the reload so it does not act on the state being reset
        ' here.
        If Timer1.Enabled = True Then disable_timer()
        _newFlight = True
        callsign = ""
        loglength = 0
        ' Passing -1 makes lets_go use the configured Player.log path instead of the file already
        ' in curf.
        lets_go(-1)
        _lastListCount = 0

    End Sub

    Function lets_go(current As Object) As Boolean
        Try
            SetCursorWait()

            ' Any value other than -1 skips the path checks and reparses whatever curf already
            ' names, for example a file opened earlier from the menu.
            If current = -1 Then

                ' On first use the log path is empty, so it is looked up and saved at once so
                ' later runs read it from the settings file.
                If pthbatc = "" Then
                    pthbatc = get_pthbatc()
                    savedat()
                End If

                ' Dir returns an empty string when the file does not exist, which stops the load
                ' before parse_log is reached.
                If Dir(pthbatc) = "" Then
                    MsgBox("Your 'Player.log' file not found. Go Tools,Options")
                    SetCursorDefault()
                    Exit Function
                End If

                curf = pthbatc
            End If
            ' The function returns True once the file checks pass. The early exit above, and an
            ' error in the parse below, return False.
            lets_go = True
            parse_log(curf, 0)
            calc_route(0)
            ' While Timer1 is enabled this call leaves the map alone, so only a manual load
            ' redraws it here.
            If Timer1.Enabled = False Then plot_map(False)
            ' Both lists are scrolled to their last row so the newest entries of the log are in
            ' view after a load.
            If TimeLineList.Items.Count > 0 Then
                TimeLineList.EnsureVisible(TimeLineList.Items.Count - 1)
            End If

            If AtisList.Items.Count > 0 Then
                AtisList.EnsureVisible(AtisList.Items.Count - 1)
            End If

            SetCursorDefault()

        Catch ex As Exception
            SetCursorDefault()
            MsgBox("Error: " & ex.Message)
            lets_go = False
        End Try
    End Function


    ''' <summary>
    ''' Rebuilds the columns of the list chosen by aa; values with no Case leave every list
    ''' unchanged.
    ''' </summary>
    Sub get_lvcolumns(ByVal aa As Integer)

        Select Case aa

            Case 1
                With AtisList
                    ' ListView.Clear removes columns as well as items, so calling this again for
                    ' the same list does not duplicate its columns.
                    .Clear()
                    .View = View.Details
                    .FullRowSelect = True

                    .Columns.Add("Frequency").Width = 100

                    .Columns.Add("Voice").Width = 80
                    .Columns.Add("FL.").Width = 80
                    .Columns.Add("Time").Width = 80
                    .Columns.Add("Alt").Width = 80
                    .Columns.Add("Speed").Width = 80
                    .Columns.Add("Instruction").Width = 2500
                End With
            Case 2
                With ContactList
                    .Clear()
                    .View = View.Details
                    .FullRowSelect = True
                    .Columns.Add("Frequency").Width = 100
                    .Columns.Add("Contact").Width = 250
                    .Columns.Add("Voice").Width = 110
                    .Columns.Add("Snapshot").Width = 80
                    .Columns.Add("Instruction").Width = 2500
                End With

            Case 3
                With FlightListView
                    .Clear()
                    .View = View.Details
                    .FullRowSelect = True
                    .Columns.Add("Frequency").Width = 100
                    .Columns.Add("Voice").Width = 110
                    .Columns.Add("FL.").Width = 80
                    .Columns.Add("Time").Width = 80
                    .Columns.Add("Instruction").Width = 2500
                End With

            Case 4
                With TimeLineList
                    .Clear()
                    .View = View.Details
                    .FullRowSelect = True
                    ' The first column has an empty header and the third a single space, so those
                    ' headers show no text.
                    .Columns.Add("").Width = 61
                    .Columns.Add("Time").Width = 60
                    .Columns.Add(" ").Width = 1190
                End With

            Case 6
                With RouteList
                    .Clear()
                    .View = View.Details
                    .FullRowSelect = True
                    .Columns.Add("Source").Width = 60
                    .Columns.Add("Time").Width = 60
                    .Columns.Add("Alt").Width = 60
                    .Columns.Add("Speed").Width = 60
                    .Columns.Add("Communication").Width = 2500
                End With

            Case 9
                With FlightsList
                    .Clear()
                    .View = View.Details
                    .FullRowSelect = True
                    .Columns.Add("Type").Width = 80
                    .Columns.Add("Alt").Width = 80
                    .Columns.Add("Speed").Width = 80
                    .Columns.Add("Reg").Width = 100
                    .Columns.Add("From").Width = 80
                    .Columns.Add("To").Width = 80
                    .Columns.Add("Flight").Width = 100
                    .Columns.Add("Call Sign").Width = 100
                    .Columns.Add("Airline").Width = 200

                End With

            Case 11
                With ArrivalList
                    .Clear()
                    .FullRowSelect = True
                    ' A new Font is built from the current family at 10 points, replacing the
                    ' list's size but not its family.
                    .Font = New Font(.Font.FontFamily, 10)
                    .Columns.Add("Flight").Width = 80
                    .Columns.Add("Destination").Width = 150
                    .Columns.Add("Airline").Width = 200

                End With

            Case 10
                With DepartureList
                    .Clear()
                    .View = View.Details
                    .FullRowSelect = True
                    .Font = New Font(.Font.FontFamily, 10)
                    .Columns.Add("Flight").Width = 80
                    .Columns.Add("Origin").Width = 150
                    .Columns.Add("Airline").Width = 200
                End With

            Case 8
                With AllFlightsList
                    .Font = New Font(.Font.FontFamily, 12)
                    .Clear()
                    .View = View.Details
                    .FullRowSelect = True

                    .Columns.Add("Type (No Livery)").Width = 150
                    .Columns.Add("Flight").Width = 200
                    .Columns.Add("Mode").Width = 200
                    .Columns.Add("Route").Width = 1200
                End With

            Case 13
                With ItemListView
                    .Clear()
                    .View = View.Details
                    .FullRowSelect = True
                    .Columns.Add("").Width = 61
                    .Columns.Add("Time").Width = 60
                    .Columns.Add(" ").Width = 1190
                End With
        End Select
    End Sub


    ''' <summary>
    ''' Writes every setting as one line in a fixed order; loaddat reads them back by index, so a
    ''' new value must be added at the same position in both methods.
    ''' </summary>
    Sub savedat()

        Try
            Dim ff1 = _appDataPath & "\taltarex.dat"
            ' Collapses a doubled separator, for example "C:\Data\" joined with "\taltarex.dat"
            ' becomes "C:\Data\taltarex.dat".
            ff1 = Replace(ff1, "\\", "\")


            Dim s As String = curvers & vbCrLf
            s = s & pthbatc & vbCrLf

            For n = 0 To 7
                s = s & _recentFiles(n) & vbCrLf
            Next

            s = s & Me.Width & vbCrLf
            s = s & Me.Height & vbCrLf
            Dim k As Integer
            If chknotepd = True Then k = 1 Else k = 0
            s = s & k & vbCrLf
            s = s & TextBox2.Text & vbCrLf
            s = s & tabs & vbCrLf
            s = s & simb & vbCrLf
            If yescols = True Then k = 1 Else k = 0

            s = s & k & vbCrLf
            If shwtimer = True Then k = 1 Else k = 0
            s = s & k & vbCrLf
            ' When none of the three radio buttons is checked, k keeps the value written for
            ' shwtimer (0 or 1); loaddat maps any value below 4 to RadioButton3.
            If RadioButton3.Checked = True Then k = 3
            If RadioButton4.Checked = True Then k = 4
            If RadioButton5.Checked = True Then k = 5
            s = s & k & vbCrLf
            s = s & pth_lts & vbCrLf
            k = 0
            ' Index 20 is always written as 0 so that the following settings keep their positions.
            s = s & k & vbCrLf

            ' Assigning a Boolean to an Integer in VB gives -1 for True and 0 for False, so a
            ' checked box is stored as "-1".
            k = CheckBox4.Checked
            s = s & k & vbCrLf

            k = CheckBox6.Checked
            s = s & k & vbCrLf

            k = ship
            s = s & k & vbCrLf

            k = CheckBox9.Checked
            s = s & k & vbCrLf

            k = CheckBox10.Checked
            s = s & k & vbCrLf
            s = s & TextBox8.Text & vbCrLf

            k = CheckBox11.Checked
            s = s & k & vbCrLf
            mls = dec_(TextBox10.Text)

            s = s & mls & vbCrLf

            k = 0
            ' vrs is stored as -1 or 0, matching the test for -1 in loaddat.
            If vrs = True Then k = -1
            s = s & k & vbCrLf

            s = s & mapp & vbCrLf
            s = s & archpth & vbCrLf
            s = s & mapid & vbCrLf

            k = CheckBox1.Checked

            s = s & k & vbCrLf
            s = s & gsxpth & vbCrLf

            savetext(ff1, s)

        Catch ex As Exception
            MsgBox(ErrorToString() & " " & pthbatc)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the settings written by savedat, matching each index to the line order of that method.
    ''' </summary>
    Sub loaddat()
        Dim ff1 = _appDataPath & "\taltarex.dat"
        ff1 = Replace(ff1, "\\", "\")
        Dim t As String
        Try

        Catch ex As Exception

        End Try

        t = loadtext(ff1)

        Dim s() As String
        ' Splitting on CRLF makes s(0) the version line, so stored values begin at s(1).
        s = Split(t, vbCrLf)

        'For loading

        Try

            ' If the file has fewer lines than expected, the first missing index raises an
            ' exception; settings read before it keep their new values and later ones stay as they
            ' were.
            pthbatc = s(1)
            Form2.TextBox1.Text = pthbatc

            For n = 0 To 7
                _recentFiles(n) = s(n + 2)
            Next

            Dim ww, hh As Long
            Dim i As Integer
            ww = dec_(s(10))
            hh = dec_(s(11))
            i = dec_(s(12))
            If i = 1 Then chknotepd = True Else chknotepd = False

            ' The stored window size is applied only when both sides exceed 500 pixels, so a
            ' missing or tiny value keeps the designer size.
            If ww > 500 And hh > 500 Then
                Me.Width = ww
                Me.Height = hh
            End If


            TextBox2.Text = s(13)
            tabs = dec_(s(14))
            ' The restored number is used directly as a tab index.
            TabControl1.SelectedIndex = tabs
            simb = s(15)
            i = dec_(s(16))
            If i = 1 Then yescols = True Else yescols = False
            yescols = True
            i = dec_(s(17))
            If i = 1 Then shwtimer = True Else shwtimer = False
            Button8.Enabled = shwtimer
            ComboBox1.Enabled = shwtimer

            i = dec_(s(18))
            If i < 4 Then RadioButton3.Checked = True
            If i = 4 Then RadioButton4.Checked = True
            If i = 5 Then RadioButton5.Checked = True
            pth_lts = s(19)
            ' Index 20 is read into i and then replaced by the next line, so its value has no
            ' effect.
            i = dec_(s(20))
            i = dec_(s(21))
            ' Any non-zero stored value, including -1, converts to True when assigned to Checked.
            CheckBox4.Checked = i


            i = dec_(s(22))
            CheckBox6.Checked = i

            i = dec_(s(23))
            ship = i


            i = dec_(s(24))
            CheckBox9.Checked = i

            i = dec_(s(25))
            CheckBox10.Checked = i

            TextBox8.Text = s(26)


            i = dec_(s(27))
            CheckBox11.Checked = i

            mls = dec_(s(28))
            ' A mile setting below 5 falls back to 9, which then appears both in the checkbox
            ' caption and in the text box.
            If mls < 5 Then mls = 9
            CheckBox11.Text = mls & " miles"
            TextBox10.Text = mls

            ' The legend is redrawn from the current RadioButton1 state after the settings above
            ' are applied.
            If RadioButton1.Checked = True Then plot_legend(1) Else plot_legend(2)

            If dec_(s(29)) = -1 Then vrs = True Else vrs = False
            mapp = dec_(s(30))
            ' The menu is refreshed once mapp is known, before the remaining paths are read.
            updatemenus()

            archpth = s(31)
            mapid = dec_(s(32))


            i = dec_(s(33))
            CheckBox1.Checked = i


            gsxpth = s(34)


        Catch ex As Exception
            MsgBox("loaddat error:" & ErrorToString())
        End Try

    End Sub

    Private Sub OpenLogToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenLogToolStripMenuItem.Click
        open_file()

    End Sub

    ''' <summary>
    ''' Shows the open dialog, reloads the chosen log in the same order as lets_go, and moves its
    ''' path to the front of the recent list only when the parse yields rows.
    ''' </summary>
    Sub open_file(Optional ByVal aa As Integer = 0)

        Dim initDir As String = ""
        Dim path As String = ""
        With OpenFileDialog1
            .Title = "Open File"
            .Filter = "Logs| *.log|Text Files|*.txt;"
            .FileName = "*.log"
            ' FilterIndex keeps the filter picked in the previous dialog, so the starting file
            ' pattern follows the last file type chosen.
            If .FilterIndex = 1 Then
                .FileName = "*.log"
            Else
                .FileName = "*.txt"
            End If
            ' deflpth chooses between the default log folder pthlog and the current folder cur_dir
            ' as the start folder.
            If deflpth = True Then initDir = pthlog Else initDir = cur_dir

            .InitialDirectory = initDir
            .CheckFileExists = True 'this will show your user an error if the file doesn't exist
        End With
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            path = OpenFileDialog1.FileName

            ProgressBar1.Value = 0
            If Dir(path) = "" Then
                disable_timer()
                MsgBox("Cannot find log")
                Exit Sub
            End If

            curf = path

            ' All per-flight state is reset before parsing so values from the previous log do not
            ' carry into the new one.
            new_flgt()
            _lastListCount = 0
            parse_log(path, aa)
            calc_route(0)
            plot_map(False)
            ' A log that fills no AtisList rows leaves the recent-files menu unchanged.
            If AtisList.Items.Count = 0 Then Exit Sub

        End If
        ' A cancelled dialog leaves path empty and the recent list as it was.
        If path = "" Then Exit Sub
        ' sort_menu puts the path first and updatemenus then removes any duplicate and refreshes
        ' the menu items.
        sort_menu(path)
        updatemenus()

        If perr = True Then MsgBox("Errors were found in the log file." _
                                   & "This may be an old log file." & vbCrLf _
                                   & "If recently created,please send to support@logviewer.example.")
    End Sub

    ''' <summary>
    ''' Clears every per-flight field, list and overlay so the next parse starts from empty state,
    ''' and stops the timer.
    ''' </summary>
    Sub new_flgt()
        _logData = ""
        _fileSizeBytes = 0
        loglength = 0

        Label15.Text = "Type:"
        maptp = 0
        SelectedListIndex = -1
        _logVersion = 0
        trafdep = ""
        trafdst = ""
        gsx_text = ""

        enroute = 0
        plon = 0
        plat = 0
        oldlog = False
        aprad = ""

        Label26.Visible = False
        textbox1.Text = ""
        callsign = ""
        instr_count = 0
        Label24.Text = "---"
        Label22.Text = "Departures"
        Label21.Text = "Arrivals"
        disable_timer()
        ImportPending = False
        dept = ""
        dest = ""
        _logText = ""
        _flightPlan = ""
        Label29.Text = "Atis:"
        whbat = ""
        wpbat = ""

        GMapControl1.Overlays.Clear()

        _newFlight = True

        FlightsList.Items.Clear()
        RouteList.Items.Clear()
        AllFlightsList.Items.Clear()
        ' New sorter objects drop any sort column chosen for the previous flight.
        lvwColumnSorter = New ListViewColumnSorter()
        AllFlightsList.ListViewItemSorter = lvwColumnSorter
        lvwFlightsSorter = New ListViewColumnSorter()
        FlightsList.ListViewItemSorter = lvwFlightsSorter
        Label19.Text = "Missing Liveries:0"
        Label20.Text = "Available liveries"
        RadioButton3.Checked = True
        RadioButton4.Checked = False
        RadioButton5.Checked = False
        stop_timer()
        Label10.Text = ""
        wpbat = ""
        logdat = ""
        GsxRichTextBox.Text = ""



        Label2.Text = ".../ ..."
        Label3.Text = "Found:0"

        Try

            ' Each new bitmap is assigned before the old one is disposed, so a field never refers
            ' to a disposed bitmap; a control with zero width or height makes the Bitmap
            ' constructor throw, which ends this block early.
            Dim oldBitmap As Bitmap = SecondaryChartBitmap
            SecondaryChartBitmap = New Bitmap(GMapControl1.Width, GMapControl1.Height)
            If oldBitmap IsNot Nothing Then oldBitmap.Dispose()
            oldBitmap = RouteChartBitmap
            RouteChartBitmap = New Bitmap(PictureBox2.Width, PictureBox2.Height)
            If oldBitmap IsNot Nothing Then oldBitmap.Dispose()
            oldBitmap = BarChartBitmap
            BarChartBitmap = New Bitmap(PictureBox3.Width, PictureBox3.Height)
            If oldBitmap IsNot Nothing Then oldBitmap.Dispose()
            PictureBox2.BackColor = Color.Empty
            PictureBox2.Invalidate()
            PictureBox3.BackColor = Color.Empty
            PictureBox3.Invalidate()
            TextBox12.Text = ""

        Catch ex As Exception

        End Try
        ' has_map is cleared even when the bitmap block fails.
        has_map = False

    End Sub

    ''' <summary>
    ''' Stops the timer and puts the timer controls back in their idle state; busy is cleared so a
    ''' later tick or load is not treated as still running.
    ''' </summary>
    Sub stop_timer()
        Timer1.Stop()
        Timer1.Enabled = False
        busy = False
        ComboBox1.Enabled = True
        Button8.ForeColor = Color.Black
        Button8.Text = "Start Timer"


    End Sub

    ''' <summary>
    ''' aa is the menu position 0 to 7; the entry's path is captured before the list is reordered,
    ''' so pthol still names the chosen file afterwards.
    ''' </summary>
    Sub get_menu_file(ByVal aa As Integer)
        'loads logs from the MRU menu
        Dim pthol As String = _recentFiles(aa)
        Dim pthnw As String = ""
        If Trim(_recentFiles(aa)) = "" Then Exit Sub
        new_flgt()
        _lastListCount = 0


        SetCursorWait()
        Try

            ' Paths without ".log" are sent to import_csv instead of the log parser.
            If InStr(pthol, ".log") > 0 Then
                If Dir(pthol) = "" Then
                    SetCursorDefault()
                    MsgBox("Cannot find log")
                    disable_timer()
                    ' A log that no longer exists has its entry blanked so the next updatemenus
                    ' call compacts it away.
                    _recentFiles(aa) = ""
                    Exit Sub
                End If

                If aa <> 0 Then


                    pthnw = _recentFiles(aa)

                    ' Moves the chosen entry to the front; for aa = 3, entries 0, 1 and 2 move to
                    ' 1, 2 and 3, and the old entry 3 becomes entry 0.
                    For n = aa To 1 Step -1
                        _recentFiles(n) = _recentFiles(n - 1)
                    Next
                    _recentFiles(0) = pthnw
                End If
                ProgressBar1.Value = 20

                parse_log(pthol, 0)

                calc_route(0)
                plot_map(False)
                ' A log that yields no AtisList rows has its entry, now at the front, blanked
                ' before the menus are rebuilt.
                If AtisList.Items.Count = 0 Then _recentFiles(0) = ""
                updatemenus()
            Else
                import_csv(pthol)
                updatemenus()

            End If

        Catch ex As Exception
            SetCursorDefault()
            updatemenus()
            MsgBox("Error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Removes duplicates and blanks from _recentFiles, then writes the eight entries to the menu
    ''' items in order.
    ''' </summary>
    Sub updatemenus()

        Try


            Dim n As Integer
            ' Later copies of a path are blanked, so the earliest, most recent position of each
            ' path is kept.
            For n = 0 To 7
                For j = n + 1 To 7
                    If _recentFiles(j) = _recentFiles(n) Then _recentFiles(j) = ""
                Next
            Next

            ' Blank entries are shifted toward the end, from the last one back, so the filled menu
            ' items come first even after several blanks in a row.
            For n = 7 To 0 Step -1

                ' For example, with entries a, blank, blank, b, the pass at index 2 shifts b up to
                ' index 2 and the pass at index 1 shifts it to index 1, giving a, b.
                If _recentFiles(n) = "" And n < 7 Then
                    For j As Integer = n To 6
                        _recentFiles(j) = _recentFiles(j + 1)
                    Next j
                    _recentFiles(7) = ""
                End If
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

    ''' <summary>
    ''' Puts ff at the front of the recent list; when ff is already present, the entries above it
    ''' shift down one and the rest stay in place.
    ''' </summary>
    Sub sort_menu(ByVal ff As String)

        Dim j As Integer
        Dim loc As Integer = -1
        For j = 0 To 7
            If _recentFiles(j) = ff Then
                loc = j
                Exit For
            End If
        Next

        If loc > -1 Then
            For j = loc To 1 Step -1
                _recentFiles(j) = _recentFiles(j - 1)
            Next
            _recentFiles(0) = ff
        Else
            ' When ff is new every entry moves down one, so the entry at index 7 is dropped; for
            ' example a list a through h becomes ff, a through g.
            For j = 7 To 1 Step -1
                _recentFiles(j) = _recentFiles(j - 1)
            Next
            _recentFiles(0) = ff
        End If
    End Sub




    ''' <summary>
    ''' Checks whether the current Windows identity is in the built-in Administrators role; with UAC
    ''' on, an unelevated process gets False even for an administrator account.
    ''' </summary>
    Private Function IsRunningAsAdmin() As Boolean
        Dim id As WindowsIdentity = WindowsIdentity.GetCurrent()
        Dim principal As WindowsPrincipal = New WindowsPrincipal(id)

        Return principal.IsInRole(WindowsBuiltInRole.Administrator)
    End Function



End Class
