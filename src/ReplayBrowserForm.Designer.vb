Partial Class ReplayBrowserForm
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

    Friend WithEvents tvwReplays As System.Windows.Forms.TreeView
    Friend WithEvents rtbDetails As System.Windows.Forms.RichTextBox
    Friend WithEvents btnChatlog As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.tvwReplays = New System.Windows.Forms.TreeView
        Me.rtbDetails = New System.Windows.Forms.RichTextBox
        Me.btnChatlog = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'tvwReplays
        '
        Me.tvwReplays.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tvwReplays.HideSelection = False
        Me.tvwReplays.Location = New System.Drawing.Point(8, 8)
        Me.tvwReplays.Name = "tvwReplays"
        Me.tvwReplays.Size = New System.Drawing.Size(256, 424)
        Me.tvwReplays.TabIndex = 0
        '
        'rtbDetails
        '
        Me.rtbDetails.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtbDetails.BackColor = System.Drawing.Color.FromArgb(CType(178, Byte), CType(180, Byte), CType(200, Byte))
        Me.rtbDetails.DetectUrls = False
        Me.rtbDetails.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbDetails.Location = New System.Drawing.Point(272, 8)
        Me.rtbDetails.Name = "rtbDetails"
        Me.rtbDetails.ReadOnly = True
        Me.rtbDetails.Size = New System.Drawing.Size(360, 424)
        Me.rtbDetails.TabIndex = 1
        Me.rtbDetails.Text = ""
        Me.rtbDetails.WordWrap = False
        '
        'btnChatlog
        '
        Me.btnChatlog.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnChatlog.Enabled = False
        Me.btnChatlog.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnChatlog.Location = New System.Drawing.Point(552, 440)
        Me.btnChatlog.Name = "btnChatlog"
        Me.btnChatlog.Size = New System.Drawing.Size(80, 22)
        Me.btnChatlog.TabIndex = 2
        Me.btnChatlog.Text = "Chatlog"
        '
        'ReplayBrowserForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(640, 470)
        Me.Controls.Add(Me.btnChatlog)
        Me.Controls.Add(Me.rtbDetails)
        Me.Controls.Add(Me.tvwReplays)
        Me.Name = "ReplayBrowserForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Replay Browser"
        Me.ResumeLayout(False)

    End Sub

End Class
