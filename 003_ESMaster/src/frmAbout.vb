''' <summary>
''' Version box: the program's title and assembly version.
''' </summary>
Public Class frmAbout
    Inherits System.Windows.Forms.Form

    Private lblTitle As New Label
    Private lblVersion As New Label
    Private WithEvents btnOK As New Button

    Public Sub New()
        Me.Text = My.Resources.IDS_FRM_ABOUT_TITLE
        ' The font comes from the shared settings p_FontName, p_FontSize and p_FontGdiChar, so
        ' they must be set before this form is constructed.
        Me.Font = New System.Drawing.Font(p_FontName, p_FontSize, FontStyle.Regular, GraphicsUnit.Point, p_FontGdiChar)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ClientSize = New Size(260, 104)
        lblTitle.SetBounds(12, 10, 236, 22)
        lblTitle.Text = My.Resources.IDS_FRM_MAIN_TITLE
        lblVersion.SetBounds(12, 34, 236, 22)
        lblVersion.Text = My.Resources.IDS_FRM_ABOUT_VERSION & My.Application.Info.Version.ToString
        btnOK.SetBounds(168, 62, 80, 30)
        btnOK.Text = My.Resources.IDS_FRM_ABOUT_BTN_OK
        Me.Controls.Add(lblTitle)
        Me.Controls.Add(lblVersion)
        Me.Controls.Add(btnOK)
        ' With btnOK as the AcceptButton, pressing Enter clicks it, and btnOK_Click then closes
        ' the box.
        Me.AcceptButton = btnOK
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

End Class
