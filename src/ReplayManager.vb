' Runs as a tray program that watches the game's LastReplay.w3g and files each new replay under a
' folder and name built from user patterns. Main moves any old machine-wide settings to the
' current user, loads settings, starts a polling thread and runs a message loop with no main form.
' The poll thread calls ProcessReplay when the file's write time differs from CreationDate;
' ProcessReplay parses it through LoadReplay, filters it, picks a folder and filename pattern by
' game type, expands both with CompileString and moves the file. Settings live in shared fields
' that LoadSettings fills from the registry and SaveSettings writes back from ReplaySaverForm.
' Tray menu handlers open the browser, settings and About forms and toggle the autostart Run
' entries.
Option Strict Off
Option Explicit On 

Imports Microsoft.Win32
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms

''' <summary>
''' Every member is Shared, so the class holds one global program state; the shared settings fields
''' are written on the UI thread and read by the poll thread.
''' </summary>
Public Class ReplayManager

    ''' <summary>
    ''' Each form reference is kept after the form is shown so a repeated menu click can bring the
    ''' open window forward; the flags below say whether it is still open.
    ''' </summary>
    Shared WithEvents frmReplayBrowser As ReplayBrowserForm
    Shared WithEvents frmReplaySaver As ReplaySaverForm
    ''' <summary>
    ''' Created at type load so Main can set it up at once; its DoubleClick opens the replay
    ''' browser, like menu item 0.
    ''' </summary>
    Shared WithEvents SystemTrayIcon As New NotifyIcon()
    Shared WithEvents FSW As FileSystemWatcher
    ''' <summary>
    ''' A plain new Thread runs in the foreground, so ExitProgram must abort it or the process would
    ''' not end.
    ''' </summary>
    Shared thdLastReplayCheck As New Thread(AddressOf LastReplayCheck)
    ''' <summary>
    ''' The replay parsed last by LoadReplay; ProcessReplay and CompileString both read its teams,
    ''' map and game type.
    ''' </summary>
    Private Shared Replay As FileReplay
    ''' <summary>
    ''' Set when a form is shown and cleared by its Closed handler, so only one copy of each form is
    ''' created at a time.
    ''' </summary>
    Private Shared ReplayBrowserOpened As Boolean = False
    Private Shared ReplaySaverOpened As Boolean = False
    ''' <summary>
    ''' Write time of the LastReplay.w3g being handled; the default Date value means nothing is
    ''' pending, and the %d%, %dd%, %mm%, %yy% and %yyyy% tokens format this value.
    ''' </summary>
    Private Shared CreationDate As New Date
    ''' <summary>
    ''' Game install path read from the registry; replays are looked for and filed under its
    ''' "\replay" subfolder, and an empty value keeps the saver disabled.
    ''' </summary>
    Public Shared Wc3Folder As String = ""
    Public Shared Enabled As Boolean = False
    ''' <summary>
    ''' A code from "0" to "3" that selects the %d% format in CompileString and a radio button in
    ''' the settings form.
    ''' </summary>
    Public Shared DateFormat As String = ""
    ''' <summary>
    ''' Each Folder and Filename pair is a pattern expanded by CompileString; the folder is relative
    ''' to the replay folder and ".w3g" is added to the filename.
    ''' </summary>
    Public Shared Folder1on1 As String = ""
    Public Shared Filename1on1 As String = ""
    Public Shared Folder2on2 As String = ""
    Public Shared Filename2on2 As String = ""
    Public Shared Folder3on3 As String = ""
    Public Shared Filename3on3 As String = ""
    Public Shared Folder4on4 As String = ""
    Public Shared Filename4on4 As String = ""
    Public Shared FolderFFA As String = ""
    Public Shared FilenameFFA As String = ""
    Public Shared FolderCustom As String = ""
    Public Shared FilenameCustom As String = ""
    ''' <summary>
    ''' "0" skips custom games, "1" files them with the ladder pattern for their game type, and "2"
    ''' uses FolderCustom and FilenameCustom with their own ID counter.
    ''' </summary>
    Public Shared TreatCustomGamesAsLadderGames As String = ""
    Public Shared SaveAIGames As Boolean = False
    ''' <summary>
    ''' Both flags mirror whether a "Replay Manager" value exists under the Run key of that hive;
    ''' LoadSettings reads them and the autostart handlers keep them in step.
    ''' </summary>
    Public Shared RunOnBootMachine As Boolean = False
    Public Shared RunOnBootUser As Boolean = False
    Public Shared MapList As Boolean = False
    Public Shared AccountPriority As Boolean = False
    ''' <summary>
    ''' Ten account slots, 0 to 9, stored as Account0 to Account9; empty or Nothing slots are
    ''' skipped when written or shown, since VB compares Nothing equal to "".
    ''' </summary>
    Public Shared Account(9) As String

    ''' <summary>
    ''' Main must run on an STA thread because it creates WinForms objects and dialogs;
    ''' Application.Run then keeps the tray icon alive until ExitProgram calls Application.Exit.
    ''' </summary>
    <STAThread()> Shared Sub Main()

        Dim frm As New ReplaySaverForm()
        ' The autostart handlers and Main address items by position, so item 3 must stay the
        ' machine autostart and item 4 the user autostart.
        Dim ctxContextMenu As New ContextMenu(New MenuItem() {New MenuItem("Replay Browser...", New EventHandler(AddressOf ShowReplayBrowser)), _
                                                              New MenuItem("ReplaySaver...", New EventHandler(AddressOf ShowReplaySaver)), _
                                                              New MenuItem("-"), _
                                                              New MenuItem("Autostart (Local Machine)", New EventHandler(AddressOf AutostartMachine_Clicked)), _
                                                              New MenuItem("Autostart (Current User)", New EventHandler(AddressOf AutostartUser_Clicked)), _
                                                              New MenuItem("-"), _
                                                              New MenuItem("About...", New EventHandler(AddressOf ShowAbout)), _
                                                              New MenuItem("-"), _
                                                              New MenuItem("Exit", New EventHandler(AddressOf ExitProgram))})
        SystemTrayIcon.Icon = frm.Icon
        SystemTrayIcon.Text = "Replay Manager"
        SystemTrayIcon.ContextMenu = ctxContextMenu
        SystemTrayIcon.Visible = True
        ' The default item is drawn in bold; a double-click on the icon is handled separately by
        ' SystemTrayIcon_DoubleClick.
        ctxContextMenu.MenuItems(0).DefaultItem = True
        ' A settings key under LocalMachine marks the older storage place; whichever answer is
        ' given, the old tree is removed so the question is asked only once.
        Dim rkReg As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Replay Manager\Replay Saver", False)
        If rkReg IsNot Nothing Then
            If MsgBox("Replay Manager now stores its settings in the CurrentUser part of the registry. Do you want Replay Manager to move your old settings to the new location?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Replay Manager") = vbYes Then
                Dim rkSaveReg As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Replay Manager\Replay Saver", True)
                If rkSaveReg Is Nothing Then rkSaveReg = Registry.CurrentUser.CreateSubKey("Software\Replay Manager\Replay Saver")
                ' The ID counters are copied directly since LoadSettings does not read them; a
                ' missing counter starts at "1".
                rkSaveReg.SetValue("ID1on1", rkReg.GetValue("ID1on1", "1"))
                rkSaveReg.SetValue("ID2on2", rkReg.GetValue("ID2on2", "1"))
                rkSaveReg.SetValue("ID3on3", rkReg.GetValue("ID3on3", "1"))
                rkSaveReg.SetValue("ID4on4", rkReg.GetValue("ID4on4", "1"))
                rkSaveReg.SetValue("IDFFA", rkReg.GetValue("IDFFA", "1"))
                rkSaveReg.SetValue("IDCustom", rkReg.GetValue("IDCustom", "1"))
                ' Loading with True reads the old LocalMachine values into the shared fields,
                ' which the following lines write to the CurrentUser key.
                LoadSettings(True)
                rkSaveReg.SetValue("Enabled", Enabled.ToString())
                rkSaveReg.SetValue("DateFormat", DateFormat)
                rkSaveReg.SetValue("Folder1on1", Folder1on1)
                rkSaveReg.SetValue("Filename1on1", Filename1on1)
                rkSaveReg.SetValue("Folder2on2", Folder2on2)
                rkSaveReg.SetValue("Filename2on2", Filename2on2)
                rkSaveReg.SetValue("Folder3on3", Folder3on3)
                rkSaveReg.SetValue("Filename3on3", Filename3on3)
                rkSaveReg.SetValue("Folder4on4", Folder4on4)
                rkSaveReg.SetValue("Filename4on4", Filename4on4)
                rkSaveReg.SetValue("FolderFFA", FolderFFA)
                rkSaveReg.SetValue("FilenameFFA", FilenameFFA)
                rkSaveReg.SetValue("TreatCustomGamesAsLadderGames", TreatCustomGamesAsLadderGames)
                rkSaveReg.SetValue("FolderCustom", FolderCustom)
                rkSaveReg.SetValue("FilenameCustom", FilenameCustom)
                ' SetValue with a Boolean stores its text, "True" or "False", which is the form
                ' LoadSettings compares against.
                rkSaveReg.SetValue("SaveAIGames", SaveAIGames)
                rkSaveReg.SetValue("MapList", MapList)
                rkSaveReg.SetValue("AccountPriority", AccountPriority)
                ' Only filled slots are copied, so, for example, three accounts become Account0 to
                ' Account2 in the new key.
                For i As Integer = 0 To 9
                    If Account(i) <> "" Then rkSaveReg.SetValue("Account" & i.ToString(), Account(i))
                Next
                ' Deleting under LocalMachine needs write access; when that fails the exception is
                ' swallowed and the old key stays, so the prompt returns at the next start.
                Try
                    rkReg = Registry.LocalMachine.OpenSubKey("Software", True)
                    rkReg.DeleteSubKeyTree("Replay Manager")
                Catch
                End Try
            Else
                ' Declining the move still deletes the old key, so those settings are dropped and
                ' the defaults or the current user's values apply.
                Try
                    rkReg = Registry.LocalMachine.OpenSubKey("Software", True)
                    rkReg.DeleteSubKeyTree("Replay Manager")
                Catch
                End Try
            End If
        End If
        ' The second load reads the CurrentUser key, overriding any values left in the fields by
        ' the migration.
        LoadSettings(False)

        ' Each menu item starts unchecked, so calling its handler checks it and rewrites the Run
        ' value with the current executable path. With both values present, the machine call
        ' checks item 3; the user call then checks item 4, finds item 3 checked and calls the
        ' machine handler, which unchecks it and deletes the machine value, so only the user entry
        ' remains.
        If RunOnBootMachine Then AutostartMachine_Clicked(SystemTrayIcon.ContextMenu.MenuItems(3), New EventArgs)
        If RunOnBootUser Then AutostartUser_Clicked(SystemTrayIcon.ContextMenu.MenuItems(4), New EventArgs)

        ' The poll thread starts only after the settings are loaded, because its first check reads
        ' Wc3Folder and Enabled.
        thdLastReplayCheck.Start()
        Application.Run()

    End Sub

    ''' <summary>
    ''' Polls every two seconds and never returns; ExitProgram ends it by aborting the thread.
    ''' </summary>
    Private Shared Sub LastReplayCheck()
        Do
            Thread.Sleep(2000)
            ' A replay is handled when the file exists and either nothing is pending or its write
            ' time differs from the one last handled. For example, a replay left in place after a
            ' failed move keeps its time in CreationDate and is skipped until the game overwrites
            ' it.
            If File.Exists(Wc3Folder & "\replay\" & "LastReplay.w3g") AndAlso _
                    (CreationDate = Nothing Or _
                    CreationDate <> File.GetLastWriteTime(Wc3Folder & "\replay\" & "LastReplay.w3g")) Then ProcessReplay()
        Loop
    End Sub

    ''' <summary>
    ''' Clearing the flag lets the next menu click or double-click create a new browser form.
    ''' </summary>
    Private Shared Sub frmReplaybrowser_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles frmReplayBrowser.Closed
        ReplayBrowserOpened = False
    End Sub

    Private Shared Sub frmReplaySaver_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles frmReplaySaver.Closed
        ReplaySaverOpened = False
    End Sub

    ''' <summary>
    ''' Builds the settings dialog from the shared fields, shows it modally and saves through
    ''' SaveSettings only when it closes with OK.
    ''' </summary>
    Private Shared Sub ShowReplaySaver(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Initialise and show the ReplaySaver form
        If Not ReplaySaverOpened Then
            ReplaySaverOpened = True
            frmReplaySaver = New ReplaySaverForm()
            frmReplaySaver.chkEnabled.Checked = Enabled
            ' A DateFormat outside "0" to "3" leaves every date radio button unchecked.
            Select Case DateFormat
                Case "0"
                    frmReplaySaver.rdoDateFormat0.Checked = True
                Case "1"
                    frmReplaySaver.rdoDateFormat1.Checked = True
                Case "2"
                    frmReplaySaver.rdoDateFormat2.Checked = True
                Case "3"
                    frmReplaySaver.rdoDateFormat3.Checked = True
            End Select

            ' The text boxes show the 1on1 pair first; SaveSettings reads the ladder pairs back
            ' from the form's properties, not these text boxes, while the custom pair goes through
            ' its own text boxes.
            frmReplaySaver.txtFolder.Text = Folder1on1
            frmReplaySaver.txtFilename.Text = Filename1on1
            frmReplaySaver.Folder1on1 = Folder1on1
            frmReplaySaver.Filename1on1 = Filename1on1
            frmReplaySaver.Folder2on2 = Folder2on2
            frmReplaySaver.Filename2on2 = Filename2on2
            frmReplaySaver.Folder3on3 = Folder3on3
            frmReplaySaver.Filename3on3 = Filename3on3
            frmReplaySaver.Folder4on4 = Folder4on4
            frmReplaySaver.Filename4on4 = Filename4on4
            frmReplaySaver.FolderFFA = FolderFFA
            frmReplaySaver.FilenameFFA = FilenameFFA
            ' For "0" and "1" the custom pattern boxes are disabled, since only "2" makes
            ' ProcessReplay use them.
            Select Case TreatCustomGamesAsLadderGames
                Case "0"
                    frmReplaySaver.rdoCustom0.Checked = True
                    frmReplaySaver.txtFolderCustom.Enabled = False
                    frmReplaySaver.txtFilenameCustom.Enabled = False
                Case "1"
                    frmReplaySaver.rdoCustom1.Checked = True
                    frmReplaySaver.txtFolderCustom.Enabled = False
                    frmReplaySaver.txtFilenameCustom.Enabled = False
                Case "2"
                    frmReplaySaver.rdoCustom2.Checked = True
            End Select
            frmReplaySaver.txtFolderCustom.Text = FolderCustom
            frmReplaySaver.txtFilenameCustom.Text = FilenameCustom
            frmReplaySaver.chkSaveAIGames.Checked = SaveAIGames
            frmReplaySaver.chkMapList.Checked = MapList
            frmReplaySaver.chkAccounts.Checked = AccountPriority
            For i As Integer = 0 To 9
                If Account(i) <> "" Then frmReplaySaver.lstAccounts.Items.Add(Account(i))
            Next
            ' The key is created if missing so the labels can show the next ID numbers for 1on1
            ' and custom games, "1" when no counter exists yet.
            Dim rkReg As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Replay Manager\Replay Saver", True)
            If rkReg Is Nothing Then rkReg = Registry.CurrentUser.CreateSubKey("Software\Replay Manager\Replay Saver")
            frmReplaySaver.lblID.Text = CStr(rkReg.GetValue("ID1on1", "1"))
            frmReplaySaver.lblIDCustom.Text = CStr(rkReg.GetValue("IDCustom", "1"))
            ' ShowDialog blocks until the form closes, and the Closed handler has cleared the flag
            ' by the time SaveSettings runs.
            If frmReplaySaver.ShowDialog() = DialogResult.OK Then SaveSettings(frmReplaySaver)

        End If
        frmReplaySaver.Activate()

    End Sub

    ''' <summary>
    ''' Opens the browser without blocking, or brings the already open one to the front.
    ''' </summary>
    Private Shared Sub ShowReplayBrowser(ByVal sender As Object, ByVal e As System.EventArgs)

        If Not ReplayBrowserOpened Then
            ReplayBrowserOpened = True
            ' The browser gets the install folder and the replay folder under it.
            frmReplayBrowser = New ReplayBrowserForm(Wc3Folder, Wc3Folder & "\replay")
            frmReplayBrowser.Show()
        End If
        frmReplayBrowser.Activate()

    End Sub

    ''' <summary>
    ''' A new About form is shown modally on each click; nothing is kept between clicks.
    ''' </summary>
    Private Shared Sub ShowAbout(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim frmAbout = New AboutForm()
        frmAbout.ShowDialog()
        frmAbout.Activate()

    End Sub

    ''' <summary>
    ''' Toggles the machine-wide Run entry; turning it on also turns off the user entry, so at most
    ''' one of the two stays checked.
    ''' </summary>
    Private Shared Sub AutostartMachine_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' The item is toggled first and its new state decides whether the Run value is written or
        ' removed.
        SystemTrayIcon.ContextMenu.MenuItems(3).Checked = Not SystemTrayIcon.ContextMenu.MenuItems(3).Checked
        If SystemTrayIcon.ContextMenu.MenuItems(3).Checked Then
            Try
                Dim rkReg As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", True)
                rkReg.SetValue("Replay Manager", Application.ExecutablePath)
                RunOnBootMachine = True
            Catch
                ' A failed write leaves the item as the Run value was: checked only if it was set.
                SystemTrayIcon.ContextMenu.MenuItems(3).Checked = RunOnBootMachine
                RunOnBootMachine = False
            End Try
            ' Calling the user handler toggles item 4 off and deletes the user Run value when
            ' RunOnBootUser is set.
            If SystemTrayIcon.ContextMenu.MenuItems(4).Checked Then AutostartUser_Clicked(SystemTrayIcon.ContextMenu.MenuItems(4), New EventArgs)
        ElseIf Not SystemTrayIcon.ContextMenu.MenuItems(3).Checked And RunOnBootMachine Then
            Try
                Dim rkReg As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", True)
                rkReg.DeleteValue("Replay Manager")
            Catch
            End Try
            RunOnBootMachine = False
        End If
    End Sub

    ''' <summary>
    ''' Mirrors AutostartMachine_Clicked for the CurrentUser Run key, where a normal user can
    ''' usually write.
    ''' </summary>
    Private Shared Sub AutostartUser_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs)

        SystemTrayIcon.ContextMenu.MenuItems(4).Checked = Not SystemTrayIcon.ContextMenu.MenuItems(4).Checked
        If SystemTrayIcon.ContextMenu.MenuItems(4).Checked Then
            Try
                Dim rkReg As RegistryKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run", True)
                rkReg.SetValue("Replay Manager", Application.ExecutablePath)
                RunOnBootUser = True
            Catch
                ' As in the machine handler, a failed write puts the check mark back to the state
                ' the Run value had.
                SystemTrayIcon.ContextMenu.MenuItems(4).Checked = RunOnBootUser
                RunOnBootUser = False
            End Try

            If SystemTrayIcon.ContextMenu.MenuItems(3).Checked Then AutostartMachine_Clicked(SystemTrayIcon.ContextMenu.MenuItems(3), New EventArgs)
        ElseIf Not SystemTrayIcon.ContextMenu.MenuItems(4).Checked And RunOnBootUser Then
            Try
                Dim rkReg As RegistryKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run", True)
                rkReg.DeleteValue("Replay Manager")
            Catch
            End Try
            RunOnBootUser = False
        End If

    End Sub

    ''' <summary>
    ''' The icon is hidden first so it does not stay in the tray after the process ends.
    ''' </summary>
    Private Shared Sub ExitProgram(ByVal sender As Object, ByVal e As System.EventArgs)

        SystemTrayIcon.Visible = False
        thdLastReplayCheck.Abort()
        Application.Exit()
    End Sub

    ''' <summary>
    ''' Does the same as ShowReplayBrowser for a double-click on the tray icon.
    ''' </summary>
    Private Shared Sub SystemTrayIcon_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles SystemTrayIcon.DoubleClick
        If Not ReplayBrowserOpened Then
            ReplayBrowserOpened = True
            frmReplayBrowser = New ReplayBrowserForm(Wc3Folder, Wc3Folder & "\replay")
            frmReplayBrowser.Show()
        End If
        frmReplayBrowser.Activate()
    End Sub

    ''' <summary>
    ''' Called only from the poll thread. Each Exit Function leaves CreationDate set to the current
    ''' write time, so a replay that is skipped or fails to parse or move stays as LastReplay.w3g
    ''' and is not tried again until rewritten. While the saver is disabled, CreationDate is cleared
    ''' each time, so the waiting replay is filed at the first poll after it is enabled.
    ''' </summary>
    Private Shared Function ProcessReplay()

        Dim curFolder, curFilename As String
        If Enabled Then
            ' Recorded before parsing so every early exit below leaves this write time as handled.
            CreationDate = File.GetLastWriteTime(Wc3Folder & "\replay\" & "LastReplay.w3g")
            If LoadReplay(Wc3Folder & "\replay\" & "LastReplay.w3g") Then
                ' With the map list on, a replay is filed only when a line of maplist.txt equals
                ' its map name exactly; if the file cannot be opened, the exception is swallowed
                ' and the replay is filed as if the list were off.
                If MapList Then
                    Dim Found As Boolean = False
                    Try
                        ' The relative path is resolved against the process's current directory,
                        ' not the install folder.
                        Dim inputstream As New FileStream("maplist.txt", FileMode.Open, FileAccess.Read)
                        Dim Reader As StreamReader = New StreamReader(inputstream)
                        Dim TMapName As String
                        Do
                            TMapName = Reader.ReadLine()
                            If TMapName = Replay.MapName Then
                                Found = True
                                Exit Do
                            End If
                        Loop Until TMapName Is Nothing
                        inputstream.Close()
                        If Not Found Then Exit Function
                    Catch
                    End Try
                End If
                ' One computer player in any team is enough to skip the replay unless AI games are
                ' saved.
                For Each Team As PlayerCollection In Replay.Teams
                    For Each Player As Player In Team
                        If Player.ComputerPlayer And Not SaveAIGames Then Exit Function
                    Next
                Next
                curFilename = ""
                ' For "1", curFilename stays empty, so the ladder selection below picks the
                ' pattern by game type.
                If Replay.CustomGame Then
                    Select Case TreatCustomGamesAsLadderGames
                        Case "0"
                            Exit Function
                        Case "2"
                            curFolder = FolderCustom
                            curFilename = FilenameCustom
                    End Select
                End If
                ' An empty FilenameCustom under "2" also falls through to the ladder patterns.
                If curFilename = "" Then
                    ' Any game type other than 1on1 to 4on4 uses the FFA patterns.
                    Select Case Replay.GameType
                        Case "1on1"
                            curFolder = Folder1on1
                            curFilename = Filename1on1
                        Case "2on2"
                            curFolder = Folder2on2
                            curFilename = Filename2on2
                        Case "3on3"
                            curFolder = Folder3on3
                            curFilename = Filename3on3
                        Case "4on4"
                            curFolder = Folder4on4
                            curFilename = Filename4on4
                        Case Else
                            curFolder = FolderFFA
                            curFilename = FilenameFFA
                    End Select
                End If
                ' Both patterns are expanded in place; a pattern that fails becomes "Error in
                ' filename syntax" and the replay is still moved, under that name or into that
                ' folder.
                CompileString(curFolder)
                CompileString(curFilename)

                ' Numbering of duplicates starts at 2: with "name.w3g" and "name(2).w3g" present,
                ' the loop stops at 3 and the replay becomes "name(3).w3g".
                Dim Count As Integer = 2
                Try
                    ' Folder patterns are relative to the replay folder and may hold subfolders,
                    ' since CreateDirectory builds the whole path. A failed create or move is
                    ' swallowed and LastReplay.w3g stays where it is, its write time kept, so it is
                    ' not looked at again until the game writes a new one.
                    If Not Directory.Exists(Wc3Folder & "\replay\" & curFolder) Then Directory.CreateDirectory(Wc3Folder & "\replay\" & curFolder)
                    If Not File.Exists(Wc3Folder & "\replay\" & curFolder & "\" & curFilename & ".w3g") Then
                        File.Move(Wc3Folder & "\replay\" & "LastReplay.w3g", Wc3Folder & "\replay\" & curFolder & "\" & curFilename & ".w3g")
                    Else
                        Do While File.Exists(Wc3Folder & "\replay\" & curFolder & "\" & curFilename & "(" & Count.ToString() & ").w3g")
                            Count += 1
                        Loop
                        File.Move(Wc3Folder & "\replay\" & "LastReplay.w3g", Wc3Folder & "\replay\" & curFolder & "\" & curFilename & "(" & Count.ToString() & ").w3g")
                    End If
                Catch
                    Exit Function
                End Try
            Else
                Exit Function
            End If
        End If
        ' Cleared after a move, so the poll treats the next LastReplay.w3g as new. This must stay
        ' after CompileString, which reads CreationDate for the date tokens.
        CreationDate = Nothing

    End Function

    ''' <summary>
    ''' Returns False when FileReplay throws on an unreadable file; with account priority on, the
    ''' Account array is passed to the constructor.
    ''' </summary>
    Private Shared Function LoadReplay(ByVal Filename As String) As Boolean

        Try
            If AccountPriority = True Then
                Replay = New FileReplay(Filename, Account)
            Else
                Replay = New FileReplay(Filename)
            End If
        Catch
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Reads the install path, then the saver settings from the LocalMachine key when LocalMachine
    ''' is True or from the CurrentUser key otherwise, falling back to built-in defaults, and
    ''' finally the autostart state.
    ''' </summary>
    Private Shared Function LoadSettings(ByVal LocalMachine As Boolean)

        ' Without this key the saver stays disabled; the Else branch below also disables it when
        ' no settings key exists and Wc3Folder is empty.
        Dim rkReg As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Blizzard Entertainment\Warcraft III", False)
        If rkReg IsNot Nothing Then
            Wc3Folder = CStr(rkReg.GetValue("InstallPath", ""))
        Else
            MsgBox("Warcraft III is not properly installed, Replay Saver will be disabled.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Error")
            Enabled = False
        End If

        If LocalMachine Then
            rkReg = Registry.LocalMachine.OpenSubKey("Software\Replay Manager\Replay Saver", False)
        Else
            rkReg = Registry.CurrentUser.OpenSubKey("Software\Replay Manager\Replay Saver", False)
        End If
        If rkReg IsNot Nothing Then
            ' Booleans are stored as the strings "True" and "False" and compared exactly, so any
            ' other text reads as False. Without a game folder the saver stays disabled, as in the
            ' Else branch.
            Enabled = rkReg.GetValue("Enabled", "True") = "True" And Wc3Folder <> ""
            DateFormat = CStr(rkReg.GetValue("DateFormat", "0"))
            Folder1on1 = CStr(rkReg.GetValue("Folder1on1", "1on1"))
            Filename1on1 = CStr(rkReg.GetValue("Filename1on1", "%id% - %p1.1% (%sr1.1%) vs %p2.1% (%sr2.1%)"))
            Folder2on2 = CStr(rkReg.GetValue("Folder2on2", "2on2"))
            Filename2on2 = CStr(rkReg.GetValue("Filename2on2", "%id% -& %p1.*% (%sr1.*%)& vs& %p2.*% (%sr2.*%)&"))
            Folder3on3 = CStr(rkReg.GetValue("Folder3on3", "3on3"))
            Filename3on3 = CStr(rkReg.GetValue("Filename3on3", "%id% -& %p1.*% (%sr1.*%)& vs& %p2.*% (%sr2.*%)&"))
            Folder4on4 = CStr(rkReg.GetValue("Folder4on4", "4on4"))
            Filename4on4 = CStr(rkReg.GetValue("Filename4on4", "%id% -& %p1.*% (%sr1.*%)& vs& %p2.*% (%sr2.*%)&"))
            FolderFFA = CStr(rkReg.GetValue("FolderFFA", "FFA"))
            FilenameFFA = CStr(rkReg.GetValue("FilenameFFA", "%id% -& %p*.*% (%sr*.*%)&"))
            FolderCustom = CStr(rkReg.GetValue("FolderCustom", "Custom"))
            FilenameCustom = CStr(rkReg.GetValue("FilenameCustom", "%id% - Custom Game"))
            TreatCustomGamesAsLadderGames = CStr(rkReg.GetValue("TreatCustomGamesAsLadderGames", "0"))
            SaveAIGames = rkReg.GetValue("SaveAIGames", "False") = "True"
            MapList = rkReg.GetValue("MapList", "False") = "True"
            AccountPriority = rkReg.GetValue("AccountPriority", "False") = "True"

            ' Missing account values read as "", which later loops treat as empty slots.
            For i As Integer = 0 To 9
                Account(i) = CStr(rkReg.GetValue("Account" & i.ToString(), ""))
            Next
        Else
            ' With no settings key, the Account array keeps whatever it already held, since only
            ' this branch's other fields are reset.
            Enabled = If(Wc3Folder = "", False, True)
            DateFormat = "0"
            Folder1on1 = "1on1"
            Filename1on1 = "%id% - %p1.1% (%sr1.1%) vs %p2.1% (%sr2.1%)"
            Folder2on2 = "2on2"
            Filename2on2 = "%id% -& %p1.*% (%sr1.*%)& vs& %p2.*% (%sr2.*%)&"
            Folder3on3 = "3on3"
            Filename3on3 = "%id% -& %p1.*% (%sr1.*%)& vs& %p2.*% (%sr2.*%)&"
            Folder4on4 = "4on4"
            Filename4on4 = "%id% -& %p1.*% (%sr1.*%)& vs& %p2.*% (%sr2.*%)&"
            FolderFFA = "FFA"
            FilenameFFA = "%id% -& %p*.*% (%sr*.*%)&"
            FolderCustom = "Custom"
            FilenameCustom = "%id% - Custom Game"
            TreatCustomGamesAsLadderGames = "0"
            SaveAIGames = False
            MapList = False
            AccountPriority = False
        End If

        ' A missing Run key makes GetValue throw on Nothing, which the Catch turns into False.
        Try
            rkReg = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", False)
            RunOnBootMachine = rkReg.GetValue("Replay Manager", "") <> ""
        Catch
            RunOnBootMachine = False
        End Try
        Try
            rkReg = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", False)
            RunOnBootUser = rkReg.GetValue("Replay Manager", "") <> ""
        Catch
            RunOnBootUser = False
        End Try
    End Function

    ''' <summary>
    ''' Writes the dialog's choices to the CurrentUser key, then copies the same choices into the
    ''' shared fields so the poll thread uses them at once.
    ''' </summary>
    Private Shared Function SaveSettings(ByRef frmReplaySaver As ReplaySaverForm)

        Dim rkReg As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Replay Manager\Replay Saver", True)
        If rkReg Is Nothing Then rkReg = Registry.CurrentUser.CreateSubKey("Software\Replay Manager\Replay Saver")

        ' Booleans are saved with ToString so LoadSettings can compare them with "True".
        rkReg.SetValue("Enabled", frmReplaySaver.chkEnabled.Checked.ToString())
        If frmReplaySaver.rdoDateFormat0.Checked Then
            rkReg.SetValue("DateFormat", "0")
        ElseIf frmReplaySaver.rdoDateFormat1.Checked Then
            rkReg.SetValue("DateFormat", "1")
        ElseIf frmReplaySaver.rdoDateFormat2.Checked Then
            rkReg.SetValue("DateFormat", "2")
        ElseIf frmReplaySaver.rdoDateFormat3.Checked Then
            rkReg.SetValue("DateFormat", "3")
        End If
        rkReg.SetValue("Folder1on1", frmReplaySaver.Folder1on1)
        rkReg.SetValue("Filename1on1", frmReplaySaver.Filename1on1)
        rkReg.SetValue("Folder2on2", frmReplaySaver.Folder2on2)
        rkReg.SetValue("Filename2on2", frmReplaySaver.Filename2on2)
        rkReg.SetValue("Folder3on3", frmReplaySaver.Folder3on3)
        rkReg.SetValue("Filename3on3", frmReplaySaver.Filename3on3)
        rkReg.SetValue("Folder4on4", frmReplaySaver.Folder4on4)
        rkReg.SetValue("Filename4on4", frmReplaySaver.Filename4on4)
        rkReg.SetValue("FolderFFA", frmReplaySaver.FolderFFA)
        rkReg.SetValue("FilenameFFA", frmReplaySaver.FilenameFFA)
        If frmReplaySaver.rdoCustom0.Checked Then
            rkReg.SetValue("TreatCustomGamesAsLadderGames", "0")
        ElseIf frmReplaySaver.rdoCustom1.Checked Then
            rkReg.SetValue("TreatCustomGamesAsLadderGames", "1")
        ElseIf frmReplaySaver.rdoCustom2.Checked Then
            rkReg.SetValue("TreatCustomGamesAsLadderGames", "2")
        End If
        rkReg.SetValue("FolderCustom", frmReplaySaver.txtFolderCustom.Text)
        rkReg.SetValue("FilenameCustom", frmReplaySaver.txtFilenameCustom.Text)
        rkReg.SetValue("SaveAIGames", frmReplaySaver.chkSaveAIGames.Checked.ToString())
        rkReg.SetValue("MapList", frmReplaySaver.chkMapList.Checked.ToString())
        rkReg.SetValue("AccountPriority", frmReplaySaver.chkAccounts.Checked.ToString())
        ' List items fill Account0 upward, up to ten; slots beyond the list are deleted, and
        ' deleting a value that does not exist throws, which is swallowed. For example, four items
        ' keep Account0 to Account3 and remove Account4 to Account9.
        Dim I As Integer
        For I = 0 To 9
            If I < frmReplaySaver.lstAccounts.Items.Count Then
                rkReg.SetValue("Account" & I.ToString(), frmReplaySaver.lstAccounts.Items(I))
            Else
                Try
                    rkReg.DeleteValue("Account" & I.ToString())
                Catch
                End Try
            End If
        Next

        ' The radio groups are read twice, once for the registry and once here, so both copies of
        ' each setting agree.
        Enabled = frmReplaySaver.chkEnabled.Checked
        If frmReplaySaver.rdoDateFormat0.Checked Then
            DateFormat = "0"
        ElseIf frmReplaySaver.rdoDateFormat1.Checked Then
            DateFormat = "1"
        ElseIf frmReplaySaver.rdoDateFormat2.Checked Then
            DateFormat = "2"
        ElseIf frmReplaySaver.rdoDateFormat3.Checked Then
            DateFormat = "3"
        End If
        Folder1on1 = frmReplaySaver.Folder1on1
        Filename1on1 = frmReplaySaver.Filename1on1
        Folder2on2 = frmReplaySaver.Folder2on2
        Filename2on2 = frmReplaySaver.Filename2on2
        Folder3on3 = frmReplaySaver.Folder3on3
        Filename3on3 = frmReplaySaver.Filename3on3
        Folder4on4 = frmReplaySaver.Folder4on4
        Filename4on4 = frmReplaySaver.Filename4on4
        FolderFFA = frmReplaySaver.FolderFFA
        FilenameFFA = frmReplaySaver.FilenameFFA
        If frmReplaySaver.rdoCustom0.Checked Then
            TreatCustomGamesAsLadderGames = "0"
        ElseIf frmReplaySaver.rdoCustom1.Checked Then
            TreatCustomGamesAsLadderGames = "1"
        ElseIf frmReplaySaver.rdoCustom2.Checked Then
            TreatCustomGamesAsLadderGames = "2"
        End If
        FolderCustom = frmReplaySaver.txtFolderCustom.Text
        FilenameCustom = frmReplaySaver.txtFilenameCustom.Text
        SaveAIGames = frmReplaySaver.chkSaveAIGames.Checked
        MapList = frmReplaySaver.chkMapList.Checked
        AccountPriority = frmReplaySaver.chkAccounts.Checked
        For I = 0 To 9
            If I < frmReplaySaver.lstAccounts.Items.Count Then
                Account(I) = frmReplaySaver.lstAccounts.Items(I)
            Else
                Account(I) = ""
            End If
        Next
    End Function

    ''' <summary>
    ''' Expands a pattern in place in two passes: first "&amp;" groups are repeated for teams or
    ''' players, then each "%token%" is replaced by replay data. Any exception, such as a missing
    ''' closing mark, a bad number or a team out of range, replaces the whole string with "Error in
    ''' filename syntax".
    ''' </summary>
    Private Shared Function CompileString(ByRef S As String)
        Try
            Do
                ' For "%id% -& %p1.*% (%sr1.*%)& vs& %p2.*% (%sr2.*%)&" with two players a team,
                ' the first group becomes " %p1.1% (%sr1.1%) %p1.2% (%sr1.2%)", the second
                ' likewise for team 2, and " vs" between the groups is kept.
                Dim GroupStart As Integer = S.IndexOf("&")
                If GroupStart >= 0 Then
                    Dim A As String = S.Substring(GroupStart + 1, S.IndexOf("&", GroupStart + 1) - GroupStart - 1)
                    Dim B As String = ""
                    ' "*.*" repeats the group for every player of every team; with three teams of
                    ' one, " %p*.*%" gives " %p1.1% %p2.1% %p3.1%".
                    If A.IndexOf("*.*") >= 0 Then
                        For i As Integer = 0 To Replay.Teams.Count - 1
                            For t As Integer = 0 To Replay.Teams(i).Count - 1
                                B &= A.Replace("*.*", (i + 1).ToString() & "." & (t + 1).ToString())
                            Next
                        Next
                    ElseIf A.IndexOf("*.") >= 0 Then
                        ' "*." repeats the group once per team with only the team number filled
                        ' in; with two teams, " %p*.1%" gives " %p1.1% %p2.1%".
                        For i As Integer = 0 To Replay.Teams.Count - 1
                            B &= A.Replace("*.", (i + 1).ToString() & ".")
                        Next
                    ElseIf A.IndexOf(".*") >= 0 Then
                        ' The team number is the single character before ".*", so this form
                        ' reaches only teams 1 to 9.
                        For i As Integer = 0 To Replay.Teams(Integer.Parse(A.Substring(A.IndexOf(".*") - 1, 1)) - 1).Count - 1
                            B &= A.Replace(".*", "." & (i + 1).ToString())
                        Next
                    End If
                    ' The group and both "&" marks are replaced; a group with none of the three
                    ' wildcards expands to nothing and is removed.
                    S = S.Substring(0, GroupStart) & B & S.Substring(GroupStart + A.Length + 2)
                Else
                    Exit Do
                End If
            Loop

            ' Scanning goes on behind each substituted text, so a "%" in a name is kept as it is.
            Dim Expanded As Integer = 0
            Do
                Dim TokenStart As Integer = S.IndexOf("%", Expanded)
                If TokenStart >= 0 Then
                    ' An unknown token leaves B empty, so, for example, "%x%" is simply removed.
                    Dim A As String = S.Substring(TokenStart + 1, S.IndexOf("%", TokenStart + 1) - TokenStart - 1)
                    Dim B As String = ""
                    If A = "id" Then
                        ' Each %id% reads the counter for the game type, stores it plus one and
                        ' uses the read value, so every token in a pattern draws a new number.
                        Dim rkReg As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Replay Manager\Replay Saver", True)
                        If rkReg Is Nothing Then rkReg = Registry.CurrentUser.CreateSubKey("Software\Replay Manager\Replay Saver")
                        ' A custom game filed under its own patterns takes the custom counter.
                        Select Case If(Replay.CustomGame And TreatCustomGamesAsLadderGames = "2", "Custom Game", Replay.GameType)
                            Case "1on1"
                                B = rkReg.GetValue("ID1on1", "1")
                                rkReg.SetValue("ID1on1", (Integer.Parse(B) + 1).ToString())
                            Case "2on2"
                                B = rkReg.GetValue("ID2on2", "1")
                                rkReg.SetValue("ID2on2", (Integer.Parse(B) + 1).ToString())
                            Case "3on3"
                                B = rkReg.GetValue("ID3on3", "1")
                                rkReg.SetValue("ID3on3", (Integer.Parse(B) + 1).ToString())
                            Case "4on4"
                                B = rkReg.GetValue("ID4on4", "1")
                                rkReg.SetValue("ID4on4", (Integer.Parse(B) + 1).ToString())
                            Case "FFA"
                                B = rkReg.GetValue("IDFFA", "1")
                                rkReg.SetValue("IDFFA", (Integer.Parse(B) + 1).ToString())
                            Case "Custom Game"
                                B = rkReg.GetValue("IDCustom", "1")
                                rkReg.SetValue("IDCustom", (Integer.Parse(B) + 1).ToString())
                        End Select
                        rkReg.Close()
                        ' The value is zero-padded to three digits: a stored "7" becomes "007" and
                        ' "8" is saved for the next replay. A game type outside these cases leaves
                        ' B empty, and parsing it throws into the Catch.
                        B = Integer.Parse(B).ToString("000")
                    ElseIf A = "d" Then
                        ' For a replay written on the 5th of March, format "0" gives "03-05" and
                        ' "3" gives "05-03".
                        Select Case DateFormat
                            Case "0"
                                B = CreationDate.ToString("MM-dd")
                            Case "1"
                                B = CreationDate.ToString("yy-MM-dd")
                            Case "2"
                                B = CreationDate.ToString("yyyy-MM-dd")
                            Case "3"
                                B = CreationDate.ToString("dd-MM")
                        End Select
                    ElseIf A = "dd" Then
                        B = CreationDate.ToString("dd")
                    ElseIf A = "mm" Then
                        B = CreationDate.ToString("MM")
                    ElseIf A = "yy" Then
                        B = CreationDate.ToString("yy")
                    ElseIf A = "yyyy" Then
                        B = CreationDate.ToString("yyyy")
                    ElseIf A = "v" Then
                        B = "v1." & Replay.Version
                    ElseIf A.StartsWith("p") Then
                        ' The number before the dot picks the team and the one after picks the
                        ' player, both counted from 1, so "p2.1" is the first player of the second
                        ' team.
                        B = Replay.Teams(Integer.Parse(A.Substring(1, A.IndexOf(".") - 1)) - 1).Item(Integer.Parse(A.Substring(A.IndexOf(".") + 1)) - 1).Name
                    ElseIf A.StartsWith("r") Then
                        B = Replay.Teams(Integer.Parse(A.Substring(1, A.IndexOf(".") - 1)) - 1).Item(Integer.Parse(A.Substring(A.IndexOf(".") + 1)) - 1).Race
                    ElseIf A.StartsWith("s") Then
                        ' "s" tokens skip two characters, so "sr1.2" gives the first letter of the
                        ' race of team 1's second player.
                        B = Replay.Teams(Integer.Parse(A.Substring(2, A.IndexOf(".") - 2)) - 1).Item(Integer.Parse(A.Substring(A.IndexOf(".") + 1)) - 1).Race.Chars(0)
                    ElseIf A = "g" Then
                        B = Replay.Game()
                    ElseIf A = "gn" Then
                        B = Replay.GameName()
                    ElseIf A = "m" Then
                        ' Keeps the map file name after the last backslash and drops its last four
                        ' characters, so "Maps\Name.w3x" gives "Name".
                        B = Replay.MapName.Substring(Replay.MapName.LastIndexOf("\") + 1, Replay.MapName.Length - Replay.MapName.LastIndexOf("\") - 5)
                    End If
                    S = S.Substring(0, TokenStart) & B & S.Substring(TokenStart + A.Length + 2)
                    ' The next search starts right after the inserted text.
                    Expanded = TokenStart + Len(B)
                Else
                    Exit Do
                End If
            Loop
            ' Trimming removes spaces left at either end, for example by a group that expanded to
            ' nothing.
            S = S.Trim()
        Catch
            S = "Error in filename syntax"
        End Try
    End Function

End Class
