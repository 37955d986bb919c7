Partial Class ChatlogForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents rtbChatlog As System.Windows.Forms.RichTextBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.rtbChatlog = New System.Windows.Forms.RichTextBox
        Me.SuspendLayout()
        '
        'rtbChatlog
        '
        Me.rtbChatlog.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtbChatlog.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.rtbChatlog.DetectUrls = False
        Me.rtbChatlog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtbChatlog.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbChatlog.Location = New System.Drawing.Point(0, 0)
        Me.rtbChatlog.Name = "rtbChatlog"
        Me.rtbChatlog.ReadOnly = True
        Me.rtbChatlog.Size = New System.Drawing.Size(592, 470)
        Me.rtbChatlog.TabIndex = 0
        Me.rtbChatlog.Text = ""
        Me.rtbChatlog.WordWrap = False
        '
        'ChatlogForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(592, 470)
        Me.Controls.Add(Me.rtbChatlog)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "ChatlogForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Chatlog"
        Me.ResumeLayout(False)

    End Sub

End Class
