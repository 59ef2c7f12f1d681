''' <summary>
''' A modal dialog for editing a port number: the constructor stores the incoming value, Load
''' applies localized captions and shared font settings and then shows the value, and OK writes the
''' box's text back into m_ipPort and closes with DialogResult.OK. Cancel closes with
''' DialogResult.Cancel and leaves m_ipPort as it was given. While the box is being left, Validating
''' keeps the focus there until the text parses as a whole number from 0 to 65535, and shows the
''' reason in lblAlert.
''' </summary>
Public Class frmSetServer
    ''' <summary>
    ''' Public so it can be read once the dialog has closed; it holds the constructor's value until
    ''' OK overwrites it with the converted box text.
    ''' </summary>
    Public m_ipPort As UInteger

    Public Sub New(ByVal ipPort_work As UInteger)
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Stored before Load runs, so SetDispServer has a value to show.
        m_ipPort = ipPort_work
        
    End Sub

    '-----------------------------------------------------------------------
    '   frmSetServer_Load
    '       Formロード時処理    
    '   Pending
    '   
    '   
    '-----------------------------------------------------------------------
    Private Sub frmSetServer_Load(ByVal sender As Object, _
                                ByVal e As System.EventArgs) _
                                Handles Me.Load

        '画面情報設定
        subSetControlText()

        ' Runs after the captions are set, so the box opens showing the incoming port.
        SetDispServer()
    End Sub

    '-----------------------------------------------------------------------
    '   subSetControlText
    '       Formのコントロール初期設定処理      
    '   Pending
    '   
    '   
    '-----------------------------------------------------------------------
    Private Sub subSetControlText()
        With Me
            'タイトル設定
            .Text = My.Resources.IDS_FRM_SETSERVER_TITLE
            ' Each control gets its own new Font built from p_FontName, p_FontSize and
            ' p_FontGdiChar, which are declared outside this class.
            .Font = New Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)

            .grpIPPort.Text = My.Resources.IDS_FRM_SETSERVER_GRP_IPPORT
            .grpIPPort.Font = New Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)

            .lblIPPort.Text = My.Resources.IDS_FRM_SETSERVER_LBL_IPPORT
            .lblIPPort.Font = New Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)

            .btnOK.Text = My.Resources.IDS_FRM_SETSERVER_BTN_OK
            .btnOK.Font = New Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)

            .btnCansel.Text = My.Resources.IDS_FRM_SETSERVER_BTN_CANSEL
            .btnCansel.Font = New Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)

            ' Starts empty; in this class only ShowErr puts text here.
            .lblAlert.Text = ""
            .lblAlert.Font = New Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)

            .txtIPPort.Font = New Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)

        End With


    End Sub

    '-----------------------------------------------------------------------
    '   SetDispServer
    '       ポートを表示に反映    
    '   Pending
    '   
    '   
    '-----------------------------------------------------------------------
    Private Sub SetDispServer()
        ' The UInteger is converted to text implicitly, e.g. 8080 becomes "8080".
        txtIPPort.Text = m_ipPort
    End Sub

    '-----------------------------------------------------------------------
    '   btnOK_Click
    '       OKクリック時処理
    '   Pending
    '   
    '   
    '-----------------------------------------------------------------------
    Private Sub btnOK_Click(ByVal sender As System.Object _
                            , ByVal e As System.EventArgs _
                            ) Handles btnOK.Click

        '内部設定
        m_ipPort = txtIPPort.Text


        '復帰値設定
        Me.DialogResult = Windows.Forms.DialogResult.OK

        ' DialogResult is set before closing so ShowDialog returns OK to the caller.
        Me.Close()
    End Sub

    '-----------------------------------------------------------------------
    '   btnCansel_Click
    '       キャンセルクリック時処理
    '   Pending
    '   
    '   
    '-----------------------------------------------------------------------
    Private Sub btnCansel_Click(ByVal sender As System.Object _
                            , ByVal e As System.EventArgs _
                            ) Handles btnCansel.Click


        '復帰値設定
        Me.DialogResult = Windows.Forms.DialogResult.Cancel

        Me.Close()
    End Sub

#Region "Scrutiny"

    ''' <summary>
    ''' Selecting the whole text on focus means typing replaces the old port; sender is used
    ''' late-bound as the text box.
    ''' </summary>
    Private Sub txtIPPort_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtIPPort.GotFocus
        'テキスト全体を選択状態とする
        sender.Select(0, sender.TextLength)
    End Sub

    ''' <summary>
    ''' Rejects the edit by setting e.Cancel through ShowErr, which holds the focus in the box until
    ''' the value is fixed.
    ''' </summary>
    Private Sub txtIPPort_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtIPPort.Validating

        'キャンセルキー押下時、バリデーションチェックを行わない
        Dim wMax As Long = 65535
        Dim wMin As Long = 0

        Dim sErr As String

        ' Cleared first, so an earlier error does not remain once the text is accepted.
        lblAlert.Text = "" 'エラー表示ラベル初期化

        ' While the text box is still the form's active control, the check is skipped and the
        ' alert stays cleared.
        If Me.ActiveControl Is sender Then Exit Sub

        Try
            ' The parse acts only as a format check. "abc" raises FormatException and
            ' "99999999999" raises OverflowException; "70000" or "-1" parse and reach the range
            ' check.
            Dim temp As Integer = Integer.Parse(sender.Text)

            '2バイト値
            If Me.ChkRange(sender.text, wMax, wMin) <> True Then

                ' The resource text receives vbCrLf, the minimum and the maximum as its format
                ' arguments.
                sErr = String.Format( _
                                         My.Resources.IDS_MSG_ERR_RANGE, _
                                         vbCrLf, _
                                         wMin, _
                                         wMax)

                ShowErr(sender, e, sErr)
            End If

        Catch ex As System.ApplicationException

            ' An ApplicationException's own message is shown unchanged.
            sErr = ex.Message
            ShowErr(sender, e, sErr)
        Catch ex As System.OverflowException

            ' A number too large for Integer gets the same range message as one that fits Integer
            ' but exceeds 65535.
            sErr = String.Format( _
                                     My.Resources.IDS_MSG_ERR_RANGE, _
                                     vbCrLf, _
                                     wMin, _
                                     wMax)
            ShowErr(sender, e, sErr)
        Catch ex As System.FormatException

            ' Non-numeric or empty text, e.g. "12a", gets the numeric-input message.
            sErr = My.Resources.IDS_MSG_ERR_NUM
            ShowErr(sender, e, sErr)

        End Try

    End Sub

    '-----------------------------------------------------------------------
    '   Function: ChkRange(ByVal Val As Long, ByVal Max As Long, ByVal Min As Long) As Boolean
    '
    '   概要: 範囲チェック
    '
    '   詳細: 
    '
    '           戻り値:
    '                   True    : 範囲内
    '                   False   : 範囲外
    '
    '   Pending:
    '           
    '           
    '-----------------------------------------------------------------------
    Private Function ChkRange(ByVal Val As Long, ByVal Max As Long, ByVal Min As Long) As Boolean
        Dim sts As Boolean = False

        ' Both bounds are inclusive: 0 and 65535 pass, while 65536 and -1 fail.
        If Val >= Min And Val <= Max Then
            sts = True
        End If

        ChkRange = sts
    End Function

    '-----------------------------------------------------------------------
    '   Sub: ShowErr(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs, ByVal msg As String)
    '
    '   概要: エラー表示処理  
    '
    '   詳細: 
    '
    '   Pending:
    '           
    '           
    '-----------------------------------------------------------------------
    Private Sub ShowErr(ByVal sender As Object, _
                        ByVal e As System.ComponentModel.CancelEventArgs, _
                        ByVal msg As String)

        ' Cancelling the Validating event keeps the focus in the text box until the input is
        ' valid.
        e.Cancel = True     ' to continue editing
        lblAlert.Text = msg

        '全選択
        sender.Select(0, sender.TextLength)

    End Sub

#End Region

End Class
