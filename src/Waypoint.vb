''' <summary>
''' One route-list row as add_route_rows records it: the time text, the altitude and the speed.
''' </summary>
Public Class Waypoint
    Public Property Time As String
    Public Property Altitude As Long
    Public Property Speed As Integer
End Class

''' <summary>
''' An aircraft of the live traffic; the form keeps a list of them.
''' </summary>
Public Class Plane
End Class
