<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetServer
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSetServer))
        Me.grpIPPort = New System.Windows.Forms.GroupBox
        Me.txtIPPort = New System.Windows.Forms.TextBox
        Me.lblIPPort = New System.Windows.Forms.Label
        Me.btnCansel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.lblAlert = New System.Windows.Forms.Label
        Me.grpIPPort.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpIPPort
        '
        Me.grpIPPort.Controls.Add(Me.txtIPPort)
        Me.grpIPPort.Controls.Add(Me.lblIPPort)
        resources.ApplyResources(Me.grpIPPort, "grpIPPort")
        Me.grpIPPort.Name = "grpIPPort"
        Me.grpIPPort.TabStop = False
        '
        'txtIPPort
        '
        resources.ApplyResources(Me.txtIPPort, "txtIPPort")
        Me.txtIPPort.Name = "txtIPPort"
        '
        'lblIPPort
        '
        resources.ApplyResources(Me.lblIPPort, "lblIPPort")
        Me.lblIPPort.Name = "lblIPPort"
        '
        'btnCansel
        '
        Me.btnCansel.CausesValidation = False
        Me.btnCansel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btnCansel, "btnCansel")
        Me.btnCansel.Name = "btnCansel"
        Me.btnCansel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.Name = "btnOK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'lblAlert
        '
        resources.ApplyResources(Me.lblAlert, "lblAlert")
        Me.lblAlert.ForeColor = System.Drawing.Color.Red
        Me.lblAlert.Name = "lblAlert"
        '
        'frmSetServer
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblAlert)
        Me.Controls.Add(Me.btnCansel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.grpIPPort)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSetServer"
        Me.ShowInTaskbar = False
        Me.grpIPPort.ResumeLayout(False)
        Me.grpIPPort.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpIPPort As System.Windows.Forms.GroupBox
    Friend WithEvents txtIPPort As System.Windows.Forms.TextBox
    Friend WithEvents lblIPPort As System.Windows.Forms.Label
    Friend WithEvents btnCansel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblAlert As System.Windows.Forms.Label
End Class
