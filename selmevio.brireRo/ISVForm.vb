' Loads a web page into a browser control when the form opens. While the page loads, the second
' layout row becomes a 23-pixel status strip showing the address and a progress bar.
Imports selmevio.ndWin32

Public Class ISVForm

    Private Sub wbWebSite_ProgressChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserProgressChangedEventArgs) Handles wbWebSite.ProgressChanged

        ' A maximum of zero or less means there is nothing to show, so the status row is collapsed
        ' to zero height.
        If Not e.MaximumProgress > 0 Then
            Me.ndLayout.RowStyles(1).SizeType = SizeType.Absolute
            Me.ndLayout.RowStyles(1).Height = 0
            Return
        End If

        If Not e.CurrentProgress >= 0 Then
            Return
        End If
        Me.ndLayout.RowStyles(1).SizeType = SizeType.Absolute
        Me.ndLayout.RowStyles(1).Height = 23
        Me.lbl_info.Text = Resource.GetInstance().GetString("Application.Label.VisitingWeb")

        If sender.Url IsNot Nothing Then
            Me.lbl_info.Text += sender.Url.ToString()
        End If

        Me.prgSingle.Maximum = e.MaximumProgress
        Me.prgSingle.Value = e.CurrentProgress

    End Sub

    Private Sub ISVForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The current language code replaces {0} before navigating, and the page load then raises
        ' the progress events handled above.
        Dim adUrl As String = "http://upload.example/?net=mini&app=isv&controller=index&lang={0}&frmmain=mini_isv_uploadsoft_index,phone_wm"
        Me.wbWebSite.Navigate(String.Format(adUrl, Resource.GetInstance().CurrentLang))
    End Sub

End Class
