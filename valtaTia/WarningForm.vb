''' <summary>
''' Tells the user that the PC Suite 1.x installation was backed up to "iPhone PC Suite 1.x" and
''' removed before the upgrade.
''' </summary>
Public Class WarningForm

    Private Sub WarningForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = Language.GetString("Message.Info")
        lblWarning.Text = Language.GetString("Message.BackupV1Finish")
        btn_OK.Text = Language.GetString("Button.OK")
    End Sub
End Class
