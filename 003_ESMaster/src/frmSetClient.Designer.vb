<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetClient
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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
    Friend WithEvents grpFormat As System.Windows.Forms.GroupBox

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblFormat As System.Windows.Forms.Label
    Friend WithEvents cmbFormat As System.Windows.Forms.ComboBox
    Friend WithEvents grpProtocol As System.Windows.Forms.GroupBox
    Friend WithEvents grpTCPIP As System.Windows.Forms.GroupBox
    Friend WithEvents lblIPPort As System.Windows.Forms.Label
    Friend WithEvents lblIPAddress As System.Windows.Forms.Label
    Friend WithEvents rdUSB As System.Windows.Forms.RadioButton
    Friend WithEvents rdTCPIP As System.Windows.Forms.RadioButton
    Friend WithEvents txtIPPort As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCansel As System.Windows.Forms.Button
    Friend WithEvents grpUSB As System.Windows.Forms.GroupBox
    Friend WithEvents txtUSBPort As System.Windows.Forms.TextBox
    Friend WithEvents lblUSBPort As System.Windows.Forms.Label
    Friend WithEvents txtIP1 As System.Windows.Forms.TextBox
    Friend WithEvents txtIP2 As System.Windows.Forms.TextBox
    Friend WithEvents txtIP4 As System.Windows.Forms.TextBox
    Friend WithEvents txtIP3 As System.Windows.Forms.TextBox
    Friend WithEvents lblAlert As System.Windows.Forms.Label
    Friend WithEvents grpTest As System.Windows.Forms.GroupBox
    Friend WithEvents chkTest As System.Windows.Forms.CheckBox
    Friend WithEvents lblTestCH As System.Windows.Forms.Label
    Friend WithEvents txtTestCH As System.Windows.Forms.TextBox
    Friend WithEvents txtIPAddress As System.Windows.Forms.TextBox
    Friend WithEvents grpKisyu As System.Windows.Forms.GroupBox
    Friend WithEvents lblKisyu As System.Windows.Forms.Label
    Friend WithEvents cmbKisyu As System.Windows.Forms.ComboBox
    Friend WithEvents grpCOM As System.Windows.Forms.GroupBox
    Friend WithEvents cmbCOM As System.Windows.Forms.ComboBox
    Friend WithEvents lblCOM As System.Windows.Forms.Label

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grpFormat = New System.Windows.Forms.GroupBox
        Me.cmbFormat = New System.Windows.Forms.ComboBox
        Me.lblFormat = New System.Windows.Forms.Label
        Me.grpProtocol = New System.Windows.Forms.GroupBox
        Me.rdUSB = New System.Windows.Forms.RadioButton
        Me.rdTCPIP = New System.Windows.Forms.RadioButton
        Me.grpTCPIP = New System.Windows.Forms.GroupBox
        Me.txtIPPort = New System.Windows.Forms.TextBox
        Me.lblIPPort = New System.Windows.Forms.Label
        Me.txtIP4 = New System.Windows.Forms.TextBox
        Me.txtIP3 = New System.Windows.Forms.TextBox
        Me.txtIP2 = New System.Windows.Forms.TextBox
        Me.txtIP1 = New System.Windows.Forms.TextBox
        Me.txtIPAddress = New System.Windows.Forms.TextBox
        Me.lblIPAddress = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCansel = New System.Windows.Forms.Button
        Me.grpUSB = New System.Windows.Forms.GroupBox
        Me.txtUSBPort = New System.Windows.Forms.TextBox
        Me.lblUSBPort = New System.Windows.Forms.Label
        Me.lblAlert = New System.Windows.Forms.Label
        Me.grpTest = New System.Windows.Forms.GroupBox
        Me.txtTestCH = New System.Windows.Forms.TextBox
        Me.lblTestCH = New System.Windows.Forms.Label
        Me.chkTest = New System.Windows.Forms.CheckBox
        Me.grpKisyu = New System.Windows.Forms.GroupBox
        Me.lblKisyu = New System.Windows.Forms.Label
        Me.cmbKisyu = New System.Windows.Forms.ComboBox
        Me.grpCOM = New System.Windows.Forms.GroupBox
        Me.cmbCOM = New System.Windows.Forms.ComboBox
        Me.lblCOM = New System.Windows.Forms.Label
        Me.grpFormat.SuspendLayout()
        Me.grpProtocol.SuspendLayout()
        Me.grpTCPIP.SuspendLayout()
        Me.grpUSB.SuspendLayout()
        Me.grpTest.SuspendLayout()
        Me.grpKisyu.SuspendLayout()
        Me.grpCOM.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpFormat
        '
        Me.grpFormat.Controls.Add(Me.cmbFormat)
        Me.grpFormat.Controls.Add(Me.lblFormat)
        Me.grpFormat.Location = New System.Drawing.Point(10, 160)
        Me.grpFormat.Name = "grpFormat"
        Me.grpFormat.Size = New System.Drawing.Size(280, 45)
        Me.grpFormat.TabIndex = 5
        Me.grpFormat.TabStop = False
        Me.grpFormat.Text = "GroupBox1"
        Me.grpFormat.Visible = False
        '
        'cmbFormat
        '
        Me.cmbFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFormat.FormattingEnabled = True
        Me.cmbFormat.Location = New System.Drawing.Point(120, 16)
        Me.cmbFormat.Name = "cmbFormat"
        Me.cmbFormat.Size = New System.Drawing.Size(100, 20)
        Me.cmbFormat.TabIndex = 1
        '
        'lblFormat
        '
        Me.lblFormat.AutoSize = True
        Me.lblFormat.Location = New System.Drawing.Point(15, 20)
        Me.lblFormat.Name = "lblFormat"
        Me.lblFormat.Size = New System.Drawing.Size(38, 12)
        Me.lblFormat.TabIndex = 0
        Me.lblFormat.Text = "Label1"
        '
        'grpProtocol
        '
        Me.grpProtocol.Controls.Add(Me.rdUSB)
        Me.grpProtocol.Controls.Add(Me.rdTCPIP)
        Me.grpProtocol.Location = New System.Drawing.Point(10, 60)
        Me.grpProtocol.Name = "grpProtocol"
        Me.grpProtocol.Size = New System.Drawing.Size(280, 45)
        Me.grpProtocol.TabIndex = 2
        Me.grpProtocol.TabStop = False
        Me.grpProtocol.Text = "GroupBox2"
        Me.grpProtocol.Visible = False
        '
        'rdUSB
        '
        Me.rdUSB.AutoSize = True
        Me.rdUSB.Location = New System.Drawing.Point(120, 20)
        Me.rdUSB.Name = "rdUSB"
        Me.rdUSB.Size = New System.Drawing.Size(46, 16)
        Me.rdUSB.TabIndex = 1
        Me.rdUSB.TabStop = True
        Me.rdUSB.Text = "USB"
        Me.rdUSB.UseVisualStyleBackColor = True
        '
        'rdTCPIP
        '
        Me.rdTCPIP.AutoSize = True
        Me.rdTCPIP.Checked = True
        Me.rdTCPIP.Location = New System.Drawing.Point(20, 20)
        Me.rdTCPIP.Name = "rdTCPIP"
        Me.rdTCPIP.Size = New System.Drawing.Size(61, 16)
        Me.rdTCPIP.TabIndex = 0
        Me.rdTCPIP.TabStop = True
        Me.rdTCPIP.Text = "TCP/IP"
        Me.rdTCPIP.UseVisualStyleBackColor = True
        '
        'grpTCPIP
        '
        Me.grpTCPIP.Controls.Add(Me.txtIPPort)
        Me.grpTCPIP.Controls.Add(Me.lblIPPort)
        Me.grpTCPIP.Controls.Add(Me.txtIP4)
        Me.grpTCPIP.Controls.Add(Me.txtIP3)
        Me.grpTCPIP.Controls.Add(Me.txtIP2)
        Me.grpTCPIP.Controls.Add(Me.txtIP1)
        Me.grpTCPIP.Controls.Add(Me.txtIPAddress)
        Me.grpTCPIP.Controls.Add(Me.lblIPAddress)
        Me.grpTCPIP.Location = New System.Drawing.Point(10, 60)
        Me.grpTCPIP.Name = "grpTCPIP"
        Me.grpTCPIP.Size = New System.Drawing.Size(280, 45)
        Me.grpTCPIP.TabIndex = 1
        Me.grpTCPIP.TabStop = False
        Me.grpTCPIP.Text = "GroupBox3"
        '
        'txtIPPort
        '
        Me.txtIPPort.Location = New System.Drawing.Point(120, 47)
        Me.txtIPPort.MaxLength = 5
        Me.txtIPPort.Name = "txtIPPort"
        Me.txtIPPort.Size = New System.Drawing.Size(100, 19)
        Me.txtIPPort.TabIndex = 7
        Me.txtIPPort.Text = "2323"
        Me.txtIPPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblIPPort
        '
        Me.lblIPPort.AutoSize = True
        Me.lblIPPort.Location = New System.Drawing.Point(15, 50)
        Me.lblIPPort.Name = "lblIPPort"
        Me.lblIPPort.Size = New System.Drawing.Size(38, 12)
        Me.lblIPPort.TabIndex = 6
        Me.lblIPPort.Text = "Label3"
        '
        'txtIP4
        '
        Me.txtIP4.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtIP4.Location = New System.Drawing.Point(228, 20)
        Me.txtIP4.MaxLength = 3
        Me.txtIP4.Name = "txtIP4"
        Me.txtIP4.Size = New System.Drawing.Size(30, 12)
        Me.txtIP4.TabIndex = 4
        Me.txtIP4.Text = "255"
        Me.txtIP4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtIP3
        '
        Me.txtIP3.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtIP3.Location = New System.Drawing.Point(193, 20)
        Me.txtIP3.MaxLength = 3
        Me.txtIP3.Name = "txtIP3"
        Me.txtIP3.Size = New System.Drawing.Size(30, 12)
        Me.txtIP3.TabIndex = 3
        Me.txtIP3.Text = "255"
        Me.txtIP3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtIP2
        '
        Me.txtIP2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtIP2.Location = New System.Drawing.Point(158, 20)
        Me.txtIP2.MaxLength = 3
        Me.txtIP2.Name = "txtIP2"
        Me.txtIP2.Size = New System.Drawing.Size(30, 12)
        Me.txtIP2.TabIndex = 2
        Me.txtIP2.Text = "255"
        Me.txtIP2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtIP1
        '
        Me.txtIP1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtIP1.Location = New System.Drawing.Point(123, 20)
        Me.txtIP1.MaxLength = 3
        Me.txtIP1.Name = "txtIP1"
        Me.txtIP1.Size = New System.Drawing.Size(30, 12)
        Me.txtIP1.TabIndex = 1
        Me.txtIP1.Text = "255"
        Me.txtIP1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtIPAddress
        '
        Me.txtIPAddress.BackColor = System.Drawing.SystemColors.Window
        Me.txtIPAddress.Location = New System.Drawing.Point(120, 17)
        Me.txtIPAddress.Name = "txtIPAddress"
        Me.txtIPAddress.Size = New System.Drawing.Size(141, 19)
        Me.txtIPAddress.TabIndex = 5
        Me.txtIPAddress.TabStop = False
        '
        'lblIPAddress
        '
        Me.lblIPAddress.AutoSize = True
        Me.lblIPAddress.Location = New System.Drawing.Point(15, 20)
        Me.lblIPAddress.Name = "lblIPAddress"
        Me.lblIPAddress.Size = New System.Drawing.Size(38, 12)
        Me.lblIPAddress.TabIndex = 0
        Me.lblIPAddress.Text = "Label2"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(61, 285)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(85, 25)
        Me.btnOK.TabIndex = 8
        Me.btnOK.Text = "Button1"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCansel
        '
        Me.btnCansel.CausesValidation = False
        Me.btnCansel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCansel.Location = New System.Drawing.Point(156, 285)
        Me.btnCansel.Name = "btnCansel"
        Me.btnCansel.Size = New System.Drawing.Size(85, 25)
        Me.btnCansel.TabIndex = 9
        Me.btnCansel.Text = "Button2"
        Me.btnCansel.UseVisualStyleBackColor = True
        '
        'grpUSB
        '
        Me.grpUSB.Controls.Add(Me.txtUSBPort)
        Me.grpUSB.Controls.Add(Me.lblUSBPort)
        Me.grpUSB.Location = New System.Drawing.Point(10, 160)
        Me.grpUSB.Name = "grpUSB"
        Me.grpUSB.Size = New System.Drawing.Size(280, 45)
        Me.grpUSB.TabIndex = 6
        Me.grpUSB.TabStop = False
        Me.grpUSB.Text = "GroupBox3"
        Me.grpUSB.Visible = False
        '
        'txtUSBPort
        '
        Me.txtUSBPort.Location = New System.Drawing.Point(120, 17)
        Me.txtUSBPort.MaxLength = 5
        Me.txtUSBPort.Name = "txtUSBPort"
        Me.txtUSBPort.Size = New System.Drawing.Size(100, 19)
        Me.txtUSBPort.TabIndex = 1
        Me.txtUSBPort.Text = "65535"
        Me.txtUSBPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblUSBPort
        '
        Me.lblUSBPort.AutoSize = True
        Me.lblUSBPort.Location = New System.Drawing.Point(15, 20)
        Me.lblUSBPort.Name = "lblUSBPort"
        Me.lblUSBPort.Size = New System.Drawing.Size(38, 12)
        Me.lblUSBPort.TabIndex = 0
        Me.lblUSBPort.Text = "Label3"
        '
        'lblAlert
        '
        Me.lblAlert.AutoSize = True
        Me.lblAlert.ForeColor = System.Drawing.Color.Red
        Me.lblAlert.Location = New System.Drawing.Point(10, 245)
        Me.lblAlert.Name = "lblAlert"
        Me.lblAlert.Size = New System.Drawing.Size(38, 12)
        Me.lblAlert.TabIndex = 7
        Me.lblAlert.Text = "Label1"
        '
        'grpTest
        '
        Me.grpTest.Controls.Add(Me.txtTestCH)
        Me.grpTest.Controls.Add(Me.lblTestCH)
        Me.grpTest.Controls.Add(Me.chkTest)
        Me.grpTest.Location = New System.Drawing.Point(10, 160)
        Me.grpTest.Name = "grpTest"
        Me.grpTest.Size = New System.Drawing.Size(280, 70)
        Me.grpTest.TabIndex = 4
        Me.grpTest.TabStop = False
        Me.grpTest.Text = "GroupBox1"
        '
        'txtTestCH
        '
        Me.txtTestCH.Enabled = False
        Me.txtTestCH.Location = New System.Drawing.Point(120, 40)
        Me.txtTestCH.MaxLength = 5
        Me.txtTestCH.Name = "txtTestCH"
        Me.txtTestCH.Size = New System.Drawing.Size(100, 19)
        Me.txtTestCH.TabIndex = 2
        Me.txtTestCH.Text = "65535"
        Me.txtTestCH.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblTestCH
        '
        Me.lblTestCH.AutoSize = True
        Me.lblTestCH.Location = New System.Drawing.Point(14, 43)
        Me.lblTestCH.Name = "lblTestCH"
        Me.lblTestCH.Size = New System.Drawing.Size(38, 12)
        Me.lblTestCH.TabIndex = 1
        Me.lblTestCH.Text = "Label1"
        '
        'chkTest
        '
        Me.chkTest.AutoSize = True
        Me.chkTest.Location = New System.Drawing.Point(15, 20)
        Me.chkTest.Name = "chkTest"
        Me.chkTest.Size = New System.Drawing.Size(82, 16)
        Me.chkTest.TabIndex = 0
        Me.chkTest.Text = "CheckBox1"
        Me.chkTest.UseVisualStyleBackColor = True
        '
        'grpKisyu
        '
        Me.grpKisyu.Controls.Add(Me.lblKisyu)
        Me.grpKisyu.Controls.Add(Me.cmbKisyu)
        Me.grpKisyu.Location = New System.Drawing.Point(10, 10)
        Me.grpKisyu.Name = "grpKisyu"
        Me.grpKisyu.Size = New System.Drawing.Size(280, 45)
        Me.grpKisyu.TabIndex = 0
        Me.grpKisyu.TabStop = False
        Me.grpKisyu.Text = "GroupBox1"
        '
        'lblKisyu
        '
        Me.lblKisyu.AutoSize = True
        Me.lblKisyu.Location = New System.Drawing.Point(15, 20)
        Me.lblKisyu.Name = "lblKisyu"
        Me.lblKisyu.Size = New System.Drawing.Size(38, 12)
        Me.lblKisyu.TabIndex = 0
        Me.lblKisyu.Text = "Label1"
        '
        'cmbKisyu
        '
        Me.cmbKisyu.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbKisyu.FormattingEnabled = True
        Me.cmbKisyu.Location = New System.Drawing.Point(120, 16)
        Me.cmbKisyu.Name = "cmbKisyu"
        Me.cmbKisyu.Size = New System.Drawing.Size(120, 20)
        Me.cmbKisyu.TabIndex = 1
        '
        'grpCOM
        '
        Me.grpCOM.Controls.Add(Me.cmbCOM)
        Me.grpCOM.Controls.Add(Me.lblCOM)
        Me.grpCOM.Location = New System.Drawing.Point(10, 110)
        Me.grpCOM.Name = "grpCOM"
        Me.grpCOM.Size = New System.Drawing.Size(280, 45)
        Me.grpCOM.TabIndex = 3
        Me.grpCOM.TabStop = False
        Me.grpCOM.Text = "GroupBox4"
        '
        'cmbCOM
        '
        Me.cmbCOM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCOM.FormattingEnabled = True
        Me.cmbCOM.Location = New System.Drawing.Point(120, 16)
        Me.cmbCOM.Name = "cmbCOM"
        Me.cmbCOM.Size = New System.Drawing.Size(100, 20)
        Me.cmbCOM.TabIndex = 1
        '
        'lblCOM
        '
        Me.lblCOM.AutoSize = True
        Me.lblCOM.Location = New System.Drawing.Point(15, 20)
        Me.lblCOM.Name = "lblCOM"
        Me.lblCOM.Size = New System.Drawing.Size(38, 12)
        Me.lblCOM.TabIndex = 0
        Me.lblCOM.Text = "Label4"
        '
        'frmSetClient
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(302, 318)
        Me.Controls.Add(Me.btnCansel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblAlert)
        Me.Controls.Add(Me.grpTest)
        Me.Controls.Add(Me.grpFormat)
        Me.Controls.Add(Me.grpUSB)
        Me.Controls.Add(Me.grpCOM)
        Me.Controls.Add(Me.grpTCPIP)
        Me.Controls.Add(Me.grpProtocol)
        Me.Controls.Add(Me.grpKisyu)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSetClient"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmSetClient"
        Me.grpFormat.ResumeLayout(False)
        Me.grpFormat.PerformLayout()
        Me.grpProtocol.ResumeLayout(False)
        Me.grpProtocol.PerformLayout()
        Me.grpTCPIP.ResumeLayout(False)
        Me.grpTCPIP.PerformLayout()
        Me.grpUSB.ResumeLayout(False)
        Me.grpUSB.PerformLayout()
        Me.grpTest.ResumeLayout(False)
        Me.grpTest.PerformLayout()
        Me.grpKisyu.ResumeLayout(False)
        Me.grpKisyu.PerformLayout()
        Me.grpCOM.ResumeLayout(False)
        Me.grpCOM.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
