Imports System.IO
Imports System.Net.Sockets

' The analyzer's side of a real loopback connection to FrmMain's listener.
Public Class AnalyzerTests
    ''' <summary>
    ''' Template for an analyzer query whose QRD filter field takes the sample ID through {0}. The
    ''' "\r" stays literal text until Frame turns it into carriage returns. Control ID 7 is the
    ''' value the replies must echo in the query test.
    ''' </summary>
    Private Const Query As String = "MSH|^~\&|||||20261214101500||QRY^Q02|7|P|2.3.1||||||ASCII|||\rQRD|20261214101500|R|D|1|||RD|{0}|OTH|||T|\rQRF||||||RCT|COR|ALL||"
    ''' <summary>
    ''' Template for a results message with control ID 8 and a PID segment whose second field takes
    ''' {0}. Callers append OBR and OBX segments. An empty {0} leaves the sample ID to come from OBR
    ''' alone.
    ''' </summary>
    Private Const Results As String = "MSH|^~\&|||||20261214102000||ORU^R01|8|P|2.3.1||||0||ASCII|||\rPID|1|{0}|||Asha Verma\r"

    ''' <summary>
    ''' Only connects, and expects the connection itself to appear as a grid row naming the loopback
    ''' peer before any message is sent.
    ''' </summary>
    <Fact>
    Public Sub ListenerAcceptsTheAnalyzer()
        Dim f As FrmMain = NewForm()
        Using analyzer As TcpClient = ConnectAnalyzer(f)
            Assert.True(analyzer.Connected)
            Assert.True(WaitFor(Function() GridText(f).Contains("AQ800 connected from 127.0.0.1")))
        End Using
    End Sub

    ''' <summary>
    ''' Expects two frames. The first is a QCK^Q02 acknowledgement with QAK|SR|OK and the second a
    ''' DSR^Q03, both echoing control ID 7. In the pattern, \v and \x1c are the MLLP start and end
    ''' bytes, and [^\x1c]* keeps each part of the match inside one frame. The DSP values come from
    ''' the API stub's data for S1001.
    ''' </summary>
    <Fact>
    Public Sub QueryIsAnsweredWithPatientAndOrderedItems()
        UseApiStub()
        Using analyzer As TcpClient = ConnectAnalyzer(NewForm())
            Send(analyzer, Frame(String.Format(Query, "S1001")))
            Dim reply As String = Receive(analyzer, 2)
            Assert.Matches("^\vMSH\|[^\x1c]*QCK\^Q02\|7\|[^\x1c]*QAK\|SR\|OK\|\r\x1c\r\vMSH\|[^\x1c]*DSR\^Q03\|7\|", reply)
            Assert.Contains("DSP|1||S1001|||", reply)
            Assert.Contains("DSP|3||Asha Verma|||", reply)
            Assert.Contains("DSP|5||F|||", reply)
            Assert.Contains("DSP|29||35^^^|||" & vbCr & "DSP|30||39^^^|||" & vbCr & "DSC||", reply)
        End Using
    End Sub

    ''' <summary>
    ''' After the not-found answer, a half-second pause with nothing left to read shows that no DSR
    ''' frame follows it. A query holding only MSH, with no QRD, is expected to get an MSA|AE
    ''' answer.
    ''' </summary>
    <Fact>
    Public Sub QueryForUnknownSampleIsNotFoundAndWithoutQrdIsAnError()
        UseApiStub()
        Using analyzer As TcpClient = ConnectAnalyzer(NewForm())
            Send(analyzer, Frame(String.Format(Query, "S9999")))
            Dim reply As String = Receive(analyzer, 1)
            Assert.Contains("QAK|SR|NF|", reply)
            Threading.Thread.Sleep(500)
            Assert.Equal(0, analyzer.Available)

            Send(analyzer, Frame("MSH|^~\&|||||20261214101500||QRY^Q02|9|P|2.3.1||||||ASCII|||"))
            Assert.Contains("MSA|AE|1|", Receive(analyzer, 1))
        End Using
    End Sub

    ''' <summary>
    ''' Each OBX is expected to become one line in the stub's results file. That line carries the
    ''' OBR sample ID, the DeviceID setting, the code before "^" as testcode and OBX-5 as result.
    ''' The OBR time is rewritten as yyyy-MM-dd HH:mm:ss.
    ''' </summary>
    <Fact>
    Public Sub ResultsAreAcknowledgedAndUploaded()
        UseApiStub()
        Using analyzer As TcpClient = ConnectAnalyzer(NewForm())
            Send(analyzer, Frame(String.Format(Results, "") & "OBR|1|S1001|||||20261214101900|\rOBX|1|NM|35^GLU||5.4|mmol/L\rOBX|2|NM|39^ALT||31|U/L"))
            Assert.Contains("MSA|AA|8|", Receive(analyzer, 1))
            ' Waits for the second OBX's line; the first is then checked without waiting.
            Assert.True(WaitFor(Function() File.ReadAllText(ResultsFile).Contains("""testcode"":""39"",""result"":""31"",""result_datetime"":""2026-12-14 10:19:00""")))
            Assert.Contains("""sample_id"":""S1001"",""equipmentid"":""12377"",""testcode"":""35"",""result"":""5.4""", File.ReadAllText(ResultsFile))
        End Using
    End Sub

    ''' <summary>
    ''' With ACK off, nothing may come back. The first OBR has an empty sample field, so S1002 must
    ''' come from PID. The stub refuses S9999 as an unknown sample, so that result is expected in
    ''' Pending_Uploads.txt instead of the results file. The tick count as value keeps these lines
    ''' apart from earlier runs' lines in the same files.
    ''' </summary>
    <Fact>
    Public Sub ResultsFallBackToPidAndKeepRefusedUploadsPending()
        UseApiStub()
        Dim f As FrmMain = NewForm()
        f.chkACK.Checked = False
        Dim value As String = Now.Ticks.ToString()
        Using analyzer As TcpClient = ConnectAnalyzer(f)
            Send(analyzer, Frame(String.Format(Results, "S1002") & "OBR|1||\rOBX|1|NM|12^K||" & value & "\rOBR|2|S9999\rOBX|1|NM|12^K||" & value))
            Dim pending As String = Path.Combine(Application.CommonAppDataPath, "Pending", "Pending_Uploads.txt")
            Assert.True(WaitFor(Function() File.Exists(pending) AndAlso File.ReadAllText(pending).Contains("""sample_id"":""S9999"",""equipmentid"":""12377"",""testcode"":""12"",""result"":""" & value)))
            Assert.Contains("""sample_id"":""S1002"",""equipmentid"":""12377"",""testcode"":""12"",""result"":""" & value, File.ReadAllText(ResultsFile))
            Assert.Equal(0, analyzer.Available)
        End Using
    End Sub

    ''' <summary>
    ''' Both acknowledgements arrive in one write. AA is expected to be shown as an accepted order
    ''' with its control ID, and AR as a refusal quoting the MSA segment.
    ''' </summary>
    <Fact>
    Public Sub AcknowledgementsFromTheAnalyzerAreShown()
        Dim f As FrmMain = NewForm()
        Using analyzer As TcpClient = ConnectAnalyzer(f)
            Send(analyzer, Frame("MSH|^~\&|||||20261214101500||ACK^O02|3|P|2.3.1\rMSA|AA|31|") & Frame("MSH|^~\&|||||20261214101500||ACK^O02|4|P|2.3.1\rMSA|AR|32|"))
            Assert.True(WaitFor(Function() GridText(f).Contains("did not accept order: MSA|AR|32|")))
            Assert.Contains("Info AQ800 accepted order (control ID 31)", GridText(f))
        End Using
    End Sub

    ''' <summary>
    ''' A message type the program doesn't handle is expected to get MSA|AR echoing control ID 5,
    ''' with the text and code exactly as asserted.
    ''' </summary>
    <Fact>
    Public Sub UnsupportedMessageIsRejected()
        Using analyzer As TcpClient = ConnectAnalyzer(NewForm())
            Send(analyzer, Frame("MSH|^~\&|||||20261214101500||ADT^A01|5|P|2.3.1"))
            Assert.Contains("MSA|AR|5|Unsupported message type|||200|", Receive(analyzer, 1))
        End Using
    End Sub

    ''' <summary>
    ''' F1 is split over two writes with a pause, and F2 and F3 follow its end in the same write. F4
    ''' is followed by "junk" outside any frame, and the last frame has no MSH. Each of F1 to F5
    ''' must get its own AR with its control ID, which is field 9. Each must also be in the daily
    ''' log marked "&lt;--". The headerless frame only adds a line to AQ_HL7.log, which is searched
    ''' only past its earlier length so old entries don't count.
    ''' </summary>
    <Fact>
    Public Sub FramesAreCutFromTheStreamAndLogged()
        Dim f As FrmMain = NewForm()
        ' {0} puts the frame name in front of the tick count, so every control ID is distinct and
        ' new to this run.
        Dim message As String = "MSH|^~\&|||||20261214101500||ADT^A01|{0}" & Now.Ticks & "|P|2.3.1"
        Dim errorLog As String = Path.Combine(Application.CommonAppDataPath, "AQ_HL7.log")
        Dim logged As Long = If(File.Exists(errorLog), New FileInfo(errorLog).Length, 0)
        Using analyzer As TcpClient = ConnectAnalyzer(f)
            Send(analyzer, VT & String.Format(message, "F1").Substring(0, 20))
            Threading.Thread.Sleep(200)
            Send(analyzer, String.Format(message, "F1").Substring(20) & FS & vbCr & Frame(String.Format(message, "F2")) & Frame(String.Format(message, "F3")))
            Send(analyzer, VT & String.Format(message, "F4") & FS & "junk" & Frame(String.Format(message, "F5")) & Frame("no header"))
            Dim reply As String = Receive(analyzer, 5)
            For Each id As String In {"F1", "F2", "F3", "F4", "F5"}
                Assert.Contains("MSA|AR|" & String.Format(message, id).Split("|"c)(9) & "|", reply)
                Assert.Contains("<--" & String.Format(message, id), DailyLog())
            Next
            Assert.True(WaitFor(Function() GridText(f).Contains("From AQ800 " & String.Format(message, "F5"))))
            Assert.True(WaitFor(Function() File.ReadAllText(errorLog).Substring(CInt(logged)).Contains("Frame without MSH ignored")))
        End Using
    End Sub
End Class
