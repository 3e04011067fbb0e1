''' <summary>
''' Drives Form1 end to end through Host's helpers: each test writes a settings file with Settings,
''' gets a fresh form from Start, then clicks or raises mouse events and reads the text and colours
''' that result. The first test scans a log with Button1 and checks the rich text box, labels and
''' button captions it fills. The second lists profile files in ListBox1 and their spots in
''' ListBox3, and catches the Form3 dialog with OnForm. That handler must be registered before the
''' click that shows the dialog, because the click does not return until the handler closes it.
''' Opened profiles are seen through the file named by STUB_OPEN_LOG, which is polled because its
''' lines may arrive after the clicks return.
''' </summary>
Public Class GsxTests

    <Fact>
    Public Sub GsxTabFromLogLines()
        Dim f As Form1 = Start(Settings(1, Path.Combine(Data, "gsx.log"), 14, 12))
        f.Button1.PerformClick()
        ' "|" is a line break, "~" a tab: time prefixes, ** executed flows **, gate details, a repeat dropped, menu options from 0.
        Assert.Equal(("|  lat: 51.4700||~ Requesting services at gate B 32||~**  Execute Gate Assignment Flow for gate: B 32 **||" &
            "~   Found gate menu for gate B 32|~   Next stop: jetway|||~ Request Boarding||~ Setting Menu choice to 1||~ Could not find pushback spot||" &
            "~~- Menu Title: Select pushback direction -~||~   0 Left|~   1 Right||  lat: 51.4650||~**  Execute Pushback Flow **|").Replace("|", vbCrLf).Replace("~", vbTab),
            f.GsxRichTextBox.Text)
        Assert.Equal("GATE B 32", f.Label32.Text)
        Assert.Equal("   Found gate menu for gate B 32" & vbCrLf & "   Next stop: jetway" & vbCrLf, f.Label35.Text)
        Dim rtb = f.GsxRichTextBox
        ' Selects the first occurrence of w and reads that selection's colour, so each phrase
        ' checked must first appear where its colour is expected. It also moves the box's
        ' selection as a side effect.
        Dim colour = Function(w As String)
                         rtb.Select(rtb.Text.IndexOf(w), w.Length)
                         Return rtb.SelectionColor
                     End Function
        Assert.Equal(Color.LightBlue, colour("Execute Gate Assignment Flow for gate:"))
        Assert.Equal(Color.LightGreen, colour("Setting Menu choice to"))
        Assert.Equal(Color.Orange, colour("Could not find"))
        Assert.Equal(Color.FromArgb(255, 233, 130), colour("Next stop: jetway"))
        Assert.Equal("Chk Web GSX EGLL", f.Button7.Text)
        Assert.Equal("Chk Web GSX EHAM", f.Button9.Text)

        ' The earlier form is replaced. With flight.log the scan finds nothing for this tab, so
        ' the box and Label32 fall back to their placeholder texts.
        f = Start(Settings(1, Path.Combine(Data, "flight.log"), 14, 12))
        f.Button1.PerformClick()
        Assert.Equal("No GSX data found", f.GsxRichTextBox.Text)
        Assert.Equal("-- not available --", f.Label32.Text)
    End Sub

    <Fact>
    Public Sub ProfilesParkingSpotsAndSpotDialog()
        Dim f As Form1 = Start(Settings(34, Path.Combine(Data, "gsx")))
        f.TabControl1.SelectedIndex = 12
        Assert.Equal({"EGLL-lhr.ini"}, f.ListBox1.Items.Cast(Of String))
        f.ListBox1.SelectedIndex = 0
        ' Only the raised mouse-down fills ListBox3 with the chosen profile's spots, so the item
        ' is selected first and the event raised after.
        Raise(f.ListBox1, "OnMouseDown", Mouse(2, 2))
        Assert.Equal({"Gate B 32: SafedockT2", "Parking 12: marshaller (jetway)", "ramp 5B: marshaller ", "Gate C 1:"}, f.ListBox3.Items.Cast(Of String))

        ' GetTempFileName creates the file empty, so the polling below reads zero lines instead of
        ' failing until the opens are recorded.
        Dim opened = Path.GetTempFileName()
        Environment.SetEnvironmentVariable("STUB_OPEN_LOG", opened)
        Dim title = "", text = ""
        OnForm("Form3", Sub(fm)
                            Dim d = DirectCast(fm, Form3)
                            title = d.Text : text = d.ConfigTextBox.Text
                            ' Button6 (Open Config File) is clicked before Close, so the dialog's
                            ' open request is logged before the dialog goes away.
                            d.Button6.PerformClick()
                            d.Close()
                        End Sub)
        f.ListBox3.SelectedIndex = 0
        Raise(f.ListBox3, "OnMouseDown", Mouse(2, 2))
        Assert.Equal("Gate B 32", title)
        ' The trailing empty string makes Join end the expected text with a final line break.
        Assert.Equal(String.Join(vbCrLf, "pos=51.47102 -0.48830", "parkingsystem=SafedockT2", "hasjetway=1", "pushback=3 (Left & Right)", "pushbacklabels=Left | Right", ""), text)
        ' A spot followed by a ramp section lists its own keys alone.
        OnForm("Form3", Sub(fm)
                            text = DirectCast(fm, Form3).ConfigTextBox.Text
                            fm.Close()
                        End Sub)
        ' Two pixels below the row's top edge falls inside the second item, so the click picks
        ' that spot by position.
        Raise(f.ListBox3, "OnMouseDown", Mouse(2, f.ListBox3.GetItemRectangle(1).Y + 2))
        Assert.Equal(String.Join(vbCrLf, "parkingsystem=Marshaller", "hasjetway=1", ""), text)
        ' The last spot has no parkingsystem key, and a "[" in its value that never closes.
        OnForm("Form3", Sub(fm)
                            text = DirectCast(fm, Form3).ConfigTextBox.Text
                            fm.Close()
                        End Sub)
        Raise(f.ListBox3, "OnMouseDown", Mouse(2, f.ListBox3.GetItemRectangle(3).Y + 2))
        Assert.Equal("info=[C1" & vbCrLf, text)
        Raise(f.ListBox1, "OnMouseDoubleClick", Mouse(2, 2))
        ' Both the dialog's Open Config File and the double-click open the profile in Notepad.
        Dim want = "NOTEPAD.EXE " & Path.Combine(Data, "gsx") & "\EGLL-lhr.ini"
        ' Waits up to 50 × 100 ms, about five seconds, for both open requests to be written. After
        ' that the assertion runs on whatever has arrived.
        For i = 1 To 50
            If File.ReadAllLines(opened).Length = 2 Then Exit For
            Threading.Thread.Sleep(100)
        Next
        ' Each log line holds the program and the path, so two equal lines show that the dialog
        ' and the double-click opened the same profile.
        Assert.Equal({want, want}, File.ReadAllLines(opened))
        File.Delete(opened)
    End Sub
End Class
