' Dialog for entering a category name: it blocks blank names and names containing any of eleven
' forbidden characters, and closes with DialogResult OK only when the name passes. Its overridden
' setup steps set focus on the rename box, load localized captions and apply button and background
' skin images. The Enter key runs the same check as the OK button. The window region is rebuilt
' from the background image on every resize.
Imports System
Imports System.Runtime.InteropServices

Imports selmevio.ndWin32
Imports selmevio.ndTools
Imports selmevio.ndUtility
Imports WindowsComputer

Public Class CategoryEditForm
    Inherits GuiBaseForm


#Region "        程序初始化"

    Public Sub New()

        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub

    Protected Overloads Overrides Sub InitControls()
        MyBase.InitControls()
        Me.ActiveControl = Me.txtRename
    End Sub

    Protected Overloads Overrides Sub SetInterface()
        MyBase.SetInterface()
        Me.Text = MyResource.GetString("Applications.EditCategory.Text")
        Me.lblName.Text = MyResource.GetString("Application.Columns.Name")
        Me.lblPath.Text = MyResource.GetString("Common.Button.Rename")
        Me.nd_btn_save.Text = MyResource.GetString("Common.Button.OK")
        Me.btn_exit.Text = MyResource.GetString("Common.Button.Exit")
        ' Builds the window region from the background image right away instead of waiting for the
        ' first real resize.
        Me.Form_Resize(Me, New EventArgs())
    End Sub

    Protected Overloads Overrides Sub SetSkinInterface()
        MyBase.SetSkinInterface()
        '设置皮肤
        Me.ndGuiBackground = MyResourceDLL.GetImage("background_white_small")

        Me.btn_exit.ndImageMouseDown = MyResourceDLL.GetImage("button_d")
        Me.btn_exit.ndImageMouseHover = MyResourceDLL.GetImage("button_h")
        Me.btn_exit.ndImageMouseLeave = MyResourceDLL.GetImage("button")

        Me.nd_btn_save.ndImageMouseDown = MyResourceDLL.GetImage("button_d")
        Me.nd_btn_save.ndImageMouseHover = MyResourceDLL.GetImage("button_h")
        Me.nd_btn_save.ndImageMouseLeave = MyResourceDLL.GetImage("button")

    End Sub


#End Region

#Region "上下文事件"

    Private Sub nd_btn_save_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles nd_btn_save.Click
        ' These eleven characters must match the list shown to the user in strErrInfo below, so
        ' change both together.
        Dim wrongString() As Char = {"\", "/", ";", """", "*", "?", "<", ">", "|", "'", "&"}

        ' TrimEnd makes a name of only spaces, such as "   ", count as empty.
        If txtRename.Text.TrimEnd = String.Empty Then
            MessageBox.Show(MyResource.GetString("Applications.Message.NameEmpty"), MyResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            txtRename.Focus()
        Else
            Dim strErrInfo As String = MyResource.GetString("Applications.Message.NameErr") & vbLf & vbCr & "\ / ; "" * ? < > | '&"
            ' The loop stops at the first forbidden character found, so "a/b" fails on "/" and
            ' keeps focus in the box.
            For Each s As Char In wrongString

                If txtRename.Text.Trim().Contains(s) Then
                    MessageBox.Show(strErrInfo, MyResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    txtRename.Focus()
                    Exit Sub
                End If
            Next

            ' Only this path sets OK; btn_exit closes without it, so callers can tell the two
            ' apart.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If

    End Sub

    Private Sub btn_exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_exit.Click
        Me.Close()
    End Sub

    Private Sub CategoryEditForm_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' KeyData includes modifiers, so Shift+Enter or Ctrl+Enter does not run the check.
        If e.KeyData = Keys.Enter Then
            Call nd_btn_save_Click(Me, New EventArgs())
        End If
    End Sub

    Private Sub Form_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Call BitmapRegion.CreateControlRegion(Me, Me.ndGuiBackground)
    End Sub

#End Region

End Class
