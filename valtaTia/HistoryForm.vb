''' <summary>
''' Shows the release notes of the upgrade just installed: .rtf and .txt as text, .htm and .html
''' as a web page.
''' </summary>
Public Class HistoryForm

    Public Sub LoadHistory(ByVal path As String)
        Select Case IO.Path.GetExtension(path).ToLower
            Case ".rtf"
                rtbHistory.LoadFile(path, System.Windows.Forms.RichTextBoxStreamType.RichText)
            Case ".htm", ".html"
                rtbHistory.Visible = False
                wbHistory.Visible = True
                wbHistory.Navigate(path)
            Case Else
                rtbHistory.Text = IO.File.ReadAllText(path, Common.CheckEncoding(path))
        End Select
    End Sub

    Private Sub HistoryForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = Language.GetString("Form.Title.History")
        btn_OK.Text = Language.GetString("Button.OK")
    End Sub
End Class
