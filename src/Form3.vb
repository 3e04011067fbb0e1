''' <summary>
''' Opens Notepad on the file selected in Form1's list box, located under the gsxpth folder, and
''' centers the form on the primary screen on load.
''' </summary>
Public Class Form3
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Dim commandLine As String = gsxpth & "\" & Form1.ListBox1.SelectedItem.ToString
        Shell("NOTEPAD.EXE """ & commandLine & """", AppWinStyle.NormalFocus)
    End Sub

    Private Sub Form3_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Left = (Screen.PrimaryScreen.Bounds.Width - Me.Width) / 2
        Me.Top = (Screen.PrimaryScreen.Bounds.Height - Me.Height) / 2
    End Sub
End Class
