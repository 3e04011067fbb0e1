''' <summary>
''' The Options dialog (Tools, Options): the Player.log path, the SimBrief user name, the archive
''' and GSX folders, whether the timer may run and the circle radius in miles. OK stores them in
''' Module2; Cancel leaves them as they were.
''' </summary>
Public Class Form2

    Private Sub Form2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TextBox1.Text = pthbatc
        TextBox2.Text = simb
        TextBox3.Text = archpth
        TextBox4.Text = gsxpth
        TextBox5.Text = mls
        CheckBox1.Checked = shwtimer
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        pthbatc = Trim(TextBox1.Text)
        simb = Trim(TextBox2.Text)
        archpth = Trim(TextBox3.Text)
        gsxpth = Trim(TextBox4.Text)
        shwtimer = CheckBox1.Checked
        ' A radius that is not a number keeps the one before.
        If IsNumeric(TextBox5.Text) Then mls = dec_(TextBox5.Text)
        ' savedat reads the radius back from the map tab's box.
        Form1.TextBox10.Text = mls
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

End Class
