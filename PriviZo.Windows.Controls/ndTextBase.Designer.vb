<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ndTextBase
    Inherits System.Windows.Forms.UserControl

    'UserControl 覆寫 Dispose 以清除元件清單。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.m_ButtonMore = New System.Windows.Forms.Button
        Me.m_Button3 = New System.Windows.Forms.Button
        Me.m_Button2 = New System.Windows.Forms.Button
        Me.m_Button1 = New System.Windows.Forms.Button
        Me.m_TextBox = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'm_ButtonMore
        '
        Me.m_ButtonMore.Cursor = System.Windows.Forms.Cursors.Hand
        Me.m_ButtonMore.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.m_ButtonMore.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.m_ButtonMore.Location = New System.Drawing.Point(108, 4)
        Me.m_ButtonMore.Name = "m_ButtonMore"
        Me.m_ButtonMore.Size = New System.Drawing.Size(15, 15)
        Me.m_ButtonMore.TabIndex = 9
        Me.m_ButtonMore.TabStop = False
        Me.m_ButtonMore.Tag = "Button3"
        Me.m_ButtonMore.Visible = False
        '
        'm_Button3
        '
        Me.m_Button3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.m_Button3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.m_Button3.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.m_Button3.Location = New System.Drawing.Point(165, 4)
        Me.m_Button3.Name = "m_Button3"
        Me.m_Button3.Size = New System.Drawing.Size(15, 15)
        Me.m_Button3.TabIndex = 8
        Me.m_Button3.TabStop = False
        Me.m_Button3.Tag = "Button3"
        Me.m_Button3.Visible = False
        '
        'm_Button2
        '
        Me.m_Button2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.m_Button2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.m_Button2.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.m_Button2.Location = New System.Drawing.Point(146, 4)
        Me.m_Button2.Name = "m_Button2"
        Me.m_Button2.Size = New System.Drawing.Size(15, 15)
        Me.m_Button2.TabIndex = 7
        Me.m_Button2.TabStop = False
        Me.m_Button2.Tag = "Button2"
        Me.m_Button2.Visible = False
        '
        'm_Button1
        '
        Me.m_Button1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.m_Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.m_Button1.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.m_Button1.Location = New System.Drawing.Point(127, 4)
        Me.m_Button1.Name = "m_Button1"
        Me.m_Button1.Size = New System.Drawing.Size(15, 15)
        Me.m_Button1.TabIndex = 6
        Me.m_Button1.TabStop = False
        Me.m_Button1.Tag = "Button1"
        Me.m_Button1.Visible = False
        '
        'm_TextBox
        '
        Me.m_TextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.m_TextBox.Location = New System.Drawing.Point(4, 4)
        Me.m_TextBox.Name = "m_TextBox"
        Me.m_TextBox.Size = New System.Drawing.Size(100, 14)
        Me.m_TextBox.TabIndex = 5
        '
        'ndTextBase
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.m_ButtonMore)
        Me.Controls.Add(Me.m_Button3)
        Me.Controls.Add(Me.m_Button2)
        Me.Controls.Add(Me.m_Button1)
        Me.Controls.Add(Me.m_TextBox)
        Me.DoubleBuffered = True
        Me.Name = "ndTextBase"
        Me.Size = New System.Drawing.Size(184, 23)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents m_ButtonMore As System.Windows.Forms.Button
    Friend WithEvents m_Button3 As System.Windows.Forms.Button
    Friend WithEvents m_Button2 As System.Windows.Forms.Button
    Friend WithEvents m_Button1 As System.Windows.Forms.Button
    Friend WithEvents m_TextBox As System.Windows.Forms.TextBox

End Class
