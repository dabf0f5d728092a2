<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmMain))
        Me.pnlStatus = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblUpTime = New System.Windows.Forms.Label()
        Me.lblELSolutions = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtGetSampleDetails = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtSaveResult = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtApiKey = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Time = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.From = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Data = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TxtEndPoint = New System.Windows.Forms.TextBox()
        Me.txtDeviceID = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblEM200Status = New System.Windows.Forms.Label()
        Me.btnEditErba = New System.Windows.Forms.Button()
        Me.TWait = New System.Windows.Forms.Timer(Me.components)
        Me.btnErbaLog = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ChkErba = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtErbaIP = New System.Windows.Forms.TextBox()
        Me.TxtErbaPort = New System.Windows.Forms.TextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.chkACK = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.PnlSettings = New System.Windows.Forms.Panel()
        Me.pnlStatus.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.PnlSettings.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlStatus
        '
        Me.pnlStatus.BackColor = System.Drawing.Color.LightSkyBlue
        Me.pnlStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlStatus.Controls.Add(Me.Label1)
        Me.pnlStatus.Controls.Add(Me.lblUpTime)
        Me.pnlStatus.Controls.Add(Me.lblELSolutions)
        Me.pnlStatus.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlStatus.Location = New System.Drawing.Point(0, 638)
        Me.pnlStatus.Name = "pnlStatus"
        Me.pnlStatus.Size = New System.Drawing.Size(880, 24)
        Me.pnlStatus.TabIndex = 54
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(493, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(205, 20)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Up and Running From : "
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblUpTime
        '
        Me.lblUpTime.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblUpTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUpTime.ForeColor = System.Drawing.Color.Red
        Me.lblUpTime.Location = New System.Drawing.Point(698, 0)
        Me.lblUpTime.Name = "lblUpTime"
        Me.lblUpTime.Size = New System.Drawing.Size(178, 20)
        Me.lblUpTime.TabIndex = 5
        Me.lblUpTime.Text = "11-11-2018 5.30 pm"
        Me.lblUpTime.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblELSolutions
        '
        Me.lblELSolutions.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblELSolutions.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblELSolutions.ForeColor = System.Drawing.Color.Black
        Me.lblELSolutions.Location = New System.Drawing.Point(0, 0)
        Me.lblELSolutions.Name = "lblELSolutions"
        Me.lblELSolutions.Size = New System.Drawing.Size(406, 20)
        Me.lblELSolutions.TabIndex = 4
        Me.lblELSolutions.Text = "EL Link V 2.0 [ Developed by Northwind Labworks ]"
        Me.lblELSolutions.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(10, 214)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(138, 20)
        Me.Label9.TabIndex = 104
        Me.Label9.Text = "Sample Details : "
        '
        'txtGetSampleDetails
        '
        Me.txtGetSampleDetails.Enabled = False
        Me.txtGetSampleDetails.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtGetSampleDetails.Location = New System.Drawing.Point(152, 207)
        Me.txtGetSampleDetails.Name = "txtGetSampleDetails"
        Me.txtGetSampleDetails.Size = New System.Drawing.Size(706, 30)
        Me.txtGetSampleDetails.TabIndex = 105
        Me.txtGetSampleDetails.Text = "/prinevik_test/public/lab/integration/getSamplePatientDetails"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(39, 177)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(109, 20)
        Me.Label6.TabIndex = 102
        Me.Label6.Text = "SaveResult : "
        '
        'txtSaveResult
        '
        Me.txtSaveResult.Enabled = False
        Me.txtSaveResult.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSaveResult.Location = New System.Drawing.Point(152, 169)
        Me.txtSaveResult.Name = "txtSaveResult"
        Me.txtSaveResult.Size = New System.Drawing.Size(706, 30)
        Me.txtSaveResult.TabIndex = 103
        Me.txtSaveResult.Text = "/prinevik_test/public/lab/integration/saveLabResults"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(67, 137)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(81, 20)
        Me.Label4.TabIndex = 100
        Me.Label4.Text = "Api Key : "
        '
        'txtApiKey
        '
        Me.txtApiKey.Enabled = False
        Me.txtApiKey.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtApiKey.Location = New System.Drawing.Point(152, 131)
        Me.txtApiKey.Name = "txtApiKey"
        Me.txtApiKey.Size = New System.Drawing.Size(706, 30)
        Me.txtApiKey.TabIndex = 101
        Me.txtApiKey.Text = "YOUR_API_KEY"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(46, 101)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(102, 20)
        Me.Label2.TabIndex = 96
        Me.Label2.Text = "Api Server : "
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToOrderColumns = True
        Me.DataGridView1.BackgroundColor = System.Drawing.Color.White
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Time, Me.From, Me.Data})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridView1.DefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridView1.Location = New System.Drawing.Point(0, 251)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.Single
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.RowHeadersWidth = 51
        Me.DataGridView1.Size = New System.Drawing.Size(880, 387)
        Me.DataGridView1.TabIndex = 55
        '
        'Time
        '
        Me.Time.HeaderText = "Date and Time"
        Me.Time.MinimumWidth = 6
        Me.Time.Name = "Time"
        Me.Time.Width = 150
        '
        'From
        '
        Me.From.HeaderText = "Device"
        Me.From.MinimumWidth = 6
        Me.From.Name = "From"
        Me.From.Width = 125
        '
        'Data
        '
        Me.Data.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Data.HeaderText = "Data"
        Me.Data.MinimumWidth = 6
        Me.Data.Name = "Data"
        Me.Data.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        '
        'TxtEndPoint
        '
        Me.TxtEndPoint.Enabled = False
        Me.TxtEndPoint.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtEndPoint.Location = New System.Drawing.Point(155, 95)
        Me.TxtEndPoint.Name = "TxtEndPoint"
        Me.TxtEndPoint.Size = New System.Drawing.Size(285, 30)
        Me.TxtEndPoint.TabIndex = 98
        Me.TxtEndPoint.Text = "http://203.0.113.10:8088"
        '
        'txtDeviceID
        '
        Me.txtDeviceID.Enabled = False
        Me.txtDeviceID.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDeviceID.Location = New System.Drawing.Point(573, 50)
        Me.txtDeviceID.Name = "txtDeviceID"
        Me.txtDeviceID.Size = New System.Drawing.Size(98, 30)
        Me.txtDeviceID.TabIndex = 99
        Me.txtDeviceID.Text = "12377"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(480, 58)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(93, 20)
        Me.Label3.TabIndex = 97
        Me.Label3.Text = "Device ID :"
        '
        'lblEM200Status
        '
        Me.lblEM200Status.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblEM200Status.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEM200Status.Location = New System.Drawing.Point(140, 8)
        Me.lblEM200Status.Name = "lblEM200Status"
        Me.lblEM200Status.Size = New System.Drawing.Size(350, 24)
        Me.lblEM200Status.TabIndex = 3
        Me.lblEM200Status.Text = "AQ 800"
        Me.lblEM200Status.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnEditErba
        '
        Me.btnEditErba.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnEditErba.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnEditErba.Location = New System.Drawing.Point(534, 2)
        Me.btnEditErba.Name = "btnEditErba"
        Me.btnEditErba.Size = New System.Drawing.Size(94, 38)
        Me.btnEditErba.TabIndex = 95
        Me.btnEditErba.Text = "Settings"
        Me.btnEditErba.UseVisualStyleBackColor = False
        '
        'TWait
        '
        Me.TWait.Interval = 2000
        '
        'btnErbaLog
        '
        Me.btnErbaLog.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnErbaLog.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnErbaLog.Location = New System.Drawing.Point(634, 2)
        Me.btnErbaLog.Name = "btnErbaLog"
        Me.btnErbaLog.Size = New System.Drawing.Size(94, 38)
        Me.btnErbaLog.TabIndex = 92
        Me.btnErbaLog.Text = "View Log"
        Me.btnErbaLog.UseVisualStyleBackColor = False
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.LightSkyBlue
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(15, 10)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(115, 28)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Meril AQ800 :"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ChkErba
        '
        Me.ChkErba.AutoSize = True
        Me.ChkErba.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkErba.Location = New System.Drawing.Point(684, 58)
        Me.ChkErba.Name = "ChkErba"
        Me.ChkErba.Size = New System.Drawing.Size(118, 24)
        Me.ChkErba.TabIndex = 91
        Me.ChkErba.Text = "ENABLED"
        Me.ChkErba.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(48, 59)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(100, 20)
        Me.Label7.TabIndex = 87
        Me.Label7.Text = "Listener IP :"
        '
        'txtErbaIP
        '
        Me.txtErbaIP.Enabled = False
        Me.txtErbaIP.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtErbaIP.Location = New System.Drawing.Point(152, 49)
        Me.txtErbaIP.Name = "txtErbaIP"
        Me.txtErbaIP.Size = New System.Drawing.Size(128, 30)
        Me.txtErbaIP.TabIndex = 89
        Me.txtErbaIP.Text = "127.0.0.1"
        '
        'TxtErbaPort
        '
        Me.TxtErbaPort.Enabled = False
        Me.TxtErbaPort.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtErbaPort.Location = New System.Drawing.Point(417, 49)
        Me.TxtErbaPort.Name = "TxtErbaPort"
        Me.TxtErbaPort.Size = New System.Drawing.Size(57, 30)
        Me.TxtErbaPort.TabIndex = 90
        Me.TxtErbaPort.Text = "12377"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.LightSkyBlue
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.chkACK)
        Me.Panel1.Controls.Add(Me.Label9)
        Me.Panel1.Controls.Add(Me.txtGetSampleDetails)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.txtSaveResult)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.txtApiKey)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.TxtEndPoint)
        Me.Panel1.Controls.Add(Me.txtDeviceID)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.btnEditErba)
        Me.Panel1.Controls.Add(Me.lblEM200Status)
        Me.Panel1.Controls.Add(Me.btnErbaLog)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.ChkErba)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.txtErbaIP)
        Me.Panel1.Controls.Add(Me.TxtErbaPort)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(878, 249)
        Me.Panel1.TabIndex = 94
        '
        'chkACK
        '
        Me.chkACK.AutoSize = True
        Me.chkACK.Checked = True
        Me.chkACK.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkACK.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkACK.Location = New System.Drawing.Point(796, 56)
        Me.chkACK.Name = "chkACK"
        Me.chkACK.Size = New System.Drawing.Size(62, 24)
        Me.chkACK.TabIndex = 124
        Me.chkACK.Text = "Ack"
        Me.chkACK.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(294, 57)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(116, 20)
        Me.Label8.TabIndex = 88
        Me.Label8.Text = "Listener Port :"
        '
        'PnlSettings
        '
        Me.PnlSettings.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlSettings.Controls.Add(Me.Panel1)
        Me.PnlSettings.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlSettings.Location = New System.Drawing.Point(0, 0)
        Me.PnlSettings.Name = "PnlSettings"
        Me.PnlSettings.Size = New System.Drawing.Size(880, 251)
        Me.PnlSettings.TabIndex = 53
        '
        'FrmMain
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(880, 662)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.pnlStatus)
        Me.Controls.Add(Me.PnlSettings)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "FrmMain"
        Me.Text = "EL Link Meril AQ 800"
        Me.pnlStatus.ResumeLayout(False)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.PnlSettings.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents pnlStatus As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblUpTime As System.Windows.Forms.Label
    Friend WithEvents lblELSolutions As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtGetSampleDetails As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtSaveResult As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtApiKey As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents Time As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents From As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Data As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TxtEndPoint As System.Windows.Forms.TextBox
    Friend WithEvents txtDeviceID As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblEM200Status As System.Windows.Forms.Label
    Friend WithEvents btnEditErba As System.Windows.Forms.Button
    Friend WithEvents TWait As System.Windows.Forms.Timer
    Friend WithEvents btnErbaLog As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ChkErba As System.Windows.Forms.CheckBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtErbaIP As System.Windows.Forms.TextBox
    Friend WithEvents TxtErbaPort As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents PnlSettings As System.Windows.Forms.Panel
    Friend WithEvents chkACK As System.Windows.Forms.CheckBox

End Class
