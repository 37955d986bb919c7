Public Class FileReplayTests

    <Fact>
    Public Sub FileThatIsNoReplayGivesReplayException()
        Dim Filename As String = Path.GetTempFileName()
        File.WriteAllBytes(Filename, Text.Encoding.ASCII.GetBytes("PK" & Chr(3) & Chr(4) & Chr(0) & "not a replay"))
        Dim ex As ReplayException = Assert.Throws(Of ReplayException)(Function() New FileReplay(Filename))
        Assert.EndsWith("is no Warcraft3 replay file.", ex.Message)
    End Sub

End Class
