Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Text
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Reaches FrmMain's own code behind the license check: FrmMain_Load never runs in a test, and the
' private members are called by reflection.
Module Helpers
    Public Const VT As Char = ChrW(11), FS As Char = ChrW(28)
    Private Const Members As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
    Private apiPort As Integer
    Public ResultsFile As String = Path.GetTempFileName()

    ' a main window with its handle, so that rows from the connection threads reach its grid
    Function NewForm() As FrmMain
        Dim f As New FrmMain()
        Dim handle As IntPtr = f.Handle
        Return f
    End Function

    Function CallPrivate(ByVal target As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, Members).Invoke(target, args)
    End Function

    ' runs a handler with the event arguments a click gives
    Sub Click(ByVal target As Object, ByVal handler As String)
        CallPrivate(target, handler, target, EventArgs.Empty)
    End Sub

    ' runs the action and presses OK on each message or input box it opens, after typing the reply
    ' into it; returns what the boxes said
    Function Answer(ByVal action As Action, Optional ByVal reply As String = "") As String
        Dim said As String = ""
        Dim answered As New HashSet(Of Form)
        Dim timer As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                Dim box As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal AndAlso Not answered.Contains(f))
                If box Is Nothing Then Exit Sub
                answered.Add(box)
                said &= String.Join(" ", box.GetType().GetFields(Members).Where(Function(fi) fi.FieldType Is GetType(String)).Select(Function(fi) fi.GetValue(box))) &
                        String.Join(" ", box.Controls.Cast(Of Control)().Select(Function(c) c.Text))
                For Each input As TextBox In box.Controls.OfType(Of TextBox)()
                    input.Text = reply
                Next
                box.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
            End Sub
        timer.Start()
        action()
        timer.Dispose()
        Return said
    End Function

    ' pumps the window messages until the condition holds, 15 seconds at most
    Function WaitFor(ByVal condition As Func(Of Boolean)) As Boolean
        Dim until As Date = Now.AddSeconds(15)
        While Not condition() AndAlso Now < until
            Application.DoEvents()
            Thread.Sleep(20)
        End While
        Return condition()
    End Function

    Function FreePort() As Integer
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        FreePort = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
    End Function

    Function Connect(ByVal port As Integer) As TcpClient
        Dim client As TcpClient = Nothing
        WaitFor(Function()
                    Try
                        client = New TcpClient("127.0.0.1", port)
                    Catch ex As SocketException
                    End Try
                    Return client IsNot Nothing
                End Function)
        Return client
    End Function

    ' starts FrmMain's listener on a free loopback port and connects to it as the analyzer does
    Function ConnectAnalyzer(ByVal f As FrmMain) As TcpClient
        Dim port As Integer = FreePort()
        f.GetType().GetField("listenEndPoint", Members).SetValue(f, New IPEndPoint(IPAddress.Loopback, port))
        Dim listener As New Thread(Sub() CallPrivate(f, "ListenForAnalyzer")) With {.IsBackground = True}
        listener.Start()
        Return Connect(port)
    End Function

    ' one MLLP frame of an HL7 message written with "\r" between segments
    Function Frame(ByVal hl7 As String) As String
        Return VT & hl7.Replace("\r", vbCr) & FS & vbCr
    End Function

    Sub Send(ByVal client As TcpClient, ByVal data As String)
        Dim bytes() As Byte = Encoding.UTF8.GetBytes(data)
        client.GetStream().Write(bytes, 0, bytes.Length)
    End Sub

    ' what the program sends back until the given number of frames has come
    Function Receive(ByVal client As TcpClient, ByVal frames As Integer) As String
        Dim got As New StringBuilder, buf(8191) As Byte
        WaitFor(Function()
                    While client.Available > 0
                        got.Append(Encoding.UTF8.GetString(buf, 0, client.GetStream().Read(buf, 0, buf.Length)))
                    End While
                    Return got.ToString().Count(Function(c) c = FS) >= frames
                End Function)
        Return got.ToString()
    End Function

    Function GridText(ByVal f As FrmMain) As String
        Return String.Join(vbLf, f.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells(1).Value & " " & r.Cells(2).Value))
    End Function

    Function DailyLog() As String
        Return File.ReadAllText(Path.Combine(Application.CommonAppDataPath, "AQ800_Log_" & Format(Now.Date, "dd_MMM_yyyy") & ".txt"))
    End Function

    ' the API replacement from stubs/, started once in this process, with the settings pointed at it
    Sub UseApiStub()
        If apiPort = 0 Then
            apiPort = FreePort()
            Dim args() As String = {apiPort.ToString(), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "samples.json"), ResultsFile}
            Dim server As New Thread(Sub() ApiStub.ApiStub.Main(args)) With {.IsBackground = True}
            server.Start()
            Connect(apiPort).Close()
        End If
        My.Settings.ApiEndPoint = "http://127.0.0.1:" & apiPort
        My.Settings.ApiKey = "YOUR_API_KEY"
        My.Settings.DeviceID = "12377"
    End Sub
End Module
