''' <summary>
''' Main window: loads the settings (fncAppInit) before its controls are made, so that the chosen
''' UI language applies to them, shows the loaded settings, and saves them (fncAppExit) on close.
''' </summary>
Public Class frmMain

    Private m_blnInit As Boolean

    Public Sub New()
        '---------- アプリケーションの初期化（言語の選択を含むため、コントロールの作成前に行う）
        m_blnInit = mduCommon.fncAppInit()

        InitializeComponent()
        Me.Text = My.Resources.IDS_FORM_TITLE
    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If (Not m_blnInit) Then
            MsgBox(My.Resources.IDS_MSG_INIT_ERR_FILE, MsgBoxStyle.Critical)
            Me.Close()
            Exit Sub
        End If

        ' TextBoxEx wraps when Text is set, so it is set once the window has its size.
        txtSettings.Text = String.Format(My.Resources.IDS_SETTINGS, _
            p_ESMPath, p_SaveFolder, p_Smpl, p_OutSmpl, p_OutMode, p_OutAlarm_Checked, p_ServerPort, p_RecFolde_Checked, _
            p_UserString, p_No_Checked, p_StartNo, p_UserString2_Checked, p_UserString2, _
            p_StartTime_Checked, p_EndTime_Checked, p_StartTimeFormat, p_EndTimeFormat, _
            p_ProgramChecked, p_ProgramAction, p_LogStartTimeH, p_LogStartTimeM, p_LogTermH, p_LogTermM, _
            p_ErrValStr, p_NonValStr, p_HErrValStr, p_RecNo)
    End Sub

    Private Sub frmMain_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If m_blnInit Then Call mduCommon.fncAppExit()
    End Sub

End Class
