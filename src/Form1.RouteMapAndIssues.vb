Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws the flight on the map from wpbat ("lat£lon£alt£speed£time£instruction#" a fix): the
    ''' track coloured by altitude or speed, instruction markers, altitude labels, the selected
    ''' route-list row, the SimBrief route and alternate, the range circle and the planes.
    ''' </summary>
    Public Sub plot_route()
        Dim fx(), f(), sel As String
        Dim i As Integer, clr As Color
        Dim pts As New List(Of PointLatLng)
        If wpbat = "" Then Exit Sub
        On Error GoTo L0
        GMapControl1.Overlays.Clear()
        ' The first overlay also takes the PlotText labels.
        Dim ov As New GMapOverlay("route")
        GMapControl1.Overlays.Add(ov)
        sel = ""
        If SelectedListIndex > -1 And SelectedListIndex < RouteList.Items.Count Then sel = RouteList.Items(SelectedListIndex).SubItems(4).Text
        fx = Split(wpbat, "#")
        For i = 0 To UBound(fx) - 1
            f = Split(fx(i), "£")
            If UBound(f) < 5 Then Continue For
            Dim p As New PointLatLng(dec_(f(0)), dec_(f(1)))
            pts.Add(p)
            If pts.Count > 1 Then
                If RadioButton2.Checked Then clr = spd_color(dec_(f(3))) Else clr = alt_color(dec_(f(2)))
                Dim seg As New GMapRoute(New List(Of PointLatLng) From {pts(pts.Count - 2), p}, "track")
                seg.Stroke = New Pen(clr, 3)
                ov.Routes.Add(seg)
            End If
            Dim ins As String = Trim(Replace(f(5), "XXX", ""))
            If ins <> "" And sel <> "" And InStr(sel, ins) > 0 Then
                ov.Markers.Add(dot_marker(p, Color.Red, 16))
                sel = ""
            End If
            If CheckBox2.Checked And ins <> "" Then
                Dim m As GMarkerGoogle = dot_marker(p, Color.Orange, 10)
                m.Tag = ins
                m.ToolTipText = f(4) & " " & ins
                ov.Markers.Add(m)
            End If
            If CheckBox3.Checked Then PlotText(GMapControl1, p.Lat, p.Lng, f(2), 1)
        Next
        If CheckBox4.Checked Then plot_fixes(SimBriefWaypoints, Color.Magenta, 2)
        If CheckBox6.Checked Then plot_fixes(symalt, Color.DarkOrange, 3)
        If CheckBox11.Checked Then plot_10mcircle()
        plot_planes(plang)
        GMapControl1.Refresh()
        Exit Sub
L0:
        Resume Next
    End Sub

    ''' <summary>
    ''' Draws "#name,lat,lon,..." records as a line with the fix names.
    ''' </summary>
    Sub plot_fixes(ByVal recs As String, ByVal clr As Color, ByVal style As Integer)
        Dim pts As New List(Of PointLatLng)
        For Each r As String In Split(recs, "#")
            Dim c() As String = Split(r, ",")
            If UBound(c) < 2 Then Continue For
            If c(1) = "" Or c(2) = "" Then Continue For
            Dim p As New PointLatLng(dec_(c(1)), dec_(c(2)))
            pts.Add(p)
            PlotText(GMapControl1, p.Lat, p.Lng, c(0), style)
        Next
        If pts.Count < 2 Then Exit Sub
        Dim rt As New GMapRoute(pts, "simbrief")
        rt.Stroke = New Pen(clr, 2)
        GMapControl1.Overlays(0).Routes.Add(rt)
    End Sub

    Function dot_marker(ByVal p As PointLatLng, ByVal clr As Color, ByVal sz As Integer) As GMarkerGoogle
        Dim bm As New Bitmap(sz, sz)
        Using g As Graphics = Graphics.FromImage(bm)
            g.FillEllipse(New SolidBrush(clr), 1, 1, sz - 2, sz - 2)
            g.DrawEllipse(Pens.Black, 1, 1, sz - 2, sz - 2)
        End Using
        Dim m As New GMarkerGoogle(p, bm)
        m.Offset = New Point(-sz \ 2, -sz \ 2)
        Return m
    End Function

    ''' <summary>
    ''' The altitude bands of plot_chart and plot_legend(1).
    ''' </summary>
    Function alt_color(ByVal alt As Double) As Color
        If alt > 37900 Then Return Color.DarkBlue
        If alt > 30000 Then Return Color.Blue
        If alt > 19999 Then Return Color.FromArgb(54, 181, 228)
        If alt > 10000 Then Return Color.Cyan
        If alt > 6900 Then Return Color.DarkGreen
        If alt > 3000 Then Return Color.FromArgb(80, 237, 64)
        If alt > 1000 Then Return Color.Yellow
        If alt > 10 Then Return Color.White
        Return Color.Black
    End Function

    ''' <summary>
    ''' The speed bands of plot_legend(2).
    ''' </summary>
    Function spd_color(ByVal spd As Double) As Color
        If spd >= 500 Then Return Color.DarkMagenta
        If spd >= 400 Then Return Color.FromArgb(209, 27, 255)
        If spd >= 280 Then Return Color.FromArgb(114, 10, 244)
        If spd >= 250 Then Return Color.FromArgb(9, 62, 224)
        If spd >= 220 Then Return Color.FromArgb(128, 128, 255)
        If spd >= 180 Then Return Color.FromArgb(72, 215, 254)
        If spd >= 135 Then Return Color.FromArgb(179, 249, 252)
        If spd >= 20 Then Return Color.FromArgb(80, 237, 64)
        Return Color.White
    End Function

    ''' <summary>
    ''' Lists the ATC rows whose instruction add_atc_rows coloured Orange or OrangeRed in TextBox4, a
    ''' line each with its time.
    ''' </summary>
    Sub get_issues()
        Dim s As String = ""
        For Each li As ListViewItem In AtisList.Items
            If li.SubItems.Count > 6 Then
                If li.SubItems(6).ForeColor = Color.Orange Or li.SubItems(6).ForeColor = Color.OrangeRed Then s &= li.SubItems(3).Text & " " & li.SubItems(6).Text & vbCrLf
            End If
        Next
        TextBox4.Text = s
    End Sub

    ''' <summary>
    ''' Puts the selected rows of the list that opened menu1 on the clipboard, cells tab-separated.
    ''' </summary>
    Sub copy_rows()
        Dim lv As ListView = AtisList
        Select Case _menuSource
            Case 2 : lv = ContactList
            Case 3 : lv = FlightListView
            Case 4 : lv = TimeLineList
        End Select
        Dim s As String = rows_text(lv.SelectedItems)
        If s <> "" Then Clipboard.SetText(s)
    End Sub

    ''' <summary>
    ''' The rows as text, cells tab-separated, a row a line (Copy and Print).
    ''' </summary>
    Function rows_text(ByVal rows As IEnumerable) As String
        Dim s As String = ""
        For Each li As ListViewItem In rows
            Dim cells As New List(Of String)
            For Each c As ListViewItem.ListViewSubItem In li.SubItems
                cells.Add(c.Text)
            Next
            s &= Join(cells.ToArray, vbTab) & vbCrLf
        Next
        Return s
    End Function

    ''' <summary>
    ''' Finds ss in the SimBrief plan text from _searchStart on, selects it and moves past it, so
    ''' the next call finds the next one; after the last it starts again at the top.
    ''' </summary>
    Sub srch_simbr(ByVal ss As String, ByVal ic As Boolean)
        Dim t As String = TextBox7.Text
        If ic Then t = LCase(t)
        If _searchStart < 1 Then _searchStart = 1
        Dim j As Integer = InStr(CInt(_searchStart), t, ss)
        If j = 0 Then j = InStr(t, ss)
        If j = 0 Then Exit Sub
        TextBox7.SelectionStart = j - 1
        TextBox7.SelectionLength = Len(ss)
        TextBox7.ScrollToCaret()
        _searchStart = j + Len(ss)
    End Sub
End Class
