' Asks for a license key that fits this PC; FrmMain_Load shows it when the stored key doesn't fit.
Public Class dlgLicense

    Private Sub dlgLicense_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' the same PC code that FrmMain_Load checks the key against
        txtPcCode.Text = Mid(String.Format("{0:X}", Licensing.SystemSerialNumber().GetHashCode()), 5, 4) & "-" & Mid(String.Format("{0:X}", Licensing.CpuId().GetHashCode()), 5, 4)
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' FrmMain_Load's rule: a digit d from 1 to 9, then the 6 characters of the PC code's hash from
        ' position d
        Dim key As String = txtLicenseKey.Text.Trim
        Dim d As Integer = CInt(Val(Mid(key, 1, 1)))
        If d < 1 OrElse key <> d & Mid(Licensing.GenerateHash(txtPcCode.Text), d, 6) Then
            MsgBox("Invalid License Key", vbCritical)
            Exit Sub
        End If
        My.Settings.LicenseKey = key
        My.Settings.Save()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.Close()
    End Sub

    ' without a fitting key the program doesn't run
    Private Sub dlgLicense_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If Me.DialogResult <> System.Windows.Forms.DialogResult.OK Then End
    End Sub
End Class
