''' <summary>
''' Starts the program's own Form1 (its default instance, as the program's code refers to it) in a
''' settings folder of the test's own, and closes each message box it shows, keeping the text.
''' </summary>
Public Module Host
    Public Messages As New List(Of String)
    ''' <summary>The button that answers the message boxes ("Yes", say); Nothing closes them.</summary>
    Public Press As String
    Public ReadOnly Data As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")
    Private WithEvents closer As Timer
    Private ReadOnly waiting As New List(Of Timer)

    ''' <summary>A taltarex.dat text (see savedat): defaults, with lines set by (line, value) pairs.</summary>
    Public Function Settings(ParamArray kv() As Object) As String
        Dim l() As String = Split("4.67||||||||||1100|800|1||0|testpilot|1|0|3||0|0|0|0|0|0||0|9|0|0||2|0|", "|")
        For i = 0 To kv.Length - 1 Step 2
            l(kv(i)) = kv(i + 1)
        Next
        Return Join(l, vbCrLf) & vbCrLf
    End Function

    Public Function Start(Optional settings As String = Nothing) As Form1
        Messages.Clear()
        Press = Nothing
        waiting.ForEach(Sub(t) t.Stop())
        waiting.Clear()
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

    ''' <summary>Runs act on the next shown form of that type name (modal dialogs).</summary>
    Public Sub OnForm(name As String, act As Action(Of Form))
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               Dim fm = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.GetType.Name = name AndAlso x.Visible)
                               If fm Is Nothing Then Exit Sub
                               t.Stop()
                               act(fm)
                           End Sub
        waiting.Add(t)
        t.Start()
    End Sub

    Public Function Mouse(x As Integer, y As Integer, Optional b As MouseButtons = MouseButtons.Left) As MouseEventArgs
        Return New MouseEventArgs(b, 1, x, y, 0)
    End Function

    ''' <summary>One column of a list (or all, col -1, cells joined by "|"), rows joined by ",".</summary>
    Public Function Rows(lv As ListView, col As Integer) As String
        Return String.Join(",", lv.Items.Cast(Of ListViewItem).Select(Function(i) If(col < 0,
            String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(c) c.Text)), i.SubItems(col).Text)))
    End Function

    Private Sub closer_Tick(sender As Object, e As EventArgs) Handles closer.Tick
        For Each fm As Form In Application.OpenForms.Cast(Of Form).ToList
            If fm.GetType.Name = "MessageBoxForm" Then
                Messages.Add(fm.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(fm))
                Dim b As Button = fm.Controls.OfType(Of Button).FirstOrDefault(Function(x) x.Text.Replace("&", "") = Press)
                If b Is Nothing Then fm.Close() Else b.PerformClick()
            End If
        Next
    End Sub
End Module
