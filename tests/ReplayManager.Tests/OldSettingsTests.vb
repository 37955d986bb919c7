''' <summary>
''' The program run as a process on a home of its own, with the stand-in, and its question
''' answered with xdotool as a user answers it.
''' </summary>
Public Class OldSettingsTests

    ''' <summary>
    ''' xUnit builds a new instance for each theory row, so each row gets its own random directory
    ''' under the temp path as HOME, and every process the test starts reads and writes settings
    ''' there.
    ''' </summary>
    Private ReadOnly Home As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    Private Function Run(ByVal Program As String, ByVal Arguments As String) As Process
        Dim Info As New ProcessStartInfo(Program, Arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Info.EnvironmentVariables("HOME") = Home
        ' Mono keeps its registry as files under MONO_REGISTRY_PATH, which is why the old settings
        ' key can be planted below as a folder with a values.xml file; MONO_IOMAP set to "all"
        ' lets Mono ignore case differences in paths.
        Info.EnvironmentVariables("MONO_REGISTRY_PATH") = Home & "/registry"
        Info.EnvironmentVariables("MONO_IOMAP") = "all"
        Return Process.Start(Info)
    End Function

    <Theory>
    <InlineData("Return", "Solo/012 Moon vs Grubby.w3g")>
    <InlineData("Tab Return", "1on1/001 - Grubby (O) vs Moon (N).w3g")>
    Public Sub OldSettingsAreMovedOnYesAndDeletedEitherWay(ByVal Keys As String, ByVal Filed As String)
        Dim Bin As String = Path.GetDirectoryName(GetType(OldSettingsTests).Assembly.Location) & "/"
        Run("mono", """" & Bin & "GameStandIn.exe"" install " & Home).WaitForExit(10000)
        ' The old key lives under LocalMachine, while the program's current settings are read from
        ' the current user's hive.
        Dim Old As String = Home & "/registry/LocalMachine/software/replay manager/replay saver"
        Directory.CreateDirectory(Old)
        File.WriteAllText(Old & "/values.xml", "<values>" &
            "<value name=""ID1on1"" type=""string"">12</value><value name=""Folder1on1"" type=""string"">Solo</value>" &
            "<value name=""Filename1on1"" type=""string"">%id% %p1.1% vs %p2.1%</value>" &
            "<value name=""Account0"" type=""string"">Moon</value><value name=""AccountPriority"" type=""string"">True</value></values>")
        File.WriteAllText(Home & "/1on1.txt", Games.OneOnOne)

        Using Manager As Process = Run("mono", """" & Bin & "ReplayManager.exe""")
            Try
                ' xdotool prints the id of the visible window whose title is exactly "Replay
                ' Manager"; the lambda starts a new search each time WaitFor calls it.
                Dim Window As String = Games.WaitFor(Function() Run("xdotool", "search --onlyvisible --name ""^Replay Manager$""").StandardOutput.ReadToEnd().Trim())
                ' The keys answer the program's question as a user would. With "Return" the old
                ' folder Solo, ID 12 and pattern "%id% %p1.1% vs %p2.1%" are used, giving
                ' "Solo/012 Moon vs Grubby.w3g". With "Tab Return" the defaults give "1on1/001 -
                ' Grubby (O) vs Moon (N).w3g".
                Run("xdotool", "windowfocus " & Window & " key " & Keys).WaitForExit(10000)
                ' The whole "replay manager" key must be gone whichever answer was given, and this
                ' happens before any game is recorded.
                Games.WaitFor(Function() Not Directory.Exists(Home & "/registry/LocalMachine/software/replay manager"))
                Run("mono", """" & Bin & "GameStandIn.exe"" record " & Home & " " & Home & "/1on1.txt").WaitForExit(10000)
                Games.WaitFor(Function() File.Exists(Path.Combine(Home, "replay", Filed)))
            Finally
                Manager.Kill()
            End Try
        End Using
    End Sub

End Class
