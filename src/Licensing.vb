Imports System.Management
Imports System.Security.Cryptography
Imports System.Text

' Identifies this PC for the license check in FrmMain_Load and dlgLicense.
Module Licensing

    ' BIOS serial number, read through WMI
    Public Function SystemSerialNumber() As String
        Return WmiValue("Win32_BIOS", "SerialNumber")
    End Function

    ' processor ID, read through WMI
    Public Function CpuId() As String
        Return WmiValue("Win32_Processor", "ProcessorId")
    End Function

    ' first value of a WMI property; "" where WMI can't answer (Mono has no WMI and throws
    ' NotImplementedException)
    Private Function WmiValue(ByVal wmiClass As String, ByVal propertyName As String) As String
        Try
            Using searcher As New ManagementObjectSearcher("SELECT " & propertyName & " FROM " & wmiClass)
                For Each mo As ManagementObject In searcher.Get()
                    Return Convert.ToString(mo(propertyName)).Trim()
                Next
            End Using
        Catch
        End Try
        Return ""
    End Function

    ' upper-case hex MD5 digest of the text (32 characters)
    Public Function GenerateHash(ByVal text As String) As String
        Using hasher As MD5 = MD5.Create()
            Return BitConverter.ToString(hasher.ComputeHash(Encoding.UTF8.GetBytes(text))).Replace("-", "")
        End Using
    End Function
End Module
