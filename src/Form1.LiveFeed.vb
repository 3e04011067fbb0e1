' Part of Form1 that fetches live traffic around one position and hides a label on mouse down.
' get_live takes a "lat/lon" string, or one from get_ap_latlon when a checkbox asks for it, and
' builds a box of coordinates around it. It appends that box to the base address from get_feed_url
' and sends a blocking GET. It hands the response text, or the coordinates if the request failed,
' to add_flight_rows with _airportCode.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    ''' <summary>
    ''' Returns Nothing on every path; results go to the log list through add_flight_rows instead.
    ''' </summary>
    Function get_live(s1 As String) As String
        If CheckBox5.Checked = True Then
            s1 = get_ap_latlon(0)
        End If
        ' This check runs second, so CheckBox7 wins over CheckBox5 and also clears it.
        If CheckBox7.Checked = True Then
            s1 = get_ap_latlon(1)
            CheckBox5.Checked = False
        End If
        If s1 = "0/0" Or (CheckBox9.Checked = False And tabs <> 3) Then Exit Function
        ' From here every error jumps to er, which resumes at the statement after the one that
        ' failed.
        On Error GoTo er
        newplane = True
        If gdec = True Then
            ' With gdec set, dots become commas before dec_ parses the parts.
            s1 = Replace(s1, ".", ",")
        End If
        Dim locs() As String
        locs = Split(s1, "/")

        Dim latitude As Single
        Dim longitude As Single
        Dim latmin As Single
        Dim latmax As Single
        Dim longmin As Single
        Dim longmax As Single
        latitude = Math.Round(dec_(locs(0)), 5)
        Dim degrees As Single = 0.1
        ' The box is 0.1 degree tall by default. Latitude 51.5 gives latmin 51.45 and latmax
        ' 51.55. The en route box is 1 degree tall.
        If enroute = True Then
            degrees = 1
            Label24.Text = "en route"
        End If
        If degrees > 0 Then
            latmax = latitude + (degrees * 0.5)
            latmin = latitude - (degrees * 0.5)
        Else
            latmax = latitude + 0.3
            latmin = latitude - 0.3
        End If
        longitude = Math.Round(dec_(locs(1)), 5)
        If degrees > 0 Then
            ' Longitude uses degrees + 0.01 on each side, so longitude 0.1 gives longmin -0.01 and
            ' longmax 0.21.
            longmax = longitude + (degrees + 0.01)
            longmin = longitude - (degrees + 0.01)
        Else
            longmax = longitude + 0.4
            longmin = longitude - 0.4
        End If

        Dim Url As String
        ' "%2C" is a URL-encoded comma. The order is latmax, latmin, longmin, longmax.
        Url = get_feed_url() & nocoms(latmax) & "%2C" & nocoms(latmin) & "%2C"
        Url = Url & nocoms(longmin) & "%2C" & nocoms(longmax)

        Url = Url & "&satellite=1&mlat=1&flarm=1&adsb=1&gnd=1&air=1&vehicles=0&estimated=1&maxage=14400&gliders=1&stats=1"


        Dim objStream As Object
        objStream = CreateObject("ADODB.Stream")

        Dim objHTTP As Object
        objHTTP = CreateObject("Microsoft.XMLHTTP")
        ' Passing False makes the request synchronous, so it blocks the calling thread until send
        ' returns.
        objHTTP.Open("GET", Url, False)
        objHTTP.send()
        ' Errors are resumed, so Err.Number is checked here. On failure, s1 still holds the
        ' coordinates when add_flight_rows runs.
        If Err.Number = 0 AndAlso objHTTP.Status = 200 Then 'ok
            objStream.Type = 1
            objStream.Open
            objStream.Write(objHTTP.ResponseBody)
            s1 = objHTTP.responseText
        End If
        objStream = Nothing
        objHTTP = Nothing
        add_flight_rows(s1, _airportCode)
        Exit Function
er:
        Resume Next
    End Function

    Private Sub Label26_MouseDown(sender As Object, e As MouseEventArgs)
        Label26.Visible = False
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
