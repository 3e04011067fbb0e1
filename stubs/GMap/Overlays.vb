' Stand-in for the GMap.NET map control library (a renderer), written for this project:
' overlays with markers, routes and tool tips. GMapControl works out where each is drawn.

Namespace GMap.NET.WindowsForms

    Public Enum MarkerTooltipMode
        OnMouseOver
        Never
        Always
    End Enum

    Public Class GMapOverlay
        Public Property Id As String
        Public ReadOnly Property Markers As New List(Of GMapMarker)
        Public ReadOnly Property Routes As New List(Of GMapRoute)

        Public Sub New(id As String)
            Me.Id = id
        End Sub

        Public Sub Clear()
            Markers.Clear()
            Routes.Clear()
        End Sub
    End Class

    Public MustInherit Class GMapMarker
        Public Property Position As PointLatLng
        Public Property Offset As Point
        Public Property Size As Size
        Public Property Tag As Object
        Public Property ToolTipText As String
        Public Property ToolTipMode As MarkerTooltipMode = MarkerTooltipMode.OnMouseOver
        Public Property ToolTip As GMapToolTip
        ' Top-left corner of the marker on the control (projected Position plus Offset), set by
        ' GMapControl before OnRender and before hit-testing the mouse against Size.
        Public Property LocalPosition As Point
        Friend IsMouseOver As Boolean

        Public Sub New(pos As PointLatLng)
            Position = pos
            ToolTip = New GMapToolTip(Me)
        End Sub

        Public Overridable Sub OnRender(g As Graphics)
        End Sub
    End Class

    Public Class GMapRoute
        Public Property Name As String
        Public ReadOnly Property Points As New List(Of PointLatLng)
        Public Property Stroke As New Pen(Color.MidnightBlue, 3)

        Public Sub New(points As IEnumerable(Of PointLatLng), name As String)
            Me.Points.AddRange(points)
            Me.Name = name
        End Sub
    End Class

    Public Class GMapToolTip
        Public ReadOnly Property Marker As GMapMarker

        Public Sub New(marker As GMapMarker)
            Me.Marker = marker
        End Sub

        ' rect is the marker's own area on the control (LocalPosition, Size). This default puts
        ' the text in a box just below and right of it.
        Public Overridable Sub OnRender(g As Graphics, rect As Rectangle)
            Dim f As Font = SystemFonts.DefaultFont
            Dim sz As Size = Size.Ceiling(g.MeasureString(Marker.ToolTipText, f))
            Dim box As New Rectangle(rect.Right, rect.Bottom, sz.Width + 8, sz.Height + 6)
            g.FillRectangle(Brushes.White, box)
            g.DrawRectangle(Pens.Navy, box)
            g.DrawString(Marker.ToolTipText, f, Brushes.Navy, box.X + 4, box.Y + 3)
        End Sub
    End Class

End Namespace

Namespace GMap.NET.WindowsForms.Markers

    Public Class GMarkerGoogle : Inherits GMapMarker
        Private ReadOnly bmp As Bitmap

        Public Sub New(p As PointLatLng, bitmap As Bitmap)
            MyBase.New(p)
            bmp = bitmap
            Size = bitmap.Size
        End Sub

        Public Overrides Sub OnRender(g As Graphics)
            g.DrawImage(bmp, LocalPosition.X, LocalPosition.Y, Size.Width, Size.Height)
        End Sub
    End Class

End Namespace
