' A dialog that asks for a category name and closes with DialogResult.OK only when the name is
' neither blank nor contains any of the listed special characters. The setup overrides call the
' base versions first, then apply localized captions and button images. The window's shape comes
' from the background bitmap assigned in SetSkinInterface, and it is rebuilt on every resize.
Imports System.Windows.Forms

Public Class CategoryAddForm

#Region "Form事件"

    Public Sub New()
        MyBase.New()
        InitializeComponent()

    End Sub
#End Region

#Region "初始化方法"
    Protected Overrides Sub InitControls()

        '初始化基类控件
        MyBase.InitControls()

    End Sub

    Protected Overrides Sub SetInterface()

        MyBase.SetInterface()

        Me.Text = MyResource.GetString("Applications.AddCategoryForm.Text")
        Me.lblName.Text = MyResource.GetString("Application.Columns.Name")

        Me.nd_btn_save.Text = MyResource.GetString("Common.Button.OK")

        Me.btn_exit.Text = MyResource.GetString("Common.Button.Exit")

        ' Calls the resize handler directly so the window region is built once, even if no Resize
        ' event follows.
        Me.Form_Resize(Me, New EventArgs)

    End Sub

    Protected Overrides Sub SetSkinInterface()
        MyBase.SetSkinInterface()

        ndGuiBackground = MyResourceDLL.GetImage("background_white_small")

        Me.btn_exit.ndImageMouseDown = MyResourceDLL.GetImage("button_d")
        Me.btn_exit.ndImageMouseHover = MyResourceDLL.GetImage("button_h")
        Me.btn_exit.ndImageMouseLeave = MyResourceDLL.GetImage("button")

        Me.nd_btn_save.ndImageMouseDown = MyResourceDLL.GetImage("button_d")
        Me.nd_btn_save.ndImageMouseHover = MyResourceDLL.GetImage("button_h")
        Me.nd_btn_save.ndImageMouseLeave = MyResourceDLL.GetImage("button")
    End Sub
#End Region

#Region "自定义事件"

    Private Sub nd_btn_save_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles nd_btn_save.Click

        Dim SpecialChars As Char() = {"\"c, "/"c, ";"c, """"c, "*"c, "?"c, "<"c, ">"c, "|"c, "'"c, "&"c}
        Dim Message As String
        Dim Char2 As Char
        ' Only trailing spaces are trimmed, so a name of only spaces counts as blank, while "  a"
        ' passes.
        If txtName.Text.TrimEnd() = String.Empty Then
            MessageBox.Show(MyResource.GetString("Applications.Message.CategoryNull"), MyResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            txtName.Focus()
            Exit Sub
        Else
            Message = MyResource.GetString("Applications.Message.NameErr") & vbLf & vbCr & "\ / ; "" * ? < > | '&"
            ' Stops at the first forbidden character found. For example, "a/b" fails on '/' and
            ' shows a message that lists every forbidden character.
            For Each Char2 In SpecialChars
                If Me.txtName.Text.Trim.Contains(Char2) Then
                    MessageBox.Show(Message, MyResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.txtName.Focus()
                    Exit Sub
                End If
            Next
        End If

        ' Reached only after both checks pass. The exit button closes without setting OK.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btn_exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_exit.Click
        Me.Close()
    End Sub

    'Enter键
    Private Sub CategoryAddForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' KeyData includes modifier keys, so Shift+Enter or Ctrl+Enter does not trigger a save.
        If e.KeyData = Keys.Enter Then
            nd_btn_save_Click(Me, New EventArgs)
        End If
    End Sub

    Private Sub Form_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' The region follows the background bitmap, so it depends on ndGuiBackground being set
        ' before resizing.
        ndWin32.BitmapRegion.CreateControlRegion(Me, ndGuiBackground)
    End Sub
#End Region


End Class
