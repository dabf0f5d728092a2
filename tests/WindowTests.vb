Imports System.IO
Imports System.Net

Public Class WindowTests

    ''' <summary>
    ''' The main form is created the way application start does, but never shown, so its Load
    ''' handler doesn't run. MainForm is a non-public property, hence the binding flags.
    ''' </summary>
    <Fact>
    Public Sub StartCreatesTheMainWindow()
        Dim app As New My.MyApplication()
        CallPrivate(app, "OnCreateMainForm")
        Dim main As FrmMain = Assert.IsType(Of FrmMain)(app.GetType().GetProperty("MainForm", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(app))
        Assert.NotNull(main.Icon)
        Assert.Equal(3, main.DataGridView1.Columns.Count)
        Assert.Equal("Settings", main.btnEditErba.Text)
        Assert.Equal("Up and Running From : ", main.Label1.Text)
    End Sub

    ''' <summary>
    ''' Each key is refused by OK_Button_Click. For "" and "X123456", Val gives 0, so d &lt; 1.
    ''' "1ZZZZZZ" has d = 1 but can never equal upper-case hex digest characters. The dialog stays
    ''' visible because Close isn't reached, and Reload shows no key was stored. The PC code pattern
    ''' allows empty halves, since Mid from position 5 of a shorter hex string gives "".
    ''' </summary>
    <Fact>
    Public Sub LicenseDialogRefusesEmptyAndWrongKeysAndStoresNothing()
        Dim stored As String = My.Settings.LicenseKey
        Dim dialog As New dlgLicense()
        dialog.Show()
        Assert.Matches("^[0-9A-F]*-[0-9A-F]*$", dialog.txtPcCode.Text)
        For Each key As String In {"", "1ZZZZZZ", "X123456"}
            dialog.txtLicenseKey.Text = key
            Assert.Contains("Invalid License Key", Answer(Sub() Click(dialog, "OK_Button_Click")))
            Assert.True(dialog.Visible)
        Next
        My.Settings.Reload()
        Assert.Equal(stored, My.Settings.LicenseKey)
        dialog.Dispose()
    End Sub

    ''' <summary>
    ''' A wrong password leaves the fields locked, and the accepted one unlocks them and turns the
    ''' button into Save. Reload reads the stored values back, showing the save reached the settings
    ''' file; the IP and port boxes map to sysmex_ip and sysmex_port.
    ''' </summary>
    <Fact>
    Public Sub SettingsNeedThePasswordAndSaveWhatWasTyped()
        Dim f As FrmMain = NewForm()
        Assert.Contains("Invalid Password", Answer(Sub() Click(f, "btnEditErba_Click"), "wrong"))
        Assert.False(f.txtErbaIP.Enabled)

        Answer(Sub() Click(f, "btnEditErba_Click"), "express")
        Assert.True(f.txtErbaIP.Enabled)
        Assert.Equal("Save", f.btnEditErba.Text)
        f.txtErbaIP.Text = "127.0.0.2"
        f.TxtErbaPort.Text = "12399"
        Assert.Contains("Settings Saved", Answer(Sub() Click(f, "btnEditErba_Click")))
        Assert.False(f.txtErbaIP.Enabled)

        My.Settings.Reload()
        Assert.Equal("127.0.0.2", My.Settings.sysmex_ip)
        Assert.Equal("12399", My.Settings.sysmex_port)
        Assert.Equal(f.TxtEndPoint.Text, My.Settings.ApiEndPoint)
    End Sub

    ''' <summary>
    ''' Setting ChkErba.Checked alone is expected to store sysmex_enabled. Ack is checked only after
    ''' calling chkACK_Click by hand, because setting Checked in code raises CheckedChanged, not
    ''' Click.
    ''' </summary>
    <Fact>
    Public Sub EnabledAndAckCheckBoxesAreStored()
        Dim f As FrmMain = NewForm()
        For Each value As Boolean In {True, False}
            f.ChkErba.Checked = value
            f.chkACK.Checked = Not value
            My.Settings.Reload()
            Assert.Equal(value, My.Settings.sysmex_enabled)
            Click(f, "chkACK_Click")
            My.Settings.Reload()
            Assert.Equal(Not value, My.Settings.Ack)
        Next
    End Sub

    ''' <summary>
    ''' A shell script named explorer.exe, placed first on PATH, records its arguments. The button
    ''' is expected to start it with the common app data folder. chmod and the ":" separator tie
    ''' this test to a Unix-like system.
    ''' </summary>
    <Fact>
    Public Sub ViewLogOpensTheLogFolder()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "explorer-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim script As String = Path.Combine(folder, "explorer.exe")
        File.WriteAllText(script, "#!/bin/sh" & vbLf & "echo ""$*"" > """ & folder & "/opened""" & vbLf)
        Process.Start("chmod", "+x """ & script & """").WaitForExit()
        Environment.SetEnvironmentVariable("PATH", folder & ":" & Environment.GetEnvironmentVariable("PATH"))

        Click(NewForm(), "btnErbaLog_Click")
        Assert.True(WaitFor(Function() File.Exists(folder & "/opened")))
        Assert.Equal(Application.CommonAppDataPath, File.ReadAllText(folder & "/opened").Trim())
    End Sub

    ''' <summary>
    ''' The message box must name every address the host name resolves to.
    ''' </summary>
    <Fact>
    Public Sub ListenerIpLabelListsThisPcsAddresses()
        Dim said As String = Answer(Sub() Click(NewForm(), "Label7_Click"))
        For Each address As IPAddress In Dns.GetHostAddresses(Dns.GetHostName())
            Assert.Contains(address.ToString(), said)
        Next
    End Sub
End Class
