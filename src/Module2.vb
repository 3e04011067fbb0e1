' Shared state and helpers used across the forms: public fields hold settings and paths that the
' forms read, such as gsxpth in Form3 and curvers in the about box. The text-file helpers read,
' overwrite or append files and swallow errors instead of raising them. The number helpers turn
' comma decimal separators into dots so values don't depend on the culture. Get_Angle combines
' DotProduct and CrossProductLength through ATan2 to get a signed angle at a vertex.
Imports System.IO

Module Module2
    Public mls As Integer = 9
    Private route As Object = ""
    Private wp As Object = ""
    Private wpa As Object = ""
    Private totwp As Integer
    Private ermsg As String
    Private totdis As Long
    Private dstrw As String
    Private deprw As String
    Public no_info As String

    Public curvers As String
    Public pthair As String
    Public pthlog As String

    Public deflpth As Boolean
    Public shwtimer As Boolean

    Public pth_lts As String
    Public pthbatc As String
    Public simb As String
    Public archpth As String = ""
    ''' <summary>
    ''' Folder that Form3 joins with the selected list item to build the path it opens in Notepad.
    ''' </summary>
    Public gsxpth As String = ""
    Public vrs As Boolean = True
    Public chknotepd As Boolean
    Public no_dat As Boolean
    Public tx As Integer
    Public no_map As Boolean
    Public ship As Boolean
    Public mapp As Integer = 0
    ''' <summary>
    ''' Turns on the comma and bracket handling in dec_; while False, dec_ converts its text as
    ''' given.
    ''' </summary>
    Public dcm As Boolean

    Function get_pthbatc() As String
        ' Built from the user profile folder, so it points at the current Windows user's LocalLow
        ' log file.
        Return Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "\AppData\LocalLow\Skirmish Mode Games, Inc\BeyondATC\player.log"
    End Function

    Function nocom(d As Double) As String
        ' The Double becomes text by implicit conversion in the current culture, so on a
        ' comma-decimal system 1.5 becomes "1,5" and is returned as "1.5".
        Return Replace(d, ",", ".")
    End Function

    Function nocoms(s As String) As String
        Return Replace(s, ",", ".")
    End Function

    Public Sub savetext(f As String, s3 As String)
        Try
            ' StreamWriter on a path creates the file or overwrites it; any error, such as a
            ' missing folder, is swallowed and nothing is written.
            Dim lgcls As IO.TextWriter = New IO.StreamWriter(f)
            lgcls.Write(s3)
            lgcls.Close()
        Catch ex As Exception
        End Try
    End Sub

    Function UnixToTime(ByVal strUnixTime As String) As DateTime
        Dim lngDate As Date
        ' Val reads the leading number of the string as seconds after 1970-01-01, so "3600" gives
        ' 01:00 on that day.
        lngDate = DateAdd(DateInterval.Second, Val(strUnixTime), DateSerial(1970, 1, 1))
        ' If that date falls in daylight saving time for the local zone, one hour is added.
        If lngDate.IsDaylightSavingTime Then
            lngDate = DateAdd(DateInterval.Hour, 1, lngDate)
        End If
        UnixToTime = lngDate
    End Function

    Public Function loadtext(ByVal f As String) As String
        Dim tmp As String = ""
        Dim s2 As String
        s2 = ""
        If f = "" Then Return s2
        Try
            ' A missing file yields an empty string; the message box appears only when the path
            ' lacks ".dat", so absent .dat files return empty without a message.
            If Dir$(f) = "" And InStr(f, ".dat") = Nothing Then MsgBox("Can't find " & f) : s2 = "" : Return s2
            If Dir$(f) = "" Then s2 = "" : Return s2

            ' FileShare.ReadWrite lets the file be read while another process still has it open
            ' for writing.
            Dim fs2 As New FileStream(f, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Using sr As New StreamReader(fs2)
                s2 = sr.ReadToEnd
            End Using
            tmp = My.Computer.FileSystem.ReadAllText(f)
            fs2.Dispose()

            Application.DoEvents()
            Application.DoEvents()
            Application.DoEvents()

            ' The ReadAllText result replaces the stream text; if an exception occurs after the
            ' first read, s2 keeps the stream text.
            s2 = tmp

        Catch ex As Exception
        End Try
        Return s2
    End Function

    Public Sub append_(ByVal f As String, ByVal s As String)
        Try
            If f = "" Then Exit Sub

            ' True makes the write append, creating the file if needed; any write error leaves the
            ' file unchanged.
            My.Computer.FileSystem.WriteAllText(f, s, True)
            Application.DoEvents()

        Catch ex As Exception
        End Try
    End Sub

    Public Function dec_(ByVal s1 As String) As Double
        If dcm = False Then Return s1
        s1 = Replace(s1, ",", ".")
        s1 = Replace(s1, "]", "")
        'the following extract the decimal number independent from the culture separator
        On Error GoTo L0
        Dim num As Decimal
        Dim canConvert As Boolean = Decimal.TryParse(s1, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, num) 'Globalization.NumberStyles - Globalization.CultureInfo
        ' Text that fails invariant parsing, such as "abc", returns 0; "12,5]" becomes "12.5" and
        ' returns 12.5.
        If canConvert = False Then Return 0
        Return Double.Parse(s1, System.Globalization.CultureInfo.InvariantCulture)

L0:
        Resume Next
    End Function

    Public Function ftrim(ss As String, aa As Integer) As String
        On Error Resume Next

        Dim slashPos As Long

        Dim namefile As String
        ' Finds the last backslash; with none, namefile stays empty, so aa = 1 returns "" and
        ' other values return the whole string.
        slashPos = InStrRev(ss, "\", , vbBinaryCompare)
        namefile = ""
        If slashPos > 0 Then namefile = Mid(ss, slashPos + 1)
        ' aa = 1 returns the part after the last backslash, any other value the folder part with
        ' its trailing backslash: "C:\a\b.txt" gives "b.txt" or "C:\a\".
        If aa = 1 Then
            ftrim = namefile
        Else
            Dim a As String
            a = ss
            ftrim = Left(a, Len(a) - Len(namefile))
        End If
    End Function

    Public Sub SetCursorDefault()
        Form1.Cursor = Cursors.Default
    End Sub

    Public Sub SetCursorWait()
        Form1.Cursor = Cursors.WaitCursor
    End Sub

    Public Function formatt(ss As String)
        On Error Resume Next
        ss = Replace(ss, ",", ".")
        Dim se() As String = Split(ss, ".")
        ' Pads a one-digit whole part and a one-digit fraction, so "5,3" becomes "05.30"; only the
        ' first two dot-separated pieces are used.
        If Len(se(0)) = 1 Then se(0) = "0" & se(0)
        If UBound(se) > 0 Then

            If Len(se(1)) = 1 Then se(1) = se(1) & "0"
            formatt = se(0) & "." & se(1)

        Else
            ' Without a fraction the original text just gets ".00" and no padding, so "5" gives
            ' "5.00".
            formatt = ss & ".00"
        End If
    End Function

    ''' <summary>
    ''' Untyped overload of append_ with the same appending behavior; Resume Next skips a failing
    ''' write.
    ''' </summary>
    Public Sub append_(ByVal f, ByVal s)
        On Error GoTo L0
        If f = "" Then Exit Sub
        My.Computer.FileSystem.WriteAllText(f, s, True)
        Exit Sub
L0:
        Resume Next
    End Sub

    Function ATan2(ByVal opp As Single, ByVal adj As Single) As Single
        Dim theta As Single

        If Math.Abs(adj) < 0.0001 Then
            ' The adjacent is so small that the result is +/- Pi/2
            ' Save ourselves a division by zero.
            theta = Math.PI / 2
        Else

            ' Abs drops Atan's sign so the quadrant checks below can rebuild it: for opp 1 and adj
            ' -1, Atan gives -Pi/4, Abs gives Pi/4, and the adj check gives 3Pi/4.
            theta = System.Math.Atan(opp / adj)
            theta = System.Math.Abs(theta)
        End If

        ' Use the quadrant of the point to figure out which
        ' version of the results we should return.
        If adj < 0 Then theta = Math.PI - theta
        If opp < 0 Then theta = -theta

        ' Return the result
        ATan2 = theta
    End Function

    ''' <summary>
    ''' Z part of BA × BC with B as the vertex; its sign gives the turn direction from BA to BC.
    ''' </summary>
    Function CrossProductLength(ByVal Ax As Single, _
    ByVal Ay As Single, ByVal Bx As Single, ByVal By As _
    Single, ByVal Cx As Single, ByVal Cy As Single) As Single
        ' Get the vectors' coordinates.
        Dim BAx As Single = Ax - Bx
        Dim BAy As Single = Ay - By
        Dim BCx As Single = Cx - Bx
        Dim BCy As Single = Cy - By

        ' Calculate the Z coordinate of the cross product.
        CrossProductLength = BAx * BCy - BAy * BCx
    End Function

    ''' <summary>
    ''' BA · BC with B as the vertex; it is zero when the two vectors are perpendicular and negative
    ''' when the angle exceeds Pi/2.
    ''' </summary>
    Function DotProduct(ByVal Ax As Single, _
        ByVal Ay As Single, ByVal Bx As Single, ByVal By As _
        Single, ByVal Cx As Single, ByVal Cy As Single) As Single
        ' Get the vectors' coordinates.
        Dim BAx As Single = Ax - Bx
        Dim BAy As Single = Ay - By
        Dim BCx As Single = Cx - Bx
        Dim BCy As Single = Cy - By

        ' Calculate the dot product.
        DotProduct = BAx * BCx + BAy * BCy
    End Function

    ''' <summary>
    ''' Signed angle at B from BA to BC in radians: A (1,0), B (0,0), C (0,1) gives dot 0 and cross
    ''' 1, so ATan2 returns Pi/2.
    ''' </summary>
    Function Get_Angle(ByVal Ax As Single, _
    ByVal Ay As Single, ByVal Bx As Single, ByVal By As _
    Single, ByVal Cx As Single, ByVal Cy As Single) As Single
        ' Get the dot product.
        Dim dot_product As Single = DotProduct(Ax, Ay, _
            Bx, By, Cx, Cy)

        ' Get the cross product.
        Dim cross_product As Single = CrossProductLength(Ax, _
            Ay, Bx, By, Cx, Cy)

        ' Calculate the angle.
        Get_Angle = ATan2(cross_product, dot_product)
    End Function

End Module
