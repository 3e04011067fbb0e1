''' <summary>
''' Start, scan, open, recent files, timer, save, error reports and Options, with the
''' settings file, recent-list, issues, import and error-report rules they rest on.
''' </summary>
Public Class FileTests
    Implements IDisposable

    ''' <summary>
    ''' The settings file the form writes on Close, which the tests read back. It lies under the
    ''' user profile, outside dir, so Dispose never deletes it, and what one test writes there stays
    ''' after that test.
    ''' </summary>
    Private ReadOnly dat As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "AppData/Roaming/altelin/BLS/taltarex.dat")
    Private ReadOnly flight As String = Path.Combine(Data, "arrival-taxi.log")
    Private ReadOnly crash As String = Path.Combine(Data, "crash.log")
    ''' <summary>
    ''' A new GUID in "N" form (32 hex digits, no hyphens) per instance. xUnit builds a new instance
    ''' for each test, so every test gets its own empty folder.
    ''' </summary>
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath, "files-" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Deletes recursively, so the copies, archives and exports made through Tmp go with the
        ' folder.
        Directory.Delete(dir, True)
    End Sub

    ''' <summary>Types p into the next file dialog and presses Open or Save.</summary>
    Private Sub Answer(p As String)
        ' Each test calls this before the click that shows the dialog, as
        ' PreviousLogOpenLogAndArchivedLog does.
        OnForm("DialogForm", Sub(fm)
                                 ' Only the editable box (DropDown, not DropDownList) takes typed
                                 ' text, so this picks the file name box over any list-only box.
                                 fm.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = p
                                 ' Matching either caption lets one helper serve both the open
                                 ' dialogs and the save dialogs.
                                 fm.Controls.OfType(Of Button).First(Function(b) b.Text = "Open" Or b.Text = "Save").PerformClick()
                             End Sub)
    End Sub

    Private Shared Function Menus(f As Form1) As String
        ' Joins the captions of the first eight recent entries with "|". Eight empty slots give
        ' "|||||||", and a single entry gives that entry followed by seven bars.
        Return String.Join("|", f.ToolStripMenuItem1.DropDownItems.Cast(Of ToolStripItem).Take(8).Select(Function(m) m.Text))
    End Function

    Private Function Tmp(name As String) As String
        Return Path.Combine(dir, name)
    End Function

    Private Shared Function Sys(name As String) As String
        ' The "system" folder beside the program, where the error-report menus write
        ' currentlog_error.txt and 1.txt.
        Return Path.Combine(Application.StartupPath, "system", name)
    End Function

    <Fact>
    Public Sub StartsWithAndWithoutSettings()
        Dim f As Form1 = Start()
        Assert.True(f.Visible)
        Assert.Equal("File", f.MenuStrip1.Items(0).Text)
        Assert.Equal(13, f.TabControl1.TabCount)
        ' Settings takes a number and a value in pairs. Here the value at 1 becomes
        ' Module2.pthbatc, and only the value at 2 shows in the recent list, as the asserts below
        ' check.
        f = Start(Settings(1, flight, 2, crash, 13, "Heathrow"))
        Assert.Equal(crash & "|||||||", Menus(f))
        Assert.Equal("Heathrow", f.TextBox2.Text)
        Assert.Equal(flight, Module2.pthbatc)
    End Sub

    <Fact>
    Public Sub ScanPlayerLogFillsTheTabs()
        Dim f As Form1 = Start(Settings(1, flight))
        f.Button1.PerformClick()
        ' The four ATC rows of arrival-taxi.log; the next assert expects the same count in
        ' RouteList.
        Assert.Equal(4, f.AtisList.Items.Count)
        Assert.Contains("London Control", f.ContactList.Items(1).SubItems(1).Text)
        Assert.Equal(f.AtisList.Items.Count, f.RouteList.Items.Count)
        Assert.True(f.TimeLineList.Items.Count >= 4)
        Assert.Equal("Dep:EGLL 27R", f.Label6.Text)
        Assert.Contains("Heathrow information Alpha", f.RichTextOutput.Text)
        Assert.Equal("KL1234", f.AllFlightsList.Items(0).SubItems(1).Text)
        Assert.True(f.GMapControl1.Overlays.Count > 0)
        ' A log's CPDLC messages; Scan after another flight's log lists the rows of a fresh scan (ATC and route).
        f = Start(Settings(1, Path.Combine(Data, "klm.log"), 2, flight))
        f.Button1.PerformClick()
        Assert.Equal(" CLIMB TO FL200, WILCO", Rows(f.ItemListView, 2))
        Dim fresh As String = Rows(f.AtisList, -1), route As String = Rows(f.RouteList, -1)
        ' Opening the flight log from the first recent entry fills the lists. The Scan after it
        ' must give back exactly the rows saved from the first Scan, including the same count of
        ' 3, so nothing from the opened log may remain.
        f.Men1ToolStripMenuItem.PerformClick()
        f.Button1.PerformClick()
        Assert.Equal(3, f.AtisList.Items.Count)
        Assert.Equal(fresh, Rows(f.AtisList, -1))
        Assert.Equal(route, Rows(f.RouteList, -1))
    End Sub

    <Fact>
    Public Sub PreviousLogOpenLogAndArchivedLog()
        File.Copy(flight, Tmp("player-prev.log"))
        ' player.log itself is never created; only player-prev.log exists beside it. The rows
        ' asserted after the next click can therefore only come from that copy.
        Dim f As Form1 = Start(Settings(1, Tmp("player.log")))
        f.ToolStripMenuItem17.PerformClick()
        Assert.Contains("say again", Rows(f.AtisList, 6))
        Answer(crash)
        f.OpenLogToolStripMenuItem.PerformClick()
        Assert.Contains("hold short", Rows(f.AtisList, 6))
        Answer(flight)
        f.ToolStripMenuItem7.PerformClick()
        Assert.Contains("say again", Rows(f.AtisList, 6))
        ' Only the two logs picked in dialogs are listed, newest first; opening the previous log
        ' at 711 added no entry.
        Assert.Equal(flight & "|" & crash & "||||||", Menus(f))
        ' A path on the command line is loaded at start, with its airports in the map's highlight list.
        Dim cmd = GetType(ApplicationServices.ConsoleApplicationBase).GetProperty("InternalCommandLine", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        ' Sets the non-public InternalCommandLine of the VB application object, so that Start sees
        ' the flight log as a command-line argument.
        cmd.SetValue(My.MyProject.Application, New ObjectModel.ReadOnlyCollection(Of String)({flight}))
        Try
            f = Start(Settings())
        Finally
            ' Cleared in Finally, so that a failing Start does not leave the command line set for
            ' the tests that run after this one.
            cmd.SetValue(My.MyProject.Application, Nothing)
        End Try
        Assert.Contains("say again", Rows(f.AtisList, 6))
        Assert.Equal({"AMS", "LHR"}, {f.ComboBox2.Items(1), f.ComboBox2.Items(2)})
    End Sub

    <Fact>
    Public Sub RecentEntryOpensAndComesFirst_ClearAllEmpties()
        Dim f As Form1 = Start(Settings(2, flight, 3, crash))
        ' Opens the second recent entry, crash, which then moves ahead of flight in the list.
        f.Men2ToolStripMenuItem.PerformClick()
        Assert.Contains("hold short", Rows(f.AtisList, 6))
        Assert.Equal(crash & "|" & flight & "||||||", Menus(f))
        f.ClearAllToolStripMenuItem.PerformClick()
        Assert.Equal("|||||||", Menus(f))
    End Sub

    <Fact>
    Public Sub TimerRereadsTheLogUntilStopped()
        Dim log As String = Tmp("player.log")
        File.Copy(flight, log)
        ' A first start without settings leaves the timer off until Options allows it.
        Dim f As Form1 = Start()
        ' Or on two Booleans: this passes only when both controls are disabled.
        Assert.False(f.Button8.Enabled Or f.ComboBox1.Enabled)
        f = Start(Settings(1, log, 17, 1))
        f.Button1.PerformClick()
        f.ComboBox1.Text = "15 sec"
        f.Button8.PerformClick()
        Assert.True(f.Timer1.Enabled)
        ' The text "15 sec" becomes 15 × 1000 = 15000 milliseconds.
        Assert.Equal(15000, f.Timer1.Interval)
        ' A set-frequency line with no position after it does not stop the timer.
        File.AppendAllText(log, "[lat: 52.3100, lon: 4.7600, alt: 0, hdg: 90, spd: 5, time: Monday 11:30:00, lastfix: none]" & vbCrLf & "[Instruction] Speedbird 123, contact Schiphol Ground 121.800." & vbCrLf & "[Radio] SetFrequency 121800000" & vbCrLf)
        ' Calls the private tick handler through reflection, so that one tick runs at once instead
        ' of after a 15-second wait.
        GetType(Form1).GetMethod("Timer1_Tick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {f.Timer1, EventArgs.Empty})
        Assert.Contains("Schiphol Ground", Rows(f.AtisList, 6))
        Assert.True(f.Timer1.Enabled)
        f.Button8.PerformClick()
        Assert.False(f.Timer1.Enabled)
        f.Button8.PerformClick()
        Assert.True(f.Timer1.Enabled)
        ' A left press on PictureBox10 also stops the timer, besides Button8.
        Raise(f.PictureBox10, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
        Assert.False(f.Timer1.Enabled)
    End Sub

    <Fact>
    Public Sub SaveCopyArchiveExportAndAddOnLog()
        Dim log As String = Tmp("player.log")
        File.Copy(flight, log)
        ' Written into dir, beside player.log, so that the add-on log menu at the end has a file
        ' to copy; the last assert checks its text arrives unchanged.
        File.WriteAllText(Tmp("BeyondATC.log"), "add-on log")
        Dim f As Form1 = Start(Settings(1, log, 31, dir))
        f.Button1.PerformClick()
        Answer(Tmp("copy.log"))
        f.SaveCopyToolStripMenuItem.PerformClick()
        Assert.Equal(File.ReadAllText(log), File.ReadAllText(Tmp("copy.log")))
        Dim suggested As String = ""
        ' Only reads the name the archive dialog proposes, without pressing any button; the Answer
        ' registered next presses Save.
        OnForm("DialogForm", Sub(fm) suggested = f.SaveFileDialog1.FileName)
        Answer(Tmp("arch.log"))
        f.ToolStripMenuItem2.PerformClick()
        ' The proposed name ends with today's date in yyyy-MM-dd form, followed by the departure
        ' and arrival airports of the scanned log.
        Assert.EndsWith(Date.Now.ToString("yyyy-MM-dd") & "(EGLL-EHAM).log", suggested)
        Assert.Contains("say again", File.ReadAllText(Tmp("arch.log")))
        Answer(Tmp("list.csv"))
        f.CSVToolStripMenuItem1.PerformClick()
        Dim csv() As String = File.ReadAllLines(Tmp("list.csv"))
        Assert.StartsWith("Frequency" & vbTab & "Voice", csv(0))
        ' Fields are tab-separated, as the header check shows. The file holds one header line plus
        ' one line per row, so the four rows of this log give five lines.
        Assert.Equal(f.AtisList.Items.Count + 1, csv.Length)
        Answer(Tmp("addon.log"))
        f.BeyondATClogToolStripMenuItem.PerformClick()
        Assert.Equal("add-on log", File.ReadAllText(Tmp("addon.log")))
    End Sub

    <Fact>
    Public Sub CrashReportMenusWriteTextFiles()
        Dim f As Form1 = Start(Settings())
        ' Loads the crash log directly, without a file dialog.
        f.parse_log(crash, 0)
        ' Deletes reports left by earlier runs, so that the asserts read only files written in
        ' this test; File.Delete does not throw for a missing file.
        File.Delete(Sys("currentlog_error.txt"))
        File.Delete(Sys("1.txt"))
        f.CurrentLogToolStripMenuItem.PerformClick()
        Assert.Contains("error dialog", File.ReadAllText(Sys("currentlog_error.txt")))
        f.SeeAllErrorsToolStripMenuItem.PerformClick() ' the text file's handler fails here; the window stays
        Assert.Contains("NullReferenceException", File.ReadAllText(Sys("1.txt")))
        f.ToolStripMenuItem5.PerformClick()
        ' This menu overwrites 1.txt with the whole crash log, replacing the error list written
        ' just before.
        Assert.Equal(File.ReadAllText(crash), File.ReadAllText(Sys("1.txt")))
        Answer(flight)
        f.OpenLogToolStripMenuItem1.PerformClick()
        Assert.Contains("Contains no error report", Host.Messages)
    End Sub

    <Fact>
    Public Sub OptionsOkStoresAndSurvivesRestart_CancelLeaves()
        Dim f As Form1 = Start(Settings(1, flight))
        Dim shown As String = ""
        ' Registered before the click at 826 that opens Options; shown captures what the dialog
        ' displays before any field is changed.
        OnForm("Form2", Sub(fm)
                            Dim o = DirectCast(fm, Form2)
                            shown = o.TextBox1.Text & "|" & o.TextBox2.Text
                            o.TextBox1.Text = crash
                            o.TextBox2.Text = "newpilot"
                            o.TextBox3.Text = "/arch"
                            o.TextBox4.Text = "/gsx"
                            o.TextBox5.Text = "15"
                            o.CheckBox1.Checked = True
                            o.Button1.PerformClick()
                        End Sub)
        f.OptionsToolStripMenuItem.PerformClick()
        Assert.Equal(flight & "|testpilot", shown)
        Assert.Equal(crash & "|newpilot|/arch|/gsx|15|True", String.Join("|", {pthbatc, simb, archpth, gsxpth, mls, shwtimer}))
        Assert.True(f.Button8.Enabled)
        ' The radius typed as "15" also changes this check box's caption.
        Assert.Equal("15 miles", f.CheckBox11.Text)
        OnForm("Form2", Sub(fm)
                            DirectCast(fm, Form2).TextBox2.Text = "other"
                            DirectCast(fm, Form2).Button2.PerformClick()
                        End Sub)
        f.OptionsToolStripMenuItem.PerformClick()
        ' Cancel keeps the value stored by the first OK and discards "other".
        Assert.Equal("newpilot", simb)
        ' OK with a radius that is not a number keeps the radius and stores the rest.
        OnForm("Form2", Sub(fm)
                            DirectCast(fm, Form2).TextBox2.Text = "newpilot2"
                            DirectCast(fm, Form2).TextBox5.Text = "abc"
                            DirectCast(fm, Form2).Button1.PerformClick()
                        End Sub)
        f.OptionsToolStripMenuItem.PerformClick()
        Assert.Equal("newpilot2|15", simb & "|" & mls)
        f.Close()
        ' Clears the module values so that the asserts after the restart can only pass if the
        ' values are read back from the file. The radius 9 differs from 15, so a value left over
        ' in memory would fail.
        pthbatc = "" : simb = "" : archpth = "" : gsxpth = "" : mls = 9 : shwtimer = False
        f = Start(File.ReadAllText(dat))
        Assert.Equal(crash & "|newpilot2|/arch|/gsx|15|True", String.Join("|", {pthbatc, simb, archpth, gsxpth, mls, shwtimer}))
        Assert.True(f.Button8.Enabled)
    End Sub

    <Fact>
    Public Sub RecentOrder_NewFirstRepeatsDroppedBlanksLast_KeptOverRestart()
        ' Duplicates and gaps are given on purpose: the second "a.log" at 6 is dropped, and the
        ' empty slots 3 and 4 close up, giving "a.log|b.log|c.log|||||".
        Dim f As Form1 = Start(Settings(2, "a.log", 5, "b.log", 6, "a.log", 7, "c.log"))
        Assert.Equal("a.log|b.log|c.log|||||", Menus(f))
        For Each p In {"d", "d", "e", "f", "g", "h", "b"}
            f.sort_menu(p & ".log")
            f.updatemenus()
        Next
        ' Traced step by step: each name goes to the front and a repeat of d is not added twice. h
        ' fills the eighth slot, and b then moves from the middle to the front.
        Assert.Equal("b.log|h.log|g.log|f.log|e.log|d.log|a.log|c.log", Menus(f))
        f.sort_menu("b.log")
        f.updatemenus()
        ' A name that is already first leaves the order unchanged.
        Assert.Equal("b.log|h.log|g.log|f.log|e.log|d.log|a.log|c.log", Menus(f))
        ' A ninth name pushes out the last one, c, as the list read back after the restart shows.
        f.sort_menu("i.log")
        f.updatemenus()
        f.Close()
        f = Start(File.ReadAllText(dat))
        Assert.Equal("i.log|b.log|h.log|g.log|f.log|e.log|d.log|a.log", Menus(f))
    End Sub

    <Fact>
    Public Sub SettingsWrittenOnCloseAreThoseReadAtStart()
        Dim s As String = Settings(1, "/p/player.log", 2, "/l/a.log", 3, "/l/b.log", 10, 1000, 11, 700, 12, 0, 13, "EHAM", 14, 3, 15, "pilot2",
                               17, 1, 18, 4, 19, "/t/traffic.log", 21, -1, 22, -1, 25, -1, 26, "EBBR", 27, -1, 28, 12, 29, -1, 30, 1,
                               31, "/arch", 32, 5, 33, -1, 34, "/gsx")
        Dim f As Form1 = Start(s)
        Assert.True(f.RadioButton4.Checked)
        Assert.Equal(3, f.TabControl1.SelectedIndex)
        Assert.Equal("12", f.TextBox10.Text)
        ' Deleting the file first means the text compared below can only be what Close writes.
        File.Delete(dat)
        f.Close()
        ' Equality shows that the file written on close keeps every pair, including the -1 values,
        ' in the same form as the string read at start.
        Assert.Equal(s, File.ReadAllText(dat))
    End Sub

    <Fact>
    Public Sub IssuesListOrangeAndOrangeRedRowsWithTime()
        Dim f As Form1 = Start(Settings())
        f.parse_log(flight, 0)
        ' One line per issue row: the time, two spaces, the message, then CRLF. Only two lines of
        ' this log qualify.
        Assert.Equal("10:00:00  Speedbird 123, radar contact, say again your request." & vbCrLf &
                     "10:20:00  Speedbird 123, turn left immediately heading 090." & vbCrLf, f.TextBox4.Text)
    End Sub

    <Fact>
    Public Sub RecentEntryWithoutLogIsImportedAsList()
        Dim f As Form1 = Start(Settings(2, Path.Combine(Data, "taxi-list.txt")))
        ' taxi-list.txt is not a player log, so opening it from the recent list imports its lines
        ' as a list.
        f.Men1ToolStripMenuItem.PerformClick()
        ' A blank line adds no row; after the welcome row a taxi route goes to the arrival box.
        Assert.Equal("Speedbird 123, climb FL050,Say again,Wilco,Stop immediately,Welcome to Amsterdam, Speedbird 123,taxi via A5 to gate D4", Rows(f.AtisList, 4))
        Assert.EndsWith("taxi via A5 to gate D4", f.TextBox6.Text)
        Assert.Equal(Color.Yellow, f.AtisList.Items(0).SubItems(4).ForeColor)
        Assert.Equal(Color.Orange, f.AtisList.Items(1).SubItems(4).ForeColor)
        Assert.Equal(Color.OrangeRed, f.AtisList.Items(3).SubItems(4).ForeColor)
        Assert.Equal(5, f.ContactList.Items.Count)
        ' The departure and arrival airports read from the imported list.
        Assert.Equal("EGLL|EHAM", String.Join("|", f.ListBox4.Items.Cast(Of String)))
    End Sub

    <Fact>
    Public Sub ErrorReportExcerptAndAllErrorLines()
        Dim f As Form1 = Start(Settings())
        f.get_errors(crash, 0)
        ' The excerpt numbers the line "say hold short", keeps "error dialog" onward without the
        ' text before it, and adds the exception line.
        Assert.Equal("1)  say hold short" & vbCrLf & "error dialog: speech service stopped" & vbCrLf &
                     "NullReferenceException: Object reference not set" & vbCrLf, File.ReadAllText(Sys("currentlog_error.txt")))
        Dim other As String = Tmp("c.log")
        File.WriteAllText(other, "start" & vbCrLf & "Unity Crash at 11:00" & vbCrLf & "refreshing" & vbCrLf)
        f.get_errors(other, 0)
        ' The report keeps this line from "Crash" onward, drops "Unity " before it, and takes none
        ' of the other lines.
        Assert.Equal("Crash at 11:00" & vbCrLf, File.ReadAllText(Sys("currentlog_error.txt")))
        f.parse_log(crash, 0)
        f.all_errors()
        ' Unlike the excerpt at 911, all_errors keeps the error line whole, including "Showing".
        Assert.Equal("Showing error dialog: speech service stopped" & vbCrLf & "NullReferenceException: Object reference not set" & vbCrLf, File.ReadAllText(Sys("1.txt")))
        f.parse_log(flight, 0)
        f.all_errors()
        ' The flight log has no error lines, so only a message is given.
        Assert.Contains("No errors found In log.", Host.Messages)
    End Sub
End Class
