Imports System.Reflection
Imports System.Threading
Imports Microsoft.Win32
Imports GameStandIn

''' <summary>
''' Games described for the stand-in's ReplayWriter, and the program, started once as its start
''' command starts it: first with no game installed, then the stand-in installs one.
''' </summary>
Public Class Games

    Public Const Header As String = "game TFT" & vbLf & "version 14" & vbLf & "build 6037" & vbLf & "name BNet" & vbLf &
        "map Maps\FrozenThrone\(2)EchoIsles.w3x" & vbLf & "creator Battle.net" & vbLf & "length 600" & vbLf
    Public Const OneOnOne As String = Header & "player 1 Grubby 0 1 Random:Orc 700" & vbLf & "player 2 Moon 1 2 NightElf 350" & vbLf &
        "chat 1 0 glhf" & vbLf & "chat 2 1 hi team" & vbLf
    Public Const TwoOnTwo As String = Header & "player 1 A 0 0 Human 0" & vbLf & "player 2 B 0 1 Orc 0" & vbLf &
        "player 3 C 1 2 Undead 0" & vbLf & "player 4 D 1 3 NightElf 0" & vbLf & "player 5 Watcher 12 12 Human 0" & vbLf

    Public Shared ReadOnly Wc3Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Public Shared ReadOnly ReplayFolder As String = Path.Combine(Wc3Folder, "replay")
    ''' <summary>
    ''' The program's own thread. It must be the first to touch ReplayManager and Windows Forms, as
    ''' in the program (Exit ends the thread that did), so no method that names a member of
    ''' ReplayManager runs before the program has started: Mono may set the class up when it
    ''' compiles such a method. Start starts it.
    ''' </summary>
    Public Shared ReadOnly Main As New Thread(Sub() ReplayManager.Main())
    ''' <summary>What the program said at its start, and whether its saver was enabled then.</summary>
    Public Shared ReadOnly StartMessage As String, StartEnabled As Boolean

    Shared Sub New()
        Main.SetApartmentState(ApartmentState.STA)
        Main.IsBackground = True
        Main.Start()
        StartMessage = Answer("OK")
        Do Until Polling.IsAlive
            Thread.Sleep(50)
        Loop
        StartEnabled = SaverEnabled()
        Program.Main({"install", Wc3Folder})
    End Sub

    Public Shared Sub Start()
    End Sub

    Private Shared Function SaverEnabled() As Boolean
        Return ReplayManager.Enabled
    End Function

    ''' <summary>Writes a described game to a file of its own and returns the file's path.</summary>
    Public Shared Function Write(ByVal Description As String) As String
        Dim Filename As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".w3g")
        File.WriteAllBytes(Filename, ReplayWriter.Record(Description))
        Return Filename
    End Function

    Public Shared ReadOnly Property Icon As NotifyIcon
        Get
            Return CType(GetType(ReplayManager).GetProperty("SystemTrayIcon", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), NotifyIcon)
        End Get
    End Property

    Public Shared ReadOnly Property Polling As Thread
        Get
            Return CType(GetType(ReplayManager).GetField("thdLastReplayCheck", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), Thread)
        End Get
    End Property

    ''' <summary>One of the program's forms, once it is shown.</summary>
    Public Shared Function Shown(Of T As Form)(ByVal Name As String) As T
        Return WaitFor(Function()
                           Dim Found As T = CType(GetType(ReplayManager).GetProperty(Name, BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), T)
                           Return If(Found IsNot Nothing AndAlso Found.Visible, Found, Nothing)
                       End Function)
    End Function

    ''' <summary>
    ''' Clicks a tray menu item on the program's own thread, where a user's click arrives: Mono's
    ''' tray icon keeps a window there. It returns at once, while a dialog it opens stays open.
    ''' </summary>
    Public Shared Sub Click(ByVal Index As Integer)
        Dim Window As Control = CType(GetType(NotifyIcon).GetField("window", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Icon), Control)
        Window.BeginInvoke(New MethodInvoker(AddressOf Icon.ContextMenu.MenuItems(Index).PerformClick))
    End Sub

    ''' <summary>Waits for the message box the program shows, presses one of its buttons and returns its text.</summary>
    Public Shared Function Answer(ByVal Button As String) As String
        Dim Box As Form = WaitFor(Function() Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.Visible))
        Dim Text As String = CStr(Box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Box))
        Box.BeginInvoke(New MethodInvoker(AddressOf Box.Controls.Cast(Of Control).OfType(Of Button).First(Function(b) b.Text = Button).PerformClick))
        WaitFor(Function() Not Box.Visible)
        Return Box.Text & ": " & Text
    End Function

    Public Shared Function WaitFor(Of T)(ByVal Found As Func(Of T)) As T
        Dim Deadline As Date = Now.AddSeconds(10)
        Do Until Now > Deadline
            Dim Result As T = Found()
            If Result IsNot Nothing AndAlso Not Result.Equals(False) AndAlso Not Result.Equals("") Then Return Result
            Thread.Sleep(100)
        Loop
        Throw New TimeoutException()
    End Function

    ''' <summary>Runs a step on the thread of the form it acts on, as the form's own events run.</summary>
    Public Shared Sub OnUi(ByVal Form As Form, ByVal Steps As Action)
        Dim Running As IAsyncResult = Form.BeginInvoke(Steps)
        If Not Running.AsyncWaitHandle.WaitOne(10000) Then Throw New TimeoutException()
        Form.EndInvoke(Running)
    End Sub

    ''' <summary>
    ''' The settings as the program reads them at its start with no settings key, and an empty
    ''' replay folder.
    ''' </summary>
    Public Shared Sub Reset()
        Registry.CurrentUser.DeleteSubKeyTree("Software\Replay Manager", False)
        Array.Clear(ReplayManager.Account, 0, 10)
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

End Class

''' <summary>Runs the program's tests in their order, Exit last, as it ends the program.</summary>
Public Class ExitLast
    Implements ITestCaseOrderer

    Public Function OrderTestCases(Of TTestCase As ITestCase)(ByVal TestCases As IEnumerable(Of TTestCase)) As IEnumerable(Of TTestCase) Implements ITestCaseOrderer.OrderTestCases
        Return TestCases.OrderBy(Function(t) t.TestMethod.Method.Name.StartsWith("Exit"))
    End Function

End Class
