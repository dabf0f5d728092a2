' Stand-in for the AQ800 analyzer (a device), for trying the program on this machine only.
' It connects to the program's listener, sends each HL7 message of a text file in its own MLLP
' frame (<VT> message <FS><CR>) and prints what comes back, one segment a line.
' In the file, messages are separated by a blank line and each segment stands on its own line.
' Usage: AnalyzerStub HOST PORT FILE
Imports System.IO
Imports System.Net.Sockets
Imports System.Text

Module AnalyzerStub

    Sub Main(ByVal args() As String)
        Dim text As String = File.ReadAllText(args(2)).Replace(vbCr, "")
        Using client As New TcpClient(args(0), CInt(args(1)))
            Dim stream As NetworkStream = client.GetStream()
            Dim buf(8191) As Byte
            For Each message As String In text.Split(New String() {vbLf & vbLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim hl7 As String = message.Trim(ControlChars.Lf).Replace(vbLf, vbCr) & vbCr
                Console.WriteLine(">> sent" & vbLf & hl7.Replace(vbCr, vbLf))
                Dim frame() As Byte = Encoding.UTF8.GetBytes(ChrW(11) & hl7 & ChrW(28) & vbCr)
                stream.Write(frame, 0, frame.Length)
                ' collect the answers until the program has been quiet for three seconds
                Dim received As New StringBuilder
                While client.Client.Poll(3000000, SelectMode.SelectRead)
                    Dim n As Integer = stream.Read(buf, 0, buf.Length)
                    If n = 0 Then Exit While
                    received.Append(Encoding.UTF8.GetString(buf, 0, n))
                End While
                Console.WriteLine(received.ToString().Replace(ChrW(11), "<< received" & vbLf).Replace(ChrW(28) & vbCr, vbLf).Replace(vbCr, vbLf))
            Next
        End Using
    End Sub
End Module
