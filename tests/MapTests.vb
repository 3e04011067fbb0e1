Imports GMap.NET.WindowsForms

''' <summary>
''' Each test scans speech.log through LogTestBase.Scan into a fresh form, or starts one empty, and
''' checks the map overlays, the charts and the lists' mouse and menu actions.
''' </summary>
Public Class MapTests
    Inherits LogTestBase

    ''' <summary>
    ''' The track is split into one route per pair of consecutive positions, so each segment can
    ''' take its own colour. The log's 8 positions give the 7 routes asserted below, and t(2) runs
    ''' from the third position to the fourth.
    ''' </summary>
    Shared Function Track(f As Form1) As List(Of GMapRoute)
        Return f.GMapControl1.Overlays(0).Routes.Where(Function(r) r.Name = "track").ToList
    End Function

    ''' <summary>
    ''' DrawToBitmap renders the control's own painting at its current size, so pixels can be read
    ''' without capturing the screen.
    ''' </summary>
    Shared Function Shot(c As Control) As Bitmap
        Dim b As New Bitmap(c.Width, c.Height)
        c.DrawToBitmap(b, New Rectangle(0, 0, c.Width, c.Height))
        Return b
    End Function

    ' Pixels of a control's painting that differ from its top-left corner (the background).
    Shared Function Ink(c As Control) As Integer
        ' Compares every pixel with the top-left one through GetPixel. The count serves as
        ' evidence that something was drawn, and the tests require at least 500 such pixels.
        Dim b As Bitmap = Shot(c), n As Integer
        For x As Integer = 0 To b.Width - 1
            For y As Integer = 0 To b.Height - 1
                If b.GetPixel(x, y) <> b.GetPixel(0, 0) Then n += 1
            Next
        Next
        Return n
    End Function

    <Fact>
    Public Sub TrackColouredByAltitudeOrSpeedWithLegend()
        Dim f As Form1 = Scan("speech.log")
        Dim t As List(Of GMapRoute) = Track(f)
        Assert.Equal(7, t.Count) ' from the log's first position
        Assert.Equal({51.47, -0.4543, 51.465, -0.49}, {t(0).Points(0).Lat, t(0).Points(0).Lng, t(0).Points(1).Lat, t(0).Points(1).Lng})
        Assert.Equal({51.5, -0.3, 51.8, 0.3}, {t(2).Points(0).Lat, t(2).Points(0).Lng, t(2).Points(1).Lat, t(2).Points(1).Lng})
        Assert.Equal(Color.FromArgb(54, 181, 228).ToArgb, t(2).Stroke.Color.ToArgb) ' 25000 ft
        Assert.Equal(Color.Black.ToArgb, t(6).Stroke.Color.ToArgb) ' on the ground
        f.RadioButton2.Checked = True
        ' Checking the button alone does not recolour the track; the raised mouse-up does. Track
        ' is read again because the list taken earlier holds the old routes.
        Raise(f.RadioButton2, "OnMouseUp", Mouse(3, 3))
        t = Track(f)
        Assert.Equal(Color.FromArgb(209, 27, 255).ToArgb, t(2).Stroke.Color.ToArgb) ' 420 kt
        Assert.Equal(Color.FromArgb(80, 237, 64).ToArgb, t(6).Stroke.Color.ToArgb) ' 20 kt
        Assert.Equal(Color.DarkMagenta.ToArgb, Shot(f.PictureBox4).GetPixel(20, 8).ToArgb) ' legend: 500+ kt
    End Sub

    <Fact>
    Public Sub MarkerClickLabelsAndSelectedRow()
        Dim f As Form1 = Scan("speech.log")
        ShowTab(f, 11)
        f.GMapControl1.Refresh()
        ' The marker is found by its Tag, the instruction text. The click aims at its centre,
        ' LocalPosition plus half its Size, which is valid only after ShowTab and Refresh have
        ' laid out the map.
        Dim m As GMapMarker = f.GMapControl1.Overlays(0).Markers.Single(Function(k) CStr(k.Tag) = "Speedbird 123, descend to FL100.")
        Raise(f.GMapControl1, "OnMouseClick", Mouse(m.LocalPosition.X + m.Size.Width \ 2, m.LocalPosition.Y + m.Size.Height \ 2))
        ' The click marks the matching RouteList row in the selection blue and leaves its
        ' neighbour white.
        Assert.Equal(Color.FromArgb(0, 120, 215).ToArgb, f.RouteList.Items(6).BackColor.ToArgb)
        Assert.Equal(Color.White, f.RouteList.Items(5).BackColor)
        f.CheckBox3.Checked = True ' altitude labels
        ' With altitude labels on there is one text marker per position: the 8 records of the
        ' track.
        Assert.Equal(8, f.GMapControl1.Overlays(0).Markers.OfType(Of GMapMarkerText).Count)
        f.RouteList.Items(3).Selected = True
        Raise(f.RouteList, "OnMouseClick", Mouse(5, 5))
        ' After the row is chosen and the list clicked, exactly one marker is 16 pixels wide. Its
        ' position, 51.5, -0.3, is the third track position.
        Dim red As GMapMarker = f.GMapControl1.Overlays(0).Markers.Single(Function(k) k.Size.Width = 16)
        Assert.Equal({51.5, -0.3}, {red.Position.Lat, red.Position.Lng})
        f.CheckBox2.Checked = False
        ' Unchecking CheckBox2 removes every tagged instruction marker.
        Assert.DoesNotContain(f.GMapControl1.Overlays(0).Markers, Function(k) k.Tag IsNot Nothing)
    End Sub

    <Fact>
    Public Sub MousePositionStyleRangeCircleAndDeparture()
        Dim f As Form1 = Scan("speech.log", 28, 10)
        ShowTab(f, 11)
        Dim g As GMapControl = f.GMapControl1
        ' Label2 shows the latitude and longitude under the mouse, separated by a space. At the
        ' control's centre they should match the map's Position to within 0.05 degrees.
        Raise(g, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, g.Width \ 2, g.Height \ 2, 0))
        Dim p() As String = Split(f.Label2.Text, " ")
        Assert.InRange(CDbl(p(0)) - g.Position.Lat, -0.05, 0.05)
        Assert.InRange(CDbl(p(1)) - g.Position.Lng, -0.05, 0.05)
        ' The two provider menu items are exclusive checks, so choosing the Bing item unchecks the
        ' OpenStreetMap one.
        f.ToolStripMenuItem8.PerformClick()
        Assert.IsType(Of GMap.NET.MapProviders.BingMapProvider)(g.MapProvider)
        Assert.True(f.ToolStripMenuItem8.Checked And Not f.OpenstreetToolStripMenuItem.Checked)
        ' 10 miles round the EHAM 18R threshold; the runway line 50 km out on the reciprocal, 001.
        f.CheckBox11.Checked = True
        Dim c As GMapOverlay = g.Overlays.Single(Function(o) o.Id = "circleRouteOverlay")
        Assert.InRange(c.Routes(0).Points.Max(Function(q) q.Lat) - 52.3622, 0.142, 0.147)
        Assert.InRange(52.3622 - c.Routes(0).Points.Min(Function(q) q.Lat), 0.142, 0.147)
        Dim rw As List(Of GMap.NET.PointLatLng) = c.Routes(1).Points
        Assert.Equal({52.3622, 4.7119}, {rw(1).Lat, rw(1).Lng})
        ' rw(1) is the threshold and rw(0) the far end. Fifty kilometres on heading 001 is nearly
        ' due north: 50 / 111.2 ≈ 0.45°, so 52.3622 + 0.45 ≈ 52.81.
        Assert.InRange(rw(0).Lat, 52.8, 52.82)
        Assert.Equal("R:1°", f.Label28.Text)
        f.Button3.PerformClick() ' Departure: the track up to the climb, zoomed in on it
        Assert.Equal("Departure", f.Label24.Text)
        ' Departure keeps the track from the first position (51.47) up to the climb point (51.5),
        ' sets zoom 12 and centres the map between them.
        Assert.Equal({51.47, 51.5}, {Track(f).First.Points(0).Lat, Track(f).Last.Points(1).Lat})
        Assert.Equal(12.0, g.Zoom)
        Assert.InRange(g.Position.Lat, 51.47, 51.5)
    End Sub

    <Fact>
    Public Sub SimBriefRouteAndAlternate()
        Dim f As Form1 = Scan("speech.log")
        ' A function rather than a list, so each call re-reads the overlay after a checkbox has
        ' rebuilt its routes.
        Dim sb As Func(Of IEnumerable(Of GMapRoute)) = Function() f.GMapControl1.Overlays(0).Routes.Where(Function(r) r.Name = "simbrief")
        Assert.Empty(sb())
        f.CheckBox4.Checked = True
        Raise(f.CheckBox4, "OnMouseUp", Mouse(3, 3))
        Dim pl As List(Of GMap.NET.PointLatLng) = sb().Single.Points
        Assert.Equal({8, 51.47, 52.3086}, {pl.Count, pl(0).Lat, pl(7).Lat})
        f.CheckBox6.Checked = True
        Raise(f.CheckBox6, "OnMouseUp", Mouse(3, 3))
        ' The alternate leg is the only simbrief route stroked in DarkOrange. It starts at
        ' 52.3086, where the main route ends.
        Dim alt As GMapRoute = sb().Single(Function(r) r.Stroke.Color = Color.DarkOrange)
        Assert.Equal({52.3086, 51.165, 50.9014}, alt.Points.Select(Function(q) q.Lat).ToArray)
    End Sub

    <Fact>
    Public Sub ChartsDrawnInEachModeAndProfileOpensMap()
        Dim f As Form1 = Scan("speech.log")
        For Each pb As PictureBox In {f.PictureBox2, f.PictureBox1, f.PictureBox3}
            Assert.InRange(Ink(pb), 500, Integer.MaxValue)
        Next
        ' The chart modes stand on the Map tab; the Route tab always draws the whole flight.
        Assert.Same(f.TabPage12, f.GroupBox1.Parent)
        ShowTab(f, 11)
        f.RadioButton4.Checked = True ' descent only
        Raise(f.RadioButton4, "OnMouseUp", Mouse(3, 3))
        ' whbat holds '#'-terminated records of latitude, longitude, altitude and speed. Descent
        ' mode keeps the last three of the flight's eight records, from 10000 ft down to 0; climb
        ' mode keeps the first three, up to 6000 ft.
        Assert.Equal("52.2000,4.0000,10000,280#52.2800,4.6000,3000,180#52.3000,4.7000,0,20#", Fld(f, "whbat"))
        Assert.InRange(Ink(f.PictureBox2), 500, Integer.MaxValue)
        f.RadioButton5.Checked = True ' up to the climb
        Raise(f.RadioButton5, "OnMouseUp", Mouse(3, 3))
        Assert.Equal("51.4700,-0.4543,80,0#51.4650,-0.4900,2500,180#51.5000,-0.3000,6000,250#", Fld(f, "whbat"))
        ShowTab(f, 3) ' a scan from the Route tab draws the whole flight, whatever the mode
        f.Button1.PerformClick()
        ' A rescan from the Route tab refills whbat with every record. The fourth record, 51.8000,
        ' shows the climb cut is gone.
        Assert.StartsWith("51.4700,-0.4543,80,0#51.4650,-0.4900,2500,180#51.5000,-0.3000,6000,250#51.8000", Fld(f, "whbat"))
        ' Clicking the chart switches to the Map tab, index 11.
        Raise(f.PictureBox2, "OnClick", EventArgs.Empty)
        Assert.Equal(11, f.TabControl1.SelectedIndex)
    End Sub

    <Fact>
    Public Sub LiveriesAndFlightsSortByColumnClick()
        Dim f As Form1 = Scan("speech.log", 24, -1)
        Dim col As Func(Of ListView, Integer, String()) = Function(lv, i) lv.Items.Cast(Of ListViewItem).Select(Function(r) r.SubItems(i).Text).ToArray
        ' col returns column i's texts in the list's current display order.
        Assert.Equal({"B738", "A320", "A20N"}, col(f.AllFlightsList, 0))
        ' The map tab's count is a link to the list.
        Assert.Equal("Missing Liveries: 3", f.Label19.Text)
        Raise(f.Label19, "OnMouseMove", Mouse(2, 2, MouseButtons.None))
        Assert.Equal(Cursors.Hand, f.Label19.Cursor)
        Raise(f.Label19, "OnMouseDown", Mouse(2, 2, MouseButtons.Left))
        Assert.Equal(9, f.TabControl1.SelectedIndex)
        ' The first click on column 0 sorts it ascending. A second click on the same column
        ' reverses it, here back to the scanned order. Clicking another column sorts that column
        ' ascending.
        Raise(f.AllFlightsList, "OnColumnClick", New ColumnClickEventArgs(0))
        Assert.Equal({"A20N", "A320", "B738"}, col(f.AllFlightsList, 0))
        Raise(f.AllFlightsList, "OnColumnClick", New ColumnClickEventArgs(0))
        Assert.Equal({"B738", "A320", "A20N"}, col(f.AllFlightsList, 0))
        Raise(f.AllFlightsList, "OnColumnClick", New ColumnClickEventArgs(1))
        Assert.Equal({"BA430", "EZY12", "KL1234"}, col(f.AllFlightsList, 1))
        ShowTab(f, 7)
        Raise(f.FlightsList, "OnColumnClick", New ColumnClickEventArgs(3))
        Assert.Equal({"F-HBNA", "G-EUUB", "G-UZHA", "PH-BXA"}, col(f.FlightsList, 3))
    End Sub

    <Fact>
    Public Sub CopyPutsSelectedRowsOfClickedList()
        Dim f As Form1 = Scan("speech.log")
        ' Rows are selected before the right-click. The right-click decides which list Copy reads,
        ' and the loop ends on AtisList, so the last clipboard text is its row 2.
        f.AtisList.Items(2).Selected = True
        f.ContactList.Items(1).Selected = True
        For Each lv As ListView In {f.ContactList, f.AtisList}
            Raise(lv, "OnMouseDown", Mouse(5, 5, MouseButtons.Right))
            f.Copy.PerformClick()
            f.menu1.Close()
            ' The clipboard holds the selected row's cells joined by tabs, followed by CRLF.
            Assert.Equal(Join(lv.SelectedItems(0).SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text).ToArray, vbTab) & vbCrLf, Clipboard.GetText)
        Next
        ' The empty third cell shows up as two tabs in a row.
        Assert.StartsWith("127.425" & vbTab & "ATC" & vbTab & vbTab & "10:08:00", Clipboard.GetText)
    End Sub

    <Fact>
    Public Sub PrintPutsAtcRowsOnPage()
        Dim f As Form1 = Scan("speech.log")
        ' The print menu item opens a dialog that blocks until closed. The timer closes every form
        ' other than f, so PerformClick can return.
        Dim closer As New Timer With {.Interval = 200} ' closes the Print dialog
        AddHandler closer.Tick, Sub() Application.OpenForms.Cast(Of Form).Where(Function(d) d IsNot f).ToList.ForEach(Sub(d) d.Close())
        closer.Start()
        f.ToolStripMenuItem3.PerformClick()
        closer.Stop()
        ' A PreviewPrintController renders the pages to images instead of sending them to a
        ' printer.
        Dim pc As New Printing.PreviewPrintController
        f.PrintDocument1.PrintController = pc
        f.PrintDocument1.Print()
        ' Lines of text on the page: runs of inked pixel rows at least 3 blank rows apart.
        Dim lines, blank As Integer, b As New Bitmap(pc.GetPreviewPageInfo()(0).Image)
        For y As Integer = 0 To b.Height - 1
            Dim ink As Boolean = False
            For x As Integer = 0 To b.Width - 1
                If b.GetPixel(x, y).A > 0 AndAlso b.GetPixel(x, y).GetBrightness < 0.6 Then ink = True : Exit For
            Next
            If ink And blank >= 3 Then lines += 1
            blank = If(ink, 0, blank + 1)
        Next
        ' One printed line per AtisList row.
        Assert.Equal(f.AtisList.Items.Count, lines)
        Assert.Contains("127.425" & vbTab & "ATC" & vbTab & vbTab & "10:08:00", CStr(Fld(f, "txt")))
    End Sub

    <Fact>
    Public Sub DroppedFileGoesToItsProgram()
        Dim f As Form1 = Start()
        Dim file As String = Path.Combine(Data, "runway-list.txt")
        ' The drop carries one file path in the FileDrop format, with every effect allowed.
        Dim e As New DragEventArgs(New DataObject(DataFormats.FileDrop, {file}), 0, 10, 10, DragDropEffects.All, DragDropEffects.None)
        Raise(f.GMapControl1, "OnDragEnter", e)
        Assert.Equal(DragDropEffects.Copy, e.Effect)
        Raise(f.GMapControl1, "OnDragDrop", e)
        ' Dropping runway-list.txt opens a message box; Host's timer records its text and closes
        ' it. The text begins with "Could Not open file:", two spaces and the path.
        Assert.Contains(Host.Messages, Function(s) s.StartsWith("Could Not open file:  " & file))
    End Sub
End Class
