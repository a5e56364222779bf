''' <summary>
''' A dialog that collects a name, a read-only version and a note, with install and restart check
''' boxes, and reports the choice through DialogResult. The three overrides are setup hooks of the
''' base form, and each runs the base version before its own work. Skin setup assigns the background
''' image and then shapes the window from it; every resize repeats that shaping. ShowSecureText
''' opens or collapses a message row at the top of the layout.
''' </summary>
Public Class NewDownloadForm
    Inherits selmevio.ndWin32.GuiBaseForm

#Region "界面初始化"

    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
    End Sub

    Protected Overrides Sub InitControls()
        MyBase.InitControls()

        Me.PressEscCanClose = False
        ' Focus starts in the name box.
        Me.ActiveControl = Me.txt_Name

        Me.txt_Version.ndReadOnly = PriviZo.Windows.Controls.ndTextc.ReadOnlyType.ReadOnly
        ' Install is on by default; restart is left at its designer state.
        Me.Cb_Install.Checked = True
    End Sub

    Protected Overrides Sub SetInterface()
        MyBase.SetInterface()

        Me.Text = MyResource.GetString("Applications.NewSoft.Text")

        Me.btn_confirm.ndText = MyResource.GetString("Common.Button.OK")
        Me.btn_exit.ndText = MyResource.GetString("Common.Button.Exit")

        Me.lbl_Name.Text = MyResource.GetString("Common.Button.Save")
        Me.lbl_Version.Text = MyResource.GetString("Application.Columns.Version")
        Me.lbl_Description.Text = MyResource.GetString("Applications.Label.Note")

        Me.Cb_Install.Text = MyResource.GetString("Applications.CheckBox.Install")
        Me.CB_Restart.Text = MyResource.GetString("Applications.CheckBox.Restart")
    End Sub

    Protected Overrides Sub SetSkinInterface()
        MyBase.SetSkinInterface()

        Me.ndGuiBackground = MyResourceDLL.GetImage("background_white_small")

        Me.btn_confirm.ndImageMouseDown = MyResourceDLL.GetImage("button_d")
        Me.btn_confirm.ndImageMouseHover = MyResourceDLL.GetImage("button_h")
        Me.btn_confirm.ndImageMouseLeave = MyResourceDLL.GetImage("button")

        Me.btn_exit.ndImageMouseDown = MyResourceDLL.GetImage("button_d")
        Me.btn_exit.ndImageMouseHover = MyResourceDLL.GetImage("button_h")
        Me.btn_exit.ndImageMouseLeave = MyResourceDLL.GetImage("button")

        ' Calls the resize handler directly so the window shape matches the new background at
        ' once, not only after the first resize.
        NewDownloadForm_Resize(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' Row 0 holds lbl_Message. Absolute sizing makes Height exact pixels, so 26 shows the row and
    ''' 0 collapses it. Hiding keeps the old text.
    ''' </summary>
    Friend Sub ShowSecureText(ByVal strText As String, ByVal blnShow As Boolean)
        If blnShow Then
            Me.TableLayoutPanel1.RowStyles(0).SizeType = SizeType.Absolute
            Me.TableLayoutPanel1.RowStyles(0).Height = 26

            Me.lbl_Message.Text = strText
        Else
            Me.TableLayoutPanel1.RowStyles(0).SizeType = SizeType.Absolute
            Me.TableLayoutPanel1.RowStyles(0).Height = 0
        End If
    End Sub

    Private Sub btn_confirm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_confirm.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btn_exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_exit.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

#End Region

    Private Sub NewDownloadForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Rebuilds the window region from the background bitmap, so it must run after
        ' ndGuiBackground is set.
        selmevio.ndWin32.BitmapRegion.CreateControlRegion(Me, Me.ndGuiBackground)
    End Sub
End Class
