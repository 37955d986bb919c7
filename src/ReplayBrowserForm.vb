Public Class ReplayBrowserForm

    Public Sub New(ByVal Wc3Folder As String, ByVal ReplayFolder As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The replay folder holds all the browser lists; the game folder is not needed.
        Me.ReplayFolder = ReplayFolder

    End Sub

    Private ReplayFolder As String
    Private Replay As FileReplay

    Private Sub ReplayBrowserForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Root As TreeNode = tvwReplays.Nodes.Add("replay")
        AddFolder(Root, ReplayFolder)
        Root.Expand()
    End Sub

    ''' <summary>
    ''' Adds the subfolders of Folder, each with its own contents, and then its replays. A replay's
    ''' node holds the file's path in its Tag, a folder's node holds nothing.
    ''' </summary>
    Private Sub AddFolder(ByVal Node As TreeNode, ByVal Folder As String)
        If Not IO.Directory.Exists(Folder) Then Exit Sub
        Dim Entries As String() = IO.Directory.GetDirectories(Folder)
        Array.Sort(Entries)
        For Each SubFolder As String In Entries
            AddFolder(Node.Nodes.Add(IO.Path.GetFileName(SubFolder)), SubFolder)
        Next
        Entries = IO.Directory.GetFiles(Folder, "*.w3g")
        Array.Sort(Entries)
        For Each Filename As String In Entries
            Node.Nodes.Add(IO.Path.GetFileName(Filename)).Tag = Filename
        Next
    End Sub

    Private Sub tvwReplays_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwReplays.AfterSelect
        rtbDetails.Clear()
        btnChatlog.Enabled = False
        If e.Node.Tag Is Nothing Then Exit Sub
        Try
            Replay = New FileReplay(CStr(e.Node.Tag))
        Catch ex As Exception
            ' The browser stays open, so another replay can be chosen.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Replay Browser")
            Exit Sub
        End Try

        AddLine("Game: " & Replay.Game & " 1." & Replay.Version.ToString("00"), Color.White)
        AddLine("Length: " & (Replay.Length \ 60).ToString() & ":" & (Replay.Length Mod 60).ToString("00"), Color.White)
        AddLine("Game name: " & Replay.GameName, Color.White)
        AddLine("Map: " & Replay.MapName, Color.White)
        AddLine("Creator: " & Replay.CreatorName, Color.White)
        AddLine("Game type: " & Replay.GameType & If(Replay.CustomGame, " (Custom game)", " (Ladder game)"), Color.White)
        For i As Integer = 0 To Replay.Teams.Count - 1
            AddLine("", Color.White)
            AddLine("Team " & (i + 1).ToString(), Color.White)
            For Each Player As Player In Replay.Teams(i)
                AddLine(Player.Name & " (" & Player.Race & ") APM: " & Player.APM.ToString(), Player.Color)
            Next
        Next
        If Replay.Observers.Count > 0 Then
            AddLine("", Color.White)
            AddLine("Observers", Color.White)
            For Each Player As Player In Replay.Observers
                AddLine(Player.Name, Player.Color)
            Next
        End If
        btnChatlog.Enabled = True
    End Sub

    ''' <summary>
    ''' Appends one line in the colour set at the caret, the way ChatlogForm colours its parts.
    ''' </summary>
    Private Sub AddLine(ByVal Text As String, ByVal LineColor As Color)
        rtbDetails.SelectionColor = LineColor
        rtbDetails.AppendText(Text & vbCrLf)
    End Sub

    Private Sub btnChatlog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChatlog.Click
        Dim frmChatlog As New ChatlogForm(Replay)
        frmChatlog.Show(Me)
    End Sub

End Class
