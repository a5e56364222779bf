Imports selmevio.brireRo
Imports WindowsMobile

''' <summary>
''' The new-message toast (008 NewSMS) for messages arriving on a copy of the sample phone.
''' </summary>
Public Class NewSmsTests
    Implements IDisposable

    ''' <summary>
    ''' Each test connects its own phone, and Dispose disconnects it.
    ''' </summary>
    Private ReadOnly phone As String = Connect()

    Public Sub Dispose() Implements IDisposable.Dispose
        Disconnect(phone)
    End Sub

    ''' <summary>A message arrives on the phone; the toast gets it as the program passes it on.</summary>
    Private Function Arrive(ByVal from As String, ByVal body As String) As SMSItem
        Stubs.Phone.Phone.ReceiveSms(from, body)
        ' The message just received is expected to be the last one in the Inbox.
        Return Messages("Inbox").Last()
    End Function

    Private Shared Function Text(ByVal toast As NewSMS, ByVal name As String) As String
        Return CType(Part(toast, name), Control).Text
    End Function

    <Fact>
    Public Sub ToastShowsTheMessagesInTheScreenCornerOneAtATime()
        Dim toast As New NewSMS()
        toast.AddSMS(Arrive("13912345678", "Are you coming?"))
        toast.AddSMS(Arrive("10086", "Your balance is 20.00."))
        Open(toast)
        Dim area As Rectangle = Screen.PrimaryScreen.WorkingArea
        ' The toast sits at the bottom-right of the working area. Its title shows the known
        ' contact name with the number in brackets, or the number alone.
        Assert.Equal(New Point(area.Width - toast.Width, area.Height - toast.Height), toast.Location)
        Assert.Equal("Wang, Li(13912345678)", Text(toast, "lbl_Title"))
        Assert.Equal("Are you coming?", Text(toast, "txt_SMS"))
        Assert.Equal("1/2", Text(toast, "lbl_Status"))
        ' The status shows position and total, such as 1/2. Prev is disabled on the first message
        ' and Next on the last.
        Assert.False(CType(Part(toast, "btn_Prev"), Control).Enabled)

        Click(CType(Part(toast, "btn_Next"), Control))
        Assert.Equal("10086", Text(toast, "lbl_Title"))
        Assert.Equal("2/2", Text(toast, "lbl_Status"))
        Assert.False(CType(Part(toast, "btn_Next"), Control).Enabled)
        Click(CType(Part(toast, "btn_Prev"), Control))
        Assert.Equal("1/2", Text(toast, "lbl_Status"))
    End Sub

    <Fact>
    Public Sub ReplyMarksTheMessageReadAndOpensOrReusesTheComposer()
        Dim toast As NewSMS = Open(New NewSMS())
        toast.AddSMS(Arrive("+8613912345678", "Are you coming?"))
        Click(CType(Part(toast, "btn_Reply"), Control))
        Assert.True(Messages("Inbox").Last().IsRead)
        Dim composer As SendSMSForm = OpenSendForms().Single()
        ' The composer gets the number without the +86 prefix, so "+8613912345678" becomes
        ' "13912345678", and the message body appears in its history.
        Assert.Equal({"13912345678"}, composer.GetNumberArray())
        Assert.Contains("Are you coming?", composer.txt_History.Text)

        toast.AddSMS(Arrive("13912345678", "I am at the door."))
        Click(CType(Part(toast, "btn_Next"), Control))
        Click(CType(Part(toast, "btn_Reply"), Control))
        ' A second reply to the same number reuses the open composer and appends the new message
        ' to its history.
        Assert.Same(composer, OpenSendForms().Single())
        Assert.Contains("I am at the door.", composer.txt_History.Text)
    End Sub
End Class
