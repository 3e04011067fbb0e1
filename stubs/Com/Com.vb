' Stand-ins for the COM objects the program makes with CreateObject: "Microsoft.XMLHTTP" (an HTTP request)
' and "ADODB.Stream" (a byte stream), with only the members the program calls. The environment variable
' STUB_SERVER (e.g. https://127.0.0.1:8443) sends every request to the stand-in server, keeping path and
' query, and makes this process accept that server's certificate.

<Runtime.InteropServices.ProgId("Microsoft.XMLHTTP")>
Public Class XMLHTTP
    Private _method, _url As String
    Private _body As Byte() = {}
    Private Shared ReadOnly _stub As String = Environment.GetEnvironmentVariable("STUB_SERVER")

    Shared Sub New()
        If String.IsNullOrEmpty(_stub) Then Exit Sub
        Dim stub As New Uri(_stub)
        ' The WebClient downloads of the program reach the same server, so the check is process-wide.
        ServicePointManager.ServerCertificateValidationCallback =
            Function(o, c, ch, e) e = SslPolicyErrors.None OrElse
                (TypeOf o Is HttpWebRequest AndAlso CType(o, HttpWebRequest).RequestUri.Authority = stub.Authority)
    End Sub

    ''' <summary>HTTP status of the last send; 0 before any answer.</summary>
    Public Property Status As Integer

    ''' <summary>Only synchronous use is known, so async is not honoured.</summary>
    Public Sub Open(method As String, url As String, Optional async As Boolean = True)
        _method = method
        _url = url
        Status = 0
        _body = {}
    End Sub

    ''' <summary>Makes the request; a failure without any answer raises, an error status does not.</summary>
    Public Sub send()
        Dim u As New Uri(_url)
        If Not String.IsNullOrEmpty(_stub) Then u = New Uri(_stub.TrimEnd("/"c) & u.PathAndQuery)
        Dim rq = CType(WebRequest.Create(u), HttpWebRequest)
        rq.Method = _method
        Dim rs As HttpWebResponse
        Try
            rs = rq.GetResponse()
        Catch ex As WebException When ex.Response IsNot Nothing
            rs = ex.Response
        End Try
        Using rs
            Dim ms As New MemoryStream
            rs.GetResponseStream().CopyTo(ms)
            _body = ms.ToArray()
            Status = rs.StatusCode
        End Using
    End Sub

    Public ReadOnly Property responseText As String
        Get
            Return Text.Encoding.UTF8.GetString(_body)
        End Get
    End Property

    Public ReadOnly Property ResponseBody As Byte()
        Get
            Return _body
        End Get
    End Property
End Class

<Runtime.InteropServices.ProgId("ADODB.Stream")>
Public Class AdodbStream
    Private ReadOnly _data As New MemoryStream

    ''' <summary>1 binary, 2 text; kept as set.</summary>
    Public Property Type As Integer = 2

    ''' <summary>Starts an empty stream.</summary>
    Public Sub Open()
        _data.SetLength(0)
    End Sub

    ''' <summary>Appends the bytes at the end of the stream.</summary>
    Public Sub Write(buffer As Byte())
        _data.Write(buffer, 0, buffer.Length)
    End Sub
End Class
