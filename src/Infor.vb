''' <summary>
''' An about box: on load it takes Form1's icon, blanks its title and builds a version line from
''' curvers and the current year. Label3 opens a web page when clicked, ignoring launch errors, and
''' acts as a hover link: dark magenta under the pointer, blue elsewhere.
''' </summary>
Public Class Infor

    Private Sub Infor_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.Icon = Form1.Icon
        Me.Text = ""
        Label2.Text = "Version " & curvers & " © " & Year(Now()) & " Altelin UK"

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub Label3_Click(sender As Object, e As EventArgs) Handles Label3.Click
        On Error Resume Next
        Call Process.Start("https://www.altelin.co.uk/osm/taltarex.html")
    End Sub

    Private Sub Label3_MouseMove(sender As Object, e As MouseEventArgs) Handles Label3.MouseMove
        Label3.ForeColor = Color.DarkMagenta
    End Sub

    Private Sub Infor_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
        Label3.ForeColor = Color.Blue
    End Sub

End Class
