Imports System.Reflection
Imports System.Threading
Imports Microsoft.Win32
Imports GameStandIn

''' <summary>
''' Games described for the stand-in's ReplayWriter, and the program started once on a game folder
''' that the stand-in installed, as its start command starts it; Exit from its tray menu ends it.
''' </summary>
Public Class Games
    Implements IDisposable

    Public Const Header As String = "game TFT" & vbLf & "version 14" & vbLf & "build 6037" & vbLf & "name BNet" & vbLf &
        "map Maps\FrozenThrone\(2)EchoIsles.w3x" & vbLf & "creator Battle.net" & vbLf & "length 600" & vbLf
    Public Const OneOnOne As String = Header & "player 1 Grubby 0 1 Random:Orc 700" & vbLf & "player 2 Moon 1 2 NightElf 350" & vbLf &
        "chat 1 0 glhf" & vbLf & "chat 2 1 hi team" & vbLf
    Public Const TwoOnTwo As String = Header & "player 1 A 0 0 Human 0" & vbLf & "player 2 B 0 1 Orc 0" & vbLf &
        "player 3 C 1 2 Undead 0" & vbLf & "player 4 D 1 3 NightElf 0" & vbLf & "player 5 Watcher 12 12 Human 0" & vbLf

    Public Shared ReadOnly Wc3Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Public Shared ReadOnly ReplayFolder As String = Path.Combine(Wc3Folder, "replay")

    ''' <summary>Writes a described game to a file of its own and returns the file's path.</summary>
    Public Shared Function Write(ByVal Description As String) As String
        Dim Filename As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".w3g")
        File.WriteAllBytes(Filename, ReplayWriter.Record(Description))
        Return Filename
    End Function

    Public Sub New()
        Program.Main({"install", Wc3Folder})
        Dim Main As New Thread(AddressOf ReplayManager.Main)
        Main.SetApartmentState(ApartmentState.STA)
        Main.IsBackground = True
        Main.Start()
        Do Until Polling.IsAlive
            Thread.Sleep(50)
        Loop
    End Sub

    Public Shared ReadOnly Property Menu As Menu
        Get
            Return CType(GetType(ReplayManager).GetProperty("SystemTrayIcon", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), NotifyIcon).ContextMenu
        End Get
    End Property

    Public Shared ReadOnly Property Polling As Thread
        Get
            Return CType(GetType(ReplayManager).GetField("thdLastReplayCheck", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), Thread)
        End Get
    End Property

    ''' <summary>
    ''' The settings as the program reads them at its start with no settings key, and an empty
    ''' replay folder.
    ''' </summary>
    Public Shared Sub Reset()
        Registry.CurrentUser.DeleteSubKeyTree("Software\Replay Manager", False)
        GetType(ReplayManager).GetMethod("LoadSettings", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, {False})
        Directory.Delete(ReplayFolder, True)
        Directory.CreateDirectory(ReplayFolder)
    End Sub

    ''' <summary>
    ''' Records a game, or writes Content, as the game's LastReplay.w3g, gives the polling thread
    ''' time to file it, and returns every replay then in the replay folder, a path relative to it.
    ''' </summary>
    Public Shared Function Play(ByVal Description As String, Optional ByVal Content As Byte() = Nothing) As String()
        Dim LastReplay As String = Path.Combine(ReplayFolder, "LastReplay.w3g")
        ' As the stand-in does: the old file goes, the new one comes.
        File.Delete(LastReplay)
        File.WriteAllBytes(LastReplay, If(Content, ReplayWriter.Record(Description)))
        Dim Deadline As Date = Now.AddSeconds(5)
        Do While File.Exists(LastReplay) And Now < Deadline
            Thread.Sleep(100)
        Loop
        Dim Replays As String() = Directory.GetFiles(ReplayFolder, "*.w3g", SearchOption.AllDirectories)
        Array.Sort(Replays)
        Return Replays.Select(Function(f) f.Substring(ReplayFolder.Length + 1)).ToArray()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Menu.MenuItems(8).PerformClick()
    End Sub

End Class

<CollectionDefinition("Program")>
Public Class ProgramCollection
    Implements ICollectionFixture(Of Games)
End Class
