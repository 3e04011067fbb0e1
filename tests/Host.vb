''' <summary>
''' Starts the program's own Form1 (its default instance, as the program's code refers to it) in a
''' settings folder of the test's own, and closes each message box it shows, keeping the text.
''' </summary>
Public Module Host
    Public Messages As New List(Of String)
    Public ReadOnly Data As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")
    Private WithEvents closer As Timer

    Public Function Start(Optional settings As String = Nothing) As Form1
        Messages.Clear()
        Dim dat As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "AppData/Roaming/altelin/BLS")
        Directory.CreateDirectory(dat)
        If settings Is Nothing Then File.Delete(dat & "/taltarex.dat") Else File.WriteAllText(dat & "/taltarex.dat", settings)
        closer = New Timer With {.Interval = 100}
        closer.Start()
        My.MyProject.Forms.Form1 = Nothing
        Dim f As Form1 = My.MyProject.Forms.Form1
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>A private field of the form.</summary>
    Public Function Fld(f As Form1, name As String) As Object
        Return GetType(Form1).GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)
    End Function

    ''' <summary>Raises a control's event as the user's action would, e.g. Raise(lv, "OnColumnClick", args).</summary>
    Public Sub Raise(c As Control, name As String, e As EventArgs)
        c.GetType.GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, {e.GetType}, Nothing).Invoke(c, {e})
    End Sub

    Private Sub closer_Tick(sender As Object, e As EventArgs) Handles closer.Tick
        For Each fm As Form In Application.OpenForms.Cast(Of Form).ToList
            If fm.GetType.Name = "MessageBoxForm" Then
                Messages.Add(fm.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(fm))
                fm.Close()
            End If
        Next
    End Sub
End Module
