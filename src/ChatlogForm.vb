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

            ' Each part takes the colour set at the caret, which stays at the end of the text:
            ' the label and the message white, the name the player's colour. Other modes get no
            ' label.
            rtbChatlog.SelectionColor = Color.White
            Select Case chatMsg.ChatMode
                Case 0
                    rtbChatlog.AppendText("[All] ")
                Case 1
                    rtbChatlog.AppendText("[Allies] ")
                Case 2
                    rtbChatlog.AppendText("[Observers] ")
            End Select

            rtbChatlog.SelectionColor = chatMsg.Player.Color
            rtbChatlog.AppendText(chatMsg.Player.Name)

            rtbChatlog.SelectionColor = Color.White
            rtbChatlog.AppendText(": " & chatMsg.Message & vbCrLf)
        Next

        ' Clears the selection so the log opens at the top with nothing highlighted.
        rtbChatlog.SelectionStart = 0
        rtbChatlog.SelectionLength = 0
    End Sub

End Class
