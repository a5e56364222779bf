' Shows incoming SMS messages in a popup that fades in at the bottom-right of the working area,
' lets the user page through them, and fades out and closes when its timer ticks. On load it
' claims the lowest free integer key in the shared MessageformHashtable, and it removes that key
' when it fades out or closes. AddSMS appends a message, and RefreshStatus redraws the counter,
' title and body from the 1-based mintIndex. Hovering over the form or its controls stops the
' timer, and leaving restarts it. Reply marks the message read, then either hands it to an open
' SendSMSForm whose numbers contain the sender or opens a new one.
Imports selmevio.ndWin32
Public Class NewSMS

    Private smsList As New List(Of WindowsMobile.SMSItem)
    ''' <summary>
    ''' 1-based position of the shown message; RefreshStatus clamps it to the range
    ''' 1..smsList.Count, or to 0 when the list is empty.
    ''' </summary>
    Private mintIndex As Integer = 1
    ''' <summary>
    ''' Table shared by popups, keyed by slot index; each instance stores itself under scrollIndex
    ''' while it is open.
    ''' </summary>
    Private messageForm As Hashtable = MyResource.MessageformHashtable
    Private scrollIndex As Integer = 0
    Protected Overrides Sub InitControls()
        MyBase.InitControls()

        MyBase.SetButton = False
    End Sub
    Protected Overrides Sub SetInterface()
        MyBase.SetInterface()

        Me.Text = MyResource.GetString("NewSMS.Text")

        Me.btn_Prev.LabelText = MyResource.GetString("NewSMS.Button.Pre")
        Me.btn_Next.LabelText = MyResource.GetString("NewSMS.Button.Next")
        Me.btn_Reply.LabelText = MyResource.GetString("NewSMS.Button.Reply")
    End Sub

    Protected Overrides Sub SetSkinInterface()
        MyBase.SetSkinInterface()

        ndGuiBackground = MyResourceDLL.GetImage("bgr_msg")


        With btn_Reply
            .MouseLeaveImage = MyResourceDLL.GetImage("buttonSmall")
            .MouseDownImage = MyResourceDLL.GetImage("buttonSmall_d")
            .MouseHoverImage = MyResourceDLL.GetImage("buttonSmall_h")
        End With

        ' Rebuilds the window region from the background image that was just loaded.
        Form_Resize(Me, New EventArgs)
    End Sub

    Protected Overrides Sub BeforeFormShow()
        MyBase.BeforeFormShow()

        btn_close.Location = New Point(Me.Width - btn_close.Width - 8, 0)
    End Sub
    Private Sub NewSMS_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.ShowInTaskbar = False
        Me.TopMost = True
        btn_close.Enabled = False
        ' Starts almost transparent, so Show() does not flash the form at full opacity before the
        ' fade-in.
        Me.Opacity = 0.01

        Me.Show()
        ' Finds the lowest unused key, e.g. with keys 0 and 2 taken, i stops at 1.
        Dim i As Int32 = 0
        While True
            If messageForm.Contains(i) = False Then
                scrollIndex = i
                messageForm.Add(scrollIndex, Me)
                Exit While
            End If
            i = i + 1
        End While

        Me.Location = New Point(My.Computer.Screen.WorkingArea.Width - Me.Width, My.Computer.Screen.WorkingArea.Height - Me.Height)

        Try
            ' The fade-in takes about 99 steps of 0.01 with a 10 ms sleep each, roughly one
            ' second. DoEvents keeps the form painting, and the IsDisposed check leaves if the
            ' form was closed mid-fade.
            Do While Me.Opacity < 1
                If Me.IsDisposed = True Then Exit Sub

                Me.Opacity += 0.01
                System.Threading.Thread.Sleep(10)
                Application.DoEvents()
            Loop
        Catch ex As Exception

        End Try


        Me.Opacity = 1
        btn_close.Enabled = True
        Application.DoEvents()
        ' The dismissal countdown starts only once the form is fully visible.
        Timer.Start()

    End Sub

    Public Sub ClearSMSCollection()
        smsList.Clear()
    End Sub
    Public Sub AddSMS(ByVal tel As String, ByVal sendtime As String, ByVal content As String)

    End Sub
    Public Sub AddSMS(ByVal item As WindowsMobile.SMSItem)
        smsList.Add(item)
        RefreshStatus()
    End Sub

    Public ReadOnly Property SMSCounts() As Integer
        Get
            Return smsList.Count
        End Get
    End Property
    Private Sub RefreshStatus()
        Dim tag As String

        btn_Prev.Enabled = True
        btn_Next.Enabled = True
        ' With an empty list, mintIndex becomes 0, both buttons are disabled and the status reads
        ' "0/0".
        If mintIndex >= smsList.Count Then
            mintIndex = smsList.Count
            btn_Next.Enabled = False
        End If
        If mintIndex <= 1 Then

            btn_Prev.Enabled = False
        End If
        lbl_Status.Text = mintIndex & "/" & smsList.Count

        ' A message with no address, or an empty list, leaves tag empty instead of throwing.
        Try
            tag = smsList.Item(mintIndex - 1).PhoneAddress.Item(0)
        Catch ex As Exception
            tag = ""
        End Try


        If smsList.Count > 0 Then
            Dim phonenumber As String = tag
            ' If the contact name equals the number, the number is shown once; otherwise the title
            ' reads "Name(number)".
            If smsList(mintIndex - 1).PhoneName = phonenumber Then
                lbl_Title.Text = phonenumber
            Else

                lbl_Title.Text = smsList(mintIndex - 1).PhoneName & "(" & phonenumber & ")"
            End If
            lbl_Title.Tag = tag
            txt_SMS.Text = smsList(mintIndex - 1).MessageBody

        End If

        ' Restarting resets the countdown, so a newly added or newly navigated message gets a full
        ' interval.
        If Timer.Enabled = True Then
            Timer.Stop()
            Timer.Start()
        End If
    End Sub


    Private Sub NewSMS_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        messageForm.Remove(scrollIndex)
    End Sub

    Private Sub NewSMS_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter, txt_SMS.MouseEnter, btn_Prev.MouseEnter, btn_Next.MouseEnter, btn_Reply.MouseEnter, lbl_Status.MouseEnter, lbl_Title.MouseEnter
        Timer.Stop()
    End Sub

    Private Sub NewSMS_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseLeave, txt_SMS.MouseLeave, btn_Prev.MouseLeave, btn_Next.MouseLeave, btn_Reply.MouseLeave, lbl_Status.MouseLeave, lbl_Title.MouseLeave
        Timer.Start()
    End Sub

    Private Sub Timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer.Tick
        btn_close.Enabled = False
        ' The fade-out uses 1 ms sleeps and closes only after opacity reaches 0.
        Do While Me.Opacity > 0

            If Me.IsDisposed = True Then Exit Sub

            Me.Opacity -= 0.01
            System.Threading.Thread.Sleep(1)

            Application.DoEvents()
        Loop

        ' Hashtable.Remove ignores an absent key, so the later removal in FormClosed does nothing.
        messageForm.Remove(scrollIndex)
        Me.Close()

    End Sub


    Private Sub btn_Prev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Prev.Click
        mintIndex -= 1
        RefreshStatus()

    End Sub

    Private Sub btn_Next_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Next.Click
        mintIndex += 1
        RefreshStatus()
    End Sub

    Private Sub btn_Reply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Reply.Click
        Dim phonenumber As String = ""
        Dim item As WindowsMobile.SMSItem

        item = smsList.Item(mintIndex - 1)
        ' The local IsRead flag is set only if the stored message's flag update succeeds.
        If WindowsMobile.SMS.SetFlags(item.FolderID, item.ID, True) Then
            item.IsRead = True
        End If

        Try
            phonenumber = item.PhoneAddress.Item(0)
        Catch ex As Exception
            phonenumber = ""
        End Try

        If phonenumber.Length > 0 Then

            ' The sender number is passed through GeneralNumber before it is matched against open
            ' send forms.
            phonenumber = WindowsMobile.SMS.GeneralNumber(phonenumber)


            Dim r As Boolean = False
            ' Matching is late-bound and uses substring search, so any stored number containing
            ' the sender counts. The first matching form gets the message, is shown, focused and
            ' flashed, and the method returns.
            For Each f As Object In Application.OpenForms
                If f.Name = "SendSMSForm" Then
                    f = CType(f, SendSMSForm)
                    Dim numberarray As List(Of String) = f.GetNumberArray
                    For Each number As String In numberarray
                        If number.IndexOf(phonenumber) <> -1 Then
                            r = True

                            f.AddSmshistory(item)

                            f.Show()
                            f.Focus()
                            f.FlashWindow()
                            Exit Sub
                        End If
                    Next
                End If
            Next

            If r = False Then

                Dim ssm As Object = New SendSMSForm

                ssm.AddSmshistory(item)

                ' No open form matched, so a new SendSMSForm opens addressed to the sender with an
                ' empty body.
                ssm.Show(phonenumber, "")
            End If
        End If

    End Sub

    Private Sub NewSMS_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize

        btn_close.Location = New Point(Me.Width - btn_close.Width - 8, 8)

    End Sub

    Private Sub Form_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        ' Reshapes the window to the background bitmap on every resize, alongside NewSMS_Resize.
        BitmapRegion.CreateControlRegion(Me, ndGuiBackground)
    End Sub
End Class
