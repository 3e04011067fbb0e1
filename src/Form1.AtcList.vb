' Turns a voice-ATC log into rows of two list views. AtisList gets rows for GSX events, ATIS
' reports, pilot transmissions and controller transmissions. ContactList gets a parallel row for
' each transmission added by the main message branch, colored by flight phase. add_atc_rows trims
' the log and reads the selected frequency. It then walks the text line by line, classifying lines
' by keywords, by the callsign and by a one-line lookahead, and hands ATIS lines to list_atis
' through the shared _atisRowCount cursor. Form fields instr_count, speech_count and atis_count
' persist between calls so timer-driven calls can return early, while callsign, curalt, curspd,
' WaypointFlightList and several labels are filled as side effects.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each AtisList row is built as item text (frequency) plus six subitems in this order:
    ''' speaker, flight level, time, altitude, speed, message. Code below addresses the new row by
    ''' index b1 and the new ContactList row by index ii, both starting at zero. That only lines up
    ''' if both lists are empty on entry.
    ''' </summary>
    Sub add_atc_rows(ByVal s2 As String, ByVal nfrq As Boolean, aa As Integer)
        ' b1 and ii are the next row indexes of AtisList and ContactList. ii4 and zz1 count the
        ' two kinds of pilot rows used for the P1/P2 split. cl2 holds the per-line classification:
        ' 2 unclassified, 0 controller, -1 pilot.
        Dim a_, hh, f2, tw, wi2, ii, ii4, zz1, cl2, b1 As Integer
        Dim b2 As Long, c2 As Long, d2 As Long
        Dim z(), bb1(), parts() As String
        Dim lr, s, asp, tt2, e2, fr1, t1, fr_c, curr As String
        ' f3 marks the current line as a controller message. Unlike cl2 it is not reset per line,
        ' so a value set on one line carries into the next unless a keyword check overrides it. L1
        ' marks an "input:" line.
        Dim f3, L1, vsb, ongnd1, taxiing_ As Boolean
        Dim tx, zz, txsp, speed As Single
        ' RGB components for ContactList rows. They persist across lines, so a phase color stays
        ' in effect until a later keyword changes it.
        Dim b1_, b2_, b3_ As Byte

        fr1 = ""
        curr = ""
        tt2 = ""
        ' The starting color 180,180,150 doubles as a "no phase seen yet" marker: the " FL" rule
        ' further down only fires while b2_ is still 180.
        b1_ = 180
        b2_ = 180
        b3_ = 150
        taxiing_ = False
        fr_c = ""
        t1 = ""

        ' Any runtime error jumps to L0, which stops the timer and resumes at the statement after
        ' the failing one. A bad line therefore leaves a partly filled row and parsing carries on.
        On Error GoTo L0
        TextBox12.Text = ""
        info = ""
        b2 = InStr(s2, "Memory Statistics")
        ' InStr is 1-based, so Substring(0, b2 - 1) keeps everything before the marker; a marker
        ' at position 101 keeps the first 100 characters.
        If b2 > 0 Then s2 = s2.Substring(0, b2 - 1)
        If Timer1.Enabled = True Then
            SetCursorWait()
            ' The upper bound of a Split equals the number of marker occurrences; "a[ATISb[ATISc"
            ' splits into three parts, so UBound is 2.
            z = Split(s2, "[Instruction")
            b2 = UBound(z)
            z = Split(s2, "[Speech Trans")
            c2 = UBound(z)
            z = Split(s2, "[ATIS")
            d2 = UBound(z)

            ' With the same counts as the previous timed call there are no new entries, so the
            ' whole rebuild is skipped.
            If b2 = instr_count And c2 = speech_count And d2 = atis_count Then
                SetCursorDefault()
                Exit Sub
            End If
        End If
        ' When the timer is off, b2, c2 and d2 are still zero here. Storing them makes the next
        ' timed call differ and reparse.
        instr_count = b2
        speech_count = c2
        atis_count = d2
        ' Removing carriage returns leaves bare line feeds. The later splits and the cuts at vbLf
        ' then produce lines with no trailing CR.
        s2 = Replace(s2, vbCr, "")


        get_lvcolumns(1)
        ' The callsign drives the pilot/controller decisions below, so it is guessed from the log
        ' only when none is known yet.
        If callsign = "" Then
            guess_callsign(s2)
        End If
        Label10.Text = callsign
        If callsign = "" Then
        End If

        ' Dropping the "[Instruction]" tag keeps those lines from being discarded by the "["
        ' checks further down.
        s2 = Replace(s2, "[Instruction]", "")
        ' lr is a lower-case copy for case-insensitive searching. Positions found in it are later
        ' used to cut s2, relying on LCase keeping character positions.
        lr = LCase(s2)
        _logVersion = 1
        yescols = True

        WaypointFlightList = ""

        Label17.Text = "Approach: "

        'read selected Frequency
        _colorFilter = ""

        b2 = InStr(lr, "running script")
        d2 = InStr(lr, "setfrequency")
        ' Both spellings of the frequency command are accepted. d2 is reused below as one of the
        ' candidate start positions.
        If d2 = 0 Then d2 = InStr(lr, "set frequency")

        If d2 > 0 Then

            ' The text from the frequency command is cut before the next "[lat", "[time" or "lat"
            ' marker. It is then narrowed to the last "frequency" word and its line.
            tt2 = Mid(lr, d2)
            f2 = InStr(tt2, "[lat")
            If f2 = 0 Then f2 = InStr(tt2, "[time")
            If f2 = 0 Then f2 = InStr(tt2, "lat")
            If d2 > 0 Then

                If f2 > 0 Then tt2 = tt2.Substring(0, f2 - 1)
                f2 = InStrRev(tt2, "frequency")
                ' The frequency is only read when a "running script" entry also exists.
                If b2 > 0 Then

                    tt2 = Mid(tt2, f2)
                    f2 = InStr(tt2, vbLf)
                    If f2 > 0 Then
                        tt2 = tt2.Substring(0, f2 - 1)
                        z = Split(tt2, " ")

                        ' The first space-separated token with a positive dec_ value is taken. If
                        ' dec_ gives 118300000, zz becomes 118.3.
                        For hh = 0 To UBound(z)
                            If dec_(z(hh)) > 0 Then
                                ' zz is later written into the first pilot row built from
                                ' processed speech and reset to 0, so it labels only one row.
                                zz = dec_(z(hh)) / 1000000
                                Exit For
                            End If
                        Next
                    End If

                End If
            End If
        End If


        c2 = InStr(lr, "transcription raw")
        ' s2 is cut to start at the earliest non-zero of the three marker positions. Example:
        ' running script at 500, transcription raw at 300 and no frequency command give a start of
        ' 300.
        If c2 < b2 And c2 > 0 Then b2 = c2
        If d2 < b2 And d2 > 0 Then b2 = d2
        If b2 > 0 Then s2 = Mid(s2, b2)

        lr = ""
        'read next frequency
        b2 = InStr(lr, "set freq")
        If b2 > 0 Then
            s = Mid(s2, 1000)
            b2 = InStr(s, vbLf)
            If b2 > 0 Then
                s = s.Substring(1, b2 - 1)
                z = Split(s, " ")
                For hh = 0 To UBound(z)
                    If dec_(z(hh)) > 0 Then
                        txsp = dec_(z(hh))
                        Exit For
                    End If
                Next
            End If
        End If

        b2 = InStrRev(tt2, "updated to")
        If b2 > 0 Then
            tt2 = Mid(s2, b2, 100)
            b2 = InStr(tt2, vbLf)
            If b2 > 0 Then
                tt2 = tt2.Substring(0, b2 - 1)
            End If
        End If

        b2 = InStr(s2, "SimBrief")
        ' Parsing starts at the first (case-sensitive) "SimBrief" mention when there is one.
        If b2 > 0 Then s2 = Mid(s2, b2)

        ' Lines are edited in place (z(a_) is trimmed or blanked), and the lookahead on z(a_ + 1)
        ' sees those edits.
        z = Split(s2, vbLf)
        b1 = 0

        f3 = False
        cl2 = 0
        ' Split(" ", " ") yields two empty strings. bb1(0) and bb1(1) are therefore valid altitude
        ' and speed cells before any "lat:" line has been read.
        bb1 = Split(" ", " ")
        wi2 = 0

        With AtisList
            ' a_ is advanced inside the body to skip lines; Next then continues from the changed
            ' value.
            For a_ = 0 To UBound(z)
                lr = LCase(z(a_))
                ' Every line starts unclassified; only the keyword checks, the callsign test or
                ' the lookahead move cl2 to 0 or -1.
                cl2 = 2
                If InStr(lr, "parseresponse") > 0 Then
                    ' A "parseresponse" line skips itself and the next two lines, clamped to the
                    ' last line so the index stays in range.
                    If a_ + 2 <= UBound(z) Then
                        a_ = a_ + 2
                    Else
                        a_ = UBound(z)

                    End If

                ElseIf InStr(lr, "system") > 0 Then
                    Continue For

                ElseIf InStr(lr, "[gsx]") > 0 Then

                    tw = 0
                    ' GSX lines about menus or sequences are hidden unless they report a found
                    ' gate menu or a failure. "[GSX] found gate menu" is shown, while "[GSX] menu
                    ' opened" is not.
                    If InStr(lr, "menu") > 0 Or InStr(lr, "sequence") > 0 Then
                        tw = -1
                    End If

                    If InStr(lr, "found gate menu") > 0 Or InStr(lr, "could not find") > 0 Then
                        tw = 0
                    End If
                    If tw = 0 Then
                        .Items.Add("")
                        .Items(b1).SubItems.Add("GSX")

                        .Items(b1).SubItems.Add("")
                        .Items(b1).SubItems.Add("")
                        .Items(b1).SubItems.Add("")
                        .Items(b1).SubItems.Add("")
                        ' Mid(..., 6) drops the first five characters, which removes a leading
                        ' "[GSX]" tag.
                        .Items(b1).SubItems.Add(Mid(z(a_), 6))
                        .Items(b1).UseItemStyleForSubItems = False
                        .Items(b1).SubItems(6).ForeColor = Color.DarkCyan
                        ' The color checks run in order, so "found gate" (light green) wins over a
                        ' failure color when a line has both.
                        If InStr(lr, "could not") > 0 Or InStr(lr, "timed out") > 0 Then .Items(b1).SubItems(6).ForeColor = Color.Wheat
                        .Items(b1).SubItems(1).ForeColor = Color.DarkCyan
                        If InStr(lr, "found gate") > 0 Then .Items(b1).SubItems(6).ForeColor = Color.LightGreen
                        b1 += 1

                    End If


                    For wi2 = 1 To UBound(z) - a_
                        If a_ + wi2 > UBound(z) Then Exit For
                        If InStr(z(a_ + wi2), "[") > 0 Or InStr(z(a_ + wi2), "---") > 0 Or wi2 > 20 Then
                            a_ = a_ + wi2 - 1
                            Exit For

                        End If
                        Application.DoEvents()

                    Next

                Else
                    b2 = InStr(lr, "atis")
                    If b2 > 0 Then
                        ' list_atis reads and advances _atisRowCount as its own row cursor.
                        ' Passing b1 in and reading it back keeps this loop's index aligned with
                        ' the rows list_atis added.
                        _atisRowCount = b1
                        list_atis(Mid(z(a_), b2))
                        b1 = _atisRowCount

                    ElseIf InStr(lr, "[playeraction]") > 0 Then
                        Continue For

                    ElseIf InStr(lr, "speak:") > 0 Or InStr(lr, "text:") > 0 Or InStr(lr, "simbrief") > 0 Then
                        Continue For

                    ElseIf InStr(lr, "----") > 0 Or InStr(lr, "[traf") > 0 Then
                        Continue For

                    ElseIf InStr(lr, "[contro") > 0 Or InStr(lr, "menu ") > 0 Or InStr(lr, "error") > 0 Or InStr(lr, "server") > 0 Then
                        Continue For

                    ElseIf InStr(lr, "[pushb") > 0 And InStr(lr, "gsx") = 0 Then
                        Continue For

                    ElseIf InStr(lr, "[community") > 0 Or InStr(lr, "[metar") > 0 Then
                        Continue For

                    ElseIf InStr(lr, "running") > 0 Or InStr(lr, " script") > 0 Then
                        Continue For

                    Else
                        L1 = False
                        b2 = InStr(lr, "input: ")
                        If b2 > 0 Then

                            f3 = True
                            cl2 = 0
                            L1 = True
                            z(a_) = Mid(z(a_), b2 + 6)
                        End If

                        If b2 > 0 Then
                            cl2 = -1
                            L1 = True
                        End If

                        ' Blanked lines are later skipped by the empty-text check, so "added"
                        ' lines produce no row.
                        If InStr(lr, "added ") > 0 Then
                            lr = ""
                            z(a_) = ""

                        End If

                        If InStr(lr, "running sc") > 0 Then

                            f3 = True
                            cl2 = 0
                        End If

                        ' These checks run in sequence and a later match overrides an earlier one.
                        ' f3 True with cl2 0 means controller, f3 False with cl2 -1 means pilot.
                        ' "report established" is first set to pilot by "established" and then
                        ' back to controller by "report".
                        If InStr(lr, " check ") > 0 And InStr(lr, "error") = 0 Then
                            f3 = False
                            cl2 = -1
                        End If

                        If InStr(lr, " ready for") > 0 Or InStr(lr, "established") > 0 Then
                            f3 = False
                            cl2 = -1
                        End If

                        If InStr(lr, "wind check") > 0 Or InStr(lr, "radio check") > 0 Or InStr(lr, "to copy") > 0 Or InStr(lr, "pick") > 0 Then
                            f3 = False
                            cl2 = -1
                        End If

                        If InStr(lr, "correct") > 0 Or InStr(lr, "report") > 0 Or InStr(lr, "unavail") > 0 Or InStr(lr, "approved") > 0 Then
                            f3 = True
                            cl2 = 0
                        End If

                        If InStr(lr, "miles from") > 0 Or InStr(lr, "verify") > 0 Then
                            f3 = True
                            cl2 = 0
                        End If

                        If InStr(lr, "descending") > 0 Or InStr(lr, "climbing") > 0 Or InStr(lr, "approaching") > 0 Then
                            f3 = False
                            cl2 = -1
                        End If

                        If InStr(lr, "ifr to") > 0 Or InStr(lr, "holding") > 0 Then
                            f3 = False
                            cl2 = -1
                        End If

                        ' A position line supplies state for following rows. fr_c keeps the text
                        ' for WaypointFlightList, asp feeds get_time, and the first two comma
                        ' fields of get_alt_spd become curalt/curspd and the altitude and speed
                        ' columns.
                        If InStr(lr, "lat:") > 0 Then
                            f3 = True
                            fr_c = z(a_)
                            asp = fr_c
                            e2 = get_alt_spd(asp)
                            bb1 = Split(e2, ",")

                            curalt = dec_(bb1(0))
                            curspd = dec_(bb1(1))

                        End If

                        If a_ < UBound(z) Then

                            ' A following voice-key or AI-processing line marks the current line
                            ' as the pilot speaking.
                            If InStr(LCase(z(a_ + 1)), "oice key") > 0 Or InStr(LCase(z(a_ + 1)), "ai proc") > 0 Then
                                f3 = False
                                cl2 = -1

                            End If

                            ' And binds tighter than Or. The test is (raw here and processed next)
                            ' or (speech line, AI processing and cl2 = -1). The row text comes
                            ' from the next line, not the current one.
                            If InStr(lr, "raw") > 0 And InStr(LCase(z(a_ + 1)), "processed") > 0 Or
                           InStr(lr, "[spe") > 0 And InStr(lr, "ai proces") > 0 And
                          cl2 = -1 Then
                                f3 = False

                                ' zz is set only by the frequency command read near the top;
                                ' clearing it limits that frequency to the first such row.
                                If zz <> 0 Then
                                    .Items.Add(zz)
                                    zz = 0
                                Else
                                    .Items.Add("")
                                End If
                                .Items(b1).SubItems.Add("Me")
                                .Items(b1).SubItems.Add("")
                                .Items(b1).SubItems.Add(get_time(asp))

                                If UBound(bb1) > 0 Then
                                    .Items(b1).SubItems.Add(bb1(0))
                                    .Items(b1).SubItems.Add(bb1(1))

                                Else
                                    .Items(b1).SubItems.Add("")
                                    .Items(b1).SubItems.Add("")
                                End If
                                ' The message is the next line's text after its first colon,
                                ' trimmed and given an upper-case first letter and a period;
                                ' "processed: request taxi" becomes "Request taxi.".
                                b2 = InStr(z(a_ + 1), ":")
                                lr = ""
                                If b2 > 0 Then
                                    lr = Mid(z(a_ + 1), b2 + 1)
                                    lr = Trim(lr)
                                    lr = StrConv(Mid(lr, 1, 1), VbStrConv.ProperCase) & Mid(lr, 2) & "."
                                End If
                                .Items(b1).SubItems.Add(lr)
                                .Items(b1).UseItemStyleForSubItems = False
                                .Items(b1).SubItems(6).ForeColor = Color.Violet
                                .Items(b1).SubItems(1).ForeColor = Color.Violet
                                .Items(b1).SubItems(4).ForeColor = Color.Gray
                                .Items(b1).SubItems(5).ForeColor = Color.Gray
                                f3 = False
                                cl2 = -1
                                b1 += 1
                                ' The processed line was consumed as this row's text, so it is
                                ' skipped; ii4 counts these rows for P1.
                                a_ = a_ + 1
                                ii4 = ii4 + 1

                            Else
                                ' A line flagged as controller but classified as pilot (the
                                ' "input:" case) is passed to the main branch instead of the pilot
                                ' row below.
                                If f3 = True And cl2 = -1 Then
                                    cl2 = 0
                                End If

                                b2 = InStr(z(a_), callsign)
                                ' The callsign alone does not decide the speaker. Only
                                ' still-unclassified lines mentioning it are sent to chk_copil,
                                ' whose 0 result means controller.
                                If b2 > 0 And cl2 = 2 Then

                                    cl2 = chk_copil(z(a_))

                                    If cl2 = 0 Then
                                        f3 = True


                                    Else
                                        f3 = False


                                    End If

                                End If

                                ' Lines still classified as pilot become "Me" rows unless they
                                ' contain "["; zz1 counts them for P2.
                                If cl2 = -1 Then
                                    If InStr(z(a_), "[") > 0 Then Continue For
                                    .Items.Add("")
                                    .Items(b1).SubItems.Add("Me")
                                    .Items(b1).SubItems.Add("")
                                    .Items(b1).SubItems.Add(get_time(asp))
                                    .Items(b1).SubItems.Add(bb1(0))

                                    .Items(b1).SubItems.Add(bb1(1))

                                    .Items(b1).SubItems.Add(z(a_))
                                    .Items(b1).UseItemStyleForSubItems = False
                                    .Items(b1).SubItems(6).ForeColor = Color.Cyan
                                    .Items(b1).SubItems(1).ForeColor = Color.Cyan
                                    .Items(b1).SubItems(4).ForeColor = Color.Gray
                                    .Items(b1).SubItems(5).ForeColor = Color.Gray
                                    b1 += 1
                                    cl2 = 0
                                    zz1 = zz1 + 1
                                End If

                                ' "locked" lines are emptied and unflagged, so they never reach
                                ' the controller branch.
                                If InStr(z(a_), "locked") > 0 Then
                                    f3 = False
                                    z(a_) = ""
                                End If

                                If InStr(z(a_), "Block ") > 0 Or InStr(z(a_), "ytes ") > 0 Then Continue For

                                If f3 = True Then
                                    ' A controller candidate must be non-empty and free of "[" and
                                    ' "network". It must also either lack ": " and the
                                    ' match/refreshing/livery words, or be an "input:" line.
                                    If InStr(z(a_), "[") > 0 Or z(a_) = "" Or InStr(z(a_), "network") > 0 Then Continue For

                                    If (InStr(z(a_), ": ") = 0 And InStr(z(a_), "match") = 0 And InStr(z(a_), "freshing") = 0 And InStr(z(a_), "livery") = 0) Or L1 = True Then

                                        b2 = InStr(z(a_), callsign)
                                        ' The test is true when the callsign is followed by
                                        ' exactly one character. "Tower, DLH123." (length 14,
                                        ' callsign length 6) finds it at 8 = 14 - 6, so the row is
                                        ' labeled "Me".
                                        If b2 = Len(z(a_)) - Len(callsign) Then f3 = False

                                        If InStr(z(a_), "request") > 0 Then f3 = False

                                        .Items.Add("")
                                        parts = Split(z(a_), ",")
                                        ' With at least three comma fields, a callsign in the
                                        ' second or the last field marks the line as the pilot
                                        ' speaking.
                                        If UBound(parts) > 1 And callsign <> "" Then
                                            If InStr(parts(UBound(parts)), callsign) > 0 Then
                                                f3 = False
                                            End If
                                            If InStr(parts(1), callsign) > 0 Then
                                                f3 = False
                                            End If
                                        End If


                                        If f3 = True Then
                                            .Items(b1).SubItems.Add("ATC")
                                        Else
                                            .Items(b1).SubItems.Add("Me")
                                        End If
                                        .Items(b1).SubItems.Add("")
                                        .Items(b1).SubItems.Add(get_time(asp))
                                        ' Clearing asp ties the position line's time to this row
                                        ' only; later rows call get_time with an empty string
                                        ' until the next "lat:" line.
                                        asp = ""
                                        .Items(b1).SubItems.Add(bb1(0))

                                        .Items(b1).SubItems.Add(bb1(1))

                                        .Items(b1).SubItems.Add(z(a_))

                                        .Items(b1).UseItemStyleForSubItems = False

                                        If .Items(b1).SubItems(1).Text = "Me" Then
                                            .Items(b1).SubItems(6).ForeColor = Color.Cyan
                                            .Items(b1).SubItems(1).ForeColor = Color.Cyan
                                        Else

                                            .Items(b1).SubItems(6).ForeColor = Color.Yellow
                                            .Items(b1).SubItems(1).ForeColor = Color.Yellow
                                        End If

                                        ' tw grades the message for coloring, and later checks
                                        ' override earlier ones. -1 (problems, refusals) is
                                        ' orange, 1 (weather, delays) light green and 2 (removed)
                                        ' gray. "immediately", "no!" and "not cleared" force
                                        ' orange-red and set vsb, which carries the color into the
                                        ' ContactList row.
                                        tw = 0
                                        If InStr(lr, "verify") > 0 Or InStr(lr, "i missed") > 0 Or InStr(lr, "unavailable") > 0 Then tw = -1
                                        If InStr(lr, "say again") > 0 Or InStr(lr, "ot understood") > 0 Then tw = -1
                                        If InStr(lr, "not copy") > 0 Or InStr(lr, "didn't") > 0 Or InStr(lr, "negative") > 0 Then tw = -1
                                        If InStr(lr, "i do not") > 0 Or InStr(lr, "i don'") > 0 Or InStr(lr, "you need") > 0 Then tw = -1

                                        If InStr(lr, "i do not") > 0 Or InStr(lr, "i don'") > 0 Or InStr(lr, "clear fre") > 0 Then tw = -1
                                        If InStr(lr, "reset") > 0 Then tw = -1
                                        If InStr(lr, "why") > 0 Then tw = -1

                                        If InStr(lr, "unable") > 0 Or InStr(lr, "please") > 0 Or InStr(lr, "off cours") > 0 Then tw = -1


                                        If InStr(lr, "weather") > 0 Or InStr(lr, "active") > 0 Or InStr(lr, "busy") > 0 Then tw = 1
                                        If InStr(lr, "constrain") > 0 Or InStr(lr, "delay") > 0 Or InStr(lr, "distance") > 0 Then tw = 1
                                        If InStr(lr, "removed") > 0 Then tw = 2
                                        If tw = -1 Then .Items(b1).SubItems(6).ForeColor = Color.Orange
                                        If tw = 1 Then .Items(b1).SubItems(6).ForeColor = Color.LightGreen
                                        If tw = 2 Then .Items(b1).SubItems(6).ForeColor = Color.Gray
                                        If InStr(lr, "immediately") > 0 Or InStr(lr, "no!") > 0 Or InStr(lr, "not cleared") Then .Items(b1).SubItems(6).ForeColor = Color.OrangeRed : vsb = True

                                        ' Level instructions copy the text after the first comma
                                        ' into TextBox12 with a capital first letter. They also
                                        ' write get_fl's result into the flight-level column.
                                        If InStr(.Items(b1).SubItems(6).Text, "FL") > 0 Or InStr(lr, "descend") > 0 Or InStr(lr, "climb") > 0 Then
                                            b2 = InStr(lr, ",")
                                            If b2 > 0 Then
                                                e2 = Trim(Mid(lr, b2 + 1))
                                                e2 = Char.ToUpper(e2(0)) & e2.Substring(1)
                                                TextBox12.Text = TextBox12.Text & e2 & vbCrLf
                                            End If

                                            fr1 = get_fl(.Items(b1).SubItems(6).Text)

                                            .Items(b1).SubItems(2).Text = fr1
                                            .Items(b1).SubItems(2).ForeColor = Color.LightBlue


                                            fr_c = Replace(fr_c, " ", "")
                                            ' Entries are joined as "#" + position text without
                                            ' spaces + "£" + row index + "£$" + level. A level
                                            ' equal to the previous one (t1) is not repeated, so
                                            ' consecutive "FL240" rows add a single entry.
                                            If fr1 <> "" And fr1 <> t1 Then WaypointFlightList = WaypointFlightList & "#" & fr_c & "£" & b1 & "£$" & fr1
                                            t1 = fr1

                                        End If

                                        get_taxi(lr, z(a_), ongnd1)

                                        ' "ontact " matches both "Contact" and "contact". A
                                        ' trailing period is removed before get_frq reads the
                                        ' frequency into the first column. A value with a decimal
                                        ' point is kept in txsp for the ContactList row.
                                        If InStr(z(a_), "ontact ") > 0 Then
                                            If z(a_).EndsWith(".") Then z(a_) = z(a_).Substring(0, z(a_).Length - 1)
                                            .Items(b1).SubItems(0).Text = get_frq(z(a_))
                                            .Items(b1).SubItems(0).ForeColor = Color.LightGreen
                                            If InStr(.Items(b1).SubItems(0).Text, ".") > 0 Then
                                                txsp = dec_(.Items(b1).SubItems(0).Text)
                                            End If
                                            curr = get_contact(lr, 0)

                                            curr = toupper(curr)
                                        End If

                                        .Items(b1).SubItems(4).ForeColor = Color.Gray
                                        .Items(b1).SubItems(5).ForeColor = Color.Gray

                                        b1 += 1
                                        f3 = False
                                        ' Each row emitted here also gets a ContactList row. Its
                                        ' first column is the pending frequency from txsp, which
                                        ' is reset so it appears once.
                                        If txsp > 0 Then
                                            ContactList.Items.Add(txsp)
                                            txsp = 0
                                        Else
                                            ContactList.Items.Add("")
                                        End If
                                        ContactList.Items(ii).UseItemStyleForSubItems = False
                                        ContactList.Items(ii).SubItems.Add(curr)
                                        curr = ""

                                        ContactList.Items(ii).SubItems.Add("")
                                        ContactList.Items(ii).SubItems.Add("")
                                        If a_ > 0 Then
                                            ' b1 was already incremented, so b1 - 1 is the
                                            ' AtisList row just added and its message is copied
                                            ' into column 4.
                                            ContactList.Items(ii).SubItems.Add(AtisList.Items(b1 - 1).SubItems(6).Text)
                                        Else
                                            ContactList.Items(ii).SubItems.Add("")
                                        End If

                                        ' Phase coloring: Approach gives 100,170,248. A " FL"
                                        ' message while still in the starting color gives
                                        ' 169,249,120. Takeoff clearance or Departure gives
                                        ' 162,245,236. After that a descend gives 100,248,215, and
                                        ' "ready for descent" gives it at any time.
                                        If InStr(ContactList.Items(ii).SubItems(1).Text, "Approach") > 0 Then
                                            b1_ = 100 : b2_ = 170 : b3_ = 248
                                        End If

                                        If b2_ = 180 And InStr(ContactList.Items(ii).SubItems(4).Text, " FL") > 0 Then
                                            b1_ = 169 : b2_ = 249 : b3_ = 120
                                        End If


                                        If InStr(ContactList.Items(ii).SubItems(4).Text, "cleared for take") > 0 Then b1_ = 162 : b2_ = 245 : b3_ = 236

                                        If InStr(ContactList.Items(ii).SubItems(1).Text, "Departure") > 0 Then b1_ = 162 : b2_ = 245 : b3_ = 236


                                        If b2_ = 245 And InStr(ContactList.Items(ii).SubItems(4).Text, "descend") > 0 Then b1_ = 100 : b2_ = 248 : b3_ = 215

                                        If InStr(ContactList.Items(ii).SubItems(4).Text, "ready for descent") > 0 Then b1_ = 100 : b2_ = 248 : b3_ = 215

                                        ' A landing or welcome message sets taxiing_ for the rest
                                        ' of the parse. The following line then overrides every
                                        ' other phase color with 245,228,162.
                                        If InStr(ContactList.Items(ii).SubItems(4).Text, "to land") > 0 Then taxiing_ = True : ongnd1 = True
                                        If InStr(ContactList.Items(ii).SubItems(4).Text, "elcome to") > 0 Then taxiing_ = True : ongnd1 = True
                                        If taxiing_ = True Then b1_ = 245 : b2_ = 228 : b3_ = 162

                                        ' The approach type is only read while the red component
                                        ' is 100 (the approach and descent colors). When several
                                        ' words appear, the last matching check sets the label.
                                        If b1_ = 100 Then
                                            If InStr(ContactList.Items(ii).SubItems(4).Text, "ILS") > 0 Or InStr(ContactList.Items(ii).SubItems(4).Text, "localiz") > 0 Then
                                                Label17.Text = "Approach:ILS"
                                            End If

                                            If InStr(ContactList.Items(ii).SubItems(4).Text, "visual") > 0 Then
                                                Label17.Text = "Approach:Visual"
                                            End If

                                            If InStr(ContactList.Items(ii).SubItems(4).Text, "R-N") > 0 Then
                                                Label17.Text = "Approach:R-NAV"
                                            End If

                                        End If

                                        ContactList.Items(ii).SubItems(0).ForeColor = Color.FromArgb(b1_, b2_, b3_)
                                        ContactList.Items(ii).SubItems(1).ForeColor = Color.FromArgb(b1_, b2_, b3_)
                                        ContactList.Items(ii).SubItems(2).ForeColor = Color.FromArgb(b1_, b2_, b3_)
                                        ContactList.Items(ii).SubItems(3).ForeColor = Color.FromArgb(b1_, b2_, b3_)
                                        ContactList.Items(ii).SubItems(4).ForeColor = Color.FromArgb(b1_, b2_, b3_)

                                        ' The warning colors from the message grading override the
                                        ' phase color on the message cell only; vsb is cleared so
                                        ' it affects just this row.
                                        If tw = -1 Then
                                            ContactList.Items(ii).SubItems(4).ForeColor = Color.Orange
                                        End If

                                        If vsb = True Then
                                            ContactList.Items(ii).SubItems(4).ForeColor = Color.OrangeRed
                                            vsb = False
                                        End If

                                        txsp = speed
                                        ii += 1
                                    End If
                                    ' Because f3 carries over between lines, a wind or radio check
                                    ' sets up the next line to be treated as a controller message.
                                    If InStr(lr, "wind check") > 0 Or InStr(lr, "radio check") > 0 Then
                                        f3 = True
                                        cl2 = 0
                                    End If
                                End If
                            End If
                        End If
                        ' Parsing stops once AtisList holds more than 500 rows.
                        If AtisList.Items.Count > 500 Then Exit For
                    End If
                End If
            Next
            ' P1 is the share of processed-speech pilot rows among all pilot rows, floored to a
            ' percent, and P2 is the remainder. ii4 = 3 and zz1 = 1 give 0.75, so P1 75% and P2
            ' 25%. With no pilot rows both stay at 0% and 100%.
            a_ = ii4 + zz1
            b2 = 0
            If a_ > 0 Then
                tx = ii4 / a_
                b2 = Math.Floor(tx * 100)
            End If
            Label12.Text = "P1:  " & b2 & "%"
            Label13.Text = "P2: " & 100 - b2 & "%"

            If AtisList.Items.Count > 0 Then AtisList.EnsureVisible(AtisList.Items.Count - 1)
        End With

        SetCursorDefault()
        ' The normal path leaves here so the error handler below runs only after an error.
        Exit Sub

L0:
        stop_timer()
        ' Resume Next continues with the statement after the one that failed, so the rest of the
        ' log is still parsed after the timer has been stopped.
        Resume Next
    End Sub

End Class
