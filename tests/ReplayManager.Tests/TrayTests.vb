Imports System.Reflection
Imports Microsoft.Win32

<TestCaseOrderer("Warcraft3.WarCraft3.ExitLast", "ReplayManager.Tests")>
Partial Public Class ProgramTests

    ''' <summary>
    ''' Every test starts with Games.Start and then Games.Reset.
    ''' </summary>
    Public Sub New()
        Games.Start()
        Games.Reset()
    End Sub

    <Fact>
    Public Sub StartShowsTheTrayMenuAndSaysWhenTheGameIsMissing()
        Assert.Equal("Error: Warcraft III is not properly installed, Replay Saver will be disabled.", Games.StartMessage)
        Assert.False(Games.StartEnabled)
        Assert.True(Games.Icon.Visible)
        Assert.Equal(16, Games.Icon.Icon.Width)
        ' Separators count as menu items, so Click(0) is the browser, Click(1) the saver, Click(6)
        ' About and Click(8) Exit in the tests below.
        Assert.Equal({"Replay Browser...", "ReplaySaver...", "-", "Autostart (Local Machine)", "Autostart (Current User)", "-", "About...", "-", "Exit"},
                     Games.Icon.ContextMenu.MenuItems.Cast(Of MenuItem).Select(Function(m) m.Text))
        Assert.True(Games.Polling.IsAlive)
    End Sub

    <Fact>
    Public Sub ReplaySaverKeepsEachMatchupAndOkSavesForTheNextFiling()
        Games.Click(1)
        Dim Dialog As ReplaySaverForm = Games.Shown(Of ReplaySaverForm)("frmReplaySaver")
        Games.OnUi(Dialog, Sub()
                               Assert.Equal({True, "1on1"}, {Dialog.chkEnabled.Checked, Dialog.txtFolder.Text})
                               ' The folder is kept per matchup. "Team" typed for index 1 (2on2)
                               ' is still there after switching to 0 and back, and it is saved as
                               ' Folder2on2.
                               Dialog.cbbMatchup.SelectedIndex = 1
                               Assert.Equal({"2on2", "1"}, {Dialog.txtFolder.Text, Dialog.lblID.Text})
                               Dialog.txtFolder.Text = "Team"
                               Dialog.cbbMatchup.SelectedIndex = 0
                               Assert.Equal("1on1", Dialog.txtFolder.Text)
                               Dialog.txtFilename.Text = "%p1.1% vs %p2.1%"
                               Dialog.cbbMatchup.SelectedIndex = 4
                               Dialog.txtFolder.Text = "Mess"
                               ' Default resets only the selected matchup, index 4 (FFA). It
                               ' replaces "Mess" and the filename, but leaves the "Team" folder of
                               ' 2on2 alone.
                               Dialog.btnDefault.PerformClick()
                               Assert.Equal({"FFA", "%id% -& %p*.*% (%sr*.*%)&"}, {Dialog.txtFolder.Text, Dialog.txtFilename.Text})
                               Dialog.cbbMatchup.SelectedIndex = 1
                               Assert.Equal("Team", Dialog.txtFolder.Text)
                               ' The ID takes effect only through btnChangeID. It is saved as "41"
                               ' and shows up three digits wide as "041" in the 2on2 file name.
                               Dialog.txtID.Text = "41"
                               Dialog.btnChangeID.PerformClick()
                               Assert.Equal("41", Dialog.lblID.Text)

                               ' The custom folder and filename boxes are enabled or disabled by
                               ' which custom radio button is checked.
                               Dialog.rdoCustom2.Checked = True
                               Assert.True(Dialog.txtFolderCustom.Enabled)
                               Dialog.rdoCustom1.Checked = True
                               Assert.False(Dialog.txtFilenameCustom.Enabled)

                               Dialog.TabControl1.SelectedIndex = 1
                               Dialog.chkAccounts.Checked = True
                               Dialog.txtAccount.Text = "Moon"
                               Dialog.btnAdd.PerformClick()
                               ' "moon" differs from "Moon" only in case, and adding it is
                               ' refused, so the duplicate check ignores case.
                               Dialog.txtAccount.Text = "moon"
                           End Sub)
        ' The duplicate warning is a modal box that blocks the UI thread. The click is therefore
        ' queued with BeginInvoke while Games.Answer presses OK and returns the box's text.
        Dialog.BeginInvoke(New MethodInvoker(AddressOf Dialog.btnAdd.PerformClick))
        Assert.Equal("Replay Saver: Account is already listed.", Games.Answer("OK"))
        Games.OnUi(Dialog, Sub()
                               ' Moon plus Player2 to Player10 makes ten accounts. At ten the Add
                               ' button is disabled even with new text typed in.
                               For i As Integer = 2 To 10
                                   Dialog.txtAccount.Text = "Player" & i
                                   Dialog.btnAdd.PerformClick()
                               Next
                               Dialog.txtAccount.Text = "Player11"
                               Assert.Equal({10, False}, {Dialog.lstAccounts.Items.Count, Dialog.btnAdd.Enabled})
                               ' Removing index 9 (Player10) leaves nine accounts and re-enables
                               ' Add.
                               Dialog.lstAccounts.SelectedIndex = 9
                               Dialog.btnRemove.PerformClick()
                               Assert.Equal({9, True}, {Dialog.lstAccounts.Items.Count, Dialog.btnAdd.Enabled})
                               Dialog.btnOK.PerformClick()
                           End Sub)
        Games.WaitFor(Function() Not Dialog.Visible)

        ' OK writes the accounts as Account0 to Account8. Account9 no longer exists after the
        ' removal, so it reads as Nothing.
        Dim Settings As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Replay Manager\Replay Saver")
        Assert.Equal({"Team", "41", "Moon", "Player9", Nothing}, {"Folder2on2", "ID2on2", "Account0", "Account8", "Account9"}.Select(Function(n) Settings.GetValue(n)))
        ' The new pattern "%p1.1% vs %p2.1%" files this game as "Moon vs Grubby". With the
        ' unchanged settings in the cancel test below, Grubby comes first.
        Assert.Equal({"1on1/Moon vs Grubby.w3g"}, Games.Play(Games.OneOnOne))
        Assert.Contains("Team/041 - A (H) B (O) vs C (U) D (N).w3g", Games.Play(Games.TwoOnTwo))
        Assert.Contains("1on1/Moon vs Grubby.w3g", Games.Play(Games.OneOnOne & "custom"))
    End Sub

    <Fact>
    Public Sub ReplaySaverCancelKeepsTheOldSettings()
        Games.Click(1)
        Dim Dialog As ReplaySaverForm = Games.Shown(Of ReplaySaverForm)("frmReplaySaver")
        Games.OnUi(Dialog, Sub()
                               Dialog.txtFolder.Text = "Other"
                               Dialog.chkEnabled.Checked = False
                               Dialog.btnCancel.PerformClick()
                           End Sub)
        Games.WaitFor(Function() Not Dialog.Visible)
        ' Cancel leaves every setting as it was. The game is still filed under 1on1 with ID 001
        ' and the default name.
        Assert.Equal({"1on1/001 - Grubby (O) vs Moon (N).w3g"}, Games.Play(Games.OneOnOne))
    End Sub

    <Fact>
    Public Sub AboutShowsItsTextIgnoresALinkThatCannotOpenAndOkCloses()
        Games.Click(6)
        Dim About As AboutForm = Games.WaitFor(Function() Application.OpenForms.OfType(Of AboutForm).FirstOrDefault(Function(f) f.Visible))
        Games.OnUi(About, Sub()
                              Assert.Contains("Version 1.51", About.lblVersion.Text)
                              Assert.NotNull(About.picAbout.Image)
                              ' LinkLabel.OnLinkClicked is protected, so reflection raises the
                              ' click as a user would. The form must stay open even when the link
                              ' cannot be opened.
                              GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(About.llbtorsaVel, {New LinkLabelLinkClickedEventArgs(About.llbtorsaVel.Links(0))})
                              Assert.True(About.Visible)
                              About.btnOK.PerformClick()
                          End Sub)
        Games.WaitFor(Function() Not About.Visible)
    End Sub

    <Fact>
    Public Sub BrowserShowsTheSelectedReplayAndStaysOnOneThatIsNot()
        Games.Play(Games.TwoOnTwo)
        ' A .w3g name with plain text inside gives the browser a node whose replay cannot be read.
        File.WriteAllText(Path.Combine(Games.ReplayFolder, "notes.w3g"), "no replay")
        Games.Click(0)
        Dim Browser As ReplayBrowserForm = Games.Shown(Of ReplayBrowserForm)("frmReplayBrowser")
        ' A second click while the browser is open must not open another one.
        Games.Click(0)
        Games.OnUi(Browser, Sub()
                                Assert.Single(Application.OpenForms.OfType(Of ReplayBrowserForm))
                                ' Nodes(0).Nodes(0).Nodes(0) is the root, then its first folder,
                                ' then the first replay in it.
                                Browser.tvwReplays.SelectedNode = Browser.tvwReplays.Nodes(0).Nodes(0).Nodes(0)
                                Assert.Equal({"Game: TFT 1.14", "Length: 10:00", "Game name: BNet", "Map: Maps\FrozenThrone\(2)EchoIsles.w3x", "Creator: Battle.net",
                                              "Game type: 2on2 (Ladder game)", "", "Team 1", "A (Human) APM: 0", "B (Orc) APM: 0", "", "Team 2", "C (Undead) APM: 0",
                                              "D (NightElf) APM: 0", "", "Observers", "Watcher", ""}, Browser.rtbDetails.Lines)
                            End Sub)
        ' Nodes(0).Nodes(1) is notes.w3g. Its error box is modal, so the selection is queued with
        ' BeginInvoke while Games.Answer dismisses the box.
        Browser.BeginInvoke(New MethodInvoker(Sub() Browser.tvwReplays.SelectedNode = Browser.tvwReplays.Nodes(0).Nodes(1)))
        Assert.Equal("Replay Browser: Undefined error, replay file could be invalid.", Games.Answer("OK"))
        Games.OnUi(Browser, Sub()
                                Assert.True(Browser.Visible)
                                ' After the error the browser stays open, and the chat log button
                                ' stays disabled.
                                Assert.False(Browser.btnChatlog.Enabled)
                                Browser.Close()
                            End Sub)
    End Sub

    <Fact>
    Public Sub ChatLogShowsEachLineWithTheNameInThePlayersColour()
        ' The text appended to the game adds the observer chat line asserted below.
        Games.Play(Games.OneOnOne & "chat 2 2 from the stands")
        Games.Click(0)
        Dim Browser As ReplayBrowserForm = Games.Shown(Of ReplayBrowserForm)("frmReplayBrowser")
        Games.OnUi(Browser, Sub()
                                Browser.tvwReplays.SelectedNode = Browser.tvwReplays.Nodes(0).Nodes(0).Nodes(0)
                                Browser.btnChatlog.PerformClick()
                            End Sub)
        ' The chat log opens as a form owned by the browser.
        Dim Chatlog As ChatlogForm = Games.WaitFor(Function() Browser.OwnedForms.OfType(Of ChatlogForm).FirstOrDefault(Function(f) f.Visible))
        Games.OnUi(Chatlog, Sub()
                                Dim Log As RichTextBox = Chatlog.rtbChatlog
                                Assert.Equal({"[All] Grubby: glhf", "[Allies] Moon: hi team", "[Observers] Moon: from the stands", ""}, Log.Lines)
                                ' In "[All] Grubby: glhf", characters 0 to 4 are "[All]", 6 to 11
                                ' are "Grubby" and from 12 on is ": glhf". Only the name takes the
                                ' player's colour.
                                Log.Select(0, 5)
                                Assert.Equal(Color.White, Log.SelectionColor)
                                Log.Select(6, 6)
                                Assert.Equal(Color.FromArgb(0, 66, 255), Log.SelectionColor)
                                Log.Select(12, 6)
                                Assert.Equal(Color.White, Log.SelectionColor)
                                Browser.Close()
                            End Sub)
    End Sub

    <Fact>
    Public Sub BrowserListsTheReplaysOfTheFolderTree()
        Directory.CreateDirectory(Games.ReplayFolder & "/Custom/Deep")
        Directory.CreateDirectory(Games.ReplayFolder & "/1on1")
        File.WriteAllText(Games.ReplayFolder & "/1on1/001 - a vs b.w3g", "")
        File.WriteAllText(Games.ReplayFolder & "/Custom/Deep/002 - Custom Game.w3g", "")
        File.WriteAllText(Games.ReplayFolder & "/LastReplay.w3g", "")
        ' notes.txt must not appear in the tree. Only .w3g files and folders are listed, and
        ' Custom lists its subfolder Deep.
        File.WriteAllText(Games.ReplayFolder & "/notes.txt", "")
        Games.Click(0)
        Dim Browser As ReplayBrowserForm = Games.Shown(Of ReplayBrowserForm)("frmReplayBrowser")
        Games.OnUi(Browser, Sub()
                                Dim Root As TreeNode = Browser.tvwReplays.Nodes(0)
                                Assert.Equal({"1on1", "Custom", "LastReplay.w3g"}, Names(Root))
                                Assert.Equal({"001 - a vs b.w3g"}, Names(Root.Nodes(0)))
                                Assert.Equal({"002 - Custom Game.w3g"}, Names(Root.Nodes(1).Nodes(0)))
                                ' A replay node's Tag holds a path to the file on disk.
                                Assert.True(File.Exists(CStr(Root.Nodes(1).Nodes(0).Nodes(0).Tag)))
                                Browser.Close()
                            End Sub)
    End Sub

    ''' <summary>
    ''' Only the texts of the node's direct children are returned, in tree order.
    ''' </summary>
    Private Shared Function Names(ByVal Node As TreeNode) As String()
        Return Node.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray()
    End Function

    <Fact>
    Public Sub ExitHidesTheIconStopsPollingAndEndsTheProgram()
        Games.Click(8)
        ' Exit must end the main thread within 10 seconds and the polling thread within 5 seconds.
        Assert.True(Games.Main.Join(10000))
        Assert.False(Games.Icon.Visible)
        Assert.True(Games.Polling.Join(5000))
    End Sub

End Class
