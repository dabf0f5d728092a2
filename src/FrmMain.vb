Imports System.Data.SqlClient
Imports System.Security.Permissions
Imports System.Net.Sockets
Imports System.Net
Imports System.Text
Imports System.Data.OleDb
Imports System.Threading
Imports System.Web
Imports System.IO
Imports System.Windows.Forms.DataGridView
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Text.RegularExpressions
Imports System.Globalization


Public Class FrmMain
    ' =====================  SITE CONFIGURATION  =====================
    Private Const XN_DEVICE As String = "AQ800"       ' signature, no spaces
    Private Const AQ_SAMPLE_TYPE As String = "serum"  ' sample type sent to the analyzer
    Private Const AQ_MATCH_BY_ID As Boolean = True
    Private Const AQ_REPLICA_TEST As Boolean = False
    Private Const TEST_DUMMY_BARCODE As String = ""  ' leave blank in production;
    ' for testing only: if the query sample-ID equals this, the analyzer is
    ' sent a fixed dummy patient (items 35 & 39) instead of the API lookup.
    ' =============================================================

    Private Const USE_PID_FALLBACK As Boolean = True
    Private Const GRID_MAX_ROWS As Integer = 500
    Private Const GRID_MAX_CHARS As Integer = 200

    ' MLLP framing bytes
    Private Const MLLP_SB As Byte = &HB   ' <VT> start of block
    Private Const MLLP_EB As Byte = &H1C  ' <FS> end of block (followed by <CR>)
    Private Const MLLP_CR As Byte = &HD   ' <CR> terminator

    ' Back-pressure guard: drop the buffered data if an analyzer ever streams this
    ' much data without closing a frame (defends against a garbage stream).
    Private Const MAX_PENDING As Integer = 20 * 1024 * 1024   ' 20 MiB

    ' TCP listener (AQ800 initiates the connection to us)
    Dim serverSocket As TcpListener
    Dim listenEndPoint As IPEndPoint
    Dim listenerThread As Thread

    Dim ackEnabled As Boolean = True                                     ' whether to send back ACK for received ORU messages
    ' perform app cleanup tasks such as closing ports
    Private Sub FrmMain_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Stopping the listener makes the blocked AcceptTcpClient throw the Interrupted error
            ' that ListenForAnalyzer ignores.
            If serverSocket IsNot Nothing Then serverSocket.Stop()     ' close connection to device
        Catch
        End Try
        End     ' close app
    End Sub

    Private Sub FrmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strPcInfo As String
        Dim strTwoCharLicensekey As String
        Dim ComputerInfo As String

        ' Takes four hex characters from the fifth position of each hash (Mid is 1-based) and
        ' joins them with "-".
        strPcInfo = Mid(String.Format("{0:X}", Licensing.SystemSerialNumber().GetHashCode()), 5, 4) & "-" & Mid(String.Format("{0:X}", Licensing.CpuId().GetHashCode()), 5, 4)

        ComputerInfo = Licensing.GenerateHash(strPcInfo)
        If My.Settings.LicenseKey <> "" Then
            strTwoCharLicensekey = Mid(My.Settings.LicenseKey, 1, 1)
            ' The stored key is compared with a value built from its first character and this PC's
            ' hash; a mismatch, or no key at all, opens the license dialog.
            If My.Settings.LicenseKey <> strTwoCharLicensekey & Mid(ComputerInfo, CInt(Mid(My.Settings.LicenseKey, 1, 1)), 6) Then
                dlgLicense.ShowDialog()
            End If
        Else
            dlgLicense.ShowDialog()
        End If


        ' initialise the device connection settings
        PnlSettings.Height = 40
        lblUpTime.Text = Format(Now, "dd-MMM-yyyy hh:mm tt")
        txtErbaIP.Text = My.Settings.sysmex_ip
        TxtErbaPort.Text = My.Settings.sysmex_port
        ChkErba.Checked = My.Settings.sysmex_enabled
        ' Setting Checked raises CheckedChanged but not Click, so loading updates ackEnabled
        ' without saving the setting again.
        chkACK.Checked = My.Settings.Ack
        ackEnabled = My.Settings.Ack
        txtApiKey.Text = My.Settings.ApiKey
        txtDeviceID.Text = My.Settings.DeviceID
        txtGetSampleDetails.Text = My.Settings.GetSampleDetails
        txtSaveResult.Text = My.Settings.SaveResult
        TxtEndPoint.Text = My.Settings.ApiEndPoint

        ' start listening for the analyzer (which initiates the connection)
        If Not My.Settings.sysmex_enabled Then
            SetStatus("Communication not Enabled", Color.Yellow)
            Exit Sub
        End If

        Dim localIp As IPAddress = Nothing
        Dim port As Integer
        If Not IPAddress.TryParse(My.Settings.sysmex_ip, localIp) OrElse Not Integer.TryParse(My.Settings.sysmex_port.ToString, port) OrElse port < IPEndPoint.MinPort OrElse port > IPEndPoint.MaxPort Then
            SetStatus("Invalid listener IP/port in settings", Color.Red)
            Exit Sub
        End If
        ' make sure we are only listening on an address that is actually
        ' assigned to this PC (TcpListener throws otherwise)
        If Not LocalAddresses().Any(Function(a) a.Equals(localIp)) Then
            SetStatus("Listener IP address " & localIp.ToString & " not present on this PC", Color.Yellow)
            Exit Sub
        End If
        listenEndPoint = New IPEndPoint(localIp, port)
        SetStatus("Listening for AQ800 on " & localIp.ToString & ":" & port, Color.Green)

        listenerThread = New Thread(AddressOf ListenForAnalyzer)
        ' A background thread does not keep the process alive after the form closes.
        listenerThread.IsBackground = True
        listenerThread.Start()
    End Sub

    Private Function LocalAddresses() As IPAddress()
        Try
            Return Dns.GetHostAddresses(Dns.GetHostName())
        Catch
            Return New IPAddress() {}
        End Try
    End Function

    ' thread-safe status display on the EM200 status label
    Private Sub SetStatus(ByVal text As String, ByVal color As Color)
        If lblEM200Status.InvokeRequired Then
            Try
                ' BeginInvoke: a status update never needs to block the
                ' background listener thread waiting for the UI.
                lblEM200Status.BeginInvoke(New Action(Of String, Color)(AddressOf SetStatus), text, color)
            Catch
            End Try
        Else
            lblEM200Status.Text = text
            lblEM200Status.ForeColor = color
        End If
    End Sub

    ' accept incoming TCP connections from the AQ800 and serve each in its own
    ' thread
    Private Sub ListenForAnalyzer()
        Try
            serverSocket = New TcpListener(listenEndPoint)
            serverSocket.Start()
            While True
                ' Each accepted analyzer is served on its own background thread; this loop ends
                ' only when Stop makes AcceptTcpClient throw.
                Dim client As TcpClient = serverSocket.AcceptTcpClient()
                AddGridRow("Info", "AQ800 connected from " & client.Client.RemoteEndPoint.ToString)
                Call SaveXNLOG("[CONNECT] " & client.Client.RemoteEndPoint.ToString)
                Dim clientThread As New Thread(AddressOf HandleClientComm)
                clientThread.IsBackground = True
                clientThread.Start(client)
            End While
        Catch ex As SocketException When ex.SocketErrorCode = SocketError.Interrupted
            ' 10004 is a user intent to stop listening
        Catch ex As Exception
            SetStatus("Listener error: " & ex.Message, Color.Red)
            LogXN("ListenForAnalyzer: " & ex.ToString)
        End Try
    End Sub

    ' printable view of a raw receive buffer, for the traffic grid / XN LOG:
    ' MLLP framing bytes become <VT>/<FS>/<CR>, other control bytes become
    ' <hh> codes
    Private Function VisibleBytes(ByVal buf() As Byte, ByVal count As Integer) As String
        Dim sb As New StringBuilder
        For i As Integer = 0 To count - 1
            ' The specific control bytes must come before "Is < 32" or they would show as hex
            ' codes. Bytes from 128 up are shown one character per byte, so multibyte UTF-8 text
            ' appears split.
            Select Case buf(i)
                Case MLLP_SB : sb.Append("<VT>")
                Case MLLP_EB : sb.Append("<FS>")
                Case MLLP_CR : sb.Append("<CR>")
                Case &HA     : sb.Append("<LF>")
                Case &H6     : sb.Append("<ACK>")
                Case &H15    : sb.Append("<NAK>")
                Case Is < 32 : sb.Append("<" & buf(i).ToString("X2") & ">")
                Case Else    : sb.Append(ChrW(buf(i)))
            End Select
        Next
        Return sb.ToString
    End Function

    ' read frames from one connected analyzer.  Bytes are buffered and cut into
    ' complete MLLP blocks at the end-block byte (&H1C / <FS>); the <CR> that
    ' follows it is optional, so both <FS><CR> and a bare <FS> are accepted
    Private Sub HandleClientComm(ByVal client As Object)
        Dim tcpClient As TcpClient = CType(client, TcpClient)
        Try
            tcpClient.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.KeepAlive, True)  ' detect dead links
            tcpClient.NoDelay = True                                          ' don't hold small ACK frames
            Dim stream As NetworkStream = tcpClient.GetStream()
            Dim buf(8191) As Byte
            Dim pending As New List(Of Byte)(16384)                           ' unconsumed bytes

            While True
                ' Read blocks until data arrives. A return of 0 is an orderly close by the
                ' analyzer.
                Dim n As Integer = stream.Read(buf, 0, buf.Length)
                If n = 0 Then Exit While                                      ' connection closed
                Call SaveXNLOG("[RAW RX " & n & " bytes] " & VisibleBytes(buf, n))
                For i As Integer = 0 To n - 1
                    pending.Add(buf(i))
                Next

                ' cut out every complete MLLP block accumulated so far
                While True
                    Dim eb As Integer = pending.IndexOf(MLLP_EB)
                    If eb < 0 Then
                        ' no complete block yet - drop everything before a
                        ' dangling start block
                        Dim sb As Integer = pending.IndexOf(MLLP_SB)
                        ' With no <VT> at all, nothing buffered can start a frame, so it is all
                        ' dropped. With <VT> at 0 the buffer is left untouched to wait for the
                        ' rest.
                        If sb < 0 Then pending.Clear()
                        If sb > 0 Then pending.RemoveRange(0, sb)
                        Exit While
                    End If
                    ' the start block is the last one before the terminator
                    ' (a stray start block inside the body is ignored)
                    Dim sbPos As Integer = If(eb > 0, pending.LastIndexOf(MLLP_SB, eb - 1), -1)
                    Dim consume As Integer = eb + 1
                    ' If the <FS> is the last byte read so far, its <CR> arrives at the start of
                    ' the next read and is dropped there as junk before a start block, so a split
                    ' <FS><CR> pair still frames correctly.
                    If consume < pending.Count AndAlso pending(consume) = MLLP_CR Then consume += 1  ' optional <CR>
                    If sbPos < 0 Then
                        pending.RemoveRange(0, consume)   ' stray terminator with no opening block
                        Continue While
                    End If
                    ' The body is the bytes strictly between <VT> and <FS>. For <VT>MSH...<FS><CR>
                    ' with <VT> at 0 and <FS> at 50, bytes 1..49 are taken and 52 bytes are
                    ' consumed.
                    Dim msgBytes() As Byte = pending.GetRange(sbPos + 1, eb - sbPos - 1).ToArray
                    pending.RemoveRange(0, consume)
                    Dim hl7 As String = Encoding.UTF8.GetString(msgBytes)
                    ShowXNTraffic("RX", hl7)
                    ' Messages are handled on this reading thread, so while an API lookup or
                    ' upload runs, no further bytes are read from this analyzer and they wait in
                    ' the socket.
                    ProcessAQMessage(hl7, stream)
                End While

                ' This runs after extraction, so only an unfinished frame starting at <VT> can be
                ' this large. Clearing it loses that partial frame.
                If pending.Count > MAX_PENDING Then pending.Clear()           ' runaway stream restart
            End While

            AddGridRow("Info", "AQ800 disconnected")
            Call SaveXNLOG("[DISCONNECT] analyzer closed the connection")
        Catch ex As System.IO.IOException
            Call LogXN("Connection lost: " & ex.Message)
            Call SaveXNLOG("[DISCONNECT] connection lost: " & ex.Message)
            AddGridRow("Info", "AQ800 connection lost")
        Catch ex As System.ObjectDisposedException
            ' connection force closed
        Catch ex As Exception
            LogXN("HandleClientComm: " & ex.ToString)
        Finally
            Try
                tcpClient.Close()
            Catch
            End Try
        End Try
    End Sub

    ' parse an inbound HL7 message from the analyzer and dispatch it
    ' ( QRY = Request for Tests, ORU = Result, ACK = Acknowledgement )
    Private Sub ProcessAQMessage(ByVal frame As String, ByVal stream As NetworkStream)
        Try
            ' Line feeds are removed first, so CR LF and bare CR both separate segments. Blank
            ' segments are dropped.
            Dim lines() As String = frame.Replace(vbLf, "").Split(New Char() {ControlChars.Cr}, StringSplitOptions.RemoveEmptyEntries)
            If lines.Length = 0 OrElse Not lines(0).StartsWith("MSH|") Then
                LogXN("Frame without MSH ignored")
                Exit Sub
            End If

            ' In MSH the separator itself is MSH-1, so index n of this split is field MSH-(n+1):
            ' index 8 is MSH-9, index 9 is MSH-10 and index 15 is MSH-16. In every other segment
            ' index n is field n.
            Dim MSH() As String = lines(0).Split("|")
            ' Only the first component is compared, e.g. "ORU^R01" gives "ORU".
            Dim MessageType As String = Part_arr(MSH, 8).Split("^"c)(0).ToUpper
            Dim ControlId As String = Part_arr(MSH, 9)             ' need to echo this back to sender
            Dim MSH16 As String = Part_arr(MSH, 15)    ' for ORU (result) messages, results are stored when this is empty or 0

            Select Case MessageType
                Case "QRY"      ' Query / request for tests
                    HandleAQQuery(lines, ControlId, stream)

                Case "ORU"      ' Observation Result - Unsolicited
                    ' The ACK goes out before the uploads, so the analyzer is not kept waiting on
                    ' API round-trips, and an upload failure is not reported back in it.
                    If ackEnabled Then
                        SendFrame(stream, AQMsh("ACK^R01", ControlId, MSH16) & "MSA|AA|" & ControlId & "|Message accepted|||0|" & vbCr)
                    End If
                    ' An ORU whose MSH-16 holds anything other than empty or "0" is acknowledged
                    ' but its results are not uploaded.
                    If MSH16 = "" OrElse MSH16 = "0" Then
                        HandleAQResults(lines)
                    End If

                Case "ACK"      ' Acknowledgement to us
                    Dim msa = lines.FirstOrDefault(Function(s) s.StartsWith("MSA|"))
                    If msa IsNot Nothing AndAlso Part_arr(msa.Split("|"), 1) = "AA" Then
                        AddGridRow("Info", "AQ800 accepted order (control ID " & Part_arr(msa.Split("|"), 2) & ")")
                    Else
                        AddGridRow("Warning", "AQ800 did not accept order: " & If(msa, "(no MSA)"))
                    End If

                Case Else
                    ' Any type other than QRY, ORU and ACK is refused with AR and error code 200.
                    SendFrame(stream, AQMsh("ACK^R01", ControlId, MSH16) & "MSA|AR|" & ControlId & "|Unsupported message type|||200|" & vbCr)
            End Select
        Catch ex As Exception
            Call LogXN("ProcessAQMessage: " & ex.ToString)
        End Try
    End Sub


    ' send several HL7 messages as consecutive MLLP blocks in a single write
    ' (empty messages are skipped)
    Private Sub SendFramesTogether(ByVal stream As NetworkStream, ByVal ParamArray messages() As String)
        Dim bytes As New List(Of Byte)
        For Each one As String In messages
            If String.IsNullOrEmpty(one) Then Continue For
            ' Encoding.ASCII sends every non-ASCII character as "?", matching the ASCII declared
            ' in AQReplyMsh, whereas SendFrame encodes as UTF-8.
            If Not one.EndsWith(vbCr) Then one &= vbCr
            bytes.Add(MLLP_SB)
            bytes.AddRange(Encoding.ASCII.GetBytes(one))
            bytes.Add(MLLP_EB)
            bytes.Add(MLLP_CR)
        Next
        Dim block() As Byte = bytes.ToArray
        ' The QCK and DSR go out in one locked write, so no other frame can be written between
        ' them.
        SyncLock stream
            stream.Write(block, 0, block.Length)
            stream.Flush()
        End SyncLock
        For Each one As String In messages
            If Not String.IsNullOrEmpty(one) Then ShowXNTraffic("TX", one)
        Next
    End Sub

    ' handle a test request ("QRY"): look the sample ID up through the API and
    ' answer with a QCK (OK / NF), followed - when the sample was found - by a
    ' DSR with the patient data and the ordered tests, both in one write.
    ' A query without a QRD segment is refused with AE.
    Private Sub HandleAQQuery(ByVal segs() As String, ByVal queryCtrlId As String, ByVal stream As NetworkStream)
        Dim qrd As String = segs.FirstOrDefault(Function(s) s.StartsWith("QRD|"))

        ' QRD-1 holds the query time: use it when it is a full 14-digit
        ' timestamp, otherwise the current time less one minute
        Dim tsRequested As String = ""
        Dim queryTime As String = If(qrd Is Nothing, "", Part_arr(qrd.Split("|"), 1))
        ' Only a value of exactly 14 digits (yyyyMMddHHmmss) is echoed. Anything else, including a
        ' missing QRD, uses the current time minus one minute.
        If queryTime.Length = 14 AndAlso queryTime.All(AddressOf Char.IsDigit) Then
            tsRequested = queryTime
        Else
            tsRequested = Format(Now.AddMinutes(-1), "yyyyMMddHHmmss")
        End If

        If qrd Is Nothing Then
            SendFrame(stream, AQReplyMsh("QCK^Q02", queryCtrlId, tsRequested) & "MSA|AE|1|Segment sequence error|||100|" & vbCr & _
                              "ERR|100|" & vbCr & "QAK|SR|AE|" & vbCr)
            Exit Sub
        End If

        ' Index 8 is QRD-8. An empty value means the analyzer asked by sample number or time range
        ' instead of by ID.
        Dim sampleId As String = Part_arr(qrd.Split("|"), 8)     ' the request sample ID
        Dim dsrBody As String = ""
        If sampleId <> "" Then
            Dim sw As Stopwatch = Stopwatch.StartNew
            dsrBody = BuildAQDsrBody(sampleId, tsRequested)
            sw.Stop()
            Call SaveXNLOG("[LOOKUP] " & sampleId & " " & sw.ElapsedMilliseconds & " ms")
            AddGridRow("Info", sampleId & ": order lookup took " & sw.ElapsedMilliseconds & " ms")
        Else
            ' a query without a sample ID (sample-number / time-range query)
            ' is not supported
            AddGridRow("Warning", "Sample-number/time-range query not supported")
        End If

        ' QCK (OK when the sample was found, NF otherwise) and, when found, the
        ' DSR go out together in one write
        Dim accepted As Boolean = dsrBody <> ""
        ' The QCK is always AA; whether the sample was found is carried only by QAK-2 (OK or NF).
        ' Without a DSR, SendFramesTogether skips the empty message and only the QCK is written.
        Dim qck As String = AQReplyMsh("QCK^Q02", queryCtrlId, tsRequested) & "MSA|AA|1|Message accepted|||0|" & vbCr & _
                            "ERR|0|" & vbCr & "QAK|SR|" & If(accepted, "OK", "NF") & "|" & vbCr
        Dim dsr As String = If(accepted, AQReplyMsh("DSR^Q03", queryCtrlId, tsRequested) & dsrBody, "")
        SendFramesTogether(stream, qck, dsr)
    End Sub

    ' header for a message this system sends back to the analyzer in reply to a
    ' query - control ID echoed from the query and the given timestamp
    Private Function AQReplyMsh(ByVal msgType As String, ByVal ctrlId As String, ByVal ts As String) As String
        ' The fields after MSH-2 are: MSH-7 the echoed timestamp, MSH-9 the type, MSH-10 the
        ' echoed control ID, MSH-12 version 2.3.1 and MSH-18 ASCII.
        Return "MSH|^~\&|||Manufacturer|Model|" & ts & "||" & msgType & "|" & ctrlId & "|P|2.3.1||||||ASCII|||" & vbCr
    End Function

    ' =============================================================
    ' Sample-data look-up: this is where the answering message is written
    ' =============================================================
    '
    ' build the DSR body for a given sample/barcode: the patient fields in
    ' DSP lines 1..28, then one DSP line per ordered item from line 29 on,
    ' closed by DSC.  Returns "" when the sample is unknown or has no valid
    ' item IDs.
    Private Function BuildAQDsrBody(ByVal barcode As String, ByVal ts As String) As String
        Dim patient As String
        If TEST_DUMMY_BARCODE <> "" AndAlso barcode = TEST_DUMMY_BARCODE Then
            ' integration-test stub: fixed patient
            patient = "4751|DEMO PATIENT|40|Male|35,39|4751"
            AddGridRow("Info", "TEST: dummy order sent for " & barcode & " (items 35, 39)")
        Else
            patient = GetPatientDetails(barcode)
        End If
        If patient = "" Then Return ""

        Dim parts() As String = patient.Split("|"c)
        Dim analytes As List(Of String) = GetAQItems(Part_arr(parts, 4))       ' analyzer item IDs
        If analytes.Count = 0 Then
            AddGridRow("Warning", barcode & ": no valid item IDs (testcode: " & Part_arr(parts, 4) & ")")
            Return ""
        End If

        Dim ptName As String = Part_arr(parts, 1)
        ' The name is cut to 32 characters before escaping, and escaping can make it longer again
        ' (each "|" becomes "\F\").
        If ptName.Length > 32 Then ptName = ptName.Substring(0, 32)
        Dim sex As String = MapSex(Part_arr(parts, 3))
        Dim sampleNum As Long = 0
        Long.TryParse(DigitsOnly(Part_arr(parts, 5)), sampleNum)
        ' The value comes from the digits of the returned sample ID: "S0123456" gives 123456 Mod
        ' 10000 = 3456, "20000" gives 0, raised to 1, and an ID with no digits leaves the field
        ' empty.
        Dim seqNo As String = If(sampleNum > 0, Math.Max(1, sampleNum Mod 10000).ToString(), "")

        ' field values (positions 1..28)
        Dim f(28) As String
        ' Index 0 is unused, so f(i) is the value of DSP line i. Unset positions go out as empty
        ' DSP lines, because the analyzer reads fields by line number.
        For i As Integer = 1 To 28 : f(i) = "" : Next
        f(1) = HL7Esc(barcode)
        f(3) = HL7Esc(ptName)
        f(4) = ApproxDob(Part_arr(parts, 2))        ' date of birth approximated from the age
        f(5) = If(sex = "", "", sex.Substring(0, 1))
        f(15) = "outpatient"
        f(17) = "own"                               ' Consultant
        f(21) = barcode                             ' sample ID (barcode)
        f(22) = seqNo                               ' sequence number (last 4 digits of the sample ID)
        f(23) = ts
        f(24) = "N"
        f(26) = AQ_SAMPLE_TYPE                      ' sample type

        Dim sb As New StringBuilder
        sb.Append("MSA|AA|1|Message accepted|||0|").Append(vbCr)
        sb.Append("ERR|0|").Append(vbCr)
        sb.Append("QAK|SR|OK|").Append(vbCr)
        sb.Append("QRD|" & ts & "|R|D|1|||RD|" & barcode & "|OTH|||T|").Append(vbCr)
        sb.Append("QRF|Model|" & ts & "|" & ts & "|||RCT|COR|ALL||").Append(vbCr)          ' same timestamp
        For i As Integer = 1 To 28
            sb.Append("DSP|" & i & "||" & f(i) & "|||").Append(vbCr)
        Next
        ' Ordered items follow the 28 fixed lines: items 35 and 39 become "DSP|29||35^^^|||" and
        ' "DSP|30||39^^^|||".
        Dim col As Integer = 29
        For Each analyte As String In analytes
            sb.Append("DSP|" & col & "||" & analyte & "^^^|||").Append(vbCr)
            col += 1
        Next
        sb.Append("DSC||").Append(vbCr)
        Return sb.ToString
    End Function

    ' turn the testcode list returned by the API (separated by "," ";" or
    ' "^^^") into analyzer item IDs: blanks and "NA" are skipped, non-numeric
    ' codes are reported and skipped, duplicates are dropped
    Private Function GetAQItems(ByVal testCode As String) As List(Of String)
        Dim items As New List(Of String)
        ' For example, "35, 39;35^^^NA" gives ["35", "39"]. Duplicates are compared as text, so
        ' "035" and "35" are both kept.
        For Each part As String In testCode.Split(New String() {",", ";", "^^^"}, StringSplitOptions.RemoveEmptyEntries)
            Dim tok = part.Trim()
            If tok = "" OrElse tok.Equals("NA", StringComparison.OrdinalIgnoreCase) Then Continue For
            Dim n As Integer = 0
            If Not Integer.TryParse(tok, n) Then
                AddGridRow("Warning", "Test code '" & tok & "' is not an analyzer item ID")
                Continue For
            End If
            If Not items.Contains(tok) Then items.Add(tok)
        Next
        Return items
    End Function

    ' unsolicited result report (ORU): the sample ID comes from OBR-2, falling
    ' back to PID-2 and then PID-3; every OBX value is uploaded through the API

    Private Sub HandleAQResults(ByVal segs() As String)
        Dim idstr As String = ""
        Dim testtime As DateTime = Now
        Dim pid2 As String = ""        ' PID-2 patient ID - carries the sample ID
        Dim pid3 As String = ""        ' PID-3 patient identifier list
        Dim patientName As String = "" ' PID-5 patient name, used in messages
        Dim skippedRows As Integer = 0   ' OBX values found without a sample ID

        ' idstr carries over from the latest OBR, so each OBX is filed under the sample ID of the
        ' OBR before it. OBX segments before any OBR are skipped.
        For Each line In segs
            ' Each segment has its own Try, so one bad segment does not stop the remaining results
            ' from being uploaded.
            Try
            Dim arr() As String = line.Split("|")
            Select Case Part_arr(arr, 0).ToUpper
                Case "PID"
                    pid2 = Part_arr(arr, 2)                  ' patient ID - carries the sample ID
                    pid3 = Part_arr(arr, 3)                 ' pid3
                    patientName = Part_arr(arr, 5)
                Case "OBR"
                    Dim via As String = "barcode"                      ' for logging of the ID used
                    idstr = Part_arr(arr, 2)            ' barcode
                    ' fall back through the patient ID carriers
                    If idstr = "" Then
                        If pid2 <> "" Then
                            idstr = pid2 : via = "PID-2"
                        ElseIf pid3 <> "" Then
                            idstr = pid3 : via = "PID-3"
                        End If
                    End If
                    ' The test time is OBR-7. When it is missing or cannot be parsed, HL7ToDate
                    ' returns the current time.
                    testtime = HL7ToDate(DigitsOnly(Part_arr(arr, 7)))
                    If idstr = "" Then
                        AddGridRow("Warning", "No sample ID for '" & patientName & "' (position " & Part_arr(arr, 10) & ") – results NOT saved. Register the sample with its GarnoNex barcode.")
                    ElseIf via <> "barcode" Then
                        LogXN("Result for '" & patientName & "' saved under " & via & " " & idstr)
                    End If

                Case "OBX"                                      ' result data from analyzer OBX entry
                    If idstr = "" Then        ' no sample-ID to file this value under - skip it
                        skippedRows += 1
                        Continue For
                    End If
                    ' OBX-2 value type: for ST values an empty OBX-5 is taken from OBX-9
                    Dim valType As String = Part_arr(arr, 2).ToUpper
                    ' Only the first component of OBX-3 is sent as the test code.
                    Dim itemname As String = Part_arr(Part_arr(arr, 3).Split("^"), 0)
                    Dim flag As String = Part_arr(arr, 4)               ' abnormal flags/range
                    Dim itemvalue As String = Part_arr(arr, 5)
                    If valType = "ST" AndAlso itemvalue = "" Then itemvalue = Part_arr(arr, 9)
                    If itemvalue = "" Then
                        Continue For               ' skip empty OBX
                    End If
                    SaveResult(idstr, itemname, itemvalue, testtime)        ' idstr is barcode
            End Select

            Catch ex As Exception
                LogXN("HandleAQResults [" & idstr & "] " & line.Substring(0, Math.Min(line.Length, 60)) & ": " & ex.Message)
            End Try

        Next
        ' one note for the whole set
        If skippedRows > 0 Then
            LogXN("Result for '" & patientName & "': " & skippedRows & " item(s) skipped, no sample ID")
        End If
    End Sub
    ' header for a message this system sends to the analyzer, with MSH-16 echoed
    Private Function AQMsh(ByVal msgType As String, ByVal ctrlId As String, Optional ByVal msh16 As String = "") As String
        ' MSH-7 is the current time, MSH-16 echoes the received value and MSH-18 declares UTF8,
        ' matching SendFrame's encoding.
        Return "MSH|^~\&|||||" & Format(Now, "yyyyMMddHHmmss") & "||" & msgType & "|" & ctrlId & "|P|2.3.1||||" & msh16 & "||UTF8|||" & vbCr
    End Function

    ' convert an age (as it arrives from the API, e.g. "35" or "3M") into an approximate
    ' HL7 date of birth used by the analyzer: "yyyyMMdd" + "000000"
    Private Function ApproxDob(ByVal age As String) As String
        If String.IsNullOrWhiteSpace(age) Then Return ""

        ' get a number from the digits and validate it
        Dim num As Integer
        If Not (Integer.TryParse(DigitsOnly(age), num) AndAlso num > 0) OrElse num > 120 Then
            Return ""
        End If

        Dim cut As Date
        Dim u As String = age.ToUpper
        ' "M" is tested before "D", so "3MD" counts as months. The 1..120 limit applies whatever
        ' the unit, so "150D" is rejected.
        If u.Contains("M") Then         ' months
            cut = Today.AddMonths(-num)
        ElseIf u.Contains("D") Then     ' days
            cut = Today.AddDays(-num)
        Else                            ' assume years
            cut = Today.AddYears(-num)
        End If
        ' Time is always midnight. For example, "35" gives today's date 35 years back, followed by
        ' "000000".
        Return cut.ToString("yyyyMMdd") & "000000"
    End Function

    ' return only the numeric characters of a string ("35y" -> "35")
    Private Function DigitsOnly(ByVal s As String) As String
        If String.IsNullOrEmpty(s) Then Return ""
        Return New String(s.Where(AddressOf Char.IsDigit).ToArray())
    End Function

    ' convert a date/time string sent by the analyzer (usually yyyyMMddHHmmss) to a Date
    Private Function HL7ToDate(ByVal ts As String) As DateTime
        ts = If(ts, "").Trim()
        Dim dt As DateTime
        ' Only the first 14 (or 8) characters are parsed. A date-only value gives midnight, and
        ' anything shorter or unparsable gives the current time.
        If ts.Length >= 14 AndAlso DateTime.TryParseExact(ts.Substring(0, 14), "yyyyMMddHHmmss", CultureInfo.InvariantCulture, DateTimeStyles.None, dt) Then
            Return dt
        End If
        If ts.Length >= 8 AndAlso DateTime.TryParseExact(ts.Substring(0, 8), "yyyyMMdd", CultureInfo.InvariantCulture, DateTimeStyles.None, dt) Then
            Return dt
        End If
        Return Now
    End Function

    ' escape the characters that would break an HL7 field value (the escape
    ' character first, so the escapes added later aren't re-escaped)
    Private Function HL7Esc(ByVal s As String) As String
        If String.IsNullOrEmpty(s) Then Return ""
        ' For example, "A|B^C" becomes "A\F\B\S\C". Line breaks become spaces so a value cannot
        ' split a segment.
        Return s.Replace("\", "\E\").Replace("|", "\F\").Replace("^", "\S\").Replace("&", "\T\").Replace("~", "\R\").Replace(vbCr, " ").Replace(vbLf, " ")
    End Function


    ' normalise the sex returned by the API to "Male" / "Female" for the analyzer
    Private Function MapSex(ByVal raw As String) As String
        If String.IsNullOrEmpty(raw) Then Return ""
        Dim s = raw.Trim().ToUpper()
        If s = "M" OrElse s = "MALE" Then Return "Male"
        If s = "F" OrElse s = "FEMALE" Then Return "Female"
        Return ""
    End Function

    ' read a "|"-delimited part by index, returning "" for a missing/empty part
    Private Function Part_arr(ByVal arr() As String, ByVal i As Integer) As String
        ' Every part is trimmed, and an out-of-range index gives "" rather than an exception, so
        ' short segments are read without length checks.
        If arr IsNot Nothing AndAlso i >= 0 AndAlso i < arr.Length Then Return arr(i).Trim()
        Return ""
    End Function

    ' send an outbound message to the analyzer over the TCP stream
    ' (MLLP-framed: <VT> start block, message, <FS><CR> end)
    Private Sub SendFrame(ByVal stream As NetworkStream, ByVal hl7 As String)
        If Not hl7.EndsWith(vbCr) Then hl7 &= vbCr
        Dim body As Byte() = Encoding.UTF8.GetBytes(hl7)
        ' block(body.Length + 2) declares body.Length + 3 bytes: <VT>, the body, <FS> and <CR>.
        Dim block(body.Length + 2) As Byte        ' <VT> + body + <FS> + <CR>
        block(0) = MLLP_SB
        Buffer.BlockCopy(body, 0, block, 1, body.Length)
        block(body.Length + 1) = MLLP_EB
        block(body.Length + 2) = MLLP_CR
        SyncLock stream     ' keep concurrent writes from interleaving
            stream.Write(block, 0, block.Length)
        End SyncLock
        ShowXNTraffic("TX", hl7)
    End Sub

    ' =============================================================
    ' API lookups
    ' =============================================================

    ' look a sample ID up through the REST API and return the patient data
    ' in pipe format
    '   patientId | name | age | sex | testcode | sampleId
    ' ("" if the sample has no tests for this equipment or the call fails)
    Public Function GetPatientDetails(ByVal SID As String) As String
        If String.IsNullOrWhiteSpace(SID) Then Return ""
        Dim Sampleid As String = SID.Trim
        Try
            Dim ustr As String = BuildApiUrl(My.Settings.GetSampleDetails, "/prinevik_test/public/lab/integration/getSamplePatientDetails")
            ustr &= "?equipmentid=" & HttpUtility.UrlEncode(EquipmentId()) & "&sample_id=" & HttpUtility.UrlEncode(Sampleid)

            Dim resp As String
            Using WC As New WebClient
                WC.Encoding = Encoding.UTF8
                WC.Headers(HttpRequestHeader.Authorization) = "Bearer " & ApiKey()
                WC.Headers(HttpRequestHeader.Accept) = "application/json"
                resp = WC.DownloadString(ustr)
            End Using
            ' Whitespace is collapsed before parsing, so runs of whitespace inside JSON string
            ' values also arrive as a single space.
            resp = OneLine(resp)
            AddGridRow("API Query", Sampleid & " → " & If(resp = "", "(empty)", resp))
            Call SaveXNLOG("[API GET] " & ustr & " => " & resp)

            ' the response (either an object or a single-item array)
            Dim jt As JToken = JToken.Parse(resp)
            ' Only the first element of an array response is used; an empty array gives "".
            If jt.Type = JTokenType.Array Then jt = If(jt.HasValues, jt.First, Nothing)
            Dim jo As JObject = TryCast(jt, JObject)
            If jo Is Nothing Then Return ""

            ' fields may sit inside a "data" object
            Dim data As JToken = jo.GetValue("data", StringComparison.OrdinalIgnoreCase)
            If data IsNot Nothing AndAlso data.Type = JTokenType.Object Then jo = CType(data, JObject)

            Dim testcode As String = JVal(jo, "testcode")
            ' An empty testcode is treated as "no tests for this equipment" and answered NF.
            If testcode = "" Then
                AddGridRow("API Query", Sampleid & ": no tests ordered for this equipment")
                Return ""
            End If
            Dim returnedSampleId As String = JVal(jo, "sample_id")

            ' The field order here must match the indexes read in BuildAQDsrBody: 0 patient id, 1
            ' name, 2 age, 3 sex, 4 testcode, 5 sample ID.
            Return String.Join("|", New String() {JVal(jo, "Patient_id"), JVal(jo, "Patient_Name"), JVal(jo, "Patient_Age"), JVal(jo, "Patient_Sex"), testcode, If(returnedSampleId = "", Sampleid, returnedSampleId)})
        Catch ex As System.Net.WebException
            Dim ErrorBody As String = ReadErrorBody(ex)
            AddGridRow("API Error", Sampleid & " query (" & ex.Message & ")" & If(ErrorBody <> "", " → " & ErrorBody, ""))
            Call SaveXNLOG("[API GET ERROR] " & Sampleid & " => " & ex.Message & " " & ErrorBody)
        Catch ex As Exception
            AddGridRow("API Error", Sampleid & " query (" & ex.Message & ")")
            Call SaveXNLOG("[API GET ERROR] " & Sampleid & " => " & ex.Message)
        End Try
        Return ""
    End Function


    ' upload a single sample's result for one analyte
    Private Sub SaveResult(ByVal OrderNo As String, ByVal TestName As String, ByVal Value As String, ByVal ResultOn As Date)
        ' Kept outside the Try so the catch blocks can store it. If serialization never ran it
        ' stays "", and SaveUploadPending ignores it.
        Dim body As String = ""
        Dim descr As String = OrderNo.Trim & " / " & TestName.Trim
        Try
            Dim ustr As String = BuildApiUrl(My.Settings.SaveResult, "/prinevik_test/public/lab/integration/saveLabResults")
            Dim sid As String = OrderNo.Trim
            Dim req As New Dictionary(Of String, String)
            req("barcode") = sid
            req("sample_id") = sid
            req("equipmentid") = EquipmentId()
            req("testcode") = TestName.Trim
            req("result") = Value
            req("result_datetime") = ResultOn.ToString("yyyy-MM-dd HH:mm:ss")
            req("patient_id") = ""
            req("patient_name") = ""
            body = JsonConvert.SerializeObject(req)

            Dim resp As String
            Using WC As New WebClient
                WC.Encoding = Encoding.UTF8
                WC.Headers(HttpRequestHeader.ContentType) = "application/json"
                WC.Headers(HttpRequestHeader.Authorization) = "Bearer " & ApiKey()
                resp = WC.UploadString(ustr, "POST", body)
            End Using
            resp = OneLine(resp)
            AddGridRow("API Sent", descr & " = " & Value)
            AddGridRow("API Reply", descr & " → " & If(resp = "", "(empty)", resp))
            Call SaveXNLOG("[API POST] " & body & " => " & resp)

            ' A reply counts as refused when it holds "status":"error", compared case-insensitively
            ' and with or without spaces around the colon.
            If Regex.IsMatch(resp, """status""\s*:\s*""error""", RegexOptions.IgnoreCase) Then
                ' the API refused the result - keep it for a later upload
                Call SaveUploadPending(body)
            End If

        Catch ex As System.Net.WebException
            Dim ErrorBody As String = ReadErrorBody(ex)
            Call SaveUploadPending(body)
            AddGridRow("API Error", descr & " (" & ex.Message & ")" & If(ErrorBody <> "", " → " & ErrorBody, ""))
            Call SaveXNLOG("[API POST ERROR] " & body & " => " & ex.Message & " " & ErrorBody)

        Catch ex As Exception
            Call SaveUploadPending(body)
            AddGridRow("Error", descr & " (" & ex.Message & ")")
            Call SaveXNLOG("[API POST ERROR] " & body & " => " & ex.Message)
        End Try
    End Sub

    ' =============================================================
    ' API helpers / logging / grid
    ' =============================================================
    Private Shared ReadOnly logLock As New Object()         ' serialises LogXN/SaveXNLOG across threads

    Private Function BuildApiUrl(ByVal endpoint As String, ByVal defaultEndpoint As String) As String
        If String.IsNullOrWhiteSpace(endpoint) Then endpoint = defaultEndpoint
        endpoint = endpoint.Trim()
        If endpoint.StartsWith("http://", StringComparison.OrdinalIgnoreCase) OrElse _
           endpoint.StartsWith("https://", StringComparison.OrdinalIgnoreCase) Then
            Return endpoint
        End If
        Dim baseUrl As String = My.Settings.ApiEndPoint
        If String.IsNullOrWhiteSpace(baseUrl) Then baseUrl = "http://203.0.113.10:8088"
        Return baseUrl.Trim().TrimEnd("/"c) & "/" & endpoint.TrimStart("/"c)
    End Function

    ' The DeviceID stored in settings is the lab equipment id used for API
    ' integration; a default is used when none is set.
    Private Function EquipmentId() As String
        If String.IsNullOrWhiteSpace(My.Settings.DeviceID) Then Return "EQP006"
        Return My.Settings.DeviceID.Trim()
    End Function

    Private Function ApiKey() As String
        If String.IsNullOrWhiteSpace(My.Settings.ApiKey) Then Return "YOUR_API_KEY"
        Return My.Settings.ApiKey.Trim()
    End Function

    Private Function JVal(ByVal jo As JObject, ByVal key As String) As String
        Dim t As JToken = jo.GetValue(key, StringComparison.OrdinalIgnoreCase)
        If t Is Nothing OrElse t.Type = JTokenType.Null Then Return ""
        ' An array value is joined with commas, e.g. ["35","39"] gives "35,39", which GetAQItems
        ' splits again.
        If t.Type = JTokenType.Array Then Return String.Join(",", t.Select(Function(x) x.ToString.Trim()))
        Return t.ToString.Trim()
    End Function

    Private Function OneLine(ByVal s As String) As String
        If String.IsNullOrEmpty(s) Then Return ""
        Return Regex.Replace(s, "\s+", " ").Trim()
    End Function

    ' pull the (single-line) error body out of a failed API call, if any
    Private Function ReadErrorBody(ByVal ex As System.Net.WebException) As String
        Try
            If ex.Response IsNot Nothing Then
                Using sr As New StreamReader(ex.Response.GetResponseStream())
                    Return OneLine(sr.ReadToEnd())
                End Using
            End If
        Catch
        End Try
        Return ""
    End Function

    ' log the conversation between this app and the analyzer - UI log and file log - readable text format
    Private Sub ShowXNTraffic(ByVal direction As String, ByVal message As String)
        ' The file log is written before the form-handle check, so traffic is logged even before
        ' the window exists.
        SaveXNLOG(If(direction = "RX", "<--", "-->") & message)

        If Me.IsDisposed OrElse Not Me.IsHandleCreated Then Exit Sub        ' app not yet fully initialised
        If Me.InvokeRequired Then
            Try
                ' BeginInvoke does not block the connection thread. Rows queued this way are added
                ' in the order they were posted.
                Me.BeginInvoke(New Action(Of String, String)(AddressOf ShowXNTrafficUI), direction, message)
            Catch        ' invoke not available due to form closing
            End Try
        Else
            ShowXNTrafficUI(direction, message)
        End If
    End Sub

    Private Sub ShowXNTrafficUI(ByVal direction As String, ByVal message As String)
        Try
            Dim FromTo As String = If(direction = "RX", "From ", "To ") & XN_DEVICE       ' signature, no spaces
            DataGridView1.SuspendLayout()
            For Each LineOfText As String In message.Split(New Char() {ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
                DataGridView1.Rows.Add(Now(), FromTo, If(LineOfText.Length > GRID_MAX_CHARS, LineOfText.Substring(0, GRID_MAX_CHARS) & " …", LineOfText))
            Next
            TrimGrid()
            DataGridView1.ResumeLayout()
        Catch ex As Exception
            LogXN("ShowXNTraffic: " & ex.Message)
        End Try
    End Sub

    ' add a free-form status/information row to the grid (thread-safe)
    Private Sub AddGridRow(ByVal label As String, ByVal text As String)
        If Me.IsDisposed OrElse Not Me.IsHandleCreated Then Exit Sub        ' app not yet fully initialised
        If Me.InvokeRequired Then
            Try
                ' This re-enters the same method on the UI thread, where InvokeRequired is False.
                Me.BeginInvoke(New Action(Of String, String)(AddressOf AddGridRow), label, text)
            Catch        ' invoke not available due to form closing
            End Try
        Else
            Try
                If text Is Nothing Then text = ""
                DataGridView1.Rows.Add(Now(), label, If(text.Length > GRID_MAX_CHARS, text.Substring(0, GRID_MAX_CHARS) & " …", text))
                TrimGrid()
            Catch
            End Try
        End If
    End Sub

    ' keep the grid bounded and scrolled to the newest row
    Private Sub TrimGrid()
        ' Oldest rows are removed first, keeping at most GRID_MAX_ROWS.
        While DataGridView1.Rows.Count > GRID_MAX_ROWS AndAlso Not DataGridView1.Rows(0).IsNewRow
            DataGridView1.Rows.RemoveAt(0)
        End While
        If DataGridView1.RowCount > 0 Then DataGridView1.FirstDisplayedScrollingRowIndex = DataGridView1.RowCount - 1
    End Sub

    Private Sub LogXN(ByVal msg As String)
        Try
            SyncLock logLock
                File.AppendAllText(Path.Combine(Application.CommonAppDataPath, "AQ_HL7.log"), Format(Now, "yyyy-MM-dd HH:mm:ss") & "  " & msg & vbCrLf)
            End SyncLock
        Catch
        End Try
    End Sub

    ' dated log of all XN-interface messages
    Private Sub SaveXNLOG(ByVal logData As String)
        Try
            ' logLock is shared with LogXN and SaveUploadPending, so lines written from several
            ' connection threads don't interleave.
            SyncLock logLock
            Dim fname As String = Path.Combine(Application.CommonAppDataPath, XN_DEVICE & "_Log_" & Format(Now.Date, "dd_MMM_yyyy") & ".txt")
            ' A new file is started each day with a header, written on the first log entry of that
            ' day.
            If Not File.Exists(fname) Then
                File.WriteAllText(fname, "HL7 DATA LOG ON " & Format(Now.Date, "dd_MMM_yyyy") & vbCrLf & _
                          "Created By GarnoNex" & vbCrLf & New String("_"c, 50) & vbCrLf & vbCrLf)
            End If
            ' CR LF, bare LF and bare CR all become CR LF, and trailing breaks are dropped, so
            ' each HL7 segment gets its own line in the file.
            Dim body As String = logData.Replace(vbCrLf, vbCr).Replace(vbLf, vbCr).TrimEnd(ControlChars.Cr).Replace(vbCr, vbCrLf)
            File.AppendAllText(fname, "[" & Format(Now, "HH:mm:ss.fff") & "] " & body & vbCrLf)
            End SyncLock
        Catch
        End Try
    End Sub

    ' store messages that couldn't be sent to the API for later upload
    Private Sub SaveUploadPending(ByVal Data As String)
        If String.IsNullOrEmpty(Data) Then Exit Sub
        Try
            SyncLock logLock
                Dim pendingDir As String = Path.Combine(Application.CommonAppDataPath, "Pending")
                If Not Directory.Exists(pendingDir) Then Directory.CreateDirectory(pendingDir)
                Dim fname As String = Path.Combine(pendingDir, "Pending_Uploads.txt")
                ' Each failed upload is appended as one JSON body per line.
                File.AppendAllText(fname, Data & vbCrLf)
            End SyncLock
        Catch
        End Try
    End Sub

    ' save settings for the analyzer
    Private Sub ChkErba_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkErba.CheckedChanged
        ' This also runs when Load assigns the saved value, saving the same value back.
        My.Settings.sysmex_enabled = ChkErba.Checked
        My.Settings.Save()
    End Sub

    Private Sub chkACK_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkACK.CheckedChanged
        ' Takes effect immediately for the next ORU; chkACK_Click is what persists it.
        ackEnabled = chkACK.Checked
    End Sub

    Private Sub chkACK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkACK.Click
        My.Settings.Ack = chkACK.Checked
        My.Settings.Save()
    End Sub

    Private Sub Label7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label7.Click
        ' Lists the addresses the Listener IP may be set to.
        MsgBox(String.Join(vbNewLine, LocalAddresses().Select(Function(a) a.ToString)))
    End Sub

    Private Sub btnErbaLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnErbaLog.Click
        Process.Start("explorer.exe", Application.CommonAppDataPath)
    End Sub

    Private Sub btnEditErba_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditErba.Click
        If btnEditErba.Text = "Settings" Then
            Dim InputText As String = InputBox("Please enter the Password for Editing Settings", "Password Required")
            If InputText <> "express" Then
                MsgBox("Invalid Password", vbCritical)
                Exit Sub
            End If
            btnEditErba.Text = "Save"
            SetSettingsEnabled(True)
            PnlSettings.Height = 250
            Exit Sub
        End If

        btnEditErba.Text = "Settings"
        SetSettingsEnabled(False)
        My.Settings.sysmex_ip = txtErbaIP.Text
        My.Settings.sysmex_port = TxtErbaPort.Text
        My.Settings.ApiEndPoint = TxtEndPoint.Text
        My.Settings.ApiKey = txtApiKey.Text
        My.Settings.DeviceID = txtDeviceID.Text
        My.Settings.SaveResult = txtSaveResult.Text
        My.Settings.GetSampleDetails = txtGetSampleDetails.Text
        My.Settings.sysmex_enabled = ChkErba.Checked
        My.Settings.Save()
        PnlSettings.Height = 40
        ' The listener is started only in FrmMain_Load, so new connection settings apply after a
        ' restart.
        MsgBox("Settings Saved Successfully, Please Restart the Application", vbInformation)
    End Sub

    ' utility routine for enabling or disabling the text boxes in the settings panel
    Private Sub SetSettingsEnabled(ByVal enabled As Boolean)
        txtErbaIP.Enabled = enabled
        TxtErbaPort.Enabled = enabled
        txtDeviceID.Enabled = enabled
        txtApiKey.Enabled = enabled
        TxtEndPoint.Enabled = enabled
        txtSaveResult.Enabled = enabled
        txtGetSampleDetails.Enabled = enabled
    End Sub

End Class
