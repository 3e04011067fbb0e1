''' <summary>
''' Checks that parsing the sample flight.log with parse_log leaves at least one item in AtisList.
''' </summary>
Public Class ScanTests
    <Fact>
    Public Sub ParsesLogIntoAtcList()
        Dim f As Form1 = Start()
        f.parse_log(Path.Combine(Data, "flight.log"), 0)
        Assert.True(f.AtisList.Items.Count > 0)
    End Sub
End Class
