Imports GMap.NET
Imports GMap.NET.WindowsForms

''' <summary>
''' A map marker that draws its text beside a small circle. Module2's tx, set by PlotText just
''' before the marker is made, picks the colour: 1 altitude labels, 2 SimBrief fixes, 3 alternate
''' fixes, anything else black.
''' </summary>
Public Class GMapMarkerText
    Inherits GMapMarker

    Private ReadOnly _text As String
    Private ReadOnly _color As Color

    Public Sub New(p As PointLatLng, text As String)
        MyBase.New(p)
        _text = text
        Select Case tx
            Case 1 : _color = Color.Blue
            Case 2 : _color = Color.Purple
            Case 3 : _color = Color.DarkMagenta
            Case Else : _color = Color.Black
        End Select
    End Sub

    Public Overrides Sub OnRender(g As Graphics)
        Using br As New SolidBrush(_color), f As New Font("Arial", 8, FontStyle.Bold)
            g.DrawEllipse(New Pen(_color, 2), LocalPosition.X - 3, LocalPosition.Y - 3, 6, 6)
            g.DrawString(_text, f, br, LocalPosition.X + 5, LocalPosition.Y - 6)
        End Using
    End Sub
End Class
