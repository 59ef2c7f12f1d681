''' <summary>
''' Main window of a program that lives in the notification area. It initialises the application on
''' load, hides itself in the tray, and shows the connected sensors in a TreeView built from the
''' shared p_Device, p_Network and p_DeviceTable arrays. Two builders fill TreeList, a private copy
''' of the tree whose indices match TreeView1's node indices, grouped either by network or by device
''' kind. A renamed node is mapped back through that copy to its sensor in p_Network. A user close
''' only hides the form, unless an exit path set p_blnClosing first; the measurement state in
''' p_Measure locks the settings menus and renaming, and its events drive the status label.
''' </summary>
Public Class frmMain

    'ノード用　構造体定義　増やして行く
    Private Structure NodeInfo
        ''' <summary>
        ''' Network number; in network sort, the p_Network entries with this number are grouped
        ''' together, and TreeView1_AfterLabelEdit uses it to pick which p_Network entries to
        ''' search.
        ''' </summary>
        Public NWNo As Integer      'ネットワークNo
        ''' <summary>
        ''' For a parent-level entry this is the same sensor as MyInfo; for a child entry it is the
        ''' parent sensor of the same network.
        ''' </summary>
        Public ParentInfo As clsSenser   '親機情報
        ''' <summary>
        ''' The sensor this tree node shows; its Did and Sid identify the sensor when an edited
        ''' label is written back to p_Network.
        ''' </summary>
        Public MyInfo As clsSenser       '自機情報

        '親機配下に自機のノード情報
        Public NodeList() As NodeInfo     '子機情報

    End Structure

    'ネットワーク単位で階層構造を作る
    Private Structure TreeCtgry
        ''' <summary>
        ''' Text of the top-level TreeView node: the device's address, USB port or COM port in
        ''' network sort, or the fncGetTypeName result in device sort.
        ''' </summary>
        Public Name As String       'ネットワークツリー名（検索用）
        ''' <summary>
        ''' Filled only by SortDevice_Network, where it selects which p_Network entries go under
        ''' this node.
        ''' </summary>
        Public NWNo As Integer      'ネットワークNo
        ''' <summary>
        ''' Device kind from p_DeviceTable, filled only by SortDevice_Device, where it selects which
        ''' parent and child sensors go under this node.
        ''' </summary>
        Public Did As Byte
        ''' <summary>
        ''' Level-1 entries kept in the same order as the TreeView's child nodes, so a node's Index
        ''' is also its index here.
        ''' </summary>
        Public NodeList() As NodeInfo
    End Structure

    ''' <summary>
    ''' Byte limit checked with the Shift_JIS byte count in TreeView1_AfterLabelEdit, together with
    ''' a 7-character limit.
    ''' </summary>
    Const C_WIP_STR_MAX As Integer = 11     'WIP機器名のバイト数

    ''' <summary>
    ''' Rebuilt from scratch by each sort, with index i matching TreeView1.Nodes(i);
    ''' fncGetIDfromIndex depends on this, so TreeList must be rebuilt whenever the TreeView is.
    ''' </summary>
    Private TreeList() As TreeCtgry
    Private blnMouseDown As Boolean = False     'マウスによる選択時のチェック用

    ''' <summary>
    ''' Bound to p_Measure in frmMain_Load so that Measure_EventMeasStart and Measure_EventMeasStop
    ''' receive its events.
    ''' </summary>
    Private WithEvents m_EventMeasure As clsMeasure

    ''' <summary>
    ''' Assigned only in frmMain_Shown when p_ComSettingCnt is positive; otherwise it stays Nothing
    ''' and mnuDispClient_Click skips its busy wait.
    ''' </summary>
    Private CnctStatus As frmCnctStatus

    '================================================================================
    '   機能：画面ロード時の処理
    '   引数：画面情報
    '   戻値：なし
    '   備考：
    '================================================================================
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Mono raises Load again when the window handle is recreated (ShowInTaskbar in
        ' DispTraytoForm); the program is initialised once.
        If p_Server IsNot Nothing Then Exit Sub

        ' Sets this process's priority class through SetPriorityClass before any other
        ' initialisation.
        Dim blnRet As Boolean = (mduCommon.SetPriorityClass(mduCommon.GetCurrentProcess(), &H8000) <> 0)

        ''---------- アプリケーションの初期化
        If (Not mduCommon.fncAppInit()) Then
            ' After a failed init, p_blnClosing is set before Close so that frmMain_FormClosing
            ' lets the close through instead of hiding the form in the tray.
            MsgBox(My.Resources.IDS_MSG_INIT_ERR_FILE, MsgBoxStyle.Critical)
            mduDefine.p_blnClosing = True
            Me.Close()
            Exit Sub
        End If

        '測定通知
        m_EventMeasure = p_Measure

        ' フォームのコントロールにテキストを設定する
        Call subSetControlText()
        'タスクトレイの準備
        Call subInitNotifyIcon()

    End Sub

    ''' <summary>
    ''' Runs after the first display. The connection status dialog is shown modally first, so the
    ''' tree is built only after it closes; then the progress form is created and the main window
    ''' hides itself.
    ''' </summary>
    Private Sub frmMain_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown

        If p_ComSettingCnt > 0 Then
            CnctStatus = New frmCnctStatus()
            CnctStatus.ShowDialog(Me)
            CnctStatus.Dispose()
        End If

        ' Builds the tree for whichever sort button is checked.
        subUpdateTreeView()
        'プログレスバーの表示
        Call InitProgress()
        '最初は非表示にする（タスクトレイにいるため）
        Me.Visible = False
    End Sub

    ''' <summary>
    ''' Applies resource strings to the form, menus, tray menu, sort buttons and status label, and
    ''' gives each control its own Font built from p_FontName, p_FontSize and p_FontGdiChar.
    ''' </summary>
    Private Sub subSetControlText()
        With Me
            .Text = My.Resources.IDS_FRM_MAIN_TITLE
            .Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)

            .mnuFile.Text = My.Resources.IDS_FRM_MAIN_MENU_FILE
            .mnuFile.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)
            .mnuExit.Text = My.Resources.IDS_FRM_MAIN_MENU_EXIT
            .mnuExit.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)

            .mnuOption.Text = My.Resources.IDS_FRM_MAIN_MENU_OPTION
            .mnuOption.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)
            .mnuSetServer.Text = My.Resources.IDS_FRM_MAIN_MENU_SETSERVER
            .mnuSetServer.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)
            .mnuDispClient.Text = My.Resources.IDS_FRM_MAIN_MENU_DISPCLIENT
            .mnuDispClient.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)

            .mnuHelp.Text = My.Resources.IDS_FRM_MAIN_MENU_HELP
            .mnuHelp.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)
            .mnuVer.Text = My.Resources.IDS_FRM_MAIN_MENU_VER
            .mnuVer.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)


            .cnMnuDisp.Text = My.Resources.IDS_FRM_MAIN_CNMENU_DISP
            .cnMnuDisp.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)
            .cnMnuVer.Text = My.Resources.IDS_FRM_MAIN_CNMENU_VER
            .cnMnuVer.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)

            .cmMnuExit.Text = My.Resources.IDS_FRM_MAIN_CNMENU_EXIT
            .cmMnuExit.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)

            .rdSortNetwork.Text = My.Resources.IDS_FRM_MAIN_RD_NETWORK
            .rdSortNetwork.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)
            .rdSortDevice.Text = My.Resources.IDS_FRM_MAIN_RD_DEVICE
            .rdSortDevice.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)

            .ToolStripStatusLabel1.Text = ""
            .ToolStripStatusLabel1.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)

        End With

        ' Relies on the order of EN_CMNDMODE: DEBUG_NET and any later mode show the tray Display
        ' item and the server setting menu, and lower modes hide both.
        If p_CmndMode >= EN_CMNDMODE.DEBUG_NET Then
            'デバッグ用だから機器接続も追加
            cnMnuDisp.Visible = True

            mnuSetServer.Visible = True
        Else
            cnMnuDisp.Visible = False
            mnuSetServer.Visible = False
        End If

    End Sub

    '================================================================================
    '   機能：画面クロース処理中の処理
    '   引数：画面情報
    '   戻値：なし
    '   備考：
    '================================================================================
    Private Sub frmMain_FormClosing( _
        ByVal sender As System.Object, _
        ByVal e As System.Windows.Forms.FormClosingEventArgs) _
        Handles Me.FormClosing

        ' Only a user close is intercepted; other close reasons, such as a Windows shutdown or
        ' Application.Exit, fall through and the form closes.
        Select Case e.CloseReason
            'ユーザがクローズボタンを押して終了しようとしている
            Case CloseReason.UserClosing
                ' Without p_blnClosing (set by mnuExit_Click, cmMnuExit_Click or a failed init),
                ' the close is cancelled and the window is minimised and hidden, so the program
                ' stays in the tray.
                If Not p_blnClosing Then
                    'タスクトレイに隠す
                    e.Cancel = True
                    WindowState = FormWindowState.Minimized
                    If Me.Visible = True Then
                        Me.Visible = False
                    End If
                Else
                    ' On a real exit, a running measurement has its timer stopped before the form
                    ' closes.
                    If p_Measure.MeasCondition Then
                        p_Measure.StopTimer()
                    End If

                End If
        End Select
        ' The flag is cleared on every pass, so a later user close goes back to hiding the window.
        p_blnClosing = False
    End Sub

    ''' <summary>
    ''' Removes the tray icon, pumps pending messages once so the removal is processed, then runs
    ''' the application shutdown in fncAppExit.
    ''' </summary>
    Private Sub frmMain_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        NotifyIcon1.Visible = False
        'プロセスが無くなることを伝える
        Application.DoEvents()

        Call mduCommon.fncAppExit()


    End Sub


    '================================================================================
    '   機能：常にメッセージを受け取る処理
    '   引数：Messageクラス情報
    '   戻値：なし
    '   備考：
    '================================================================================
    Protected Overrides Sub WndProc( _
                ByRef m As System.Windows.Forms.Message)

        Dim bRet As Boolean
        Dim wParam As Integer
        Dim lParam As Integer
        ' Message &H812C carries the sender's window handle in LParam and a request code in
        ' WParam. For code 10, a &H8136 reply is posted to that handle and the client display menu
        ' is run, which posts again when its dialog closes. Every message still reaches the base
        ' WndProc.
        Select Case m.Msg
            Case &H812C
                'メッセージ送信機能
                p_hWnd = m.LParam
                ' The request code is read from WParam, although it is held in the variable named
                ' lParam.
                lParam = m.WParam
                Select Case lParam
                    Case 10
                        'SEND/DISPLAYメニューが押された
                        lParam = 10
                        wParam = 0
                        ' The handle stays in p_hWnd so that mnuDispClient_Click can post its
                        ' closing notice to the same window and then clear it.
                        bRet = clsProcessMsg.PostMessage(p_hWnd, &H8136, lParam, wParam)
                        mnuDispClient.PerformClick()

                End Select
        End Select
        MyBase.WndProc(m)
    End Sub

    '================================================================================
    '   機能：終了メニュー押し処理処理中の処理
    '   引数：画面情報
    '   戻値：なし
    '   備考：
    '================================================================================
    Private Sub mnuExit_Click( _
                ByVal sender As System.Object, _
                 ByVal e As System.EventArgs) _
     Handles mnuExit.Click
        ' Lets frmMain_FormClosing pass the close instead of hiding the form.
        p_blnClosing = True
        '閉じるメッセージを送る
        Me.Close()
    End Sub


    '================================================================================
    '   機能：バージョン情報押し処理処理中の処理
    '   引数：画面情報
    '   戻値：なし
    '   備考：
    '================================================================================
    Private Sub mnuVer_Click(ByVal sender As System.Object, _
      ByVal e As System.EventArgs) Handles mnuVer.Click
        ' The About window is modeless and owned by this form; clearing the local reference leaves
        ' the open window as it is.
        Dim aboutFrm As New frmAbout
        aboutFrm.Show(Me)
        aboutFrm = Nothing
    End Sub

    '================================================================================
    '   機能：通信サーバー設定処理
    '   引数：なし
    '   戻値：なし
    '   備考：なし
    '================================================================================
    Private Sub mnuSetServer_Click(sender As Object, e As EventArgs) Handles mnuSetServer.Click
        ' The dialog starts with the current port, and its m_ipPort is read back only on OK.
        Dim setServerFrm As New frmSetServer(CType(p_ServerPort, UInteger))

        ' During a measurement an OK result is ignored and the server keeps its port.
        If setServerFrm.ShowDialog(Me) = DialogResult.OK Then
            '測定中じゃなければ
            If Not p_Measure.MeasCondition Then
                'サーバーを停止
                p_Server.StopServer()
                System.Threading.Thread.Sleep(100)
                p_Server.IPPort = CType(setServerFrm.m_ipPort, Integer)
                ' If the restart fails, an error is shown and p_ServerPort and p_ServerPortString
                ' keep the previous value; on success both take the new port.
                If p_Server.StartSever() = False Then
                    MsgBox(My.Resources.IDS_MSG_ERR_SERVER, MsgBoxStyle.Exclamation)
                Else
                    p_ServerPort = CType(setServerFrm.m_ipPort, Integer)
                    p_ServerPortString = p_ServerPort
                End If
                ' Refreshed in both cases so the tray tooltip shows p_ServerPortString.
                setNotifyText_NowPort()
            End If
        End If
        setServerFrm.Dispose()
    End Sub

    ''' <summary>
    ''' Waits for any connection work in CnctStatus to finish, opens the client display dialog
    ''' modally, then rebuilds the tree from the shared device arrays once the dialog closes.
    ''' </summary>
    Private Sub mnuDispClient_Click(sender As Object, e As EventArgs) Handles mnuDispClient.Click
        Dim DispClientFrm As New frmDispClient
        DispClientFrm.Activate()

        If CnctStatus IsNot Nothing Then
            ' Polls every 100 ms, and DoEvents keeps the UI thread processing messages while it
            ' waits.
            While CnctStatus.IsCnctBusy = True
                Application.DoEvents()
                System.Threading.Thread.Sleep(100)
            End While
        End If

        DispClientFrm.ShowDialog(Me)
        DispClientFrm.Dispose()

        subUpdateTreeView()

        ' A program that asked for this dialog (message &H812C) is told that it closed, so that it
        ' reads the devices again.
        If p_hWnd <> IntPtr.Zero Then
            clsProcessMsg.PostMessage(p_hWnd, &H8136, clsProcessMsg.WM_APP_WPARA_DEL, 0)
            p_hWnd = IntPtr.Zero
        End If
    End Sub

    '================================================================================
    '   機能：オプション選択時の処理
    '   引数：なし
    '   戻値：なし
    '   備考：なし
    '================================================================================
    Private Sub mnuOption_DropDownOpening(sender As Object, e As EventArgs) Handles mnuOption.DropDownOpening
        ' Re-evaluated each time the menu opens, so both settings items are greyed out for as long
        ' as a measurement runs; mnuSetServer_Click repeats the same test.
        If p_Measure.MeasCondition Then
            mnuSetServer.Enabled = False
            mnuDispClient.Enabled = False
        Else
            mnuSetServer.Enabled = True
            mnuDispClient.Enabled = True
        End If
    End Sub

    '================================================================================
    '   機能：測定開始時の処理
    '   引数：なし
    '   戻値：なし
    '   備考：なし
    '================================================================================
    Private Sub Measure_EventMeasStart() Handles m_EventMeasure.EventMeasStart
        ' The status bar shows the starting message from measurement start until the stop handler
        ' clears it.
        ToolStripStatusLabel1.Text = My.Resources.IDS_MSG_STARTING
    End Sub

    '================================================================================
    '   機能：測定停止時の処理
    '   引数：なし
    '   戻値：なし
    '   備考：なし
    '================================================================================
    Private Sub Measure_EventMeasStop() Handles m_EventMeasure.EventMeasStop
        ToolStripStatusLabel1.Text = ""
    End Sub

    '================================================================================
    '   機能：ツリービュー表示のためのメイン処理
    '   引数：なし
    '   戻値：なし
    '   備考：なし
    '================================================================================
    Private Sub subUpdateTreeView()
        ' Rebuilds the tree in the mode the radio buttons select; called after the first display
        ' and after the client display dialog closes.
        If rdSortNetwork.Checked Then
            Call SortDevice(EN_SORT.NETWORK)
        Else
            Call SortDevice(EN_SORT.DEVICE)
        End If
    End Sub

    ''' <summary>
    ''' NETWORK puts devices at the top with parent sensors and their children nested below; DEVICE
    ''' puts device kinds at the top with all matching sensors on one level.
    ''' </summary>
    Private Enum EN_SORT As Integer
        NETWORK = 0
        DEVICE      '機器
    End Enum

    ''' <summary>
    ''' Both buttons share this handler. A switch raises CheckedChanged on the button being
    ''' unchecked and on the one being checked, and the Checked test lets only the second one
    ''' rebuild the tree.
    ''' </summary>
    Private Sub rdSort_CheckedChanged(sender As Object, e As EventArgs) Handles rdSortNetwork.CheckedChanged, rdSortDevice.CheckedChanged
        Dim rdSort As RadioButton = CType(sender, RadioButton)

        If rdSort.Checked = True Then
            If rdSortNetwork.Checked Then
                Call SortDevice(EN_SORT.NETWORK)
            Else
                Call SortDevice(EN_SORT.DEVICE)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the builder's result, which is False when there are no devices or the build threw;
    ''' an unknown value falls back to network order.
    ''' </summary>
    Private Function SortDevice(SortType As EN_SORT) As Boolean
        Dim bRet As Boolean = False

        Select Case SortType
            Case EN_SORT.NETWORK        'ネットワーク順
                bRet = SortDevice_Network()
            Case EN_SORT.DEVICE         '機器順

                bRet = SortDevice_Device()
            Case Else
                bRet = SortDevice_Network()
        End Select

        Return bRet
    End Function

    '================================================================================
    '   機能：ツリービュー表示処理

    '   引数：なし
    '   戻値：なし
    '   備考：なし
    '================================================================================
    Private Function SortDevice_Network() As Boolean
        ' Adds one top-level node per p_Device entry, then under it every p_Network entry whose
        ' NWNo equals that of p_Network(i), each with its child sensors one level lower.
        ' p_Device(i) is paired with p_Network(i), so both arrays need at least p_DeviceCnt
        ' entries in the same order.
        Dim bRet As Boolean = False
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim cnt As Integer
        Dim childCnt As Integer
        Dim m As Integer
        Dim nodeIdx As Integer

        Dim ParentNode As TreeNode
        Dim ChildNode As TreeNode

        ' EndUpdate is called after the Try block, so an exception cannot leave the TreeView with
        ' updates suspended.
        TreeView1.BeginUpdate()

        'すべてのノードを消去
        TreeView1.Nodes.Clear()
        '機器がある場合のみリストを作成
        If p_DeviceCnt > 0 Then
            'ネットワークモードでのリスト作成
            Try
                'ネットワークリスト作成
                ReDim TreeList(p_DeviceCnt - 1)

                ' TreeList was just reallocated without Preserve, so each entry starts with no
                ' NodeList.
                For i = LBound(TreeList) To UBound(TreeList)
                    'ツリー名を作る
                    Select Case p_Device(i).Protocol
                        Case clsDevice.EN_PROTOCOL.TCPIP
                            TreeList(i).Name = p_Device(i).IPAddress
                        Case clsDevice.EN_PROTOCOL.USB
                            ' Example: a USB device on port 2 gets the USB resource string
                            ' followed by "(2)".
                            TreeList(i).Name = My.Resources.IDS_STRING_USB & "(" & p_Device(i).USBPort & ")"
                        Case clsDevice.EN_PROTOCOL.COM
                            TreeList(i).Name = My.Resources.IDS_STRING_COM & "(" & p_Device(i).COMNum & ")"
                        Case Else
                            TreeList(i).Name = My.Resources.IDS_STRING_TEST
                    End Select
                    'ネットワーク番号取り出し
                    TreeList(i).NWNo = p_Network(i).NWNo

                    'ツリービューノードの追加
                    TreeView1.Nodes.Add(TreeList(i).Name)
                    'ツリービューへの親機設定
                    cnt = 0
                    ' cnt counts the matching networks for this top node and is also the index of
                    ' the level-1 node just added, because TreeList and the TreeView are appended
                    ' in the same order.
                    For j = LBound(p_Network) To UBound(p_Network)
                        If TreeList(i).NWNo = p_Network(j).NWNo Then
                            '親機追加
                            cnt += 1
                            ReDim Preserve TreeList(i).NodeList(cnt - 1)
                            TreeList(i).NodeList(cnt - 1).NWNo = p_Network(j).NWNo

                            '親機情報コピー
                            TreeList(i).NodeList(cnt - 1).ParentInfo = p_Network(j).ParentNodeInfo
                            ' A parent-level entry shows the parent sensor itself, so ParentInfo
                            ' and MyInfo hold the same sensor.
                            TreeList(i).NodeList(cnt - 1).MyInfo = p_Network(j).ParentNodeInfo

                            'ノードツリービューに追加
                            ParentNode = TreeView1.Nodes(i)
                            ParentNode.Nodes.Add(TreeList(i).NodeList(cnt - 1).MyInfo.Name)
                            ' m and nodeIdx keep the indices of the parent entry, so the child
                            ' loop writes into TreeList(m).NodeList(nodeIdx).
                            m = i
                            nodeIdx = cnt - 1

                            'ツリービューへの子機設定
                            If p_Network(j).ChildNodeNum > 0 Then
                                'ノードツリービューに追加
                                ChildNode = TreeView1.Nodes(i).Nodes(cnt - 1)
                                '親機配下に子機
                                childCnt = 0
                                ' childCnt equals k + 1 on each pass, so NodeList(k) below is the
                                ' entry just written; a network with three children gets entries
                                ' 0, 1 and 2 in ChildNodeInfo order.
                                For k = 0 To p_Network(j).ChildNodeNum - 1
                                    childCnt += 1
                                    ReDim Preserve TreeList(m).NodeList(nodeIdx).NodeList(childCnt - 1)
                                    TreeList(m).NodeList(nodeIdx).NodeList(childCnt - 1).NWNo = p_Network(j).NWNo
                                    TreeList(m).NodeList(nodeIdx).NodeList(childCnt - 1).ParentInfo = p_Network(j).ParentNodeInfo
                                    TreeList(m).NodeList(nodeIdx).NodeList(childCnt - 1).MyInfo = p_Network(j).ChildNodeInfo(k)
                                    'ノードツリービューに追加
                                    ChildNode.Nodes.Add(TreeList(m).NodeList(nodeIdx).NodeList(k).MyInfo.Name)
                                Next
                            End If

                        End If
                    Next
                Next

                ' Reached only when the whole build succeeds; after an exception the message is
                ' shown and the nodes already added stay in the tree.
                bRet = True
            Catch ex As Exception
                MessageBox.Show(ex.Message & vbCrLf & ex.ToString)
            End Try
        End If
        ' Expands every level so that all sensors are visible after each rebuild.
        ExpandedSubNodes(TreeView1.Nodes)

        TreeView1.EndUpdate()

        Return bRet

    End Function

    ''' <summary>
    ''' Adds one top-level node per device kind in p_DeviceTable and lists under it every parent or
    ''' child sensor of that Did from all networks, on one level, with ParentInfo recording each
    ''' sensor's parent. Example: a network whose parent has Did 3 and whose children have Did 3 and
    ''' 4 adds two nodes to the Did 3 group and one to the Did 4 group.
    ''' </summary>
    Private Function SortDevice_Device() As Boolean
        Dim bRet As Boolean = False
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim cnt As Integer
        Dim Protocol As clsDevice.EN_PROTOCOL

        Dim ParentNode As TreeNode

        TreeView1.BeginUpdate()

        'すべてのノードを消去
        TreeView1.Nodes.Clear()
        '機器がある場合のみリストを作成
        If p_DeviceKindCnt > 0 Then
            '機器モードでのリスト作成
            Try
                'ネットワークリスト作成
                ReDim TreeList(p_DeviceKindCnt - 1)


                ' One top-level node per device kind, with Did from p_DeviceTable(i).
                For i = LBound(TreeList) To UBound(TreeList)
                    'DID
                    TreeList(i).Did = p_DeviceTable(i)

                    'ツリー名を作る（この種別の親機を持つデバイスの通信ポート区分で）
                    Protocol = clsDevice.EN_PROTOCOL.TCPIP
                    ' The first network whose parent has this Did decides the protocol, which is
                    ' read from p_Device at the same index as p_Network; when no such parent
                    ' exists, the protocol stays TCPIP.
                    For j = LBound(p_Network) To UBound(p_Network)
                        If p_Network(j).ParentNodeInfo.Did = TreeList(i).Did Then
                            Protocol = p_Device(j).Protocol
                            Exit For
                        End If
                    Next
                    TreeList(i).Name = fncGetTypeName(TreeList(i).Did, Protocol)

                    'ツリービューノードの追加

                    TreeView1.Nodes.Add(TreeList(i).Name)
                    'ツリービューへの親機設定

                    cnt = 0
                    ' cnt counts both parents and children added to this group, so they share one
                    ' index sequence that matches the TreeView nodes.
                    For j = LBound(p_Network) To UBound(p_Network)
                        If TreeList(i).Did = p_Network(j).ParentNodeInfo.Did Then
                            '親機追加
                            cnt += 1
                            ReDim Preserve TreeList(i).NodeList(cnt - 1)
                            TreeList(i).NodeList(cnt - 1).NWNo = p_Network(j).NWNo

                            '親機情報コピー
                            TreeList(i).NodeList(cnt - 1).ParentInfo = p_Network(j).ParentNodeInfo
                            TreeList(i).NodeList(cnt - 1).MyInfo = p_Network(j).ParentNodeInfo

                            'ノードツリービューに追加
                            ParentNode = TreeView1.Nodes(i)
                            ParentNode.Nodes.Add(TreeList(i).NodeList(cnt - 1).MyInfo.Name)
                        End If

                        'ツリービューへの子機設定
                        If p_Network(j).ChildNodeNum > 0 Then

                            '親機配下に子機
                            For k = 0 To p_Network(j).ChildNodeNum - 1
                                ' Children are checked in every network, including networks whose
                                ' parent is of another kind, so each sensor appears under its own
                                ' kind whatever its parent's kind is.
                                If TreeList(i).Did = p_Network(j).ChildNodeInfo(k).Did Then
                                    cnt += 1
                                    ReDim Preserve TreeList(i).NodeList(cnt - 1)
                                    TreeList(i).NodeList(cnt - 1).NWNo = p_Network(j).NWNo
                                    TreeList(i).NodeList(cnt - 1).ParentInfo = p_Network(j).ParentNodeInfo
                                    TreeList(i).NodeList(cnt - 1).MyInfo = p_Network(j).ChildNodeInfo(k)
                                    'ノードツリービューに追加
                                    ParentNode = TreeView1.Nodes(i)
                                    ParentNode.Nodes.Add(TreeList(i).NodeList(cnt - 1).MyInfo.Name)

                                End If

                            Next
                        End If

                    Next
                Next
                bRet = True
            Catch ex As Exception
                MessageBox.Show(ex.Message & vbCrLf & ex.ToString)
            End Try
        End If
        ExpandedSubNodes(TreeView1.Nodes)

        TreeView1.EndUpdate()

        Return bRet
    End Function


    ''' <summary>
    ''' Recursively expands each node that has direct children; a Nothing collection is ignored.
    ''' </summary>
    Private Sub ExpandedSubNodes(ByVal BaseNodes As System.Windows.Forms.TreeNodeCollection)
        Dim tn As TreeNode

        If (BaseNodes Is Nothing) Then Exit Sub

        For Each tn In BaseNodes
            If tn.GetNodeCount(False) > 0 Then
                tn.Expand()
                ExpandedSubNodes(tn.Nodes)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Level-0 nodes hold names made from devices or kinds, with no sensor behind them, so only
    ''' sensor nodes can be renamed, and only while no measurement runs.
    ''' </summary>
    Private Sub TreeView1_BeforeLabelEdit(sender As Object, e As NodeLabelEditEventArgs) Handles TreeView1.BeforeLabelEdit

        '機器レベル以上の変更の場合、名称編集は不可とする
        If e.Node.Level = 0 Then
            e.CancelEdit = True
            Exit Sub
        End If

        '測定中、名称編集は不可とする
        If p_Measure.MeasCondition Then
            MsgBox(My.Resources.IDS_MSG_LABELEDIT_NG, MsgBoxStyle.Exclamation)
            e.CancelEdit = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Checks the new label, maps the edited node to its NodeInfo through its index path, writes
    ''' the name into the matching sensor in p_Network, marks that sensor as edited, and then calls
    ''' CreateMeasure.
    ''' </summary>
    Private Sub TreeView1_AfterLabelEdit(sender As Object, e As NodeLabelEditEventArgs) Handles TreeView1.AfterLabelEdit
        Dim strLen As Integer
        Dim encoding_S As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")

        ' Label is Nothing when the edit was cancelled, and then nothing changes.
        If e.Label Is Nothing Then
            Exit Sub
        End If

        strLen = Len(e.Label)

        ' Len counts characters, so an 8-character label such as "Sensor12" is rejected and the
        ' node reverts, as is one longer than C_WIP_STR_MAX bytes in Shift_JIS, such as seven
        ' full-width characters.
        If strLen > 7 OrElse encoding_S.GetByteCount(e.Label) > C_WIP_STR_MAX Then
            e.CancelEdit = True
            Exit Sub
        End If

        '親が選択されたらインデックスを取得
        Dim IndexList() As Integer
        Dim i As Integer
        Dim j As Integer

        Dim SelNode As TreeNode = e.Node
        Dim num = 0

        ' Collects indices from the edited node up to its root, then reverses them so the path
        ' starts at the top level. Example: the third child of the second network under the first
        ' device gives 2, 1, 0, which becomes 0, 1, 2, that is
        ' TreeList(0).NodeList(1).NodeList(2).
        ReDim Preserve IndexList(num)
        IndexList(num) = SelNode.Index 'インデックスが０スタートなので-1しない

        Do While (Not SelNode.Parent Is Nothing)
            SelNode = SelNode.Parent
            num += 1
            ReDim Preserve IndexList(num)
            IndexList(num) = SelNode.Index

        Loop

        Dim IndexList_wk(IndexList.Length - 1) As Integer
        For i = LBound(IndexList_wk) To UBound(IndexList_wk)
            IndexList_wk(i) = IndexList(IndexList.Length - 1 - i)
        Next


        ' The NodeInfo is read from TreeList, which must still match the TreeView built by the
        ' last sort.
        Dim node As NodeInfo
        'ノード名から情報を取得
        node = fncGetIDfromIndex(IndexList_wk)


        ' Only networks with the edited NWNo are searched, and a sensor must match on both Did and
        ' Sid. A parent match leaves the network loop, while a child match leaves only the child
        ' loop, so later networks with the same NWNo are still searched.
        For i = LBound(p_Network) To UBound(p_Network)
            If p_Network(i).NWNo = node.NWNo Then
                With p_Network(i).ParentNodeInfo
                    If .Did = node.MyInfo.Did And .Sid = node.MyInfo.Sid Then
                        .Name = e.Label
                        .NameEdit = True        '2015.04.08
                        Exit For
                    End If
                End With
                For j = 0 To p_Network(i).ChildNodeNum - 1
                    With p_Network(i).ChildNodeInfo(j)

                        If .Did = node.MyInfo.Did And .Sid = node.MyInfo.Sid Then
                            .Name = e.Label
                            .NameEdit = True        '2015.04.08
                            Exit For
                        End If
                    End With
                Next
            End If
        Next


        ' Runs only after the new name has been stored in p_Network.
        CreateMeasure()

    End Sub
    ''' <summary>
    ''' Walks TreeList along a root-first index path: the first index picks the top entry, the
    ''' second picks from its NodeList, and each further index picks from a nested NodeList. A path
    ''' with one index or none is a top-level node with no sensor, and an empty NodeInfo is
    ''' returned.
    ''' </summary>
    Private Function fncGetIDfromIndex(IndexList() As Integer) As NodeInfo

        Dim nodeData As New NodeInfo
        Dim i As Integer


        If IndexList.Length <= 1 Then

            Return nodeData
        End If

        nodeData = TreeList(IndexList(0)).NodeList(IndexList(1))

        For i = 2 To IndexList.Length - 1
            nodeData = nodeData.NodeList(IndexList(i))
        Next i
        Return nodeData
    End Function

    ''' <summary>
    ''' Creates the shared progress form, shows it at 0 and hides it at once; called once from
    ''' frmMain_Shown.
    ''' </summary>
    Private Sub InitProgress()
        p_progressFrm = New frmProgress()

        p_progressFrm.Show()
        p_progressFrm.SetProgress(0)
        p_progressFrm.SetVisible(False)
    End Sub

    '================================================================================
    '   機能：タスクトレイアイコン作成用処理
    '   引数：なし
    '   戻値：なし
    '   備考：なし
    '================================================================================
    Private Sub subInitNotifyIcon()
        ' The tooltip first takes the form title and is then replaced with the title and the
        ' current port.
        With NotifyIcon1
            .Text = Me.Text
            .Icon = Me.Icon
            .ContextMenuStrip = ContextMenuStrip1
            .Visible = True
        End With
        setNotifyText_NowPort()

    End Sub

    '================================================================================
    '   機能：ポート番号をタスクトレイに表示
    '   引数：なし
    '   戻値：なし
    '   備考：なし
    '================================================================================
    Private Sub setNotifyText_NowPort()
        ' The tooltip is the title, a line break, then the port label and p_ServerPortString.
        Call setNotifyText(My.Resources.IDS_FRM_MAIN_TITLE & vbCrLf & My.Resources.IDS_STRING_NOTIFY_PORTNO & p_ServerPortString)
    End Sub

    '================================================================================
    '   機能：タスクトレイのテキスト設定
    '   引数：文字列
    '   戻値：なし
    '   備考：なし
    '================================================================================
    Private Sub setNotifyText(ByVal sText As String)

        ' Windows Forms throws when NotifyIcon text exceeds its length limit, so the title and
        ' port string together must stay short.
        NotifyIcon1.Text = sText

    End Sub

    '================================================================================
    '   機能：タスクトレイコンテキストメニュー・最後処理
    '   引数：なし
    '   戻値：なし
    '   備考：なし
    '================================================================================
    Private Sub cmMnuExit_Click(sender As Object, e As EventArgs) Handles cmMnuExit.Click
        ' Same exit path as mnuExit_Click: the flag makes frmMain_FormClosing let the close
        ' through.
        p_blnClosing = True
        Me.Close()
    End Sub

    '================================================================================
    '   機能：タスクトレイコンテキストメニュー・表示処理
    '   引数：なし
    '   戻値：なし
    '   備考：なし
    '================================================================================
    Private Sub cnMnuDisp_Click(sender As Object, e As EventArgs) Handles cnMnuDisp.Click
        ' This item is visible only in the debug modes set in subSetControlText.
        Call DispTraytoForm()
    End Sub

    '================================================================================
    '   機能：タスクトレイコンテキストメニュー・表示処理
    '   引数：なし
    '   戻値：なし
    '   備考：なし
    '================================================================================
    Private Sub cnMnuVer_Click(sender As Object, e As EventArgs) Handles cnMnuVer.Click
        ' Same as mnuVer_Click: a modeless About window owned by this form.
        Dim aboutFrm As New frmAbout
        aboutFrm.Show(Me)
        aboutFrm = Nothing
    End Sub

    '================================================================================
    '   機能：タスクトレイアイコンダブルメニュー処理
    '   引数：なし
    '   戻値：なし
    '   備考：なし
    '================================================================================
    Private Sub NotifyIcon1_DoubleClick(sender As Object, e As EventArgs) Handles NotifyIcon1.DoubleClick
    End Sub

    '================================================================================
    '   機能：表示処理
    '   引数：なし
    '   戻値：なし
    '   備考：なし
    '================================================================================
    Private Sub DispTraytoForm()
        ' Brings the window back from the tray with a taskbar entry, visible and at normal size;
        ' setting ShowInTaskbar can raise Load again, and frmMain_Load returns early on that
        ' repeat.
        If Me.ShowInTaskbar = False Then
            Me.ShowInTaskbar = True
        End If
        Me.Visible = True
        Me.WindowState = FormWindowState.Normal

        ' Anchors the TreeView to all four edges so it resizes with the window.
        If TreeView1.Anchor <> (AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right) Then
            TreeView1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        End If
    End Sub


End Class
