<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HistoryForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.rtbHistory = New System.Windows.Forms.RichTextBox
        Me.wbHistory = New System.Windows.Forms.WebBrowser
        Me.btn_OK = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'rtbHistory
        '
        Me.rtbHistory.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtbHistory.BackColor = System.Drawing.Color.White
        Me.rtbHistory.Location = New System.Drawing.Point(10, 10)
        Me.rtbHistory.Name = "rtbHistory"
        Me.rtbHistory.ReadOnly = True
        Me.rtbHistory.Size = New System.Drawing.Size(454, 300)
        Me.rtbHistory.TabIndex = 0
        Me.rtbHistory.Text = ""
        '
        'wbHistory
        '
        Me.wbHistory.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.wbHistory.Location = New System.Drawing.Point(10, 10)
        Me.wbHistory.Name = "wbHistory"
        Me.wbHistory.Size = New System.Drawing.Size(454, 300)
        Me.wbHistory.TabIndex = 1
        Me.wbHistory.Visible = False
        '
        'btn_OK
        '
        Me.btn_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btn_OK.Location = New System.Drawing.Point(348, 318)
        Me.btn_OK.Name = "btn_OK"
        Me.btn_OK.Size = New System.Drawing.Size(116, 25)
        Me.btn_OK.TabIndex = 2
        Me.btn_OK.Text = "确定"
        Me.btn_OK.UseVisualStyleBackColor = True
        '
        'HistoryForm
        '
        Me.AcceptButton = Me.btn_OK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(474, 353)
        Me.Controls.Add(Me.btn_OK)
        Me.Controls.Add(Me.wbHistory)
        Me.Controls.Add(Me.rtbHistory)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "HistoryForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "更新内容"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents rtbHistory As System.Windows.Forms.RichTextBox
    Friend WithEvents wbHistory As System.Windows.Forms.WebBrowser
    Friend WithEvents btn_OK As System.Windows.Forms.Button
End Class
