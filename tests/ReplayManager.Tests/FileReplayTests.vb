Public Class FileReplayTests

    <Fact>
    Public Sub OneOnOneLadderReplayIsReadWhole()
        Dim Replay As New FileReplay(Games.Write(Games.OneOnOne))
        ' BNetTournament is False because the build is 6037 rather than 0, and LadderGame is True
        ' because the description has no custom line.
        Assert.Equal({"TFT", 14, 6037, 600L, True, False, True, False},
                     {Replay.Game, Replay.Version, Replay.Build, Replay.Length, Replay.MultiPlayer, Replay.BNetTournament, Replay.LadderGame, Replay.CustomGame})
        Assert.Equal({"BNet", "Maps\FrozenThrone\(2)EchoIsles.w3x", "Battle.net", "1on1"}, {Replay.GameName, Replay.MapName, Replay.CreatorName, Replay.GameType})
        Dim Grubby As Player = Replay.Teams(0)(0), Moon As Player = Replay.Teams(1)(0)
        ' APM counts actions from the third minute: 700 actions over a 600 second game leave 7
        ' minutes, so 700 / 7 = 100, and Moon's 350 / 7 = 50.
        Assert.Equal({"Grubby", "Orc", True, 100, 0, 1}, {Grubby.Name, Grubby.Race, Grubby.Random, Grubby.APM, Grubby.TeamID, Grubby.ColorIndex})
        Assert.Equal({"Moon", "NightElf", False, 50}, {Moon.Name, Moon.Race, Moon.Random, Moon.APM})
        Assert.Equal(Color.FromArgb(28, 230, 185), Moon.Color)
        Assert.Equal("Grubby (O) vs Moon (N).w3g", Replay.Filename)
        Assert.Equal(2, Replay.ChatMessages.Count)
        ' Same, not Equal: the chat line "2 1 hi team" points at the very Player object held in
        ' the team list, and its mode 1 is to allies.
        Assert.Same(Moon, Replay.ChatMessages(1).Player)
        Assert.Equal({1, "hi team"}, {Replay.ChatMessages(1).ChatMode, Replay.ChatMessages(1).Message})
    End Sub

    <Fact>
    Public Sub TextIsReadAsUtf8()
        ' Both added characters are beyond ASCII, taking two and three bytes in UTF-8, so reading
        ' them as single bytes would garble every field.
        Dim Name As String = "Zo" & ChrW(235) & ChrW(26376)
        Dim Replay As New FileReplay(Games.Write(Games.Header & "creator " & Name & vbLf & "player 1 " & Name & " 0 0 Human 0" & vbLf & "player 2 Moon 1 1 Orc 0" & vbLf & "chat 2 0 " & Name))
        Assert.Equal({Name, Name, Name}, {Replay.CreatorName, Replay.Teams(0)(0).Name, Replay.ChatMessages(0).Message})
    End Sub

    <Fact>
    Public Sub TeamsObserversAndGameTypes()
        Dim Replay As New FileReplay(Games.Write(Games.TwoOnTwo))
        Assert.Equal("2on2", Replay.GameType)
        Assert.Equal({"A", "B"}, {Replay.Teams(0)(0).Name, Replay.Teams(0)(1).Name})
        Assert.Equal({"C", "D"}, {Replay.Teams(1)(0).Name, Replay.Teams(1)(1).Name})
        Assert.Equal("Watcher", Assert.Single(Replay.Observers.Cast(Of Player)).Name)
        Assert.True(Replay.Observers(0).Observer)

        Replay = New FileReplay(Games.Write(Games.Header & "player 1 A 0 0 Human 0" & vbLf & "player 2 B 1 1 Orc 0" & vbLf & "player 3 C 2 2 Undead 0"))
        Assert.Equal("FFA", Replay.GameType)
        ' This adds a second player with ID 4 on team 0, leaving teams of three and two, which is
        ' not read as 2on2.
        Replay = New FileReplay(Games.Write(Games.TwoOnTwo & "player 4 D 0 3 NightElf 0"))
        Assert.Equal("FFA", Replay.GameType)
    End Sub

    <Fact>
    Public Sub CustomGameWithComputerPlayer()
        Dim Replay As New FileReplay(Games.Write(Games.Header & "custom" & vbLf & "player 1 Host 0 0 Human 0" & vbLf & "player 2 Computer 1 1 Undead 0 computer"))
        Assert.True(Replay.CustomGame)
        Assert.False(Replay.LadderGame)
        ' ComputerPlayer comes from the slot byte that the trailing "computer" word sets.
        Assert.Equal({False, True}, {Replay.Teams(0)(0).ComputerPlayer, Replay.Teams(1)(0).ComputerPlayer})
        Assert.Equal({"Human", "Undead"}, {Replay.Teams(0)(0).Race, Replay.Teams(1)(0).Race})
    End Sub

    <Fact>
    Public Sub OldHeaderAndTournamentBuild()
        Dim Replay As New FileReplay(Games.Write(Games.OneOnOne & "game RoC" & vbLf & "version 5" & vbLf & "build 0"))
        ' A version 5 replay gets the version 0 header, which carries no game ID, yet the game is
        ' expected as RoC; build 0 marks a tournament game.
        Assert.Equal({"RoC", 5, 0, True}, {Replay.Game, Replay.Version, Replay.Build, Replay.BNetTournament})
        Assert.Equal("Grubby (O) vs Moon (N).w3g", Replay.Filename)
        ' Below version 7 the writer puts no chat into the data at all.
        Assert.Equal(0, Replay.ChatMessages.Count)
        ' From version 7 every slot holds a handicap.
        Replay = New FileReplay(Games.Write(Games.OneOnOne & "version 7"))
        Assert.Equal({"Grubby (O) vs Moon (N).w3g", "glhf"}, {Replay.Filename, Replay.ChatMessages(0).Message})
    End Sub

    <Fact>
    Public Sub AccountsArePutFirst()
        ' Only the second account name is set; D's team comes first with D at its head, ahead of
        ' C.
        Dim Replay As New FileReplay(Games.Write(Games.TwoOnTwo), {"", "D", "", "", "", "", "", "", "", ""})
        Assert.Equal({"D", "C"}, {Replay.Teams(0)(0).Name, Replay.Teams(0)(1).Name})
        Assert.Equal({"A", "B"}, {Replay.Teams(1)(0).Name, Replay.Teams(1)(1).Name})
        ' The account's team is larger than the first one.
        Replay = New FileReplay(Games.Write(Games.Header & "player 1 A 0 0 Human 0" & vbLf & "player 2 B 1 1 Orc 0" & vbLf & "player 3 C 1 2 Undead 0"), {"B", "", "", "", "", "", "", "", "", ""})
        ' Team 1 holds B and C, so it moves ahead of A's team and B leads it.
        Assert.Equal({"B", "C", "A"}, {Replay.Teams(0)(0).Name, Replay.Teams(0)(1).Name, Replay.Teams(1)(0).Name})
    End Sub

    <Fact>
    Public Sub FilesThatAreNoReplayGiveReplayException()
        Dim Filename As String = Path.GetTempFileName()
        File.WriteAllBytes(Filename, Text.Encoding.ASCII.GetBytes("PK" & Chr(3) & Chr(4) & Chr(0) & "not a replay"))
        Dim ex As ReplayException = Assert.Throws(Of ReplayException)(Function() New FileReplay(Filename))
        Assert.EndsWith("is no Warcraft3 replay file.", ex.Message)

        ' The first data block says it holds no bytes.
        Filename = Games.Write(Games.OneOnOne)
        Dim Content As Byte() = File.ReadAllBytes(Filename)
        ' At version 14 the header is &H44 bytes long, so the two bytes there are the first
        ' block's compressed length.
        Content(&H44) = 0 : Content(&H45) = 0
        File.WriteAllBytes(Filename, Content)
        ex = Assert.Throws(Of ReplayException)(Function() New FileReplay(Filename))
        Assert.Equal("Invalid data block, replay file could be invalid.", ex.Message)
    End Sub

End Class
