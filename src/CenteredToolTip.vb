Imports GMap.NET.WindowsForms

''' <summary>
''' A map tooltip that draws the marker's ToolTipText in a box centred over the marker.
''' </summary>
Public Class CenteredToolTip
    Inherits GMapToolTip

    Public Sub New(marker As GMapMarker)
        MyBase.New(marker)
    End Sub

    Public Overrides Sub OnRender(g As Graphics, rect As Rectangle)
        Using f As New Font("Arial", 8)
            Dim sz As SizeF = g.MeasureString(Marker.ToolTipText, f)
            Dim box As New RectangleF(rect.X + rect.Width / 2 - sz.Width / 2 - 4, rect.Y - sz.Height - 10, sz.Width + 8, sz.Height + 6)
            g.FillRectangle(Brushes.LightYellow, box)
            g.DrawRectangle(Pens.Black, box.X, box.Y, box.Width, box.Height)
            g.DrawString(Marker.ToolTipText, f, Brushes.Black, box.X + 4, box.Y + 3)
        End Using
    End Sub
End Class
