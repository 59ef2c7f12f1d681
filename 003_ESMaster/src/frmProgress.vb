''' <summary>
''' Progress window of the recorder commands (clsMeasure.StartRec/StopRec). Those run on the TCP
''' server thread, so every member hands its work to this form's own thread.
''' </summary>
Public Class frmProgress
    Inherits System.Windows.Forms.Form

    Private pgbProgress As New ProgressBar
    Private WithEvents btnCansel As New Button
    Private m_Cancel As Boolean = False

    Public Sub New()
        Me.Text = My.Resources.IDS_FRM_PROGRESS_TITLE
        Me.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.ControlBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ClientSize = New Size(300, 84)
        pgbProgress.SetBounds(12, 12, 276, 20)
        btnCansel.SetBounds(208, 42, 80, 30)
        btnCansel.Text = My.Resources.IDS_FRM_PROGRESS_BTN_CANSEL
        Me.Controls.Add(pgbProgress)
        Me.Controls.Add(btnCansel)
    End Sub

    Public Sub SetProgress(ByVal percent As Integer)
        If Me.InvokeRequired Then
            Me.Invoke(New Action(Of Integer)(AddressOf SetProgress), percent)
            Exit Sub
        End If
        pgbProgress.Value = Math.Max(0, Math.Min(100, percent))
    End Sub

    ''' <summary>Showing the window starts a new operation, so it clears an earlier cancel.</summary>
    Public Sub SetVisible(ByVal visible As Boolean)
        If Me.InvokeRequired Then
            Me.Invoke(New Action(Of Boolean)(AddressOf SetVisible), visible)
            Exit Sub
        End If
        If visible Then m_Cancel = False
        Me.Visible = visible
    End Sub

    Public Function IsCancel() As Boolean
        Return m_Cancel
    End Function

    Private Sub btnCansel_Click(sender As Object, e As EventArgs) Handles btnCansel.Click
        m_Cancel = True
    End Sub

End Class
