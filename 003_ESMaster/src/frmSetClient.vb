' Lets the user view and edit the connection settings of the one clsDevice given to the
' constructor, and writes the edited values back into that same object. On load, subSetControlText
' fills the COM port, format and model lists and applies localized text and fonts. SetDispDevice
' then selects entries and fills the boxes from Device, and subCmndLine finally moves, hides or
' disables controls according to mduDefine.p_CmndMode. The numeric text boxes are guarded by
' Validating handlers that share ChkRange and ShowErr and report problems in lblAlert. btnOK_Click
' builds the format, protocol, address and ports from the controls, stores them in Device, and
' passes Device and NetWork to mduCommon.SetNetworkInfo, closing with DialogResult.OK only when
' that call returns True.
Imports EQUO.Net
Public Class frmSetClient

    ''' <summary>デバイスｵﾌﾞｼﾞｪｸﾄ</summary>
    Public Device As clsDevice
    ''' <summary>ネットワークオブジェクト</summary>
    ''' <remarks></remarks>
    Public NetWork As New clsNetwork
    '------------------------------------------------------------------------------------ 定数定義
    ''' <summary>IPポート表示分の追加高さ</summary>
    Const C_DEF_IPPORT_MARGIN As Integer = 30
    ''' <summary>
    ''' First entry of cmbKisyu and the search key SetDispDevice uses for TCPIP devices; selecting
    ''' index 0 means neither a p_Compoway model nor the test entry.
    ''' </summary>
    Const C_DEF_TCPIP As String = "ZN-PD-S"
    ''' <summary>
    ''' Last entry of cmbKisyu, placed after all p_Compoway names, and the search key SetDispDevice
    ''' uses for a device whose protocol is TEST.
    ''' </summary>
    Const C_DEF_TEST As String = "TEST"

    '==========================================================================================
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    '==========================================================================================
    Public Sub New(ByVal Device_work As clsDevice)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

        '引き渡されたデバイス情報をコピー
        Me.Device = Device_work

    End Sub

    '==========================================================================================
    ''' <summary>
    ''' ロード時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    '==========================================================================================
    Private Sub frmSetClient_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Must run first: it fills cmbCOM, cmbFormat and cmbKisyu, and SetDispDevice can only
        ' select entries that already exist.
        Call Me.subSetControlText()

        Call Me.SetDispDevice()
        ' Runs last so its layout shifts act on the final control positions; it only moves,
        ' resizes, hides or disables controls and never changes their values.
        Call subCmndLine()
    End Sub

    '==========================================================================================
    ''' <summary>
    ''' ロード時に各コントロールに言語に依存するテキストを設定する
    ''' </summary>
    ''' <remarks></remarks>
    '==========================================================================================
    Private Sub subSetControlText()
        ' The clsCOM instance is built only to call fncGetCOM for the list of port names; the
        ' settings passed here are not used further in this form, and the object is dropped right
        ' after.
        Dim VarCom As New clsCOM("COM1", clsCOM.EN_BAUDRATE.EN_BAUDRATE_9600, clsCOM.EN_DATABIT.EN_DATABIT_7, clsCOM.EN_PARITY.EN_PARITY_ODD, clsCOM.EN_STOPBIT.EN_STOPBIT_TWO, clsCOM.EN_STOPBIT.EN_STOPBIT_NONE, 0, 3000, ChrW(2), ChrW(3))
        Dim ComList() As String
        ComList = Nothing
        ' fncGetCOM fills ComList by reference; if no list comes back it stays Nothing, which the
        ' next check covers.
        Call VarCom.fncGetCOM(ComList)
        VarCom = Nothing
        'COMポート一覧
        If ComList IsNot Nothing Then Me.cmbCOM.Items.AddRange(ComList)
        ' With no COM ports the combo keeps no selection, so SetDispDevice cannot select a port
        ' for a COM device either.
        If Me.cmbCOM.Items.Count > 0 Then Me.cmbCOM.SelectedIndex = 0

        Me.Text = My.Resources.IDS_FRM_SETCLIENT_TITLE '3001  フォームタイトル
        ' Every control below gets its own new Font built from the same p_FontName, p_FontSize and
        ' p_FontGdiChar values, so changing those values changes the whole dialog.
        Me.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)
        'Button
        Me.btnOK.Text = My.Resources.IDS_FRM_SETCLIENT_BTN_OK
        Me.btnOK.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)
        Me.btnCansel.Text = My.Resources.IDS_FRM_SETCLIENT_BTN_CANSEL
        Me.btnCansel.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)
        'GroupBox
        Me.grpFormat.Text = My.Resources.IDS_FRM_SETCLIENT_GRP_FORMAT
        Me.grpFormat.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)
        Me.grpProtocol.Text = My.Resources.IDS_FRM_SETCLIENT_GRP_PROTOCOL
        Me.grpProtocol.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)
        Me.grpTCPIP.Text = My.Resources.IDS_FRM_SETCLIENT_GRP_TCPIP
        Me.grpTCPIP.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)
        Me.grpUSB.Text = My.Resources.IDS_FRM_SETCLIENT_GRP_USB
        Me.grpUSB.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)
        Me.grpTest.Text = My.Resources.IDS_FRM_SETCLIENT_GRP_TEST
        Me.grpTest.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)
        'label
        Me.lblFormat.Text = My.Resources.IDS_FRM_SETCLIENT_LBL_FORMAT
        Me.lblFormat.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)
        Me.lblIPAddress.Text = My.Resources.IDS_FRM_SETCLIENT_LBL_IPADDRESS
        Me.lblIPAddress.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)
        Me.lblIPPort.Text = My.Resources.IDS_FRM_SETCLIENT_LBL_IPPORT
        Me.lblIPPort.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)
        Me.lblUSBPort.Text = My.Resources.IDS_FRM_SETCLIENT_LBL_USBPORT
        Me.lblUSBPort.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)
        Me.lblTestCH.Text = My.Resources.IDS_FRM_SETCLIENT_LBL_TESTCH
        Me.lblTestCH.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)
        'check
        Me.chkTest.Text = My.Resources.IDS_FRM_SETCLIENT_CHK_TEST
        Me.chkTest.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)
        'combo
        Me.cmbFormat.Items.Add(My.Resources.IDS_FRM_SETCLIENT_CMB_ES)
        ' cmbFormat holds a single entry, so index 0 is its only valid selection; SetDispDevice
        ' later writes the ComFormat enum value directly into SelectedIndex.
        Me.cmbFormat.SelectedIndex = 0

        ' Cleared at start; the Validating handlers fill it through ShowErr.
        Me.lblAlert.Text = ""
        Me.lblAlert.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)
        Me.txtIP1.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)
        Me.txtIP2.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)
        Me.txtIP3.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)
        Me.txtIP4.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)
        Me.txtIPPort.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)
        Me.txtUSBPort.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)
        Me.txtTestCH.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)


        Me.grpKisyu.Text = My.Resources.IDS_FRM_SETCLIENT_GRP_KISYU
        Me.grpKisyu.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)
        Me.grpCOM.Text = My.Resources.IDS_FRM_SETCLIENT_GRP_COM
        Me.grpCOM.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)
        Me.lblKisyu.Text = My.Resources.IDS_FRM_SETCLIENT_LBL_KISYU
        Me.lblKisyu.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)
        Me.lblCOM.Text = My.Resources.IDS_FRM_SETCLIENT_LBL_COM
        Me.lblCOM.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)

        '機種一覧を作成
        Me.cmbKisyu.Items.Add(C_DEF_TCPIP)
        Dim i As Integer
        ' The model list order is fixed: index 0 is C_DEF_TCPIP, the p_Compoway names follow in
        ' array order, and C_DEF_TEST comes last. With three p_Compoway entries the list is
        ' C_DEF_TCPIP, n0, n1, n2, C_DEF_TEST, and btnOK_Click relies on this layout to map a
        ' selection back to p_Compoway.
        For i = mduDefine.p_Compoway.GetLowerBound(0) To mduDefine.p_Compoway.GetUpperBound(0)
            Me.cmbKisyu.Items.Add(mduDefine.p_Compoway(i).Name)
        Next
        Me.cmbKisyu.Items.Add(C_DEF_TEST)

        ' Default selection; SetDispDevice overrides it when it finds a name that matches the
        ' device.
        Me.cmbKisyu.SelectedIndex = 0
    End Sub

    '==========================================================================================
    ''' <summary>
    ''' コマンドラインで指定されたモードよって表示を制御
    ''' </summary>
    ''' <remarks></remarks>
    '==========================================================================================
    Private Sub subCmndLine()
        ' TEST and FULL modes keep every input enabled and grow the dialog by C_DEF_IPPORT_MARGIN
        ' for the port row; every other mode disables editing and collapses the model and COM
        ' groups.
        Select Case mduDefine.p_CmndMode
            Case EN_CMNDMODE.TEST, EN_CMNDMODE.FULL
                'ポート番号が追加される分だけ拡張する
                Me.Height += C_DEF_IPPORT_MARGIN
                'IPアドレスのグループを拡張し、下のコントロールを移動する
                grpTCPIP.Height += C_DEF_IPPORT_MARGIN
                ' Each control below grpTCPIP moves down by the same margin that grpTCPIP grew, so
                ' the spacing between them is kept.
                grpTest.Top += C_DEF_IPPORT_MARGIN
                grpCOM.Top += C_DEF_IPPORT_MARGIN
                lblAlert.Top += C_DEF_IPPORT_MARGIN
                btnOK.Top += C_DEF_IPPORT_MARGIN
                btnCansel.Top += C_DEF_IPPORT_MARGIN

            Case Else
                '入力禁止
                cmbFormat.Enabled = False
                ' With both radio buttons disabled, the protocol stays at whichever one
                ' SetDispDevice checked.
                rdTCPIP.Enabled = False
                rdUSB.Enabled = False
                txtIPPort.Enabled = False

                '機種とCOMを非表示
                grpKisyu.Visible = False
                grpCOM.Visible = False
                ' i is the vertical distance from grpTCPIP to grpTest. Example: grpTCPIP.Top 100
                ' and grpTest.Top 180 give i = 80, so grpTest moves up to 100, and the alert
                ' label, the buttons and the form height all shrink or move by 80.
                Dim i As Integer = grpTest.Top - grpTCPIP.Top
                ' grpTCPIP takes the place of the hidden grpKisyu; this is done after i is
                ' computed, because i must use grpTCPIP's old position.
                grpTCPIP.Top = grpKisyu.Top
                grpTest.Top -= i
                lblAlert.Top -= i
                btnOK.Top -= i
                btnCansel.Top -= i
                'フォームを縮める
                Me.Height -= i
        End Select

    End Sub

    '==========================================================================================
    ''' <summary>
    ''' デバイス情報を画面に表示
    ''' </summary>
    ''' <remarks></remarks>
    '==========================================================================================
    Private Sub SetDispDevice()
        ' work holds the text searched for in the model list; it keeps its initial value when
        ' Protocol matches none of the four cases.
        Dim work As String = ""
        With Device
            'フォーマットを選択
            If .ComFormat = clsDevice.EN_COM_FORMAT.ES Then
                Me.cmbFormat.SelectedIndex = .ComFormat
            End If
            'プロトコルを選択
            Select Case .Protocol
                Case clsDevice.EN_PROTOCOL.TCPIP
                    work = C_DEF_TCPIP
                    ' Checking a radio button that was unchecked raises Protocol_CheckedChanged,
                    ' which shows the matching TCP/IP or USB group.
                    Me.rdTCPIP.Checked = True
                Case clsDevice.EN_PROTOCOL.USB
                    work = C_DEF_TCPIP
                    Me.rdUSB.Checked = True
                Case clsDevice.EN_PROTOCOL.TEST
                    work = C_DEF_TEST
                    ' Checking chkTest raises chkTest_CheckedChanged, which enables txtTestCH and
                    ' disables the protocol and address groups.
                    Me.chkTest.Checked = True
                Case clsDevice.EN_PROTOCOL.COM
                    ' For COM devices, the first four characters of the device name serve as a
                    ' substring key into the model names.
                    work = Mid(.Name, 1, 4)
                    ' The saved COM port is selected only when it appears in the list built at
                    ' load; otherwise the first port, if any, stays selected.
                    If Me.cmbCOM.Items.Contains(.COMNum) Then Me.cmbCOM.SelectedItem = .COMNum
            End Select

            '機種取得は一覧の中から一致するデバイス名を表示
            Me.cmbKisyu.SelectedIndex = IIf(Me.cmbKisyu.Items.Count < 1, -1, 0)

            ' InStr returns the 1-based position of work inside the entry, and any non-zero
            ' position counts as True, so the first entry containing work wins. Example: with work
            ' "ABCD", an entry "ABCD-1" at index 2 is selected even if "ABCD-2" follows.
            For i As Integer = 0 To Me.cmbKisyu.Items.Count - 1
                If InStr(Me.cmbKisyu.Items(i).ToString, work) Then
                    Me.cmbKisyu.SelectedIndex = i
                    Exit For
                End If
            Next
            'IPアドレス取得
            Call SetIPtext()

            'IPポート
            Me.txtIPPort.Text = .IPPort

            'USBポート
            Me.txtUSBPort.Text = .USBPort

            'テスト回線番号
            Me.txtTestCH.Text = .CHNum

        End With
    End Sub

    '==========================================================================================
    ''' <summary>
    ''' OKボタンクリック時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    '==========================================================================================
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' bolRtn receives the result of SetNetworkInfo and decides whether the dialog closes.
        Dim bolRtn As Boolean
        'フォーマット
        Dim intFormat As Integer
        'プロトコル
        Dim CmbProtocol As Integer
        'IPアドレス
        Dim staIP As String = ""
        'ポート番号
        Dim PortTCPIP As Integer
        Dim PortUSB As Integer
        'テスト回線番号
        Dim TestCH As Integer


        ' Both buttons stay disabled while the settings are written and SetNetworkInfo runs, so a
        ' second click cannot start another pass; they are enabled again at the end whatever the
        ' outcome.
        btnOK.Enabled = False
        btnCansel.Enabled = False


        With Me
            'データの整形
            If Not .chkTest.Checked Then
                'フォーマット取得
                intFormat = .cmbFormat.SelectedIndex
                'プロトコル取得（コンポウェイの機種はCOM）
                If .cmbKisyu.SelectedIndex >= 1 And .cmbKisyu.SelectedIndex <= p_Compoway.Length Then
                    ' Indices 1 through p_Compoway.Length are exactly the p_Compoway names added
                    ' in subSetControlText, so such a selection forces the CMPWF format and the
                    ' COM protocol regardless of the radio buttons.
                    intFormat = clsDevice.EN_COM_FORMAT.CMPWF
                    CmbProtocol = clsDevice.EN_PROTOCOL.COM
                    ' Maps the combo index back to a p_Compoway position by skipping the leading
                    ' C_DEF_TCPIP entry. Example: index 2 gives p_ActiveCompoway 1. This lines up
                    ' with the array only when p_Compoway starts at index 0.
                    p_ActiveCompoway = .cmbKisyu.SelectedIndex - 1
                ' Reached for index 0, and also for the trailing C_DEF_TEST entry when chkTest is
                ' unchecked; the protocol then follows the radio buttons.
                ElseIf .rdTCPIP.Checked Then
                    CmbProtocol = clsDevice.EN_PROTOCOL.TCPIP
                Else
                    CmbProtocol = clsDevice.EN_PROTOCOL.USB
                End If
                'IPアドレス取得
                staIP = Me.GetIPtext

                'ポート番号
                PortTCPIP = .txtIPPort.Text
                ' The port texts are turned into Integer by implicit conversion; the Validating
                ' handlers are what keep them within 0 to 65535.
                PortUSB = .txtUSBPort.Text
            Else
                'フォーマット
                intFormat = 255
                'プロトコル
                CmbProtocol = 255
                'IPアドレス
                staIP = Me.GetIPtext
                'ポート番号
                PortTCPIP = .txtIPPort.Text
                ' In test mode the address and ports are still read and stored so the device keeps
                ' them; test mode only adds the channel number.
                PortUSB = .txtUSBPort.Text
                'テスト
                TestCH = .txtTestCH.Text

            End If
        End With

        'デバイス情報に反映
        With Device
            ' Device is updated in place before SetNetworkInfo is called, so its fields keep the
            ' new values even when that call returns False.
            .ComFormat = intFormat
            .Protocol = CmbProtocol
            .IPAddress = staIP
            .IPPort = PortTCPIP
            .USBPort = PortUSB
            ' State is set to CONNECT in both branches, before the connection result is known.
            .State = clsDevice.EN_STATE.CONNECT

            'テスト回線
            If .Protocol = clsDevice.EN_PROTOCOL.TEST Then
                ' CHNum changes only when the stored protocol equals EN_PROTOCOL.TEST; otherwise
                ' the previous channel number is kept and TestCH is discarded.
                .CHNum = TestCH
            End If
            'COMポート
            If .Protocol = clsDevice.EN_PROTOCOL.COM Then
                ' COMNum takes the combo's displayed text, which is the selected port name when
                ' one is selected.
                .COMNum = Me.cmbCOM.Text
            End If
        End With

        'デバイス情報を配列へコピーする
        bolRtn = mduCommon.SetNetworkInfo(Device, NetWork)

        ' On False the dialog stays open with the edited values, so the user can retry or cancel.
        If bolRtn Then
            ' DialogResult OK marks success before the form closes.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Else
            MsgBox(My.Resources.IDS_MSG_CNCT_ERR, MsgBoxStyle.Exclamation)
        End If

        ' These lines also run after Close on success; they matter only when the dialog stays
        ' open.
        btnOK.Enabled = True
        btnCansel.Enabled = True
    End Sub

    '==========================================================================================
    ''' <summary>
    ''' キャンセルボタンクリック時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    '==========================================================================================
    Private Sub btnCansel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCansel.Click
        ' Device is left untouched on cancel, because only btnOK_Click writes to it.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    '==========================================================================================
    ''' <summary>
    ''' プロトコルのラジオボタンの状態が切り替わった際の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    '==========================================================================================
    Private Sub Protocol_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdTCPIP.CheckedChanged, rdUSB.CheckedChanged
        Dim tmpRdoBtn As RadioButton

        ' Both radio buttons share this handler; one change raises it once for the button being
        ' cleared and once for the button being checked.
        tmpRdoBtn = CType(sender, System.Windows.Forms.RadioButton)

        ' Acting only for the newly checked button means the group switch happens once per change,
        ' and the cleared button's event is ignored.
        If tmpRdoBtn.Checked Then
            If rdTCPIP.Checked Then
                'TCP/IPの場合
                grpTCPIP.Visible = True
                grpUSB.Visible = False
            Else
                'USBの場合
                grpTCPIP.Visible = False
                grpUSB.Visible = True
            End If
        End If
    End Sub

    '==========================================================================================
    ''' <summary>
    ''' コントロールにフォーカス移動時の動作（0～255の数字を入力）選択された文字列を選択
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    '==========================================================================================
    Private Sub txtIP_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
     txtIP1.GotFocus, txtIP2.GotFocus, txtIP3.GotFocus, txtIP4.GotFocus

        ' sender is used late bound; selecting all of its text on focus lets a typed value replace
        ' the old one.
        sender.Select(0, sender.TextLength)

    End Sub

    '==========================================================================================
    ''' <summary>
    ''' IP1入力フィールドの入力検証処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    '==========================================================================================
    Private Sub txtIP1_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtIP1.Validating

        Dim intValue As Long
        Dim intValue2 As Long
        Dim staErrorMsg As String
        'エラーとなる値の設定
        intValue = 223
        ' IP1 accepts 1 through 223 while the other octets accept 0 through 255; intValue is the
        ' maximum and intValue2 the minimum passed to ChkRange.
        intValue2 = 1

        'エラーメッセージのラベルに表示されている値を消す
        Me.lblAlert.Text = ""

        ' No check is made while the form's ActiveControl is still this box; lblAlert has already
        ' been cleared at that point.
        If Me.ActiveControl Is sender Then Return

        Try
            ' Parse serves only as a numeric test: its result is discarded, and non-numeric text,
            ' including an empty box, raises FormatException.
            Int32.Parse(sender.Text)
            ' The text is converted again, to Long, for ChkRange. Example: "224" parses but fails
            ' 1 to 223, "0" fails the minimum, and "10" passes.
            If Not ChkRange(sender.text, intValue, intValue2) Then
                ' The range message is formatted with a line break, then the minimum, then the
                ' maximum, so the resource string's placeholders follow that order.
                staErrorMsg = String.Format(My.Resources.IDS_MSG_ERR_RANGE, vbCrLf, intValue2, intValue)
                ShowErr(sender, e, staErrorMsg)
            End If

        Catch ex As ApplicationException

            ' The exception's own message is shown as it is.
            staErrorMsg = ex.Message
            ShowErr(sender, e, staErrorMsg)
        Catch ex As FormatException
            ' Non-numeric input gets the fixed numeric-entry message instead of a range message.
            staErrorMsg = My.Resources.IDS_MSG_ERR_NUM
            ShowErr(sender, e, staErrorMsg)
        End Try

    End Sub

    '==========================================================================================
    ''' <summary>
    ''' IP1以外の入力フィールドの入力検証処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    '==========================================================================================
    Private Sub txtIP_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _
      txtIP2.Validating, txtIP3.Validating, txtIP4.Validating

        Dim intValue As Long
        Dim intValue2 As Long
        Dim staErrorMsg As String
        'エラーとなる値の設定
        intValue = 255
        ' Same checks as txtIP1_Validating but with a 0 to 255 range; for example "255" passes and
        ' "256" fails.
        intValue2 = 0

        'エラーメッセージのラベルに表示されている値を消す
        Me.lblAlert.Text = ""

        ' Same skip as in txtIP1_Validating while this box is still the active control.
        If Me.ActiveControl Is sender Then Return

        Try
            Int32.Parse(sender.Text)
            If Not ChkRange(sender.text, intValue, intValue2) Then
                staErrorMsg = String.Format(My.Resources.IDS_MSG_ERR_RANGE, vbCrLf, intValue2, intValue)
                ShowErr(sender, e, staErrorMsg)
            End If

        Catch ex As ApplicationException
            staErrorMsg = ex.Message
            ShowErr(sender, e, staErrorMsg)
        Catch ex As FormatException
            staErrorMsg = My.Resources.IDS_MSG_ERR_NUM
            ShowErr(sender, e, staErrorMsg)
        End Try
    End Sub

    '==========================================================================================
    ''' <summary>
    ''' IPポート入力時コントロール取得時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    '==========================================================================================
    Private Sub txtIPPort_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtIPPort.GotFocus
        ' Same select-all behaviour as the IP boxes, here for the TCP/IP port box.
        sender.Select(0, sender.TextLength)
    End Sub

    '==========================================================================================
    ''' <summary>
    ''' IPポート検証処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    '==========================================================================================
    Private Sub txtIPPort_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtIPPort.Validating

        Dim intValue As Long
        Dim intValue2 As Long
        Dim staErrorMsg As String

        'エラーとなる値の設定
        intValue = 65535
        ' The port range is 0 to 65535 inclusive; "65536" parses but is rejected with the range
        ' message.
        intValue2 = 0

        'エラーメッセージのラベルに表示されている値を消す
        Me.lblAlert.Text = ""

        If Me.ActiveControl Is sender Then Return

        Try
            Int32.Parse(sender.Text)
            If Not ChkRange(sender.text, intValue, intValue2) Then
                staErrorMsg = String.Format(My.Resources.IDS_MSG_ERR_RANGE, vbCrLf, intValue2, intValue)
                ShowErr(sender, e, staErrorMsg)
            End If

        Catch ex As ApplicationException
            staErrorMsg = ex.Message
            ShowErr(sender, e, staErrorMsg)
        Catch ex As FormatException
            ' As for the IP boxes, text that is not a number gets the fixed numeric-entry message.
            staErrorMsg = My.Resources.IDS_MSG_ERR_NUM

            ShowErr(sender, e, staErrorMsg)
        End Try

    End Sub


    '==========================================================================================
    ''' <summary>
    ''' USBポート入力時にコントロール取得時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    '==========================================================================================
    Private Sub txtUSBPort_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtUSBPort.GotFocus
        ' Same select-all behaviour for the USB port box.
        sender.Select(0, sender.TextLength)

    End Sub

    '==========================================================================================
    ''' <summary>
    ''' USBポート入力時の検証処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    '==========================================================================================
    Private Sub txtUSBPort_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtUSBPort.Validating

        Dim intValue As Long
        Dim intValue2 As Long
        Dim staErrorMsg As String

        'エラーとなる値の設定
        intValue = 65535
        ' Same 0 to 65535 range as the TCP/IP port; the USB value is checked on its own.
        intValue2 = 0

        'エラーメッセージのラベルに表示されている値を消す
        Me.lblAlert.Text = ""

        If Me.ActiveControl Is sender Then Return

        Try
            Int32.Parse(sender.Text)
            If Not ChkRange(sender.text, intValue, intValue2) Then
                staErrorMsg = String.Format(My.Resources.IDS_MSG_ERR_RANGE, vbCrLf, intValue2, intValue)
                ShowErr(sender, e, staErrorMsg)
            End If

        Catch ex As ApplicationException

            staErrorMsg = ex.Message
            ShowErr(sender, e, staErrorMsg)
        Catch ex As FormatException
            staErrorMsg = My.Resources.IDS_MSG_ERR_NUM
            ShowErr(sender, e, staErrorMsg)
        End Try
    End Sub

    '==========================================================================================
    ''' <summary>
    ''' 入力検証エラー時の処理
    ''' </summary>
    ''' <param name="sender">This</param>
    ''' <param name="e">CancelEventArgs</param>
    ''' <param name="msg">表示するメッセージ</param>
    ''' <remarks></remarks>
    '==========================================================================================
    Private Sub ShowErr(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs, ByVal msg As String)

        'エラーの時はフォーカスを移動させない
        e.Cancel = True
        'エラーメッセージを表示する Form.lblAlert.Textに値を設定
        Me.lblAlert.Text = msg
        '該当項目を選択状態にする
        sender.Select(0, sender.TextLength)

    End Sub
    '==========================================================================================
    ''' <summary>
    ''' 数値範囲チェック
    ''' </summary>
    ''' <param name="Val">数値</param>
    ''' <param name="Max">有効値の最高値</param>
    ''' <param name="Min">有効値の最低値</param>
    ''' <returns>True=範囲内</returns>
    ''' <remarks></remarks>
    '==========================================================================================
    Private Function ChkRange(ByVal Val As Long, ByVal Max As Long, ByVal Min As Long) As Boolean
        ' Starts as False, so any value outside the range falls through to a False result.
        Dim result As Boolean = False

        ' Both bounds are inclusive. Example with Max 223 and Min 1: 1 and 223 return True, while
        ' 0 and 224 return False. Arguments come in the order Val, Max, Min, and every caller here
        ' follows it.
        If Val >= Min And Val <= Max Then
            result = True
        End If

        Return result

    End Function

    '==========================================================================================
    ''' <summary>
    ''' デバイス情報のIPアドレスを入力項目の4つのeditボックスに設定
    ''' </summary>
    ''' <remarks></remarks>
    '==========================================================================================
    Private Sub SetIPtext()
        Dim IPadd() As String
        IPadd = Split(Device.IPAddress, ".")
        Me.txtIP1.Text = IPadd(0)
        Me.txtIP2.Text = IPadd(1)
        Me.txtIP3.Text = IPadd(2)
        Me.txtIP4.Text = IPadd(3)
    End Sub

    '==========================================================================================
    ''' <summary>
    ''' 入力項目の4つのeditボックスからIPアドレス情報を取得
    ''' </summary>
    ''' <returns>4つのテキストの「.」区切りの文字列</returns>
    ''' <remarks></remarks>
    '==========================================================================================
    Private Function GetIPtext() As String
        Dim rtnVal As String
        rtnVal = Me.txtIP1.Text & "."
        rtnVal = rtnVal & Me.txtIP2.Text & "."
        rtnVal = rtnVal & Me.txtIP3.Text & "."
        rtnVal = rtnVal & Me.txtIP4.Text

        Return rtnVal
    End Function

    '==========================================================================================
    ''' <summary>
    ''' テストのチェックボックスがクリック時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    '==========================================================================================
    Private Sub chkTest_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTest.CheckedChanged
        ' Checking test mode enables only the channel box and disables the protocol and address
        ' groups; unchecking restores them. txtIPAddress only changes its background colour when
        ' checked, and is also re-enabled when unchecked.
        If Me.chkTest.Checked Then
            Me.txtTestCH.Enabled = True
            Me.grpProtocol.Enabled = False
            Me.grpTCPIP.Enabled = False
            Me.grpUSB.Enabled = False
            Me.txtIPAddress.BackColor = SystemColors.Control
        Else
            Me.txtTestCH.Enabled = False
            Me.grpProtocol.Enabled = True
            Me.grpTCPIP.Enabled = True
            Me.grpUSB.Enabled = True
            Me.txtIPAddress.Enabled = True
            Me.txtIPAddress.BackColor = SystemColors.Window
        End If
    End Sub

    '==========================================================================================
    ''' <summary>
    ''' 入力チェック時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    '==========================================================================================
    Private Sub txtTestCH_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtTestCH.Validating
        Dim intValue As Long
        Dim intValue2 As Long
        Dim staErrorMsg As String

        'エラーとなる値の設定
        intValue = 1024
        ' The test channel accepts 1 through 1024 inclusive; "0" and "1025" are rejected with the
        ' range message.
        intValue2 = 1

        'エラーメッセージのラベルに表示されている値を消す
        Me.lblAlert.Text = ""

        ' Same skip as the other Validating handlers while this box is still the active control.
        If Me.ActiveControl Is sender Then Return

        Try
            Int32.Parse(sender.Text)
            If Not ChkRange(sender.text, intValue, intValue2) Then
                staErrorMsg = String.Format(My.Resources.IDS_MSG_ERR_RANGE, vbCrLf, intValue2, intValue)
                ShowErr(sender, e, staErrorMsg)
            End If

        Catch ex As ApplicationException

            staErrorMsg = ex.Message
            ShowErr(sender, e, staErrorMsg)
        Catch ex As FormatException
            ' Non-numeric channel text gets the fixed numeric-entry message, and ShowErr keeps
            ' focus in the box.
            staErrorMsg = My.Resources.IDS_MSG_ERR_NUM
            ShowErr(sender, e, staErrorMsg)
        End Try
    End Sub

    '==========================================================================================
    ''' <summary>
    ''' COMのコンボボックスの選択が変わった時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    '==========================================================================================
    Private Sub CmbCOM_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbCOM.SelectedIndexChanged
    End Sub
End Class
