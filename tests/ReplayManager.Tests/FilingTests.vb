Imports Microsoft.Win32

Partial Public Class ProgramTests

    <Fact>
    Public Sub DefaultPatternsFileEachGameTypeWithItsOwnCounter()
        ' Play returns every replay in the folder, so the final assertion sees all four filed
        ' games.
        Games.Play(Games.OneOnOne)
        Games.Play(Games.OneOnOne)
        Games.Play(Games.TwoOnTwo)
        Assert.Equal({"1on1/001 - Grubby (O) vs Moon (N).w3g", "1on1/002 - Grubby (O) vs Moon (N).w3g", "2on2/001 - A (H) B (O) vs C (U) D (N).w3g",
                      "FFA/001 - A (H) B (O) C (U).w3g"},
                     Games.Play(Games.Header & "player 1 A 0 0 Human 0" & vbLf & "player 2 B 1 1 Orc 0" & vbLf & "player 3 C 2 2 Undead 0"))
        ' After two 1on1 games are filed, the stored 1on1 counter stands at 3.
        Assert.Equal("3", Registry.CurrentUser.OpenSubKey("Software\Replay Manager\Replay Saver").GetValue("ID1on1"))
    End Sub

    <Fact>
    Public Sub TokensRepeatsAndMalformedPatterns()
        ReplayManager.DateFormat = "1"
        ReplayManager.Folder1on1 = "%g%\%yyyy%"
        ReplayManager.Filename1on1 = "%v% %m% %gn% %r1.1% %d% %dd%.%mm%.%yy% &%p*.1% &"
        Dim Filed As String() = Games.Play(Games.OneOnOne)
        ' The date tokens are checked against the filed file's write time rather than the clock.
        Dim Written As Date = File.GetLastWriteTime(Path.Combine(Games.ReplayFolder, Filed(0)))
        ' DateFormat "1" makes %d% read yy-MM-dd, %m% drops the map's folders and extension, and
        ' the &...& part yields both first players, Grubby Moon.
        Dim Name As String = "TFT/" & Written.ToString("yyyy") & "/v1.14 (2)EchoIsles BNet Orc " & Written.ToString("yy-MM-dd dd.MM.yy") & " Grubby Moon"
        Assert.Equal({Name & ".w3g"}, Filed)
        ' The same name filed again gets (2) added rather than replacing the first file.
        Assert.Equal({Name & "(2).w3g", Name & ".w3g"}, Games.Play(Games.OneOnOne))

        ReplayManager.Filename1on1 = "%id% - %p1.1"
        ' The missing closing % after %p1.1 gives the syntax error name, still in the TFT/year
        ' folder.
        Assert.Contains("TFT/" & Written.ToString("yyyy") & "/Error in filename syntax.w3g", Games.Play(Games.OneOnOne))
    End Sub

    <Fact>
    Public Sub RulesThatLeaveAReplayWhereItIs()
        Dim Computer As String = Games.Header & "player 1 Host 0 0 Human 0" & vbLf & "player 2 Computer 1 1 Undead 0 computer"
        Dim Left As String() = {"LastReplay.w3g"}
        ' Computer and custom games stay in place while SaveAIGames and the custom game setting
        ' are off.
        Assert.Equal(Left, Games.Play(Computer))
        Assert.Equal(Left, Games.Play(Games.OneOnOne & "custom"))
        Assert.Equal(Left, Games.Play("", Text.Encoding.ASCII.GetBytes("no replay" & Chr(0))))
        ' A name that can't be a file is tried once, and takes one ID.
        ReplayManager.Filename1on1 = "%id% %gn%"
        ' The slash in the game name makes the name unusable as a filename.
        Assert.Equal(Left, Games.Play(Games.OneOnOne & "name 1/2"))
        Assert.Equal("2", Registry.CurrentUser.OpenSubKey("Software\Replay Manager\Replay Saver").GetValue("ID1on1"))
        ReplayManager.Enabled = False
        Assert.Equal(Left, Games.Play(Games.OneOnOne))
        ' None of these cases, the bytes that are no replay included, ends the polling thread.
        Assert.True(Games.Polling.IsAlive)
    End Sub

    <Fact>
    Public Sub MapListAiAndCustomGameSettings()
        Dim Folder As String = Environment.CurrentDirectory
        ' maplist.txt is looked up in the current directory, so it is switched to the game folder
        ' and restored in Finally.
        Environment.CurrentDirectory = Games.Wc3Folder
        Try
            ReplayManager.MapList = True
            File.WriteAllText("maplist.txt", "Maps\FrozenThrone\(4)TwistedMeadows.w3x" & vbLf)
            Assert.Equal({"LastReplay.w3g"}, Games.Play(Games.OneOnOne))
            File.AppendAllText("maplist.txt", "Maps\FrozenThrone\(2)EchoIsles.w3x" & vbLf)
            Assert.Equal({"1on1/001 - Grubby (O) vs Moon (N).w3g"}, Games.Play(Games.OneOnOne))
        Finally
            Environment.CurrentDirectory = Folder
        End Try

        ReplayManager.SaveAIGames = True
        ' The AI game takes 002 from the same 1on1 counter.
        Assert.Contains("1on1/002 - Host (H) vs Computer (U).w3g", Games.Play(Games.Header & "player 1 Host 0 0 Human 0" & vbLf & "player 2 Computer 1 1 Undead 0 computer"))
        ReplayManager.TreatCustomGamesAsLadderGames = "1"
        Assert.Contains("1on1/003 - Grubby (O) vs Moon (N).w3g", Games.Play(Games.OneOnOne & "custom"))
        ReplayManager.TreatCustomGamesAsLadderGames = "2"
        Registry.CurrentUser.OpenSubKey("Software\Replay Manager\Replay Saver", True).SetValue("IDCustom", "41")
        ' Setting "2" files custom games under Custom with a counter of their own, here seeded at
        ' 41.
        Assert.Contains("Custom/041 - Custom Game.w3g", Games.Play(Games.OneOnOne & "custom"))
        ' Filing under Custom leaves the 1on1 counter untouched.
        Assert.Equal("4", Registry.CurrentUser.OpenSubKey("Software\Replay Manager\Replay Saver").GetValue("ID1on1"))
    End Sub

    <Fact>
    Public Sub AccountPriorityNamesTheAccountFirst()
        ReplayManager.AccountPriority = True
        ReplayManager.Account(0) = "Moon"
        Assert.Equal({"1on1/001 - Moon (N) vs Grubby (O).w3g"}, Games.Play(Games.OneOnOne))
    End Sub

    <Fact>
    Public Sub AutostartWritesAndRemovesItsRunValue()
        Dim Machine As MenuItem = Games.Icon.ContextMenu.MenuItems(3), User As MenuItem = Games.Icon.ContextMenu.MenuItems(4)
        Dim RunKey As String = "Software\Microsoft\Windows\CurrentVersion\Run"
        Games.Click(3)
        ' Click returns at once, so the Run value is polled for.
        Assert.Equal(Application.ExecutablePath, Games.WaitFor(Function() Registry.LocalMachine.OpenSubKey(RunKey).GetValue("Replay Manager")))
        Games.Click(4)
        Assert.Equal(Application.ExecutablePath, Games.WaitFor(Function() Registry.CurrentUser.OpenSubKey(RunKey).GetValue("Replay Manager")))
        Assert.Equal({False, True}, {Machine.Checked, User.Checked})
        ' Choosing the user entry unchecks the machine entry and deletes its Run value.
        Assert.Null(Registry.LocalMachine.OpenSubKey(RunKey).GetValue("Replay Manager"))
        Games.Click(4)
        Games.WaitFor(Function() Not User.Checked)
        Assert.Null(Registry.CurrentUser.OpenSubKey(RunKey).GetValue("Replay Manager"))
    End Sub

End Class
