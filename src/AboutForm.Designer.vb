Partial Class AboutForm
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

    Friend WithEvents picAbout As System.Windows.Forms.PictureBox
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents llbtorsaVel As System.Windows.Forms.LinkLabel
    Friend WithEvents llbxillie As System.Windows.Forms.LinkLabel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AboutForm))
        Me.picAbout = New System.Windows.Forms.PictureBox
        Me.lblVersion = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.llbtorsaVel = New System.Windows.Forms.LinkLabel
        Me.llbxillie = New System.Windows.Forms.LinkLabel
        Me.SuspendLayout()
        '
        'picAbout
        '
        Me.picAbout.BackColor = System.Drawing.SystemColors.Control
        Me.picAbout.Dock = System.Windows.Forms.DockStyle.Top
        Me.picAbout.Image = CType(resources.GetObject("picAbout.Image"), System.Drawing.Image)
        Me.picAbout.Location = New System.Drawing.Point(0, 0)
        Me.picAbout.Name = "picAbout"
        Me.picAbout.Size = New System.Drawing.Size(442, 80)
        Me.picAbout.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picAbout.TabIndex = 0
        Me.picAbout.TabStop = False
        '
        'lblVersion
        '
        Me.lblVersion.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersion.Location = New System.Drawing.Point(56, 96)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(376, 128)
        Me.lblVersion.TabIndex = 1
        Me.lblVersion.UseMnemonic = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.SystemColors.ControlDark
        Me.PictureBox1.Location = New System.Drawing.Point(56, 232)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(368, 1)
        Me.PictureBox1.TabIndex = 2
        Me.PictureBox1.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.PictureBox2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox2.Location = New System.Drawing.Point(56, 233)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(368, 1)
        Me.PictureBox2.TabIndex = 3
        Me.PictureBox2.TabStop = False
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(352, 296)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 22)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "OK"
        '
        'llbtorsaVel
        '
        Me.llbtorsaVel.ActiveLinkColor = System.Drawing.Color.Blue
        Me.llbtorsaVel.AutoSize = True
        Me.llbtorsaVel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.llbtorsaVel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.llbtorsaVel.Location = New System.Drawing.Point(56, 240)
        Me.llbtorsaVel.Name = "llbtorsaVel"
        Me.llbtorsaVel.Size = New System.Drawing.Size(132, 17)
        Me.llbtorsaVel.TabIndex = 6
        Me.llbtorsaVel.TabStop = True
        Me.llbtorsaVel.Text = "www.replaytools.example"
        Me.llbtorsaVel.VisitedLinkColor = System.Drawing.Color.Blue
        '
        'llbxillie
        '
        Me.llbxillie.ActiveLinkColor = System.Drawing.Color.Blue
        Me.llbxillie.AutoSize = True
        Me.llbxillie.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.llbxillie.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.llbxillie.Location = New System.Drawing.Point(56, 256)
        Me.llbxillie.Name = "llbxillie"
        Me.llbxillie.Size = New System.Drawing.Size(98, 17)
        Me.llbxillie.TabIndex = 7
        Me.llbxillie.TabStop = True
        Me.llbxillie.Text = "author@mail.example"
        Me.llbxillie.VisitedLinkColor = System.Drawing.Color.Blue
        '
        'AboutForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(442, 328)
        Me.Controls.Add(Me.llbxillie)
        Me.Controls.Add(Me.llbtorsaVel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.picAbout)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AboutForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "About Replay Manager"
        Me.ResumeLayout(False)

    End Sub

End Class
