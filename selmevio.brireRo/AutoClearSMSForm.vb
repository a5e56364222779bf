' Deletes SMS messages dated within a chosen date range from the folders the user ticks, including
' their subfolders. A click on the clear button checks that at least one folder is ticked and asks
' for confirmation. It then counts the matching messages to size the progress bar, and deletes
' them in batches, advancing the bar. Afterwards it clears the parent SMS form's detail labels,
' reloads its list and closes. The two date pickers check each other and disable the clear button
' while the start date is later than the end date.
Imports System.Windows.Forms
Imports selmevio.ndWin32.ErrorControl
Imports selmevio.ndWin32


Partial Public Class AutoClearSMSForm
    Inherits GuiBaseForm

    ''' <summary>
    ''' SMS store given to the constructor; every folder lookup for counting and deleting goes
    ''' through it.
    ''' </summary>
    Private sms As WindowsMobile.SMS

    ''' <summary>
    ''' Parent form whose detail labels and list are refreshed after a clear finishes.
    ''' </summary>
    Private smsParentForm As SMSForm
    Public Sub New(ByRef smsForm As SMSForm, ByRef sms As WindowsMobile.SMS)

        InitializeComponent()
        Me.smsParentForm = smsForm
        Me.sms = sms

        Me.MaximizeBox = False
        ' The progress bar stays hidden until a confirmed clear starts.
        Me.NdProgressBar.Visible = False
    End Sub

    Protected Overrides Sub SetInterface()
        MyBase.SetInterface()
        chkDel.Text = MyResource.GetString("SMS.Folder.WasteBasket")
        chkDraft.Text = MyResource.GetString("SMS.Folder.Drafts")
        chkReceive.Text = MyResource.GetString("SMS.Folder.InBox")
        chkSend.Text = MyResource.GetString("SMS.Folder.OutBox")
        chkSent.Text = MyResource.GetString("SMS.Folder.SendMail")

        lblDateStart.Text = MyResource.GetString("SMS.Label.StartDate")
        lblDateEnd.Text = MyResource.GetString("SMS.Label.EndDate")

        btnClear.Text = MyResource.GetString("SMS.Button.AutoClear")

        GroupBoxTime.Text = MyResource.GetString("SMS.GroupBox.OrderTime")
        GroupBoxType.Text = MyResource.GetString("SMS.GroupBox.SMSType")

        Me.Text = MyResource.GetString("SMS.Form.AutoClear")

    End Sub
    Protected Overrides Sub SetSkinInterface()
        MyBase.SetSkinInterface()
        ' Sets the background image first so the region built by the resize handler below uses the
        ' new image.
        Me.ndGuiBackground = MyResourceDLL.GetImage("background_white_small")
        ' Calls the resize handler directly instead of waiting for a Resize event.
        AutoClearSMSForm_Resize(Me, New System.EventArgs)

    End Sub
    ''' <summary>
    ''' Counts before deleting so the progress bar Maximum equals the sum of the batch sizes delSMS
    ''' adds to Value.
    ''' </summary>
    Private Sub DelSMSByDate(ByVal startDate As Date, ByVal endDate As Date)
        Dim delTotal As Integer
        delTotal = GetDelSMSTotal(startDate, endDate)

        Me.NdProgressBar.Maximum = delTotal
        ' When nothing matches, no folder is visited, and the bar is shown full with Maximum and
        ' Value both set to 100.
        If delTotal = 0 Then
            NdProgressBar.Maximum = 100
            NdProgressBar.Value = 100
        Else


            ' Folders are visited in the same order as in GetDelSMSTotal: drafts, outbox, inbox,
            ' sent items, then deleted items.
            If chkDraft.Checked Then

                Dim smsFolder As WindowsMobile.SMSFolderItem = sms.GetFolder(WindowsMobile.SMSFolderMask.DRAFTS)
                delSMS(startDate, endDate, smsFolder)

            End If


            If chkSend.Checked Then

                Dim smsFolder As WindowsMobile.SMSFolderItem = sms.GetFolder(WindowsMobile.SMSFolderMask.OUTBOX)
                delSMS(startDate, endDate, smsFolder)

            End If

            If chkReceive.Checked Then
                Dim smsFolder As WindowsMobile.SMSFolderItem = sms.GetFolder(WindowsMobile.SMSFolderMask.INBOX)
                delSMS(startDate, endDate, smsFolder)

            End If

            If chkSent.Checked Then
                Dim smsFolder As WindowsMobile.SMSFolderItem = sms.GetFolder(WindowsMobile.SMSFolderMask.SENT_ITEMS)
                delSMS(startDate, endDate, smsFolder)

            End If

            If chkDel.Checked Then
                Dim smsFolder As WindowsMobile.SMSFolderItem = sms.GetFolder(WindowsMobile.SMSFolderMask.DELETED_ITEMS)
                delSMS(startDate, endDate, smsFolder)

            End If

        End If
    End Sub
    ''' <summary>
    ''' Collects the IDs of in-range messages and deletes them in batches of deleteItemsNum. For
    ''' example, 60 matches give deletes of 25 and 25 inside the loop, then 10 after it.
    ''' </summary>
    Private Sub delSMS(ByVal startDate As Date, ByVal endDate As Date, ByVal smsFolder As WindowsMobile.SMSFolderItem)
        Dim SMSIDList As List(Of Byte()) = New List(Of Byte())
        Dim deleteItemsNum As Integer = 25
        Dim totalNum As Integer = 0
        For Each sms As WindowsMobile.SMSItem In smsFolder.SMSList
            ' Both bounds compare only the date part and are inclusive, matching GetSMSCount, so
            ' the progress total and the deleted count agree.
            If sms.DateTime.Date.CompareTo(startDate.Date) >= 0 Then
                If sms.DateTime.Date.CompareTo(endDate.Date) <= 0 Then
                    SMSIDList.Add(sms.ID)
                    If SMSIDList.Count >= deleteItemsNum Then
                        WindowsMobile.SMS.Delete(smsFolder.ID, SMSIDList)
                        ' Value grows by the batch size, so it reaches Maximum after the last
                        ' folder's final batch.
                        Me.NdProgressBar.Value += SMSIDList.Count
                        smsFolder.SMSList = Nothing


                        ' The work runs on the UI thread, so DoEvents lets the progress bar
                        ' repaint between batches; the caller has disabled the form during this.
                        System.Windows.Forms.Application.DoEvents()
                        SMSIDList.Clear()

                    End If
                End If
            End If

        Next

        ' Deletes the remainder smaller than a full batch that the loop left behind.
        If SMSIDList.Count > 0 Then

            WindowsMobile.SMS.Delete(smsFolder.ID, SMSIDList)
            Me.NdProgressBar.Value += SMSIDList.Count
            smsFolder.SMSList = Nothing


            System.Windows.Forms.Application.DoEvents()
            SMSIDList.Clear()


        End If


        ' Recurses into subfolders, which GetSMSCount also counts, so nested messages are included
        ' in the total.
        If smsFolder.SubFolderList.Count > 0 Then

            For Each subFolder As WindowsMobile.SMSFolderItem In smsFolder.SubFolderList
                delSMS(startDate, endDate, subFolder)

            Next
        End If

    End Sub

    ''' <summary>
    ''' Runs only when at least one folder box is ticked and the user answers Yes; otherwise nothing
    ''' is deleted.
    ''' </summary>
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnClear.Click

        If (chkDel.Checked = False) AndAlso _
            (chkDraft.Checked = False) AndAlso _
            (chkReceive.Checked = False) AndAlso _
            (chkSend.Checked = False) AndAlso _
            (chkSent.Checked = False) Then
            MessageBox.Show(MyResource.GetString("SMS.Infomation.ChooseSMSType"))


            Return
        End If


        If DialogResult.Yes = MessageBox.Show(MyResource.GetString("SMS.Infomation.ClearConfirm"), _
                            MyResource.GetString("Information"), _
                            MessageBoxButtons.YesNo, _
                             MessageBoxIcon.Information) Then
            ' The form stays disabled for the whole deletion and is re-enabled before the success
            ' message.
            Me.Enabled = False
            Me.NdProgressBar.Visible = True

            DelSMSByDate(DateTimePickerStart.Value, DateTimePickerEnd.Value)
            Me.Enabled = True

            MessageBox.Show(MyResource.GetString("SMS.Infomation.ClearSuccess"))
            Me.NdProgressBar.Visible = False


            ' Blanks the parent's detail labels, then reloads its list so it reflects the
            ' deletions.
            Me.smsParentForm.lbContent.Text = ""
            Me.smsParentForm.lbTime.Text = ""
            Me.smsParentForm.lbContact.Text = ""
            Me.smsParentForm.LoadList(True)
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Compares date parts only, so equal days are allowed.
    ''' </summary>
    Private Sub DateTimePickerStart_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles DateTimePickerStart.ValueChanged


        If DateTimePickerStart.Value.Date.CompareTo(DateTimePickerEnd.Value.Date) > 0 Then
            ' Start later than end: the error is shown on the start picker and clearing is
            ' blocked.
            ErrorProvider1.SetError(DirectCast(sender, Control), MyResource.GetString("SMS.ErrorProvider.StartLaterEnd"))
            Me.btnClear.Enabled = False
        Else
            ErrorProvider1.SetError(DirectCast(sender, Control), "")
            ' Also clears any error left on the end picker by its own handler, since the pair is
            ' now valid.
            ErrorProvider1.SetError(DateTimePickerEnd, "")
            Me.btnClear.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Mirror of the start-picker check, with the error placed on the end picker.
    ''' </summary>
    Private Sub DateTimePickerEnd_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles DateTimePickerEnd.ValueChanged


        If DateTimePickerEnd.Value.Date.CompareTo(DateTimePickerStart.Value.Date) < 0 Then
            ErrorProvider1.SetError(DirectCast(sender, Control), MyResource.GetString("SMS.ErrorProvider.EndlitterStart"))
            Me.btnClear.Enabled = False
        Else
            ErrorProvider1.SetError(DirectCast(sender, Control), "")
            ' Clears any stale error on the start picker once the range is valid again.
            ErrorProvider1.SetError(DateTimePickerStart, "")
            Me.btnClear.Enabled = True
        End If
    End Sub


    ''' <summary>
    ''' Sets the same enabled state on both pickers, all five folder boxes and the clear button.
    ''' </summary>
    Private Sub EnabledControl(ByVal boolValue As Boolean)
        Me.DateTimePickerStart.Enabled = boolValue
        Me.DateTimePickerEnd.Enabled = boolValue
        Me.chkDel.Enabled = boolValue
        Me.chkDraft.Enabled = boolValue
        Me.chkReceive.Enabled = boolValue
        Me.chkSend.Enabled = boolValue
        Me.chkSent.Enabled = boolValue
        Me.btnClear.Enabled = boolValue


    End Sub

    ''' <summary>
    ''' Sums the in-range messages across the ticked folders by passing the same counter ByRef into
    ''' each GetSMSCount call.
    ''' </summary>
    Private Function GetDelSMSTotal(ByVal startDate As Date, ByVal endDate As Date) As Integer
        Dim count As Integer = 0
        If chkDraft.Checked Then

            Dim smsFolder As WindowsMobile.SMSFolderItem = sms.GetFolder(WindowsMobile.SMSFolderMask.DRAFTS)
            GetSMSCount(startDate, endDate, smsFolder, count)

        End If


        If chkSend.Checked Then

            Dim smsFolder As WindowsMobile.SMSFolderItem = sms.GetFolder(WindowsMobile.SMSFolderMask.OUTBOX)
            GetSMSCount(startDate, endDate, smsFolder, count)

        End If

        If chkReceive.Checked Then
            Dim smsFolder As WindowsMobile.SMSFolderItem = sms.GetFolder(WindowsMobile.SMSFolderMask.INBOX)
            GetSMSCount(startDate, endDate, smsFolder, count)

        End If

        If chkSent.Checked Then
            Dim smsFolder As WindowsMobile.SMSFolderItem = sms.GetFolder(WindowsMobile.SMSFolderMask.SENT_ITEMS)
            GetSMSCount(startDate, endDate, smsFolder, count)

        End If

        If chkDel.Checked Then
            Dim smsFolder As WindowsMobile.SMSFolderItem = sms.GetFolder(WindowsMobile.SMSFolderMask.DELETED_ITEMS)
            GetSMSCount(startDate, endDate, smsFolder, count)

        End If

        Return count
    End Function

    ''' <summary>
    ''' Adds to count rather than returning a value, so results accumulate across folders and
    ''' recursive subfolder calls.
    ''' </summary>
    Private Sub GetSMSCount(ByVal startDate As Date, ByVal endDate As Date, ByVal smsFolder As WindowsMobile.SMSFolderItem, ByRef count As Integer)

        For Each sms As WindowsMobile.SMSItem In smsFolder.SMSList
            ' Time of day is dropped: with start the 3rd and end the 5th, a message at 23:59 on
            ' the 5th is counted.
            If sms.DateTime.Date.CompareTo(startDate.Date) >= 0 Then
                If sms.DateTime.Date.CompareTo(endDate.Date) <= 0 Then
                    count += 1
                End If
            End If

        Next
        If smsFolder.SubFolderList.Count > 0 Then

            For Each subFolder As WindowsMobile.SMSFolderItem In smsFolder.SubFolderList
                GetSMSCount(startDate, endDate, subFolder, count)

            Next
        End If
    End Sub

    Private Sub AutoClearSMSForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Rebuilds the form's window region from the background image whenever the size changes.
        ndWin32.BitmapRegion.CreateControlRegion(Me, ndGuiBackground)

    End Sub

End Class
