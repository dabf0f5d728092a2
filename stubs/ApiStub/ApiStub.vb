' Stand-in for the lab's REST API, for trying and testing the program on this machine only.
' It answers the two calls the program makes (GET ...getSamplePatientDetails and
' POST ...saveLabResults) from a small JSON data file, and appends accepted results to a file.
' Usage: ApiStub PORT DATAFILE RESULTSFILE   (listens on http://127.0.0.1:PORT/)
Imports System.IO
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json.Linq

''' <summary>
''' Serves requests one at a time: Answer checks the bearer token against the data file's api_key,
''' picks the call by the last path segment and sets the status through its ByRef argument, while
''' any exception becomes a 500 error reply; a GET returns a copy of the sample with the equipment's
''' tests moved to testcode.
''' </summary>
Public Module ApiStub

    Public Sub Main(ByVal args() As String)
        Dim data As JObject = JObject.Parse(File.ReadAllText(args(1)))
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" & args(0) & "/")
        listener.Start()
        Console.WriteLine("API stand-in listening on http://127.0.0.1:" & args(0) & "/")
        While True
            Dim ctx As HttpListenerContext = listener.GetContext()
            Dim status As Integer = 200
            Dim reply As JObject
            Try
                reply = Answer(ctx.Request, data, args(2), status)
            Catch ex As Exception
                status = 500
                reply = Failure(ex.Message)
            End Try
            Console.WriteLine(ctx.Request.HttpMethod & " " & ctx.Request.Url.PathAndQuery & " => " & status)
            Dim bytes() As Byte = Encoding.UTF8.GetBytes(reply.ToString())
            ctx.Response.StatusCode = status
            ctx.Response.ContentType = "application/json"
            ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
            ctx.Response.Close()
        End While
    End Sub

    Private Function Answer(ByVal req As HttpListenerRequest, ByVal data As JObject, ByVal resultsFile As String, ByRef status As Integer) As JObject
        If req.Headers("Authorization") <> "Bearer " & CStr(data("api_key")) Then
            status = 401
            Return Failure("Unauthorized")
        End If
        Dim apiCall As String = req.Url.AbsolutePath.TrimEnd("/"c).Split("/"c).Last()
        If req.HttpMethod = "GET" AndAlso apiCall = "getSamplePatientDetails" Then
            Dim sample As JObject = FindSample(data, req.QueryString("sample_id"))
            Dim tests As JToken = If(sample Is Nothing, Nothing, sample("tests")(If(req.QueryString("equipmentid"), "")))
            If tests Is Nothing OrElse Not tests.HasValues Then Return Failure("No tests ordered for this sample and equipment")
            Dim details As JObject = CType(sample.DeepClone(), JObject)
            details.Remove("tests")
            details("testcode") = tests
            Return New JObject(New JProperty("status", "success"), New JProperty("data", details))
        End If
        If req.HttpMethod = "POST" AndAlso apiCall = "saveLabResults" Then
            Dim body As String
            Using sr As New StreamReader(req.InputStream, Encoding.UTF8)
                body = sr.ReadToEnd()
            End Using
            Dim result As JObject = JObject.Parse(body)
            If FindSample(data, CStr(result("sample_id"))) Is Nothing Then Return Failure("Unknown sample")
            File.AppendAllText(resultsFile, result.ToString(Newtonsoft.Json.Formatting.None) & Environment.NewLine)
            Return New JObject(New JProperty("status", "success"), New JProperty("message", "Result saved"))
        End If
        status = 404
        Return Failure("Not found")
    End Function

    Private Function FindSample(ByVal data As JObject, ByVal sampleId As String) As JObject
        Return data("samples").OfType(Of JObject)().FirstOrDefault(Function(s) CStr(s("sample_id")) = sampleId)
    End Function

    Private Function Failure(ByVal message As String) As JObject
        Return New JObject(New JProperty("status", "error"), New JProperty("message", message))
    End Function
End Module
