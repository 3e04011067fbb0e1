''' <summary>Scans a log of tests/data through Button1 and reaches what only the form's events or fields show.</summary>
Public MustInherit Class LogTestBase
    Shared Function Scan(log As String, ParamArray kv() As Object) As Form1
        Dim f As Form1 = Start(Settings({1, Path.Combine(Data, log)}.Concat(kv).ToArray))
        f.Button1.PerformClick()
        Return f
    End Function

    Shared Sub ShowTab(f As Form1, i As Integer)
        Dim r As Rectangle = f.TabControl1.GetTabRect(i)
        Raise(f.TabControl1, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, r.X + 3, r.Y + 3, 0))
    End Sub
End Class

Public Class ParserTests
    Inherits LogTestBase

    <Fact>
    Public Sub RowsGetSpeakerColumnsAndColours()
        Dim r As ListView.ListViewItemCollection = Scan("speech.log").AtisList.Items
        ' ATC instruction: ATC in yellow, time/alt/speed from the position line before it.
        Assert.Equal({"ATC", "10:00:00", "80", "0"}, {r(0).SubItems(1).Text, r(0).SubItems(3).Text, r(0).SubItems(4).Text, r(0).SubItems(5).Text})
        Assert.Equal(Color.Yellow, r(0).SubItems(6).ForeColor)
        ' Raw speech followed by Processed: the pilot's row in violet with the processed text.
        Assert.Equal({"Me", "Request taxi, Speedbird 123."}, {r(1).SubItems(1).Text, r(1).SubItems(6).Text})
        Assert.Equal(Color.Violet, r(1).SubItems(1).ForeColor)
        ' contact: frequency in the first column; a level in FL.
        Assert.Equal("127.425", r(2).SubItems(0).Text)
        Assert.Equal(Color.LightGreen, r(2).SubItems(0).ForeColor)
        Assert.Equal({"ATC", "FL250", "6000"}, {r(3).SubItems(1).Text, r(3).SubItems(2).Text, r(3).SubItems(4).Text})
        Assert.Equal(Color.LightBlue, r(3).SubItems(2).ForeColor)
        ' The own readback ends with the call sign: Me in cyan.
        Assert.Equal({"Me", "Climb and maintain FL250, Speedbird 123."}, {r(4).SubItems(1).Text, r(4).SubItems(6).Text})
        Assert.Equal(Color.Cyan, r(4).SubItems(6).ForeColor)
        ' "say again" marks an issue.
        Assert.Equal(Color.Orange, r(5).SubItems(6).ForeColor)
        Assert.Equal(10, r.Count)
    End Sub

    <Fact>
    Public Sub RouteRecordsHoldPositionLevelSpeedTimeAndInstruction()
        Dim f As Form1 = Scan("speech.log")
        Assert.Equal("51.4700,-0.4543,80,0#51.4650,-0.4900,2500,180#51.5000,-0.3000,6000,250#51.8000,0.3000,25000,420#52.1000,3.2000,25000,430#52.2000,4.0000,10000,280#52.2800,4.6000,3000,180#52.3000,4.7000,0,20#", Fld(f, "whbat"))
        Dim w() As String = Split(Fld(f, "wpbat"), "#")
        Assert.Equal(9, w.Length)
        Dim r() As String = Split(w(4), "£")
        Assert.Equal({"52.1000", "3.2000", "25000", "430"}, r.Take(4).ToArray)
        Assert.StartsWith("104500", r(4))
        Assert.Equal("Speedbird 123, descend to FL100.", Trim(r(5)))
        ' The "[time" layout, without "lat" labels, gives its records with no message box.
        f = Scan("time.log")
        Assert.Equal(" 51.4700,  -0.4543,  80,0# 51.5500,  -0.2000,  10000,290#", Fld(f, "whbat"))
        Assert.Empty(Messages)
    End Sub

    <Fact>
    Public Sub InputAndAiLinesAndAtisWithTwoSpaces()
        ' An "input:" line keeps its whole text, an AI-processed line opens no message box, and an
        ' ATIS "information" followed by two spaces is shown whole (its empty letter is not searched).
        Dim f As Form1 = Scan("input.log")
        Assert.Equal(" Request departure, Speedbird 123", f.AtisList.Items(1).SubItems(6).Text)
        Assert.Empty(Messages)
        Dim upd = "updated Heathrow information  Alpha. Runway 27R in use."
        Assert.Equal({"Heathrow information  Alpha spoken", upd, upd}, f.RichTextOutput.Lines.Select(Function(l) l.Trim).Where(Function(l) l <> ""))
    End Sub

    <Fact>
    Public Sub LevelFrequencyAndTimeAreReadFromText()
        Dim f As Form1 = Start()
        Assert.Equal("FL350", f.get_fl("Speedbird 123, climb to FL350."))
        Assert.Equal("FL350", f.get_fl("Speedbird 123, climb and maintain FL350."))
        Assert.Equal("5000", f.get_fl("descend and maintain 5,000 feet."))
        Assert.Equal("", f.get_fl("cleared ILS approach"))
        Assert.Equal("127.425", f.get_frq("Speedbird 123, contact London Control 127.425."))
        Assert.Equal("118.7", f.get_frq("contact Tower 118.7, good day"))
        Assert.Equal("", f.get_frq("Contact Ground.") & "")
        Assert.Equal("10:00:00", f.get_time("[lat: 51.47, lon: -0.45, alt: 80, time: Monday 10:00:00, lastfix: none]"))
        Assert.Equal("10:00:00", f.get_time("time: Monday 10:00:00]"))
        Assert.Equal("10:05:00", f.get_time("Mon 12 10:05:00, x"))
        Assert.Equal("via ALPHA", f.get_via("taxi via alpha bravo", 0))
        Assert.Equal("", f.get_via("cleared taxi via", 0))
    End Sub

    <Fact>
    Public Sub CallSignIsPickedFromTransmission()
        Dim f As Form1 = Start()
        Assert.Equal("Speedbird 123", f.parse_call("Speedbird 123, climb and maintain FL350.", 0))
        Assert.Equal("Speedbird 123", f.parse_call("Good day, Speedbird 123, FL350", 0))
        Assert.Equal("Speedbird 123 Heavy.", f.parse_call("Descend to FL120, Speedbird 123 Heavy.", 0))
        Assert.Equal("ATC cont", f.parse_call("Speedbird 123, contact London Control 127.425.", 0))
        Assert.Equal("ATC trn", f.parse_call("Speedbird 123, turn left heading 090.", 0))
        ' Pilot or ATC on short texts and on "expect" with one field; a one-word call sign alone.
        Assert.Equal({0, 1, 0}, {f.is_pilot("Go"), f.is_pilot("Ramp"), f.is_pilot("expect runway 27")})
        GetType(Form1).GetField("callsign", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(f, "BAW123")
        Assert.True(f.chk_copil("BAW123"))
    End Sub

    <Fact>
    Public Sub SearchCountsMatchesOnEachListAndClearResets()
        Dim f As Form1 = Scan("speech.log")
        f.TextBox2.Text = "Speedbird 123."
        For Each t In {New With {.Tab = 1, .Lv = f.AtisList, .Col = 6}, New With {.Tab = 2, .Lv = f.TimeLineList, .Col = 2}, New With {.Tab = 3, .Lv = f.RouteList, .Col = 4}}
            ShowTab(f, t.Tab)
            ' Enter in the search box searches as the Search button does.
            If t.Tab = 1 Then Raise(f.TextBox2, "OnKeyPress", New KeyPressEventArgs(ChrW(13))) Else f.Button5.PerformClick()
            Assert.Equal("Found:2", f.Label3.Text)
            Dim hit As Color = If(t.Tab = 2, t.Lv.Items(4).SubItems(t.Col).ForeColor, t.Lv.Items(4).SubItems(t.Col).BackColor)
            Assert.Equal(Color.Yellow, hit)
            Assert.NotEqual(Color.Yellow, t.Lv.Items(3).SubItems(t.Col).BackColor)
        Next
        ' A click on the ATC list after a search clears the searched column, not the time's.
        Dim time As Color = f.AtisList.Items(4).SubItems(3).BackColor
        Raise(f.AtisList, "OnMouseDown", Mouse(2, 2))
        Assert.NotEqual(Color.Yellow, f.AtisList.Items(4).SubItems(6).BackColor)
        Assert.Equal(time, f.AtisList.Items(4).SubItems(3).BackColor)
        For Each t In {New With {.Tab = 1, .Lv = f.AtisList, .Col = 6}, New With {.Tab = 3, .Lv = f.RouteList, .Col = 4}}
            ShowTab(f, t.Tab)
            f.Button5.PerformClick()
            f.Button4.PerformClick()
            Assert.Equal("Found:  0", f.Label3.Text)
            Assert.NotEqual(Color.Yellow, t.Lv.Items(4).SubItems(t.Col).BackColor)
        Next
    End Sub

    <Fact>
    Public Sub AirportClickFiltersContacts()
        Dim f As Form1 = Start()
        f.import_csv(Path.Combine(Data, "runway-list.txt"))
        Assert.Equal({"EGLL", "EHAM"}, f.ListBox4.Items.Cast(Of String).ToArray)
        f.ListBox4.SelectedIndex = 0
        Raise(f.ListBox4, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
        Assert.Equal("Found:2", f.Label3.Text)
        Assert.Equal(Color.Yellow, f.ContactList.Items(1).SubItems(2).BackColor)
        Assert.NotEqual(Color.Yellow, f.ContactList.Items(2).SubItems(2).BackColor)
    End Sub
End Class
