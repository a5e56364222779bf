' Shows a copy of a folder tree in a dialog and returns the byte ID of the folder the user picks.
' The constructor copies the caller's nodes, expands them, preselects the first Inbox folder it
' finds and defaults the result to Cancel. The OK handler then records the chosen folder's ID in
' SelectFolderID and closes with OK.
Imports selmevio.ndWin32
Imports WindowsMobile
Imports System.Windows.Forms
Public Class SelectFolderForm
    ''' <summary>
    ''' Filled only by the OK handler, so callers should read it only when the dialog result is OK.
    ''' </summary>
    Public SelectFolderID() As Byte
    Public Sub New(ByVal objNode As TreeNodeCollection, ByVal imageList As ImageList)

        InitializeComponent()
        Me.tvwTree.ImageList = imageList
        For Each objItem As TreeNode In objNode
            ' Clones are added because a TreeNode can belong to just one TreeView, and this also
            ' leaves the caller's tree unchanged.
            Me.tvwTree.Nodes.Add(objItem.Clone)
        Next
        tvwTree.ExpandAll()
        '选择收件箱
        SelectInBox(tvwTree.Nodes)
        ' Closing without pressing OK therefore reports Cancel.
        Me.DialogResult = DialogResult.Cancel

        Text = selmevio.ndWin32.Resource.GetInstance().GetString("SMS.Form.SelectFolder")
        btnOK.Text = selmevio.ndWin32.Resource.GetInstance().GetString("Common.Button.OK")
        btnCancel.Text = selmevio.ndWin32.Resource.GetInstance().GetString("Common.Button.Cancel")
    End Sub
    ''' <summary>
    ''' Searches depth first, testing each node before its children, and stops at the first Inbox;
    ''' the True result tells each recursive caller to stop as well.
    ''' </summary>
    Private Function SelectInBox(ByVal Nodes As TreeNodeCollection) As Boolean
        Dim objFolder As SMSFolderItem
        For Each oNode As TreeNode In Nodes
            objFolder = DirectCast(oNode.Tag, SMSFolderItem)
            If Not objFolder Is Nothing Then
                If objFolder.Mask = SMSFolderMask.Inbox Then
                    Me.tvwTree.SelectedNode = oNode
                    Return True
                End If
            End If

            If oNode.Nodes.Count > 0 Then
                If SelectInBox(oNode.Nodes) Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If Not Me.tvwTree.SelectedNode Is Nothing AndAlso Not Me.tvwTree.SelectedNode.Tag Is Nothing Then
            Dim objFolder As SMSFolderItem
            If Me.tvwTree.SelectedNode.Tag.GetType().Name = "SMSFolderItem" Then
                objFolder = DirectCast(Me.tvwTree.SelectedNode.Tag, SMSFolderItem)
            End If
            Me.DialogResult = DialogResult.OK
            Me.SelectFolderID = objFolder.ID
            Me.Close()
        Else
            MessageBox.Show(selmevio.ndWin32.Resource.GetInstance().GetString("SMS.Message.NotSelectFolder"), selmevio.ndWin32.Resource.GetInstance().GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub
    Private Sub Form_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Rebuilds the window shape from the background image whenever the size changes.
        BitmapRegion.CreateControlRegion(Me, Me.BackgroundImage)
    End Sub
End Class
