' Lets the user power off or reboot a connected Windows Mobile device through a two-step
' confirmation. Three panels share one position: clicking reboot or shutdown hides pnl_Func1 and
' shows the matching confirmation panel, whose button creates a PowerDevice, sends the command and
' closes the form. The constructor subscribes to the device singleton's connect and disconnect
' events, and FormClosing unsubscribes them. A disconnect disables both buttons and closes the
' form.
Imports selmevio.ndWin32
Imports WindowsMobile
Imports WindowsMobile.PhoneInfo
Imports WindowsMobile.Status
''' <summary>
''' 关机窗体
''' </summary>
''' <remarks></remarks>
Public Class ShutdownForm
    Inherits selmevio.ndWin32.GuiBaseForm


    Public Sub New()
        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。
        AddHandler WindowsMobile.Device.Instance.Connected, AddressOf myPhone_Connect
        ' These handlers attach to a shared singleton, so they must be removed in FormClosing.
        ' Otherwise the device would keep a reference to this closed form and keep calling
        ' SetState on it.
        AddHandler WindowsMobile.Device.Instance.Disconnect, AddressOf myPhone_Disconnect

        With Me.pnl_Func1
            .Visible = True
        End With
        With Me.pnl_Shutdown
            .Visible = False
            ' Both confirmation panels are moved onto pnl_Func1's location, so toggling Visible
            ' swaps panels in place.
            .Location = Me.pnl_Func1.Location
        End With
        With Me.pnl_Reboot
            .Visible = False
            .Location = Me.pnl_Func1.Location
        End With

    End Sub

    Protected Overrides Sub InitControls()
        MyBase.InitControls()

    End Sub

    Protected Overrides Sub SetInterface()
        MyBase.SetInterface()
        Me.Text = MyResource.GetString("Shutdown.Text")
        btn_reboot.LabelText = MyResource.GetString("Shutdown.Button.Reboot")
        btn_shutdown.LabelText = MyResource.GetString("Shutdown.Button.Shutdown")
        btn_shutdown_Confirm.LabelText = MyResource.GetString("Shutdown.Button.Shutdown.Confirm")
        btn_reboot_Confirm.LabelText = MyResource.GetString("Shutdown.Button.Reboot.Confirm")

    End Sub

    Protected Overrides Sub SetSkinInterface()
        MyBase.SetSkinInterface()
        Me.ndGuiBackground = MyResourceDLL.GetImage("bgr_nothing")
        btn_minimize.MouseDownImage = MyResourceDLL.GetImage("minimize_d")
        btn_minimize.MouseHoverImage = MyResourceDLL.GetImage("minimize_h")
        btn_minimize.MouseLeaveImage = MyResourceDLL.GetImage("minimize")

        btn_maximize.MouseDownImage = MyResourceDLL.GetImage("maximize_d")
        btn_maximize.MouseHoverImage = MyResourceDLL.GetImage("maximize_h")
        btn_maximize.MouseLeaveImage = MyResourceDLL.GetImage("maximize")

        btn_close.MouseDownImage = MyResourceDLL.GetImage("close_d")
        btn_close.MouseHoverImage = MyResourceDLL.GetImage("close_h")
        btn_close.MouseLeaveImage = MyResourceDLL.GetImage("close")

        ' Called once here so the window region follows the new background image at once, instead
        ' of waiting for the first resize.
        Form_Resize(Me, New EventArgs)


    End Sub

    ''' <summary>
    ''' Nothing is sent to the device yet; this only shows the reboot confirmation panel.
    ''' </summary>
    Private Sub btn_reboot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_reboot.Click
        Me.pnl_Reboot.Visible = True
        Me.pnl_Func1.Visible = False

    End Sub

    Private Sub btn_shutdown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_shutdown.Click
        Me.pnl_Shutdown.Visible = True
        Me.pnl_Func1.Visible = False
    End Sub

    Private Sub btn_close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()

    End Sub

    Private Sub myPhone_Connect()
        ' Device events may be raised on a worker thread. Invoke runs SetState on the UI thread
        ' and blocks until it finishes.
        If Me.InvokeRequired Then
            Me.Invoke(New SetStateDelegate(AddressOf SetState), True) '异步方法调用
        Else
            SetState(True)
        End If
    End Sub

    Private Sub myPhone_Disconnect()
        If Me.InvokeRequired Then
            Me.Invoke(New SetStateDelegate(AddressOf SetState), False) '异步方法调用
        Else
            SetState(False)
        End If
    End Sub

    ''' <summary>
    ''' Undoes the two AddHandler calls made in the constructor.
    ''' </summary>
    Private Sub ShutdownForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        RemoveHandler WindowsMobile.Device.Instance.Connected, AddressOf myPhone_Connect
        RemoveHandler WindowsMobile.Device.Instance.Disconnect, AddressOf myPhone_Disconnect
    End Sub

    Public Delegate Sub SetStateDelegate(ByVal state As Boolean)

    ''' <summary>
    ''' True re-enables both command buttons. False disables them and closes the form, so no power
    ''' command can be confirmed after the device has gone.
    ''' </summary>
    Private Sub SetState(ByVal state As Boolean)
        Me.btn_reboot.Enabled = state
        Me.btn_shutdown.Enabled = state
        If Not state Then Me.Close()
    End Sub

    Private Sub btn_shutdown_Confirm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_shutdown_Confirm.Click
        ' A fresh PowerDevice is created for each command, and the form closes immediately after
        ' PowerOFF is issued.
        Dim phone As WindowsMobile.PowerDevice = New WindowsMobile.PowerDevice()
        phone.PowerOFF()
        Me.Close()

    End Sub

    Private Sub btn_reboot_Confirm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_reboot_Confirm.Click
        Dim phone As WindowsMobile.PowerDevice = New WindowsMobile.PowerDevice()
        phone.Reboot()
        Me.Close()
    End Sub


    ''' <summary>
    ''' Rebuilds the form's region from ndGuiBackground on every resize, so the window shape stays
    ''' in step with its size.
    ''' </summary>
    Private Sub Form_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        BitmapRegion.CreateControlRegion(Me, ndGuiBackground)

    End Sub

    Private Enum ShutDownType As Integer
        ShutDown = 0
        ReBoot = 1
    End Enum

End Class
