' Edits the naming settings for saved replays, one set for each of five matchups. Each set has a
' folder and a filename pattern, held in public string fields, and an ID counter kept under a
' current-user registry key. The matchup chosen in cbbMatchup decides which set the shared text
' boxes load and write back to, so it must be set before editing. ID changes go straight to the
' registry. The form also keeps a list of at most ten account names and shows help text for the
' filename placeholders.
Imports Microsoft.Win32

Public Class ReplaySaverForm

    ''' <summary>
    ''' These ten fields hold the in-memory folder and pattern for each matchup. They start empty
    ''' and are filled only by the TextChanged handlers below, which copy from the shared boxes into
    ''' the pair named by cbbMatchup.Text.
    ''' </summary>
    Public Folder1on1 As String = ""
    Public Filename1on1 As String = ""
    Public Folder2on2 As String = ""
    Public Filename2on2 As String = ""
    Public Folder3on3 As String = ""
    Public Filename3on3 As String = ""
    Public Folder4on4 As String = ""
    Public Filename4on4 As String = ""
    Public FolderFFA As String = ""
    Public FilenameFFA As String = ""

    Private Sub cbbMatchup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbbMatchup.SelectedIndexChanged

        'Dim the key (the key value pair)
        Dim rsRegKey As RegistryKey
        ' The key is opened read-only because this handler only reads IDs. If the key is missing
        ' it is created, so GetValue below always has a key to read from.
        rsRegKey = Registry.CurrentUser.OpenSubKey("Software\Replay Manager\Replay Saver", False)

        'Check if the soft exists
        If rsRegKey Is Nothing Then
            rsRegKey = Registry.CurrentUser.CreateSubKey("Software\Replay Manager\Replay Saver")
        End If

        'Change the values of the combobox
        Select Case (cbbMatchup.Text)
            Case "1on1"
                'Save the current values
                txtFolder.Text = Folder1on1
                txtFilename.Text = Filename1on1
                ' GetValue returns an Object that is converted implicitly to the label text. When
                ' no ID has been saved for this matchup yet, the label shows "1".
                lblID.Text = rsRegKey.GetValue("ID1on1", "1")
            Case "2on2"
                'Save the current values
                txtFolder.Text = Folder2on2
                txtFilename.Text = Filename2on2
                lblID.Text = rsRegKey.GetValue("ID2on2", "1")
            Case "3on3"
                'Save the current values
                txtFolder.Text = Folder3on3
                txtFilename.Text = Filename3on3
                lblID.Text = rsRegKey.GetValue("ID3on3", "1")
            Case "4on4"
                'Save the current values
                txtFolder.Text = Folder4on4
                txtFilename.Text = Filename4on4
                lblID.Text = rsRegKey.GetValue("ID4on4", "1")
            Case "FFA"
                'Save the current values
                txtFolder.Text = FolderFFA
                txtFilename.Text = FilenameFFA
                lblID.Text = rsRegKey.GetValue("IDFFA", "1")
        End Select
        ' A fresh key handle is opened or created on every selection change and released here.
        rsRegKey.Close()
    End Sub

    ''' <summary>
    ''' rdoCustom0 and rdoCustom1 lock the custom folder and filename boxes, and only rdoCustom2
    ''' unlocks them. CheckedChanged fires on both checking and unchecking, so these set the state
    ''' whichever way the button flipped.
    ''' </summary>
    Private Sub rdoCustom0_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoCustom0.CheckedChanged
        txtFolderCustom.Enabled = False
        txtFilenameCustom.Enabled = False
    End Sub
    Private Sub rdoCustom1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoCustom1.CheckedChanged
        txtFolderCustom.Enabled = False
        txtFilenameCustom.Enabled = False
    End Sub
    Private Sub rdoCustom2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoCustom2.CheckedChanged
        txtFolderCustom.Enabled = True
        txtFilenameCustom.Enabled = True
    End Sub


    ''' <summary>
    ''' Writes the folder box into the selected matchup's field, so each matchup keeps its own
    ''' folder while the boxes are shared. With no matching matchup, the edit lives only in the text
    ''' box.
    ''' </summary>
    Private Sub txtFolder_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFolder.TextChanged
        Select Case cbbMatchup.Text
            Case "1on1"
                Folder1on1 = txtFolder.Text
            Case "2on2"
                Folder2on2 = txtFolder.Text
            Case "3on3"
                Folder3on3 = txtFolder.Text
            Case "4on4"
                Folder4on4 = txtFolder.Text
            Case "FFA"
                FolderFFA = txtFolder.Text
        End Select
    End Sub

    ''' <summary>
    ''' Filename counterpart of txtFolder_TextChanged, using the same routing by cbbMatchup.Text.
    ''' </summary>
    Private Sub txtFilename_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFilename.TextChanged
        Select Case cbbMatchup.Text
            Case "1on1"
                Filename1on1 = txtFilename.Text
            Case "2on2"
                Filename2on2 = txtFilename.Text
            Case "3on3"
                Filename3on3 = txtFilename.Text
            Case "4on4"
                Filename4on4 = txtFilename.Text
            Case "FFA"
                FilenameFFA = txtFilename.Text
        End Select
    End Sub

    ''' <summary>
    ''' The defaults are assigned through the text boxes, so the TextChanged handlers also copy them
    ''' into the selected matchup's fields. The 1on1 pattern names fixed slots such as p1.1 and
    ''' p2.1. The team patterns wrap each team in '&amp;'. By the help text's rule, ' %p1.*%
    ''' (%sr1.*%)' in 2on2 repeats as ' %p1.1% (%sr1.1%) %p1.2% (%sr1.2%)'.
    ''' </summary>
    Private Sub btnDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefault.Click
        Select Case cbbMatchup.Text
            Case "1on1"
                txtFolder.Text = "1on1"
                txtFilename.Text = "%id% - %p1.1% (%sr1.1%) vs %p2.1% (%sr2.1%)"
            Case "2on2"
                txtFolder.Text = "2on2"
                txtFilename.Text = "%id% -& %p1.*% (%sr1.*%)& vs& %p2.*% (%sr2.*%)&"
            Case "3on3"
                txtFolder.Text = "3on3"
                txtFilename.Text = "%id% -& %p1.*% (%sr1.*%)& vs& %p2.*% (%sr2.*%)&"
            Case "4on4"
                txtFolder.Text = "4on4"
                txtFilename.Text = "%id% -& %p1.*% (%sr1.*%)& vs& %p2.*% (%sr2.*%)&"
            Case "FFA"
                txtFolder.Text = "FFA"
                txtFilename.Text = "%id% -& %p*.*% (%sr*.*%)&"
        End Select
    End Sub
    ''' <summary>
    ''' The custom defaults only fill the custom boxes. Unlike the matchup defaults, they are not
    ''' copied into any field.
    ''' </summary>
    Private Sub btnDefaultCustom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefaultCustom.Click
        txtFolderCustom.Text = "Custom"
        txtFilenameCustom.Text = "%id% - Custom Game"
    End Sub

    ''' <summary>
    ''' Any key that is neither a digit nor a control character is swallowed. Enter is a control
    ''' character, so it passes the filter and saves the ID as if btnChangeID were clicked.
    ''' </summary>
    Private Sub txtID_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtID.KeyPress
        If Not Char.IsNumber(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
        If e.KeyChar = ControlChars.Cr Then
            btnChangeID_Click(btnChangeID, New System.EventArgs)
        End If
    End Sub
    ''' <summary>
    ''' Same filtering and Enter shortcut as txtID_KeyPress, routed to the custom ID button.
    ''' </summary>
    Private Sub txtIDCustom_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtIDCustom.KeyPress
        If Not Char.IsNumber(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
        If e.KeyChar = ControlChars.Cr Then
            btnChangeIDCustom_Click(btnChangeIDCustom, New System.EventArgs)
        End If
    End Sub

    Private Sub btnChangeID_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChangeID.Click
        'Dim the key (the key value pair)
        Dim rsRegKey As RegistryKey
        ' The key is opened writable because SetValue needs it. The ID is stored as a string
        ' exactly as typed, which matches the string default "1" used when it is read back.
        rsRegKey = Registry.CurrentUser.OpenSubKey("Software\Replay Manager\Replay Saver", True)

        'Check if the soft exists
        If rsRegKey Is Nothing Then
            rsRegKey = Registry.CurrentUser.CreateSubKey("Software\Replay Manager\Replay Saver")
        End If

        'Change the values of the combobox
        Select Case (cbbMatchup.Text)
            Case "1on1"
                rsRegKey.SetValue("ID1on1", txtID.Text)
            Case "2on2"
                rsRegKey.SetValue("ID2on2", txtID.Text)
            Case "3on3"
                rsRegKey.SetValue("ID3on3", txtID.Text)
            Case "4on4"
                rsRegKey.SetValue("ID4on4", txtID.Text)
            Case "FFA"
                rsRegKey.SetValue("IDFFA", txtID.Text)
        End Select
        rsRegKey.Close()
        ' The label shows the value just written, the same value cbbMatchup_SelectedIndexChanged
        ' reads for this matchup.
        lblID.Text = txtID.Text
    End Sub
    Private Sub btnChangeIDCustom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChangeIDCustom.Click
        'Dim the key (the key value pair)
        Dim rsRegKey As RegistryKey
        rsRegKey = Registry.CurrentUser.OpenSubKey("Software\Replay Manager\Replay Saver", True)

        'Check if the soft exists
        If rsRegKey Is Nothing Then
            rsRegKey = Registry.CurrentUser.CreateSubKey("Software\Replay Manager\Replay Saver")
        End If

        ' The custom ID is one value, not split by matchup.
        rsRegKey.SetValue("IDCustom", txtIDCustom.Text)
        rsRegKey.Close()
        lblIDCustom.Text = txtIDCustom.Text

    End Sub

    ''' <summary>
    ''' The duplicate check compares upper-cased text, so "bob" counts as already listed when "Bob"
    ''' is present. The loop scans the whole list even after finding a match.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        'First check if the account isn't listed already
        Dim Counter As Integer = 0
        Dim AccountListed As Boolean
        While Counter <= (lstAccounts.Items.Count - 1)
            If CStr(lstAccounts.Items(Counter)).ToUpper = txtAccount.Text.ToUpper Then
                AccountListed = True
            End If
            Counter += 1
        End While

        If AccountListed = False Then
            'Add the account to the list
            lstAccounts.Items.Add(txtAccount.Text)

            'Erase the textbox
            txtAccount.Text = ""
        Else
            ' On a duplicate, the typed name stays in the box so it can be edited.
            MsgBox("Account is already listed.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Replay Saver")
        End If

        'After adding is the maximum reached?
        If lstAccounts.Items.Count >= 10 Then
            ' Ten is the list cap. txtAccount_TextChanged re-enables Add only below ten, so the
            ' button stays off until btnRemove_Click frees a slot. Clearing txtAccount after a
            ' successful add raises TextChanged, which disables Add while the box is empty.
            btnAdd.Enabled = False
        End If

    End Sub

    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        'Remove the selected account from the list
        lstAccounts.Items.Remove(lstAccounts.SelectedItem)

        'Enable the add button if there is an account name to add
        If txtAccount.Text = "" = False Then
            ' The comparison reads as (Text = "") = False, so Add comes back only when the list
            ' has just dropped below ten and a name is waiting in the box.
            btnAdd.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Once ten accounts are listed, typing leaves the Add button alone, so it cannot be re-enabled
    ''' past the cap.
    ''' </summary>
    Private Sub txtAccount_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAccount.TextChanged

        'Disable the add button if it is not possible to add more players
        If lstAccounts.Items.Count < 10 Then

            'Disable/enable button
            If txtAccount.Text = "" Then
                btnAdd.Enabled = False
            Else
                btnAdd.Enabled = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' The Remove button follows the selection, so it is enabled only while an item is selected.
    ''' </summary>
    Private Sub lstAccounts_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstAccounts.SelectedIndexChanged
        'Enable the remove button only when an account is selected
        If lstAccounts.SelectedItem Is Nothing Then
            btnRemove.Enabled = False
        Else
            btnRemove.Enabled = True
        End If
    End Sub
    Private Sub lstAccounts_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstAccounts.KeyDown
        ' The Delete key goes through btnRemove_Click only when the button is enabled, so the
        ' keyboard obeys the same rule as the mouse.
        If e.KeyCode = Keys.Delete Then
            If btnRemove.Enabled Then
                btnRemove_Click(btnRemove, New System.EventArgs)
            End If
        End If
    End Sub

    Private Sub txtAccount_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAccount.KeyDown
        ' Enter adds the typed account only when Add is enabled, so the cap and the empty-box rule
        ' still apply.
        If e.KeyCode = Keys.Enter Then
            If btnAdd.Enabled Then
                btnAdd_Click(btnAdd, New System.EventArgs)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The label lists the placeholders accepted in folder and filename patterns. It also explains
    ''' the '&amp;' repetition that the team and FFA defaults in btnDefault_Click rely on.
    ''' </summary>
    Private Sub ReplaySaverForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put the actual help text behind the label
        'done to clarify the code
        lblHelp.Text = "Variables:" & vbCrLf & vbCrLf & "%id%            increasing number: '001','002','003' etc." & vbCrLf & "                (unique per gametype)" & vbCrLf & vbCrLf & "%v%             replay version number: 'v1.xx'" & vbCrLf & "%g%             the game (Roc or TFT)" & vbCrLf & vbCrLf & "%d%             the creation date of the file" & vbCrLf & "%dd%            day" & vbCrLf & "%mm%            month" & vbCrLf & "%yy%            shortyear" & vbCrLf & "%yyyy%          longyear" & vbCrLf & vbCrLf & "%m%             the mapname" & vbCrLf & vbCrLf & "%gn%            the gamename" & vbCrLf & vbCrLf & "%p*.*%          playername: p1.1 = player 1 of team 1," & vbCrLf & "                p2.1 = player 1 of team 2 etc" & vbCrLf & vbCrLf & "%r*.*%          race: 'Human', 'NightElf', 'Orc'," & vbCrLf & "                'Undead', 'Random'" & vbCrLf & vbCrLf & "%sr*.*%         shortrace: 'H', 'N', 'O', 'U', 'R'" & vbCrLf & vbCrLf & "Everything between '&' will be repeated. For example:" & vbCrLf & vbCrLf & "This:           results in:" & vbCrLf & vbCrLf & "&%p1.*% &       '%p1.1% ' in 1on1," & vbCrLf & "                '%p1.1% %p1.2% ' in 2on2 etc." & vbCrLf & "&%sr*.1% &      the shortrace of the first player in every" & vbCrLf & "                team in the replay" & vbCrLf & "&%p*.*% &       a list of every player in the replay" & vbCrLf & "                (useful in FFA)" & vbCrLf & vbCrLf & "For more imformation see the readme."
    End Sub
End Class
