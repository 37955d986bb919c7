' A stand-in for the game, which can't run here. It does two things the game and Windows do for
' Replay Manager:
'   install DIR       what an installed game and Windows leave behind: DIR\replay, the game's
'                     InstallPath value (DIR), and the two ...\Windows\CurrentVersion\Run keys,
'                     CurrentUser and LocalMachine, which Mono's registry lacks until made.
'   record DIR FILE   what the game does when a game ends: writes DIR\replay\LastReplay.w3g, here
'                     from the plain text description in FILE (see ReplayWriter).
Imports Microsoft.Win32

Public Module Program

    Function Main(ByVal Args As String()) As Integer
        If Args.Length = 2 AndAlso Args(0) = "install" Then
            Directory.CreateDirectory(Path.Combine(Args(1), "replay"))
            Registry.CurrentUser.CreateSubKey("Software\Blizzard Entertainment\Warcraft III").SetValue("InstallPath", Path.GetFullPath(Args(1)))
            Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Run")
            Registry.LocalMachine.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Run")
        ElseIf Args.Length = 3 AndAlso Args(0) = "record" Then
            ' Written beside the target and moved in, so a poll never sees half a replay.
            Dim Target As String = Path.Combine(Args(1), "replay", "LastReplay.w3g")
            File.WriteAllBytes(Target & ".tmp", ReplayWriter.Record(File.ReadAllText(Args(2))))
            If File.Exists(Target) Then File.Delete(Target)
            File.Move(Target & ".tmp", Target)
        Else
            Console.Error.WriteLine("usage: GameStandIn.exe install DIR | record DIR FILE")
            Return 1
        End If
        Return 0
    End Function

End Module
