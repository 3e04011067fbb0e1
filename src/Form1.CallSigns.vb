' Heuristics that read one line of radio transcript text, decide whether it sounds like a pilot or
' a controller, and pull out a call sign, taxi route, routing word or clearance tag. Almost every
' test is a substring match on the whole text or on its comma-separated fields, so a keyword
' inside a longer word also counts. has_numbers is the shared test for whether a field looks like
' a call sign and is used by get_callsign, is_pilot and parse_call. The call_sign field is read by
' is_pilot, and parse_call writes _lastOcs in one of its branches.
Imports System.Data.OleDb
Imports System.Runtime.InteropServices.Marshal
Imports GMap.NET.WindowsForms
Imports GMap.NET
Imports GMap.NET.MapProviders
Imports System.IO.Compression

Partial Public Class Form1
    Inherits Form

    ''' <summary>
    ''' Picks the call sign by phrase type: requests such as "ready for" take the first comma field,
    ''' and clearances take the last field. For example, "N123AB, ready for departure" gives
    ''' "N123AB".
    ''' </summary>
    Public Function get_callsign(s As String) As String
        Dim call_sign As String = ""
        Dim n As Integer
        Dim nn() As String
        If InStr(s, "ready for") > 0 Then n = 1
        If InStr(s, "check") > 0 Then n = 1
        If InStr(s, "ready to") > 0 Then n = 1
        If InStr(s, "taxi for") > 0 Then n = 1
        ' These checks run after the n = 1 checks, so a text holding both "cleared" and "ready
        ' for" takes its call sign from the last field.
        If InStr(s, "cleared") > 0 Then n = 2
        If InStr(s, "when ready") > 0 Then n = 2

        nn = Split(s, ",")

        If n = 2 Then
            call_sign = Trim(nn(UBound(nn)))
        Else
            If n = 1 Then call_sign = Trim(nn(0))
        End If
        If call_sign <> "" Then
            ' A chosen field that has_numbers rejects, such as a facility name, is discarded so
            ' the result is empty.
            If has_numbers(call_sign) = False Then call_sign = ""
        End If
        call_sign = Replace(call_sign, "[Instruction]", "")

        Return (call_sign)

    End Function
    ''' <summary>
    ''' Adds taxi text to the arrival box (TextBox6) when landed is True, and to the departure box
    ''' (TextBox3) otherwise.
    ''' </summary>
    Public Sub get_taxi(s2 As String, ss As String, landed As Boolean)
        Dim n As Integer
        Dim tx As String

        If InStr(s2, "taxi via") > 0 Or InStr(s2, "taxi at") > 0 Then
            tx = ss
            ' The keyword position is found in s2 but cut from ss, so the two strings are expected
            ' to line up character for character.
            n = InStr(s2, "taxi at")
            If n > 0 Then tx = Mid(tx, n)
            n = InStr(s2, "taxi via")
            If n > 0 Then tx = Mid(tx, n)

            If landed = True Then
                ' "Taxi" is the box's starting text: the first route replaces it with the label
                ' and a colon, and later routes are appended after a space.
                If TextBox6.Text = "Taxi" Then
                    TextBox6.Text = Label7.Text + ":" + tx

                Else
                    TextBox6.Text = TextBox6.Text + " " + tx
                End If
            Else
                If TextBox3.Text = "Taxi" Then
                    TextBox3.Text = Label6.Text + ":" + tx

                Else
                    TextBox3.Text = TextBox3.Text + " " + tx
                End If
            End If
        End If
    End Sub
    Public Function get_via(ByVal s As String, ByVal aa As Byte) As String
        Dim c As String = ""
        Dim n As Integer
        Dim ss() As String
        Dim action As String
        If aa = 0 Then action = "via" Else action = "direct"
        ' InStr finds only the first occurrence, so only the word after the earliest keyword is
        ' used.
        n = InStr(s, action)
        If n > 0 Then
            s = Mid(s, n)
            ss = Split(s, " ")
            ' ss(1) is the word right after the keyword, so "via alpha bravo" gives "via ALPHA";
            ' with no word after it the result stays empty. Any aa other than 0 searches for
            ' "direct".
            If UBound(ss) > 0 Then c = action + " " + UCase(ss(1))
        End If
        Return (c)
    End Function

    ''' <summary>
    ''' Builds a tag of the form "#&lt;clearance&gt;,&lt;position&gt;", where aa selects the
    ''' clearance kind and s3 supplies its detail.
    ''' </summary>
    Public Function get_clr(ByVal s As String, ByVal aa As Integer, ByVal s3 As String) As String
        Dim c As String
        Dim clr As String
        Dim n As Integer
        ' Strips the "[lat" and "lon" markers, colons and spaces, so the coordinates are packed
        ' into one string with no gaps.
        s = Replace(s, "[lat", "")
        s = Replace(s, "lon", "")
        s = Replace(s, ":", "")
        s = Replace(s, " ", "")
        Select Case aa
            Case 0
                clr = "CLR-LND"
            Case 1
                clr = "DESC " + s3
            Case 2
                clr = "CLR"
            Case 3
                clr = "CLR-ILS"
            Case 4
                s3 = Replace(s3, "direct", "")
                s3 = Replace(s3, ",", "")
                clr = "CLR-DIR" + s3
            Case 10
                n = InStr(s3, "heading")
                If n > 0 Then
                    ' n + 8 skips "heading" and the space after it. For example, "turn right
                    ' heading 270, climb" gives "270" up to the comma, and then "R270".
                    clr = Mid(s3, n + 8)
                    n = InStr(clr, ",")
                    If n = 0 Then n = InStr(clr, ".")
                    If n > 0 Then
                        clr = clr.Substring(0, n - 1)
                        If InStr(s3, "right") > 0 Then
                            clr = "R" + clr
                        Else
                            clr = "L" + clr
                        End If
                    Else
                        ' With a heading but no comma or period after it, the function returns
                        ' before c is set, so the result is Nothing.
                        GoTo out
                    End If
                End If

        End Select
        ' An aa outside the listed cases, or case 10 without "heading", leaves clr unset, giving
        ' "#," followed by the position.
        c = "#" + clr + "," + s
out:
        Return c
    End Function

    ''' <summary>
    ''' Tests whether the last comma field reads like a spoken call sign, and returns False by
    ''' default. It needs at least two fields.
    ''' </summary>
    Public Function chk_last_word(ByVal ss As String) As Boolean
        Dim a() As String
        Dim cc As Boolean
        Dim nn As Integer
        Dim ww() As String
        Dim mx As Integer
        'returns true if word bith sapces ad no numbers

        On Error GoTo out
        a = Split(ss, ",")

        mx = UBound(a)

        If mx > 0 Then
            cc = False
            ' A sign-off such as "good day" or "thank you" in the last field makes the check use
            ' the field before it.
            If InStr(a(mx), "by") > 0 Or InStr(a(mx), "good") > 0 Or InStr(a(mx), "care") > 0 Then cc = True
            If InStr(a(mx), "you") > 0 Then cc = True
            If cc = True Then a(mx) = a(mx - 1)
            cc = False


            If InStr(a(mx), "QNH") > 0 Or InStr(a(mx), "FL") > 0 Or InStr(a(mx), "LINK") > 0 Then Exit Function
            ' The last character is taken to be a trailing period; a period still left afterwards
            ' means the field is not a call sign.
            If InStr(a(mx), ".") > 0 Then a(mx) = a(mx).Substring(0, Len(a(mx)) - 1)

            If InStr(a(mx), ".") > 0 Then Exit Function
            a(mx) = Trim(a(mx))
            ww = Split(a(mx), " ")
            If Len(a(mx)) < 4 Then Exit Function
            ' With two to four words, any word starting with a character above "Z" (such as
            ' lowercase) rejects the field. "Speedbird 123" passes, and a single word passes only
            ' when it starts with "N".
            If UBound(ww) < 4 Then
                For nn = 0 To UBound(ww)
                    If ww(nn) <> "" Then
                        If Asc(Mid(ww(nn), 1, 1)) > 90 Then cc = True : Exit For
                    End If
                Next
                If UBound(ww) = 0 Then
                    cc = True
                    If ww(0).Substring(0, 1) = "N" Then cc = False
                End If
                If Len(a(mx)) > 4 And cc = False Then
                    chk_last_word = True
                End If

            End If
        End If
        Exit Function
out:
        ' Any runtime error skips the failing statement and carries on, so the result stays False
        ' unless it was already set.
        Resume Next
    End Function

    ''' <summary>
    ''' Returns 1 when the text looks like a pilot transmission and 0 otherwise.
    ''' </summary>
    Public Function is_pilot(ByVal ss As String) As Integer
        Dim ii As Integer
        Dim a() As String
        Dim i1 As Integer = 0
        ii = 0
        ' Text that contains the stored call sign, or starts a refusal with "Negative", is counted
        ' as not from the pilot.
        If call_sign <> "" Then
            If InStr(ss, call_sign) > 0 Or InStr(ss, "Negative") > 0 Then GoTo out1
        End If

        If InStr(ss, "ot underst") > 0 Then GoTo out1

        ss = Trim(ss)
        a = Split(ss, ",")
        Dim c As Integer
        Dim s2 As String
        c = UBound(a)

        ' With no commas, periods act as field separators. A trailing period leaves an empty last
        ' field, which is then filled with the one before it.
        If InStr(ss, ",") = 0 Then
            ss = Replace(ss, ".", ",")
            a = Split(ss, ",")
            c = UBound(a)
            If a(c) = "" Then a(c) = a(c - 1)
        End If
        'taxi instrictions, can go straigt though
        If InStr(ss, "taxi via") > 0 Then
            If InStr(ss, "Runway") > 0 Then ii = 1
            GoTo out1
        End If

        ' An "expect" phrase counts only when the second field names an ATC facility; otherwise
        ' the result is 0.
        If InStr(ss, "expect") > 0 Then
            If UBound(a) < 1 OrElse IsAtcFacility(a(1)) = False Then
                ii = 0
                GoTo out
            End If
        End If
        s2 = Trim(a(UBound(a)))

        If Mid(s2, 1, 2) = "FL" Then i1 = 1
        If InStr(ss, "request") > 0 Then i1 = 1
        If InStr(ss, "through FL") > 0 Or InStr(ss, "for FL") > 0 Then i1 = 1
        If InStr(ss, "Pushb") > 0 Then i1 = 1
        If InStr(ss, "Runw") > 0 Or InStr(ss, "Turn") > 0 Then i1 = 1
        If Mid(ss, 1, 4) = "Gate" Or Mid(ss, 1, 4) = "Ramp" Then i1 = 1
        If InStr(ss, "Over to") > 0 Then i1 = 1
        If InStr(ss, "Exit ") > 0 Then i1 = 1
        If InStr(ss, "taxi for departure") > 0 Then i1 = 1
        If InStr(ss, "Expect") > 0 Then i1 = 1
        If InStr(ss, "ready ") > 0 And InStr(ss, "readback") = 0 Then i1 = 1

        If InStr(ss, "holding ") > 0 Then i1 = 1
        If InStr(ss, "Descend") > 0 Or InStr(ss, "Climb") > 0 Then i1 = 1
        If InStr(ss, "descending") > 0 Or InStr(ss, "climbing") > 0 Then i1 = 1
        If InStr(ss, "IFR to") > 0 Then i1 = 1
        If Mid(ss, 1, 5) = "Conta" Then i1 = 1
        ' With no keyword found, a last field that looks like a call sign (for example "BAW12
        ' Heavy" via has_numbers) marks the text as a pilot's.
        If i1 = 0 Then
            If has_numbers(Trim(s2)) Then i1 = 1
        End If
        ii = i1
out1:
out:    Return ii
    End Function

    ''' <summary>
    ''' "Cent" covers both "Center" and "Centre".
    ''' </summary>
    Public Function IsAtcFacility(ByVal s As String) As Boolean
        Dim p As Boolean = False
        If InStr(s, "Radar") > 0 Or InStr(s, "Deliver") > 0 Then p = True
        If InStr(s, "Approach") > 0 Or InStr(s, "Cent") > 0 Then p = True
        If InStr(s, "Ground") > 0 Or InStr(s, "Control") > 0 Then p = True
        Return p
    End Function
    ''' <summary>
    ''' Returns True when every character is "0" to "9"; an empty string also returns True because
    ''' the loop never runs.
    ''' </summary>
    Public Function is_number(s As String) As Boolean
        Dim chrCode As Byte
        Dim nn As Boolean
        Dim mm As Integer
        mm = Len(s)
        For i = 1 To mm
            chrCode = Asc(Mid(s, i, 1))
            If chrCode > 57 Or chrCode < 48 Then nn = True : Exit For

        Next
        Return nn = False
    End Function
    ''' <summary>
    ''' Guesses the call sign, or an "ATC…" marker, from a transcript line. The checks run in order
    ''' and the first match returns. Exiting without an assignment returns Nothing.
    ''' </summary>
    Public Function parse_call(s3 As String, aa As Integer) As String
        On Error GoTo out
        Dim s2 As String
        Dim b As Integer
        Dim ss() As String
        Dim NN As Integer
        Dim jj As Integer = 0
        Dim ff As Boolean
        Dim ii As Integer
        ii = -1
        s3 = Replace(s3, ". ", ",")
        ss = Split(s3, ",")
        ff = False
        'remove not undersood phrase
        If InStr(s3, "ood") > 0 Then
            s3 = ""
            b = UBound(ss)
            For NN = 0 To b
                If InStr(ss(NN), "ood") > 0 Then
                    ss(NN) = ""
                Else
                    s3 = s3 + ss(NN)
                    If NN < b Then s3 = s3 + "#"

                End If

            Next
            ss = Split(s3, "#")
        End If
        'end of removing not understood
        b = UBound(ss)
        ss(b) = Trim(ss(b))
        ss(b) = Replace(ss(b), vbLf, "")
        ss(b) = Replace(ss(b), vbCr, "")
        ss(b) = RTrim(ss(b))
        ' Dropping the final field leaves a trailing "#" and so an empty last element, which is
        ' filled with the previous field.
        If ss(b) = "" Then
            ss(b) = ss(b - 1)
        End If
        s2 = ss(b)

        If Len(ss(b)) > 1 And right_(s2, 1) = "." Then
            s2 = ss(b).Substring(0, Len(ss(b)) - 2)
        End If
        ' A closing courtesy moves the check to the field before it.
        If InStr(ss(b), "bye") > 0 Or InStr(ss(b), "care") > 0 Then ff = True
        If InStr(ss(b), "you") > 0 Then ff = True
        If ff = True Then ss(b) = ss(b - 1)

        ff = False
        ' Airline-style words such as Heavy or Air, or a Gate/Ramp opening, mean the last field is
        ' itself the call sign.
        If InStr(ss(b), "Heavy") > 0 Or InStr(ss(b), "Air") > 0 Or InStr(ss(b), "Super") > 0 Or InStr(ss(b), "Jet") > 0 Then ff = True
        If InStr(ss(b), "Air") > 0 Then ff = True
        If InStr(ss(0), ".") > 0 Then ff = True
        If InStr(ss(0), "Gate") > 0 Or InStr(ss(0), "Ramp") > 0 Then ff = True
        If ff = True Then
            parse_call = (ss(b))
            Exit Function
        End If
        If InStr(ss(b), " for ") > 0 And InStr(ss(b), "FL") > 0 Then
            If has_numbers(ss(1)) = True Then
                parse_call = (ss(1))
            Else
                parse_call = (ss(0))
            End If
            Exit Function
        End If
        ' A single-word last field such as "FL350" or "240" is taken to be a readback, so the call
        ' sign is the second field, which is also kept in _lastOcs.
        If b > 1 Then
            ss(b) = Trim(ss(b))
            If InStr(ss(b), " ") = 0 Then
                If InStr(ss(b), "FL") > 0 Or is_number(ss(b)) = True Then
                    parse_call = Trim(ss(1))
                    _lastOcs = parse_call
                    Exit Function
                End If
            End If
        End If
        ff = False
        If InStr(ss(b), "Squa") > 0 Or InStr(s3, "you were") > 0 Then ff = True
        If InStr(s3, "readback") > 0 Or InStr(s3, "expect") > 0 Or InStr(s3, "identified") > 0 Or InStr(s3, "verify") > 0 Or InStr(s3, "pilot's") > 0 Then ff = True
        If InStr(s2, ".") > 0 Then ff = True
        'that was it
        If InStr(ss(b), "xit") > 0 Then Exit Function
        If InStr(ss(b), "cleared") > 0 Then Exit Function
        If InStr(s3, "contact") > 0 Then
            parse_call = "ATC cont"
            Exit Function
        End If
        If InStr(s3, "turn") > 0 Then
            parse_call = "ATC trn"
            Exit Function
        End If
        'end of that was it
        If InStr(ss(b), "Face") > 0 Then Exit Function
        If InStr(ss(b), "equest") > 0 Or InStr(s3, "for depa") > 0 Then
            parse_call = Trim(ss(0))
            Exit Function
        End If

        If ff = True Then
            parse_call = "ATC"
            Exit Function
        End If
        ff = False
        If InStr(ss(b), "through") > 0 Or InStr(ss(b), "with information") > 0 Or InStr(ss(b), "ILS") > 0 Then ff = True
        If InStr(s3, "descending") > 0 Or InStr(s3, "climbing") > 0 Then ff = True
        If ff = True Then
            If has_numbers(Trim(ss(1))) = True Then
                parse_call = Trim(ss(1))
                Exit Function
            End If
            If has_numbers(Trim(ss(0))) = True Then
                parse_call = Trim(ss(0))
                Exit Function
            End If
        End If
        ' jj selects the field to test: the last field when the first one is a handover or
        ' expectation, or when the first field has no call-sign pattern. Otherwise it stays at the
        ' first field.
        If InStr(ss(0), " to ") > 0 Then jj = b
        If InStr(ss(0), "Contact") > 0 Or InStr(ss(0), "Expect") > 0 Then jj = b
        If jj = 0 Then
            If has_numbers(Trim(ss(0))) = False Then jj = UBound(ss)
        End If

        If has_numbers(Trim(ss(jj))) = True Then
            parse_call = Trim(ss(jj))

        End If
        ' These overrides run after the jj result, so "Over" forces the second field and request
        ' phrases force the first, untrimmed.
        ii = -1
        If InStr(ss(0), "Over") > 0 Then ii = 1
        If InStr(s3, "ready for") > 0 Or InStr(s3, "IFR to ") > 0 Then ii = 0
        If InStr(s3, "oking") > 0 Then ii = 0
        If ii <> -1 Then
            parse_call = ss(ii)
        End If
        Exit Function
out:
        ' Errors, such as a missing second field, skip the failing statement and continue.
        Resume Next
    End Function

    ''' <summary>
    ''' Returns the last a characters. If a exceeds the length, the exception is swallowed and the
    ''' result is Nothing.
    ''' </summary>
    Public Function right_(ByVal ss As String, ByVal a As Integer) As String
        Dim c As String
        Try
            c = ss.Substring(ss.Length - a)
        Catch ex As Exception
        End Try
        Return c
    End Function

    ''' <summary>
    ''' Substring matches, so "App" covers "Approach" and "Depa" covers "Departure".
    ''' </summary>
    Public Function IsFacilityName(ByVal ss As String) As Boolean
        Dim t As Boolean = False
        If InStr(ss, "Tower") > 0 Or InStr(ss, "Ground") > 0 Or InStr(ss, "Radar") > 0 Or InStr(ss, "Depa") > 0 Or InStr(ss, "App") > 0 Then t = True
        Return t
    End Function

    ''' <summary>
    ''' Decides whether text looks like a call sign with digits. For "Speedbird 123 Heavy", Heavy is
    ''' discounted, "S" is below code 95, and "1" in "123" gives True. "BAW123" alone gives False.
    ''' </summary>
    Public Function has_numbers(ByVal s2 As String) As Boolean
        Dim ss() As String
        Dim chrCode As Integer
        Dim NN As Integer
        Dim mm As Integer
        On Error GoTo too
        Dim ll As Integer
        s2 = Trim(s2)

        ss = Split(s2, " ")
        If s2 = "" Then Exit Function

        If InStr(s2, "with information") > 0 Then
            has_numbers = True
            Exit Function
        End If

        has_numbers = False
        If Len(s2) = 1 Then Exit Function
        ll = UBound(ss)
        'is heavy?
        If InStr(s2, "Heavy") > 0 Then
            ll = ll - 1
        End If
        ' A single word such as "N123AB" passes when the character after "N" has a code below "A",
        ' which covers digits.
        If ll = 0 Then
            If s2.Substring(0, 1) = "N" Then
                If Asc(Mid(s2, 2, 1)) < 65 Then
                    has_numbers = True
                    Exit Function
                End If
            End If
        End If

        ' Only two or three words starting with a character below code 95 qualify. The last
        ' counted word must contain a character from "0" to "@".
        If ll > 0 And ll < 3 Then
            If Asc(Mid(ss(0), 1, 1)) < 95 Then
                s2 = ss(ll)

                If InStr(ss(0), "QNH") > 0 Then Exit Function
                mm = Len(s2)

                For NN = 1 To mm
                    chrCode = Asc(Mid(s2, NN, 1))
                    If chrCode > 47 And chrCode < 65 Then has_numbers = True : Exit For
                Next
            End If
        End If
        Exit Function
too:
        Resume Next
    End Function
End Class
