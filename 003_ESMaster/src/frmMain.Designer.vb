<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form は Dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("APS1")
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("APS2")
        Dim TreeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("FBM1")
        Dim TreeNode4 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("UTU(TCP/IP 192.168.0.1)", New System.Windows.Forms.TreeNode() {TreeNode1, TreeNode2, TreeNode3})
        Dim TreeNode5 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("APS(TCP/IP 192.168.0.2)")
        Dim TreeNode6 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("APS(TCP/IP 192.168.0.4)")
        Dim TreeNode7 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("APS1")
        Dim TreeNode8 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("FBM1")
        Dim TreeNode9 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("UTU(USB 1)", New System.Windows.Forms.TreeNode() {TreeNode7, TreeNode8})
        Dim TreeNode10 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("APS(TCP/IP 192.168.0.4)")
        Dim TreeNode11 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("APS(TCP/IP 192.168.0.4)")
        Dim TreeNode12 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("APS(TCP/IP 192.168.0.4)")
        Dim TreeNode13 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("APS(TCP/IP 192.168.0.4)")
        Dim TreeNode14 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("APS(TCP/IP 192.168.0.4)")
        Dim TreeNode15 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("UTU(USB 3)", New System.Windows.Forms.TreeNode() {TreeNode10, TreeNode11, TreeNode12, TreeNode13, TreeNode14})
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOption = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSetServer = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDispClient = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuVer = New System.Windows.Forms.ToolStripMenuItem()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cnMnuDisp = New System.Windows.Forms.ToolStripMenuItem()
        Me.cnMnuVer = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmMnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.rdSortNetwork = New System.Windows.Forms.RadioButton()
        Me.rdSortDevice = New System.Windows.Forms.RadioButton()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.MenuStrip1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuOption, Me.mnuHelp})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(465, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(36, 20)
        Me.mnuFile.Text = "File"
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(90, 22)
        Me.mnuExit.Text = "Exit"
        '
        'mnuOption
        '
        Me.mnuOption.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSetServer, Me.mnuDispClient})
        Me.mnuOption.Name = "mnuOption"
        Me.mnuOption.Size = New System.Drawing.Size(50, 20)
        Me.mnuOption.Text = "Option"
        '
        'mnuSetServer
        '
        Me.mnuSetServer.Name = "mnuSetServer"
        Me.mnuSetServer.Size = New System.Drawing.Size(152, 22)
        Me.mnuSetServer.Text = "LanSetting"
        '
        'mnuDispClient
        '
        Me.mnuDispClient.Name = "mnuDispClient"
        Me.mnuDispClient.Size = New System.Drawing.Size(152, 22)
        Me.mnuDispClient.Text = "ClientSetting"
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuVer})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(40, 20)
        Me.mnuHelp.Text = "Help"
        '
        'mnuVer
        '
        Me.mnuVer.Name = "mnuVer"
        Me.mnuVer.Size = New System.Drawing.Size(109, 22)
        Me.mnuVer.Text = "Version"
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Text = "NotifyIcon1"
        Me.NotifyIcon1.Visible = True
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cnMnuDisp, Me.cnMnuVer, Me.cmMnuExit})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(110, 70)
        '
        'cnMnuDisp
        '
        Me.cnMnuDisp.Name = "cnMnuDisp"
        Me.cnMnuDisp.Size = New System.Drawing.Size(109, 22)
        Me.cnMnuDisp.Text = "Display"
        '
        'cnMnuVer
        '
        Me.cnMnuVer.Name = "cnMnuVer"
        Me.cnMnuVer.Size = New System.Drawing.Size(109, 22)
        Me.cnMnuVer.Text = "Version"
        '
        'cmMnuExit
        '
        Me.cmMnuExit.Name = "cmMnuExit"
        Me.cmMnuExit.Size = New System.Drawing.Size(109, 22)
        Me.cmMnuExit.Text = "Exit"
        '
        'TreeView1
        '
        Me.TreeView1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.TreeView1.LabelEdit = True
        Me.TreeView1.Location = New System.Drawing.Point(12, 59)
        Me.TreeView1.Name = "TreeView1"
        TreeNode1.Name = "ノード1"
        TreeNode1.Text = "APS1"
        TreeNode2.Name = "ノード2"
        TreeNode2.Text = "APS2"
        TreeNode3.Name = "ノード3"
        TreeNode3.Text = "FBM1"
        TreeNode4.Name = "ノード0"
        TreeNode4.Text = "UTU(TCP/IP 192.168.0.1)"
        TreeNode5.Name = "ノード8"
        TreeNode5.Text = "APS(TCP/IP 192.168.0.2)"
        TreeNode6.Name = "ノード9"
        TreeNode6.Text = "APS(TCP/IP 192.168.0.4)"
        TreeNode7.Name = "ノード6"
        TreeNode7.Text = "APS1"
        TreeNode8.Name = "ノード7"
        TreeNode8.Text = "FBM1"
        TreeNode9.Name = "ノード5"
        TreeNode9.Text = "UTU(USB 1)"
        TreeNode10.Name = "ノード11"
        TreeNode10.Text = "APS(TCP/IP 192.168.0.4)"
        TreeNode11.Name = "ノード12"
        TreeNode11.Text = "APS(TCP/IP 192.168.0.4)"
        TreeNode12.Name = "ノード13"
        TreeNode12.Text = "APS(TCP/IP 192.168.0.4)"
        TreeNode13.Name = "ノード14"
        TreeNode13.Text = "APS(TCP/IP 192.168.0.4)"
        TreeNode14.Name = "ノード15"
        TreeNode14.Text = "APS(TCP/IP 192.168.0.4)"
        TreeNode15.Name = "ノード10"
        TreeNode15.Text = "UTU(USB 3)"
        Me.TreeView1.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode4, TreeNode5, TreeNode6, TreeNode9, TreeNode15})
        Me.TreeView1.Size = New System.Drawing.Size(441, 126)
        Me.TreeView1.TabIndex = 3
        '
        'rdSortNetwork
        '
        Me.rdSortNetwork.AutoSize = True
        Me.rdSortNetwork.Checked = True
        Me.rdSortNetwork.Location = New System.Drawing.Point(12, 37)
        Me.rdSortNetwork.Name = "rdSortNetwork"
        Me.rdSortNetwork.Size = New System.Drawing.Size(92, 16)
        Me.rdSortNetwork.TabIndex = 1
        Me.rdSortNetwork.TabStop = True
        Me.rdSortNetwork.Text = "RadioButton1"
        Me.rdSortNetwork.UseVisualStyleBackColor = True
        '
        'rdSortDevice
        '
        Me.rdSortDevice.AutoSize = True
        Me.rdSortDevice.Location = New System.Drawing.Point(120, 37)
        Me.rdSortDevice.Name = "rdSortDevice"
        Me.rdSortDevice.Size = New System.Drawing.Size(92, 16)
        Me.rdSortDevice.TabIndex = 2
        Me.rdSortDevice.Text = "RadioButton2"
        Me.rdSortDevice.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 198)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(465, 22)
        Me.StatusStrip1.TabIndex = 4
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(117, 17)
        Me.ToolStripStatusLabel1.Text = "ToolStripStatusLabel1"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(465, 220)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.rdSortDevice)
        Me.Controls.Add(Me.rdSortNetwork)
        Me.Controls.Add(Me.TreeView1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.0!)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmMain"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Form1"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout

End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuVer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOption As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSetServer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmMnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cnMnuDisp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents rdSortNetwork As System.Windows.Forms.RadioButton
    Friend WithEvents rdSortDevice As System.Windows.Forms.RadioButton
    Friend WithEvents mnuDispClient As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents cnMnuVer As System.Windows.Forms.ToolStripMenuItem

End Class
