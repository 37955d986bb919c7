Public Class ChatlogForm

    Public Sub New(ByRef Replay As FileReplay)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.Replay = Replay

    End Sub

    Private Replay As FileReplay

    Private Sub ChatlogForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        rtbChatlog.BackColor = Color.FromArgb(178, 180, 200)

        Dim chatMsg As ChatMessage
        For Each chatMsg In Replay.ChatMessages

            Select Case chatMsg.ChatMode
                Case 0
                    rtbChatlog.AppendText("[All] ")
                    ' The selection length is the label's length ("[All] " is 6), so only the
                    ' label is turned white below. Other modes get no label.
                    rtbChatlog.SelectionStart = rtbChatlog.Text.Length - 6
                    rtbChatlog.SelectionLength = 6
                Case 1
                    rtbChatlog.AppendText("[Allies] ")
                    rtbChatlog.SelectionStart = rtbChatlog.Text.Length - 9
                    rtbChatlog.SelectionLength = 9
                Case 2
                    rtbChatlog.AppendText("[Observers] ")
                    rtbChatlog.SelectionStart = rtbChatlog.Text.Length - 12
                    rtbChatlog.SelectionLength = 12
            End Select

            rtbChatlog.SelectionColor = Color.White

            rtbChatlog.AppendText(chatMsg.Player.Name)

            ' Selects just the name that was appended, so it takes the player's colour.
            rtbChatlog.SelectionStart = rtbChatlog.Text.Length - chatMsg.Player.Name.Length
            rtbChatlog.SelectionLength = chatMsg.Player.Name.Length
            rtbChatlog.SelectionColor = chatMsg.Player.Color

            rtbChatlog.AppendText(": " & chatMsg.Message & Chr(13) & Chr(10))
            ' The box keeps the line break as one character, so the appended text is the
            ' message plus 3. For "gg" that selects 5 characters: ": gg" and the break.
            rtbChatlog.SelectionStart = rtbChatlog.Text.Length - chatMsg.Message.Length - 3
            rtbChatlog.SelectionLength = chatMsg.Message.Length + 3
            rtbChatlog.SelectionColor = Color.White
        Next

        ' Clears the selection so the log opens at the top with nothing highlighted.
        rtbChatlog.SelectionStart = 0
        rtbChatlog.SelectionLength = 0
    End Sub

End Class
