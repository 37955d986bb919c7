<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReplaySaverForm
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    'Je kunt overbodige aangepaste mappings gebruiken wanneer u het volgende codeblok wijzigt.
    'Windows Forms-ontwerp moet deze code wijzigen.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ReplaySaverForm))
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage0 = New System.Windows.Forms.TabPage
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.rdoDateFormat3 = New System.Windows.Forms.RadioButton
        Me.rdoDateFormat0 = New System.Windows.Forms.RadioButton
        Me.rdoDateFormat1 = New System.Windows.Forms.RadioButton
        Me.rdoDateFormat2 = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.txtIDCustom = New System.Windows.Forms.TextBox
        Me.chkMapList = New System.Windows.Forms.CheckBox
        Me.lblIDCustom = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.btnDefaultCustom = New System.Windows.Forms.Button
        Me.btnChangeIDCustom = New System.Windows.Forms.Button
        Me.rdoCustom0 = New System.Windows.Forms.RadioButton
        Me.chkSaveAIGames = New System.Windows.Forms.CheckBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtFolderCustom = New System.Windows.Forms.TextBox
        Me.txtFilenameCustom = New System.Windows.Forms.TextBox
        Me.rdoCustom2 = New System.Windows.Forms.RadioButton
        Me.rdoCustom1 = New System.Windows.Forms.RadioButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.txtID = New System.Windows.Forms.TextBox
        Me.lblID = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.btnDefault = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtFolder = New System.Windows.Forms.TextBox
        Me.txtFilename = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.cbbMatchup = New System.Windows.Forms.ComboBox
        Me.btnChangeID = New System.Windows.Forms.Button
        Me.chkEnabled = New System.Windows.Forms.CheckBox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.txtAccount = New System.Windows.Forms.TextBox
        Me.btnAdd = New System.Windows.Forms.Button
        Me.btnRemove = New System.Windows.Forms.Button
        Me.lstAccounts = New System.Windows.Forms.ListBox
        Me.chkAccounts = New System.Windows.Forms.CheckBox
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.sclHelp = New System.Windows.Forms.ScrollableControl
        Me.lblHelp = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.TabControl1.SuspendLayout()
        Me.TabPage0.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.sclHelp.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage0)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Location = New System.Drawing.Point(8, 8)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(426, 518)
        Me.TabControl1.TabIndex = 14
        '
        'TabPage0
        '
        Me.TabPage0.BackColor = System.Drawing.SystemColors.Menu
        Me.TabPage0.Controls.Add(Me.GroupBox3)
        Me.TabPage0.Controls.Add(Me.GroupBox2)
        Me.TabPage0.Controls.Add(Me.GroupBox1)
        Me.TabPage0.Controls.Add(Me.chkEnabled)
        Me.TabPage0.Location = New System.Drawing.Point(4, 22)
        Me.TabPage0.Name = "TabPage0"
        Me.TabPage0.Size = New System.Drawing.Size(418, 492)
        Me.TabPage0.TabIndex = 1
        Me.TabPage0.Text = "Settings"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.rdoDateFormat3)
        Me.GroupBox3.Controls.Add(Me.rdoDateFormat0)
        Me.GroupBox3.Controls.Add(Me.rdoDateFormat1)
        Me.GroupBox3.Controls.Add(Me.rdoDateFormat2)
        Me.GroupBox3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox3.Location = New System.Drawing.Point(8, 40)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(400, 40)
        Me.GroupBox3.TabIndex = 13
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Date Format"
        '
        'rdoDateFormat3
        '
        Me.rdoDateFormat3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoDateFormat3.Location = New System.Drawing.Point(328, 16)
        Me.rdoDateFormat3.Name = "rdoDateFormat3"
        Me.rdoDateFormat3.Size = New System.Drawing.Size(64, 16)
        Me.rdoDateFormat3.TabIndex = 13
        Me.rdoDateFormat3.Text = "DD-MM"
        '
        'rdoDateFormat0
        '
        Me.rdoDateFormat0.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoDateFormat0.Location = New System.Drawing.Point(8, 16)
        Me.rdoDateFormat0.Name = "rdoDateFormat0"
        Me.rdoDateFormat0.Size = New System.Drawing.Size(64, 16)
        Me.rdoDateFormat0.TabIndex = 10
        Me.rdoDateFormat0.Text = "MM-DD"
        '
        'rdoDateFormat1
        '
        Me.rdoDateFormat1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoDateFormat1.Location = New System.Drawing.Point(112, 16)
        Me.rdoDateFormat1.Name = "rdoDateFormat1"
        Me.rdoDateFormat1.Size = New System.Drawing.Size(80, 16)
        Me.rdoDateFormat1.TabIndex = 11
        Me.rdoDateFormat1.Text = "YY-MM-DD"
        '
        'rdoDateFormat2
        '
        Me.rdoDateFormat2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoDateFormat2.Location = New System.Drawing.Point(216, 16)
        Me.rdoDateFormat2.Name = "rdoDateFormat2"
        Me.rdoDateFormat2.Size = New System.Drawing.Size(96, 16)
        Me.rdoDateFormat2.TabIndex = 12
        Me.rdoDateFormat2.Text = "YYYY-MM-DD"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.txtIDCustom)
        Me.GroupBox2.Controls.Add(Me.chkMapList)
        Me.GroupBox2.Controls.Add(Me.lblIDCustom)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.btnDefaultCustom)
        Me.GroupBox2.Controls.Add(Me.btnChangeIDCustom)
        Me.GroupBox2.Controls.Add(Me.rdoCustom0)
        Me.GroupBox2.Controls.Add(Me.chkSaveAIGames)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.txtFolderCustom)
        Me.GroupBox2.Controls.Add(Me.txtFilenameCustom)
        Me.GroupBox2.Controls.Add(Me.rdoCustom2)
        Me.GroupBox2.Controls.Add(Me.rdoCustom1)
        Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox2.Location = New System.Drawing.Point(8, 264)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(402, 216)
        Me.GroupBox2.TabIndex = 9
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Custom Games"
        '
        'txtIDCustom
        '
        Me.txtIDCustom.Location = New System.Drawing.Point(280, 178)
        Me.txtIDCustom.MaxLength = 3
        Me.txtIDCustom.Name = "txtIDCustom"
        Me.txtIDCustom.Size = New System.Drawing.Size(25, 20)
        Me.txtIDCustom.TabIndex = 21
        Me.txtIDCustom.Text = ""
        '
        'chkMapList
        '
        Me.chkMapList.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkMapList.Location = New System.Drawing.Point(224, 44)
        Me.chkMapList.Name = "chkMapList"
        Me.chkMapList.Size = New System.Drawing.Size(160, 16)
        Me.chkMapList.TabIndex = 20
        Me.chkMapList.Text = "Only save maps in MapList.txt"
        '
        'lblIDCustom
        '
        Me.lblIDCustom.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.lblIDCustom.AutoSize = True
        Me.lblIDCustom.Location = New System.Drawing.Point(68, 180)
        Me.lblIDCustom.Name = "lblIDCustom"
        Me.lblIDCustom.Size = New System.Drawing.Size(0, 16)
        Me.lblIDCustom.TabIndex = 19
        '
        'Label11
        '
        Me.Label11.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(12, 180)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(19, 16)
        Me.Label11.TabIndex = 18
        Me.Label11.Text = "ID:"
        '
        'btnDefaultCustom
        '
        Me.btnDefaultCustom.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnDefaultCustom.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDefaultCustom.Location = New System.Drawing.Point(312, 72)
        Me.btnDefaultCustom.Name = "btnDefaultCustom"
        Me.btnDefaultCustom.Size = New System.Drawing.Size(76, 24)
        Me.btnDefaultCustom.TabIndex = 17
        Me.btnDefaultCustom.Text = "Default"
        '
        'btnChangeIDCustom
        '
        Me.btnChangeIDCustom.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnChangeIDCustom.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnChangeIDCustom.Location = New System.Drawing.Point(312, 176)
        Me.btnChangeIDCustom.Name = "btnChangeIDCustom"
        Me.btnChangeIDCustom.Size = New System.Drawing.Size(76, 24)
        Me.btnChangeIDCustom.TabIndex = 16
        Me.btnChangeIDCustom.Text = "Change ID"
        '
        'rdoCustom0
        '
        Me.rdoCustom0.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoCustom0.Location = New System.Drawing.Point(8, 16)
        Me.rdoCustom0.Name = "rdoCustom0"
        Me.rdoCustom0.Size = New System.Drawing.Size(144, 24)
        Me.rdoCustom0.TabIndex = 5
        Me.rdoCustom0.Text = "Don't save custom games"
        '
        'chkSaveAIGames
        '
        Me.chkSaveAIGames.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSaveAIGames.Location = New System.Drawing.Point(224, 21)
        Me.chkSaveAIGames.Name = "chkSaveAIGames"
        Me.chkSaveAIGames.Size = New System.Drawing.Size(160, 16)
        Me.chkSaveAIGames.TabIndex = 10
        Me.chkSaveAIGames.Text = "Save games with AI players"
        '
        'Label4
        '
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 148)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(51, 16)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "Filename"
        '
        'Label5
        '
        Me.Label5.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 116)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(36, 16)
        Me.Label5.TabIndex = 14
        Me.Label5.Text = "Folder"
        '
        'txtFolderCustom
        '
        Me.txtFolderCustom.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.txtFolderCustom.Location = New System.Drawing.Point(68, 112)
        Me.txtFolderCustom.Name = "txtFolderCustom"
        Me.txtFolderCustom.Size = New System.Drawing.Size(322, 20)
        Me.txtFolderCustom.TabIndex = 8
        Me.txtFolderCustom.Text = ""
        '
        'txtFilenameCustom
        '
        Me.txtFilenameCustom.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.txtFilenameCustom.Location = New System.Drawing.Point(68, 144)
        Me.txtFilenameCustom.Name = "txtFilenameCustom"
        Me.txtFilenameCustom.Size = New System.Drawing.Size(322, 20)
        Me.txtFilenameCustom.TabIndex = 9
        Me.txtFilenameCustom.Text = ""
        '
        'rdoCustom2
        '
        Me.rdoCustom2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoCustom2.Location = New System.Drawing.Point(8, 64)
        Me.rdoCustom2.Name = "rdoCustom2"
        Me.rdoCustom2.Size = New System.Drawing.Size(208, 24)
        Me.rdoCustom2.TabIndex = 7
        Me.rdoCustom2.Text = "Save custom games in seperate folder:"
        '
        'rdoCustom1
        '
        Me.rdoCustom1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoCustom1.Location = New System.Drawing.Point(8, 40)
        Me.rdoCustom1.Name = "rdoCustom1"
        Me.rdoCustom1.Size = New System.Drawing.Size(200, 24)
        Me.rdoCustom1.TabIndex = 6
        Me.rdoCustom1.Text = "Treat custom games as ladder games."
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.txtID)
        Me.GroupBox1.Controls.Add(Me.lblID)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.btnDefault)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txtFolder)
        Me.GroupBox1.Controls.Add(Me.txtFilename)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.cbbMatchup)
        Me.GroupBox1.Controls.Add(Me.btnChangeID)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Location = New System.Drawing.Point(8, 88)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(402, 168)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Ladder Games"
        '
        'txtID
        '
        Me.txtID.AcceptsReturn = True
        Me.txtID.Location = New System.Drawing.Point(280, 130)
        Me.txtID.MaxLength = 3
        Me.txtID.Name = "txtID"
        Me.txtID.Size = New System.Drawing.Size(25, 20)
        Me.txtID.TabIndex = 22
        Me.txtID.Text = ""
        '
        'lblID
        '
        Me.lblID.AutoSize = True
        Me.lblID.Location = New System.Drawing.Point(64, 132)
        Me.lblID.Name = "lblID"
        Me.lblID.Size = New System.Drawing.Size(0, 16)
        Me.lblID.TabIndex = 15
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(11, 132)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(19, 16)
        Me.Label10.TabIndex = 14
        Me.Label10.Text = "ID:"
        '
        'btnDefault
        '
        Me.btnDefault.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDefault.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDefault.Location = New System.Drawing.Point(312, 22)
        Me.btnDefault.Name = "btnDefault"
        Me.btnDefault.Size = New System.Drawing.Size(76, 24)
        Me.btnDefault.TabIndex = 12
        Me.btnDefault.Text = "Default"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(11, 98)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(51, 16)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Filename"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(11, 68)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(36, 16)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Folder"
        '
        'txtFolder
        '
        Me.txtFolder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFolder.Location = New System.Drawing.Point(64, 64)
        Me.txtFolder.Name = "txtFolder"
        Me.txtFolder.Size = New System.Drawing.Size(330, 20)
        Me.txtFolder.TabIndex = 2
        Me.txtFolder.Text = ""
        '
        'txtFilename
        '
        Me.txtFilename.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFilename.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFilename.Location = New System.Drawing.Point(64, 96)
        Me.txtFilename.Name = "txtFilename"
        Me.txtFilename.Size = New System.Drawing.Size(330, 22)
        Me.txtFilename.TabIndex = 3
        Me.txtFilename.Text = ""
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 27)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 16)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Matchup"
        '
        'cbbMatchup
        '
        Me.cbbMatchup.Items.AddRange(New Object() {"1on1", "2on2", "3on3", "4on4", "FFA"})
        Me.cbbMatchup.Location = New System.Drawing.Point(64, 24)
        Me.cbbMatchup.Name = "cbbMatchup"
        Me.cbbMatchup.Size = New System.Drawing.Size(128, 21)
        Me.cbbMatchup.TabIndex = 1
        Me.cbbMatchup.Text = "1on1"
        '
        'btnChangeID
        '
        Me.btnChangeID.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnChangeID.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnChangeID.Location = New System.Drawing.Point(312, 128)
        Me.btnChangeID.Name = "btnChangeID"
        Me.btnChangeID.Size = New System.Drawing.Size(76, 24)
        Me.btnChangeID.TabIndex = 13
        Me.btnChangeID.Text = "Change ID"
        '
        'chkEnabled
        '
        Me.chkEnabled.BackColor = System.Drawing.SystemColors.Menu
        Me.chkEnabled.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkEnabled.Location = New System.Drawing.Point(16, 16)
        Me.chkEnabled.Name = "chkEnabled"
        Me.chkEnabled.Size = New System.Drawing.Size(128, 16)
        Me.chkEnabled.TabIndex = 0
        Me.chkEnabled.Text = "Enable ReplaySaver"
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Menu
        Me.TabPage2.Controls.Add(Me.txtAccount)
        Me.TabPage2.Controls.Add(Me.btnAdd)
        Me.TabPage2.Controls.Add(Me.btnRemove)
        Me.TabPage2.Controls.Add(Me.lstAccounts)
        Me.TabPage2.Controls.Add(Me.chkAccounts)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(418, 492)
        Me.TabPage2.TabIndex = 3
        Me.TabPage2.Text = "Accounts"
        '
        'txtAccount
        '
        Me.txtAccount.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAccount.Location = New System.Drawing.Point(16, 458)
        Me.txtAccount.Name = "txtAccount"
        Me.txtAccount.Size = New System.Drawing.Size(208, 20)
        Me.txtAccount.TabIndex = 2
        Me.txtAccount.Text = ""
        '
        'btnAdd
        '
        Me.btnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAdd.Enabled = False
        Me.btnAdd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAdd.Location = New System.Drawing.Point(248, 456)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(76, 24)
        Me.btnAdd.TabIndex = 3
        Me.btnAdd.Text = "Add"
        '
        'btnRemove
        '
        Me.btnRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRemove.Enabled = False
        Me.btnRemove.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRemove.Location = New System.Drawing.Point(328, 456)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(76, 24)
        Me.btnRemove.TabIndex = 4
        Me.btnRemove.Text = "Remove"
        '
        'lstAccounts
        '
        Me.lstAccounts.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstAccounts.Location = New System.Drawing.Point(8, 40)
        Me.lstAccounts.Name = "lstAccounts"
        Me.lstAccounts.Size = New System.Drawing.Size(400, 407)
        Me.lstAccounts.TabIndex = 1
        '
        'chkAccounts
        '
        Me.chkAccounts.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkAccounts.Location = New System.Drawing.Point(16, 16)
        Me.chkAccounts.Name = "chkAccounts"
        Me.chkAccounts.Size = New System.Drawing.Size(376, 16)
        Me.chkAccounts.TabIndex = 0
        Me.chkAccounts.Text = "Give priority to the following player names in the Replay Saver format"
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Menu
        Me.TabPage1.Controls.Add(Me.sclHelp)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(418, 492)
        Me.TabPage1.TabIndex = 2
        Me.TabPage1.Text = "Help"
        '
        'sclHelp
        '
        Me.sclHelp.AutoScroll = True
        Me.sclHelp.Controls.Add(Me.lblHelp)
        Me.sclHelp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sclHelp.Location = New System.Drawing.Point(0, 0)
        Me.sclHelp.Name = "sclHelp"
        Me.sclHelp.Size = New System.Drawing.Size(418, 492)
        Me.sclHelp.TabIndex = 1
        Me.sclHelp.Text = "ScrollableControl1"
        '
        'lblHelp
        '
        Me.lblHelp.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHelp.Location = New System.Drawing.Point(8, 8)
        Me.lblHelp.Name = "lblHelp"
        Me.lblHelp.Size = New System.Drawing.Size(400, 480)
        Me.lblHelp.TabIndex = 0
        Me.lblHelp.UseMnemonic = False
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(274, 534)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(76, 24)
        Me.btnOK.TabIndex = 11
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(354, 534)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(76, 24)
        Me.btnCancel.TabIndex = 12
        Me.btnCancel.Text = "Cancel"
        '
        'ReplaySaverForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.AutoScale = False
        Me.ClientSize = New System.Drawing.Size(442, 568)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ReplaySaverForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Replay Saver"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage0.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.sclHelp.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbbMatchup As System.Windows.Forms.ComboBox
    Friend WithEvents txtFilename As System.Windows.Forms.TextBox
    Friend WithEvents txtFolder As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkSaveAIGames As System.Windows.Forms.CheckBox
    Friend WithEvents rdoCustom2 As System.Windows.Forms.RadioButton
    Friend WithEvents rdoCustom1 As System.Windows.Forms.RadioButton
    Friend WithEvents rdoCustom0 As System.Windows.Forms.RadioButton
    Friend WithEvents TabPage0 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents btnDefault As System.Windows.Forms.Button
    Friend WithEvents btnDefaultCustom As System.Windows.Forms.Button
    Friend WithEvents txtFolderCustom As System.Windows.Forms.TextBox
    Friend WithEvents txtFilenameCustom As System.Windows.Forms.TextBox
    Friend WithEvents lblHelp As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents lblID As System.Windows.Forms.Label
    Friend WithEvents lblIDCustom As System.Windows.Forms.Label
    Friend WithEvents txtID As System.Windows.Forms.TextBox
    Friend WithEvents txtIDCustom As System.Windows.Forms.TextBox
    Friend WithEvents sclHelp As System.Windows.Forms.ScrollableControl
    Friend WithEvents btnChangeID As System.Windows.Forms.Button
    Friend WithEvents btnChangeIDCustom As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents rdoDateFormat3 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents rdoDateFormat2 As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents rdoDateFormat1 As System.Windows.Forms.RadioButton
    Friend WithEvents rdoDateFormat0 As System.Windows.Forms.RadioButton
    Friend WithEvents txtAccount As System.Windows.Forms.TextBox
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents lstAccounts As System.Windows.Forms.ListBox
    Friend WithEvents chkAccounts As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents chkMapList As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnabled As System.Windows.Forms.CheckBox
End Class
