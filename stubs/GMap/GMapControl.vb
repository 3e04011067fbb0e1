' Stand-in for the GMap.NET map control library (a renderer), written for this project: no
' tiles, a plain background naming the provider, with routes and markers placed by a Web
' Mercator projection (256 px tiles) of Position and Zoom. Drag pans, the wheel zooms.

Imports System.Collections.ObjectModel
Imports GMap.NET.MapProviders

Namespace GMap.NET.WindowsForms

    Public Class GMapControl
        Inherits UserControl

        Public Event OnMarkerClick(item As GMapMarker, e As MouseEventArgs)
        Public Event OnMarkerEnter(item As GMapMarker)
        Public Event OnMapDrag()
        Public Event OnMapZoomChanged()
        Public Event OnTileLoadComplete(elapsedMilliseconds As Long)

        Public ReadOnly Property Overlays As New ObservableCollection(Of GMapOverlay)
        Public Property MinZoom As Integer = 1
        Public Property MaxZoom As Integer = 18
        Public Property ShowCenter As Boolean = True
        ''' <summary>
        ''' Only stored in this stub, and nothing is read from or written to that folder; GMap.NET
        ''' keeps its tile cache there.
        ''' </summary>
        Public Property CacheLocation As String
        Public Property DragButton As MouseButtons = MouseButtons.Right

        Dim _position As PointLatLng
        Dim _zoom As Double = 1
        Dim _provider As GMapProvider = GMapProviders.OpenStreetMap
        Dim dragFrom As Point, dragX, dragY As Double, dragging, dragged As Boolean
        Dim hover As GMapMarker

        Public Sub New()
            DoubleBuffered = True
            BackColor = Color.FromArgb(233, 229, 220)
            AddHandler Overlays.CollectionChanged, Sub() Invalidate()
        End Sub

        Public Property Position As PointLatLng
            Get
                Return _position
            End Get
            Set(value As PointLatLng)
                _position = value
                Invalidate()
            End Set
        End Property

        ' Kept within MinZoom..MaxZoom; OnMapZoomChanged is raised when the value changes.
        Public Property Zoom As Double
            Get
                Return _zoom
            End Get
            Set(value As Double)
                value = Math.Max(MinZoom, Math.Min(MaxZoom, value))
                If value = _zoom Then Exit Property
                _zoom = value
                Invalidate()
                RaiseEvent OnMapZoomChanged()
            End Set
        End Property

        Public Property MapProvider As GMapProvider
            Get
                Return _provider
            End Get
            Set(value As GMapProvider)
                _provider = value
                Invalidate()
            End Set
        End Property

        ' World pixel of a point: the whole world is 256 * 2^Zoom pixels square.
        Private Sub ToWorld(p As PointLatLng, ByRef x As Double, ByRef y As Double)
            Dim size As Double = 256 * Math.Pow(2, _zoom)
            Dim lat As Double = Math.Max(-85.05112878, Math.Min(85.05112878, p.Lat)) * Math.PI / 180
            x = (p.Lng + 180) / 360 * size
            y = (0.5 - Math.Log((1 + Math.Sin(lat)) / (1 - Math.Sin(lat))) / (4 * Math.PI)) * size
        End Sub

        Private Function ToLocal(p As PointLatLng) As PointF
            Dim x, y, cx, cy As Double
            ToWorld(p, x, y) : ToWorld(_position, cx, cy)
            Return New PointF(CSng(x - cx + Width / 2), CSng(y - cy + Height / 2))
        End Function

        Private Function FromWorld(x As Double, y As Double) As PointLatLng
            Dim size As Double = 256 * Math.Pow(2, _zoom)
            Dim lat As Double = Math.Atan(Math.Sinh(Math.PI * (1 - 2 * y / size))) * 180 / Math.PI
            Return New PointLatLng(lat, x / size * 360 - 180)
        End Function

        Public Function FromLocalToLatLng(x As Integer, y As Integer) As PointLatLng
            Dim cx, cy As Double
            ToWorld(_position, cx, cy)
            Return FromWorld(cx + x - Width / 2, cy + y - Height / 2)
        End Function

        Private Sub Place(m As GMapMarker)
            Dim p As PointF = ToLocal(m.Position)
            m.LocalPosition = New Point(CInt(p.X) + m.Offset.X, CInt(p.Y) + m.Offset.Y)
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim t As Stopwatch = Stopwatch.StartNew()
            Dim g As Graphics = e.Graphics
            ' Where GMap.NET draws map tiles, this stub writes only the provider name on the plain
            ' background set in New. What the map shows can therefore not be checked.
            g.DrawString(If(_provider Is Nothing, "", _provider.Name) & " (no tiles)", Font, Brushes.Gray, 4, 4)
            For Each o As GMapOverlay In Overlays.ToList()
                For Each r As GMapRoute In o.Routes
                    If r.Points.Count > 1 Then g.DrawLines(r.Stroke, r.Points.Select(Function(p) ToLocal(p)).ToArray())
                Next
                For Each m As GMapMarker In o.Markers
                    Place(m)
                    m.OnRender(g)
                Next
            Next
            For Each o As GMapOverlay In Overlays.ToList()
                For Each m As GMapMarker In o.Markers
                    If m.ToolTip Is Nothing OrElse String.IsNullOrEmpty(m.ToolTipText) Then Continue For
                    If m.ToolTipMode = MarkerTooltipMode.Always OrElse (m.ToolTipMode = MarkerTooltipMode.OnMouseOver AndAlso m.IsMouseOver) Then
                        m.ToolTip.OnRender(g, New Rectangle(m.LocalPosition, m.Size))
                    End If
                Next
            Next
            If ShowCenter Then
                g.DrawLine(Pens.Red, Width \ 2 - 5, Height \ 2, Width \ 2 + 5, Height \ 2)
                g.DrawLine(Pens.Red, Width \ 2, Height \ 2 - 5, Width \ 2, Height \ 2 + 5)
            End If
            MyBase.OnPaint(e)
            ' Raised after every paint with that paint's duration. GMap.NET raises this event when
            ' its tile loading finishes.
            RaiseEvent OnTileLoadComplete(t.ElapsedMilliseconds)
        End Sub

        ' Topmost marker under a point: last overlay first, last marker first.
        Private Function MarkerAt(pt As Point) As GMapMarker
            For i As Integer = Overlays.Count - 1 To 0 Step -1
                For j As Integer = Overlays(i).Markers.Count - 1 To 0 Step -1
                    Dim m As GMapMarker = Overlays(i).Markers(j)
                    Place(m)
                    If New Rectangle(m.LocalPosition, m.Size).Contains(pt) Then Return m
                Next
            Next
            Return Nothing
        End Function

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            dragged = False
            If e.Button = DragButton Then
                dragging = True : dragFrom = e.Location
                ToWorld(_position, dragX, dragY)
            End If
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            If dragging AndAlso (dragged OrElse Math.Abs(e.X - dragFrom.X) + Math.Abs(e.Y - dragFrom.Y) > 3) Then
                dragged = True
                Position = FromWorld(dragX - e.X + dragFrom.X, dragY - e.Y + dragFrom.Y)
                RaiseEvent OnMapDrag()
            ElseIf Not dragging Then
                Dim m As GMapMarker = MarkerAt(e.Location)
                If m IsNot hover Then
                    If hover IsNot Nothing Then hover.IsMouseOver = False : Cursor = Cursors.Default
                    hover = m
                    If m IsNot Nothing Then m.IsMouseOver = True : RaiseEvent OnMarkerEnter(m)
                    Invalidate()
                End If
            End If
            MyBase.OnMouseMove(e)
        End Sub

        Protected Overrides Sub OnMouseLeave(e As EventArgs)
            If hover IsNot Nothing Then hover.IsMouseOver = False : hover = Nothing : Invalidate()
            MyBase.OnMouseLeave(e)
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            If e.Button = DragButton Then dragging = False
            MyBase.OnMouseUp(e)
        End Sub

        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            If Not dragged Then
                Dim m As GMapMarker = MarkerAt(e.Location)
                If m IsNot Nothing Then RaiseEvent OnMarkerClick(m, e)
            End If
            MyBase.OnMouseClick(e)
        End Sub

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            Zoom = Math.Round(_zoom) + Math.Sign(e.Delta)
            MyBase.OnMouseWheel(e)
        End Sub

    End Class

End Namespace
