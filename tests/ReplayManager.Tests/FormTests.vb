Public Class FormTests

    <Fact>
    Public Sub AboutBoxAndReplaySaverLoadTheirResources()
        Using frmAbout As New AboutForm()
            Assert.NotNull(frmAbout.picAbout.Image)
        End Using
        Using frmReplaySaver As New ReplaySaverForm()
            Assert.NotNull(frmReplaySaver.Icon)
        End Using
    End Sub

    <Fact>
    Public Sub BrowserListsTheReplaysOfTheFolderTree()
        Dim Wc3Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(Wc3Folder & "/replay/Custom/Deep")
        Directory.CreateDirectory(Wc3Folder & "/replay/1on1")
        File.WriteAllText(Wc3Folder & "/replay/1on1/001 - a vs b.w3g", "")
        File.WriteAllText(Wc3Folder & "/replay/Custom/Deep/002 - Custom Game.w3g", "")
        File.WriteAllText(Wc3Folder & "/replay/LastReplay.w3g", "")
        File.WriteAllText(Wc3Folder & "/replay/notes.txt", "")

        Using frmReplayBrowser As New ReplayBrowserForm(Wc3Folder, Wc3Folder & "\replay")
            frmReplayBrowser.Show()
            Dim Root As TreeNode = frmReplayBrowser.tvwReplays.Nodes(0)
            Assert.Equal({"1on1", "Custom", "LastReplay.w3g"}, Names(Root))
            Assert.Equal({"001 - a vs b.w3g"}, Names(Root.Nodes(0)))
            Assert.Equal({"002 - Custom Game.w3g"}, Names(Root.Nodes(1).Nodes(0)))
            Assert.True(File.Exists(CStr(Root.Nodes(1).Nodes(0).Nodes(0).Tag)))
        End Using
    End Sub

    Private Shared Function Names(ByVal Node As TreeNode) As String()
        Return Node.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray()
    End Function

End Class
