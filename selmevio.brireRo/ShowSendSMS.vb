' Opens the SMS sending form for one number, a list of numbers or prefilled content. Replying to a
' single number first searches the open forms for one that already has that number among its
' selected items, and brings that form forward instead of showing a new one.
Imports PriviZo.SDK.Utility

Public Module ShowSendSMS

    Public Sub Reply(ByVal StrNumber As String)
        Dim objForm As Object = Nothing
        Dim frmSendSMS As selmevio.brireRo.SendSMSForm = New selmevio.brireRo.SendSMSForm
        If frmSendSMS IsNot Nothing Then
            Dim f As Form

            For Each f In Application.OpenForms
                If f.Name = frmSendSMS.Name Then
                    ' The given number and each item's Tag go through the same PhoneNumberFormat
                    ' call before the equality check.
                    Dim strPhoneNumber As String = PriviZo.SDK.Utility.Common2.PhoneNumberFormat(StrNumber)

                    For Each item As ListViewItem In DirectCast(f, selmevio.brireRo.SendSMSForm).lvwSelect.Items
                        Dim strTmp As String = PriviZo.SDK.Utility.Common2.PhoneNumberFormat(CStr(item.Tag))

                        If (strPhoneNumber.Equals(strTmp)) Then

                            frmSendSMS = DirectCast(f, selmevio.brireRo.SendSMSForm)
                            ' A minimized match is restored before it is activated, and Exit Sub
                            ' stops the new form from being shown.
                            If frmSendSMS.WindowState = FormWindowState.Minimized Then
                                frmSendSMS.WindowState = FormWindowState.Normal
                            End If
                            frmSendSMS.Activate()
                            Exit Sub
                        End If
                    Next
                End If
            Next
        End If

        ' This line is reached only when no open form lists the number, so the new form opens with
        ' that number and empty content.
        frmSendSMS.Show(StrNumber, "")

    End Sub

    Public Sub Reply(ByVal StrNumberList As List(Of String))
        Dim objForm As Object = Nothing
        Dim frmSendSMS As selmevio.brireRo.SendSMSForm = New selmevio.brireRo.SendSMSForm
        For Each StrNumber As String In StrNumberList
            ' Show is called on the same form instance once for each number, in list order.
            frmSendSMS.Show(StrNumber, "")
        Next
    End Sub

    Public Sub SendTo(ByVal StrContent As String)
        Dim frmSendSMS As selmevio.brireRo.SendSMSForm = New selmevio.brireRo.SendSMSForm
        ' The new form opens with no number and the given content, which is the same as ShowForm.
        frmSendSMS.Show("", StrContent)
    End Sub
    Public Sub ShowForm(ByVal StrContent As String)
        Dim frmSendSMS As selmevio.brireRo.SendSMSForm = New selmevio.brireRo.SendSMSForm
        frmSendSMS.Show("", StrContent)
    End Sub

End Module
