' Turns free-text controller instructions into short display values (turn direction and heading,
' level or altitude, frequency), capitalises words, builds the ATIS panel and draws cloud layers
' on a chart. get_turn, get_fl and get_frq each scan one instruction string for a keyword and
' return "" when it is absent or when parsing fails. get_metar writes the report text into
' RichTextOutput first and then colours it through repeated HighlightAll calls, so the
' highlighting always runs on the finished text. clouds picks a weather image from coverage,
' height and precipitation codes and paints it onto SecondaryChartBitmap.
Imports GMap.NET
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports System.Text.RegularExpressions

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Render Method"


    ''' <summary>
    ''' Returns a direction letter plus the text after the first comma or period, lowercased and
    ''' with "heading" removed; "Turn left, heading 270." gives "L" followed by spaces and "270".
    ''' </summary>
    Public Function get_turn(trn As String) As String
        On Error Resume Next
        Dim t As Integer
        Dim ss As String
        Dim g() As String
        Dim s As String
        s = ""
        ss = LCase(trn)
        t = InStr(ss, "turn")
        If t > 0 Then
            ss = Mid(ss, t + 1)
            ' When both words appear, "right" is tested second and wins.
            If InStr(ss, "left") > 0 Then s = "L" + " "
            If InStr(ss, "right") > 0 Then s = "R" + " "
            ss = Replace(ss, ".", ",")
            g = Split(ss, ",")
            ' With no comma or period after "turn", g(1) does not exist, so On Error Resume Next
            ' skips this line and the next and only the direction letter is returned.
            g(1) = Replace(g(1), "heading", "")
            s = s & g(1)
        End If
        get_turn = s
    End Function
    ''' <summary>
    ''' Capitalises the first character of each space-separated word; null or empty input comes back
    ''' unchanged.
    ''' </summary>
    Public Function toupper(ByVal val As String) As String
        On Error GoTo x

        Dim i As Integer
        Dim ch As Char()
        Dim s As String
        Dim sa() As String
        s = ""

        If String.IsNullOrEmpty(val) Then
            'Return if string is null
            Return val
        End If
        val = Trim(val)
        'Split the sentence
        sa = Split(val, " ")
        'Uppercase first character of each word
        For i = 0 To UBound(sa)
            If Trim(sa(i)) <> "" Then
                ch = sa(i).ToCharArray
                ch(0) = Char.ToUpper(ch(0))
                sa(i) = New String(ch)
            End If
        Next
        'Join together
        For i = 0 To UBound(sa)
            ' Every word is followed by a space, so the result always ends in one, and runs of
            ' inner spaces survive as empty entries.
            s = s & sa(i) & " "
        Next
        'Return
        toupper = s
        Exit Function
x:
        Resume Next
    End Function
    ''' <summary>
    ''' Pulls a level from an instruction: "descend to FL350." gives "FL350", and "Climb and
    ''' maintain 5,000 feet." gives "5000"; any exception returns what was built so far.
    ''' </summary>
    Public Function get_fl(ss As String) As String
        Dim t As Long
        Dim u As String
        Dim i As Integer
        Dim d1 As String
        Dim s As String
        s = ""
        ' This match is case-sensitive, and starting at t + 3 skips "to " so the result begins at
        ' "FL".
        t = InStr(ss, "to FL")
        d1 = ""
        s = ""
        Try

            If t > 0 Then
                d1 = Mid(ss, t + 3)
                d1 = Replace(d1, ".", "")
                s = d1
            Else
                u = LCase(ss)
                ' "maintain" is searched before "descend" and "climb", and i holds the matched
                ' keyword's length so the cut starts just after it.
                t = InStr(u, "maintain")
                i = 8
                If t = 0 Then
                    t = InStr(u, "descend")
                    i = 7
                End If
                If t = 0 Then
                    t = InStr(u, "climb")
                    i = 5
                End If
                If t > 0 Then
                    d1 = Mid(ss, t + i)
                    For i = 0 To 9
                        ' Joins a thousands comma to the following hundreds, turning "5,000" into
                        ' "5000" so the comma cut below does not split the number.
                        d1 = Replace(d1, "," & i & "00", i & "00")
                    Next
                    t = InStr(d1, ",")
                    If t > 0 Then
                        d1 = d1.Substring(0, t - 1)
                    End If
                    t = InStr(d1, ".")
                    If t > 0 Then d1 = d1.Substring(0, t - 1)
                    d1 = Replace(d1, "to ", "")
                    s = d1
                End If
            End If
            s = Trim(s)
            t = InStr(s, " ")
            ' Keeps only the first word, dropping units such as "feet".
            If t > 0 Then s = s.Substring(0, t - 1)
        Catch ex As Exception
        End Try
        get_fl = s
    End Function
    ''' <summary>
    ''' Returns the first dot-bearing word at least two words after "ontact", minus commas and one
    ''' trailing period: "Contact departure on 124.5." gives "124.5", and no such word gives "".
    ''' </summary>
    Public Function get_frq(ss As String) As String
        Dim t As Integer
        Dim i As Integer
        Dim s As String
        Dim g() As String

        t = InStr(ss, "ontact")
        s = ""
        On Error Resume Next
        If t > 0 Then
            ss = Mid(ss, t)
            If t > 0 Then
                g = Split(ss, " ")
                ' Index 0 is the "ontact" word itself, so scanning starts two words in.
                For i = 2 To UBound(g)
                    If InStr(g(i), ".") > 0 Then
                        s = g(i)
                        Exit For
                    End If
                Next
            End If
            s = Replace(s, ",", "")

            If Not s Is Nothing Then
                If s.EndsWith(".") Then
                    s = s.Substring(0, s.Length - 1)
                End If
            End If
        End If
        get_frq = s
    End Function
    ''' <summary>
    ''' Splits the log on the "[ATIS]" tag and, for each segment, keeps its first line and its
    ''' "updated" line, splitting the latter into two paragraphs around the information letter.
    ''' </summary>
    Public Sub get_metar(s1)
        Dim ts1 As String
        Dim ts2 As String
        Dim i As Integer
        Dim t As Long
        Dim s As String
        Dim s2 As String
        Dim a() As String
        Dim a1() As String
        s2 = ""
        On Error GoTo aa:

        a = Split(s1, "[ATIS]")
        ' The text before the first tag and the final segment are never read, and segments with
        ' "efreshing" or "locked" are skipped.
        For i = 1 To UBound(a) - 1
            If InStr(a(i), "efreshing") = 0 And InStr(a(i), "locked") = 0 Then
                t = InStr(a(i), vbLf)
                If t > 0 Then
                    ' t is the 1-based position of the line feed, so this keeps the line feed with
                    ' the header line.
                    s = a(i).Substring(0, t)
                    s2 = s2 & s & vbCrLf
                    ' Header lines are also gathered "#"-separated for the cyan pass below.
                    ts1 &= s & "#"
                End If
                t = InStr(a(i), "updated")
                If t > 0 Then
                    s = Mid(a(i), t)
                    t = InStr(s, vbLf)
                    If t > 0 Then
                        s = s.Substring(0, t - 1)
                        t = InStr(LCase(s), "information ")
                        If t > 0 Then
                            ts2 = Mid(s, t)
                            a1 = Split(ts2, " ")
                            t = InStr(s, a1(1))
                            If t > 0 And a1(1) <> "" Then
                                ' Breaks the line after the information letter so the rest of the
                                ' report becomes its own paragraph; with no letter after a single
                                ' space the line stays whole.
                                ts2 = s.Substring(0, t + Len(a1(1)))
                                s = ts2 & vbCrLf & vbCrLf & Mid(s, t + Len(a1(1))) & vbCrLf
                            End If
                        End If
                    End If
                    s2 = s2 & s & vbCrLf & vbCrLf
                End If
            End If
        Next
        s2 &= vbCrLf & vbCrLf
        RichTextOutput.Text = s2

        ' Removes CR LF pairs so each header matches the text as it appears in the box.
        ts1 = Replace(ts1, vbCrLf, "")
        a = Split(ts1, "#")
        For i = 0 To UBound(a) - 1
            HighlightAll(RichTextOutput, a(i), Color.LightCyan)

        Next
        ' The word after each "information " is coloured blue wherever it occurs, since
        ' HighlightAll matches every case-insensitive occurrence.
        a = Split(s2, "information ")
        For i = 1 To UBound(a)
            a1 = Split(a(i), " ")
            HighlightAll(RichTextOutput, a1(0), Color.CornflowerBlue)
        Next
        HighlightAll(RichTextOutput, "Departing", Color.Orange)
        HighlightAll(RichTextOutput, "Landing", Color.Yellow)
        HighlightAll(RichTextOutput, "runway", Color.White)

        Exit Sub
aa:
        Resume Next
    End Sub

    ''' <summary>
    ''' Colours every occurrence of textToFind, ignoring case, and restarts each search just past
    ''' the previous match so matches never overlap; an empty search text changes nothing.
    ''' </summary>
    Private Sub HighlightAll(ByVal rtb As RichTextBox, ByVal textToFind As String, ByVal cl As Color)
        ' let us get the selection start
        Dim s = 0
        rtb.SuspendLayout()
        Dim allkeys As String
        While s < rtb.TextLength
            ' get the index of the text, starts at 0
            Dim i = rtb.Text.IndexOf(textToFind, s, StringComparison.OrdinalIgnoreCase)
            ' if we reach the end
            If i = -1 Or textToFind = "" Then Exit While
            ' Found then select it, for clarity we will split the statements
            rtb.[Select](i, textToFind.Length)
            ' set the foreground
            rtb.SelectionColor = cl
            ' LightBlue or the not_bold setting gives a regular 12-point font in the box's family;
            ' anything else becomes bold.
            If cl = Color.LightBlue Or not_bold = True Then
                rtb.SelectionFont = New Font(rtb.Font.FontFamily, 12, rtb.Font.Style)
            Else
                rtb.SelectionFont = New Font(rtb.Font, FontStyle.Bold)
            End If

            ' get the next match
            s = i + textToFind.Length
            allkeys += 1
        End While
        ' The match count is shown only when the box being coloured holds the same text as
        ' GsxRichTextBox.
        If rtb.Text = GsxRichTextBox.Text Then
            Label3.Text = "Found:" & allkeys
        End If
        ' make sure we dont highlight everything
        rtb.SelectionLength = 0
        rtb.ResumeLayout()
    End Sub

    ''' <summary>
    ''' aa is coverage (1 to 4 layers, 5 for fog or mist), h the base height, tot a total height,
    ''' and rn precipitation (0 none, 4 snow, negative thunder).
    ''' </summary>
    Public Sub clouds(aa As Integer, h As Integer, tot As Integer, rn As Integer)
        Dim n As Long
        Dim i As Integer
        Dim s As String
        tot = Math.Round(tot / 1000)
        MsgBox("clouds" & Str(aa) & " " & Str(h) & " " & Str(tot) & " " & Str(rn))
        If rn = 0 Then
            s = Application.StartupPath & "\system\imgs\weather\cloud21.png"
            If h > 9000 Then
                s = Application.StartupPath & "\system\imgs\weather\cloud2.png"
            End If
        Else
            s = Application.StartupPath & "\system\imgs\weather\rain" & rn - 1 & ".png"
            If rn = 4 Then 'snow
                s = Application.StartupPath & "\system\imgs\weather\snow.png"
            End If
        End If
        ' A negative rn first builds a rain path in the branch above; this overrides it with the
        ' thunder image.
        If rn < 0 Then
            s = Application.StartupPath & "\system\imgs\weather\thunder.png"
            rn = Math.Abs(rn)
        End If


        If aa = 5 Then 'fog or mist
            MsgBox("fog" & Str(h))
            s = Application.StartupPath & "\system\imgs\weather\fogbr.png"
            Select Case h
                Case 100
                Case 200

                Case 300 'fog dense
                    s = Application.StartupPath & "\system\imgs\weather\fog.png"
                Case 400 'fog broken
                    s = Application.StartupPath & "\system\imgs\weather\fogbr.png"
                Case 500 'fog scattered

            End Select
            ' Fog reuses the layer drawing: h = 300 becomes aa = 3 at height 0.
            aa = h / 100
            h = 0
            tot = 1
        End If
        'select cloud
        ' This throws if the image file is missing, and clouds has no error handler.
        Dim bb As New Bitmap(s)
        Dim p2 As New Pen(Brushes.Black, 1)
        p2.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash


        Dim g = Graphics.FromImage(SecondaryChartBitmap) ' ag bruges til at outputte aag ang i picturebox
        g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        Dim myFont As New Font("Arial", 10, FontStyle.Regular)
        Dim aBrush As Brush = New SolidBrush(Color.DarkBlue)
        PictureBox1.Image = Nothing
        Dim d As Single
        d = 1
        ' tot only positions the dashed line; 25000 becomes 25, is capped at 11, and values below
        ' 2 become 6.
        If tot > 10 Then
            d = Math.Round(tot / 10, 0)
            tot = 11
        End If
        If tot < 2 Then tot = 6
        For i = 1 To 1
            n = PictureBox1.Height / tot * i
            g.DrawLine(p2, New Point(50, n), New Point(PictureBox1.Width, n))
        Next
        ' get lower line
        n = PictureBox1.Height / tot * (tot - h / 1000 / d)
        ' Base height maps linearly over 0 to 40000, 10 pixels above the bottom: a 400-pixel box
        ' with h = 10000 gives 400 - 110 = 290.
        n = (h / 40000) * PictureBox1.Height + 10
        n = PictureBox1.Height - n
        MsgBox(n)
        ' Images are drawn 32 pixels above that line, and aa = 1 to 4 gives 4, 5, 6 or 9 evenly
        ' spaced copies.
        Select Case aa
            Case 1
                i = (PictureBox1.Width - 50) / 3
                For u = 0 To 3
                    g.DrawImage(bb, 50 + i * u + 20, n - 32)
                Next
            Case 2
                i = (PictureBox1.Width - 50) / 4
                For u = 0 To 4
                    g.DrawImage(bb, 50 + i * u, n - 32)
                Next
            Case 3
                i = (PictureBox1.Width - 50) / 5
                For u = 0 To 5
                    g.DrawImage(bb, 50 + i * u, n - 32)
                Next
            Case 4
                i = (PictureBox1.Width - 50) / 8
                For u = 0 To 8
                    g.DrawImage(bb, 40 + i * u, n - 32)
                Next
            Case 5
        End Select
        bb.Dispose()
        PictureBox1.Refresh()
        g.Dispose()
        p2.Dispose()
        myFont.Dispose()
        aBrush.Dispose()
    End Sub
#End Region

End Class
