Option Explicit On

Imports System.Drawing, Warcraft3.WarCraft

#Region "collections"

''' <summary>
''' Typed wrapper over CollectionBase that keeps ChatMessage items in the order they were added; the
''' indexer casts to and from the untyped inner List.
''' </summary>
Public Class ChatMessageCollection
    Inherits CollectionBase

    ''' <summary>
    ''' Index is zero-based, and an index outside 0 to Count-1 raises from the underlying list
    ''' instead of returning Nothing.
    ''' </summary>
    Default Public Property Item(ByVal Index As Integer) As ChatMessage
        Get
            Return List(Index)
        End Get
        Set(ByVal Value As ChatMessage)
            List(Index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the zero-based position where the message was stored, which is the count before the
    ''' call.
    ''' </summary>
    Public Function Add(ByVal ChatMessage As ChatMessage) As Integer
        Return List.Add(ChatMessage)
    End Function

End Class

''' <summary>
''' Same typed wrapper for Player objects; it serves both as the twelve-slot player table in
''' ReplayBase and as the member list of a single team.
''' </summary>
Public Class PlayerCollection
    Inherits CollectionBase

    Default Public Property Item(ByVal Index As Integer) As Player
        Get
            Return List(Index)
        End Get
        Set(ByVal Value As Player)
            List(Index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Returning the new index lets callers fetch the item they just added, which SortTeams relies
    ''' on when it creates a team.
    ''' </summary>
    Public Function Add(ByVal Player As Player) As Integer
        Return List.Add(Player)
    End Function

End Class

#End Region

#Region "objects"

''' <summary>
''' Raised for problems the loader recognises: a file that cannot be opened, a wrong signature, or a
''' bad data block. LoadFromFile rethrows these unchanged and turns every other error into a generic
''' Exception.
''' </summary>
Public Class ReplayException
    Inherits Exception

    Public Sub New(ByVal Message As String)
        MyBase.New(Message)
    End Sub

End Class

''' <summary>
''' Reads the header fields first, then inflates the zlib data blocks into one buffer. That buffer
''' is walked record by record for players, slots, actions and chat, and each record fills the
''' protected fields of ReplayBase.
''' </summary>
Public Class FileReplay
    Inherits ReplayBase

#Region "declarations"

    ''' <summary>
    ''' DestLen is passed in as the buffer size and comes back as the number of bytes written; a
    ''' return of 0 means success. Passing the first array element ByRef gives the native code the
    ''' start of each array.
    ''' </summary>
    Private Declare Function Uncompress Lib "zlib.dll" Alias "uncompress" (ByRef Dest As Byte, ByRef DestLen As Integer, ByRef Src As Byte, ByVal SrcLen As Integer) As Integer

    Private InitString As String
    Private HeaderSize As Integer
    Private CompressedFileSize As Long
    Private HeaderVersion As Integer
    Private DeCompressedFileSize As Long
    Private DataBlockCount As Integer
    Private SlotRecordCount As Integer
    ''' <summary>
    ''' Time is the running game clock in milliseconds, summed from the action block increments.
    ''' PauseStart and PauseTime track pauses so they can be taken out of each player's time. These
    ''' fields persist across ParseActionBlock calls, so each instance loads exactly one file.
    ''' </summary>
    Private Time, PauseStart, PauseTime As Long

#End Region

    ''' <summary>
    ''' The file is loaded right away, so any failure surfaces as an exception from the constructor.
    ''' </summary>
    Public Sub New(ByVal Filename As String)
        LoadFromFile(Filename)
    End Sub

    ''' <summary>
    ''' After loading, moves the team that holds a listed account to index 0, and that account to
    ''' slot 0 of its team. Entries are handled from last to first, so the earliest listed name that
    ''' is found is placed last and ends up in front.
    ''' </summary>
    Public Sub New(ByVal Filename As String, ByVal Accounts As String())
        LoadFromFile(Filename)

        Dim m, i, c As Integer, Player As Player, Team As PlayerCollection

        For m = Accounts.Length - 1 To 0 Step -1
            ' Empty entries are skipped so they never match anything.
            If Not Accounts(m) = "" Then
                For c = 0 To _Teams.Count - 1
                    For i = 0 To _Teams(c).Count - 1
                        If _Teams(c)(i).Name = Accounts(m) Then
                            Player = _Teams(c)(i)
                            ' Swapping instead of removing and inserting keeps every team and
                            ' player count unchanged.
                            _Teams(c)(i) = _Teams(c)(0)
                            _Teams(c)(0) = Player
                            Team = _Teams(c)
                            _Teams(c) = _Teams(0)
                            _Teams(0) = Team
                            ' This ends only the scan of the current team; the loop over the
                            ' remaining teams continues.
                            Exit For
                        End If
                    Next
                Next
            End If
        Next

    End Sub

#Region "LoadFromFile"

    ''' <summary>
    ''' Each read advances the stream, so the fixed skips below are offsets in the format and must
    ''' stay in step with the reads around them. Steps run in a fixed order: open the file, check
    ''' the signature, read the header, inflate every block into memory, then parse the inflated
    ''' data in sequence. The function only returns True; failures are reported by exceptions.
    ''' </summary>
    Private Function LoadFromFile(ByVal Filename As String) As Boolean

        Dim _BinaryStream As IO.Stream
        Dim MyBinaryReader As BinaryReader

        Try

            Try
                ' Failures to open the file, such as a missing file or no access, become a
                ' ReplayException that carries the framework's message.
                _BinaryStream = New IO.FileStream(Filename, IO.FileMode.Open, IO.FileAccess.Read)
                MyBinaryReader = New BinaryReader(_BinaryStream)
            Catch ex As Exception
                Throw New ReplayException(ex.Message)
            End Try

            ' ReadString is the zero-terminated override, so the signature is read up to its null
            ' byte and the header integers follow directly after it.
            InitString = MyBinaryReader.ReadString
            If InitString <> "Warcraft III recorded game" & Chr(26) Then
                Throw New ReplayException("""" & Filename & """ is no Warcraft3 replay file.")
            End If

            HeaderSize = MyBinaryReader.ReadInt32
            CompressedFileSize = MyBinaryReader.ReadInt32
            HeaderVersion = MyBinaryReader.ReadInt32
            DeCompressedFileSize = MyBinaryReader.ReadInt32
            ' Decompress loops DataBlockCount times, so this count must be read before Decompress
            ' runs.
            DataBlockCount = MyBinaryReader.ReadInt32

            ' Header version 0 has two skipped bytes followed by a two-byte version. Header
            ' version 1 has a four-character tag followed by a four-byte version. Any other header
            ' version leaves _Game and _Version unset and goes straight on to the build.
            Select Case HeaderVersion
                Case 0 '-- RoC
                    _BinaryStream.Position += 2
                    _Version = MyBinaryReader.ReadInt16
                    _Game = "RoC"
                Case 1 '-- TFT
                    ' ReadLittleEndianString reverses the four stored bytes, so the tag is
                    ' compared in readable order.
                    If MyBinaryReader.ReadLittleEndianString = "W3XP" Then _Game = "TFT" Else _Game = "RoC"
                    _Version = MyBinaryReader.ReadInt32
            End Select

            _Build = MyBinaryReader.ReadInt16
            ' A build value of 0 sets the tournament flag, and LoadPlayerRecord then fills default
            ' slot data for every player.
            _BNetTournament = _Build = 0
            ' Only the exact value Int16.MinValue, the bit pattern &H8000, counts as multiplayer.
            _MultiPlayer = MyBinaryReader.ReadInt16 = Int16.MinValue
            ' The stored length is in milliseconds. CLng rounds half to even, so 90500 ms gives 90
            ' seconds and 91500 ms gives 92.
            _Length = CLng(MyBinaryReader.ReadInt32 / 1000)
            _BinaryStream.Position += 4

            Dim DecompressedDataStream() As Byte
            ' Decompress starts at the current file position, so the header reads and skips above
            ' must consume exactly the header.
            DecompressedDataStream = Decompress(_BinaryStream, MyBinaryReader)

            MyBinaryReader.Close()
            _BinaryStream.Close()

            ' From here on, the same reader variable works on the inflated bytes in memory; the
            ' file is already closed.
            _BinaryStream = New IO.MemoryStream(DecompressedDataStream)
            MyBinaryReader = New BinaryReader(_BinaryStream)

            _BinaryStream.Position += 4

            ' The first player record is read only when this byte is 0; otherwise parsing moves
            ' straight to the game name.
            If MyBinaryReader.ReadByte = 0 Then LoadPlayerRecord(_BinaryStream, MyBinaryReader)
            _GameName = MyBinaryReader.ReadString
            _BinaryStream.Position += 6
            _BinaryStream.Position += 10
            ' GetMapInfo returns the map and the creator joined by a null char, and the split
            ' takes index 0 as the map and index 1 as the creator. If the text has no null char,
            ' index 1 throws, and that ends as the generic error.
            _MapName = GetMapInfo(_BinaryStream, MyBinaryReader)
            _CreatorName = _MapName.Split(ControlChars.NullChar)(1)
            _MapName = _MapName.Split(ControlChars.NullChar)(0)
            _BinaryStream.Position += 4
            _BinaryStream.Position += 4
            _BinaryStream.Position += 4

            ' Further player records follow while each one starts with &H16. The test also
            ' consumes the first byte that breaks the run.
            Do While MyBinaryReader.ReadByte = &H16
                LoadPlayerRecord(_BinaryStream, MyBinaryReader)
                _BinaryStream.Position += 4
            Loop

            _BinaryStream.Position += 2
            ' This is a one-byte count. Each LoadSlotRecord call consumes 6, 7 or 8 bytes,
            ' depending on _Version.
            SlotRecordCount = MyBinaryReader.ReadByte
            For i As Integer = 0 To SlotRecordCount - 1
                LoadSlotRecord(_BinaryStream, MyBinaryReader)
            Next

            _BinaryStream.Position += 4
            _BinaryStream.Position += 1
            _BinaryStream.Position += 1

            ' Main record loop, which stops one byte before the end of the data. Each record
            ' starts with an id byte: known ids are skipped by a fixed size or parsed. An unknown
            ' id is treated as a one-byte record, so the walk resumes at the next byte.
            Do While _BinaryStream.Position < _BinaryStream.Length - 1

                Select Case MyBinaryReader.ReadByte
                    Case &H17 '-- ?
                        _BinaryStream.Position += 13
                    Case &H1A, &H1B, &H1C '-- No Time (Pause / Start / Resume Game)
                        _BinaryStream.Position += 4
                    Case &H1E, &H1F '-- actions & time block
                        ' Both ids carry a time increment followed by per-player actions, and both
                        ' are parsed the same way.
                        ParseActionBlock(_BinaryStream, MyBinaryReader)
                    Case &H20 '-- chat message
                        ParseChatBlock(_BinaryStream, MyBinaryReader)
                    Case &H22 '-- here dunno, seems to be time for score (difference) frame
                        _BinaryStream.Position += 5
                    Case &H23 '-- dunno
                        _BinaryStream.Position += 10
                    Case &H2F '-- player left (status: disconnected/left/lost)
                        _BinaryStream.Position += 8
                End Select

            Loop

            '-- go for team sorting, game-name & more...
            SortTeams()
            ' Runs after SortTeams has grouped the players. It computes APM and builds both the
            ' suggested file name and the game type, walking teams and players in order.
            For Each _Team As PlayerCollection In _Teams
                For Each _Player As Player In _Team
                    ' APM leaves out the first three minutes, matching ParseActionBlock, which
                    ' counts only after 180000 ms. For example, 700 actions over Time 603000 ms
                    ' give 700 / (10.05 - 3) ≈ 99.3, stored as 99. Players with three minutes or
                    ' less keep APM 0.
                    If _Player.Time / 1000 / 60 > 3 Then _Player.APM = CInt(_Player.TotalActions / (_Player.Time / 60000 - 3))
                    ' Race(0) is the race's first letter, so a player whose Race was never set
                    ' makes this line throw. Example result: "A (H) B (O) vs C (N).w3g".
                    If _Filename = "" Then _Filename &= _Player.Name & " (" & _Player.Race(0) & ")" Else _Filename &= " " & _Player.Name & " (" & _Player.Race(0) & ")"
                Next
                ' Is compares object identity, so only the last team appends the extension and
                ' every earlier team appends " vs".
                If _Team Is _Teams(_Teams.Count - 1) Then _Filename &= ".w3g" Else _Filename &= " vs"
                ' Two teams of two give "2on2", and three teams of one give "1on1on1".
                If _GameType = "" Then _GameType = _Team.Count.ToString Else _GameType &= "on" & _Team.Count.ToString
            Next
            ' Anything other than exactly two teams of equal size, such as 2 against 3 or three
            ' teams, replaces the built string with "FFA".
            If _Teams.Count <> 2 OrElse _Teams(0).Count <> _Teams(1).Count Then _GameType = "FFA"

            MyBinaryReader.Close()
            _BinaryStream.Close()

        Catch ex As ReplayException

            ' ReplayException is passed on so callers see its specific message.
            Throw ex

        Catch

            ' Every other failure, including reading past the end of the data or an index out of
            ' range, is replaced by this generic exception.
            Throw New Exception("Undefined error, replay file could be invalid.")

        Finally

            ' Closes whichever stream is current at this point, either the file or the in-memory
            ' buffer.
            If _BinaryStream IsNot Nothing Then _BinaryStream.Close()

        End Try

        Return True

    End Function

#End Region

#Region "LoadPlayerRecord"

    ''' <summary>
    ''' The id byte is 1-based, so Playerindex 0 to 11 selects one of the twelve players created in
    ''' ReplayBase. The byte after the name picks the variant: &amp;H1 skips one byte and marks a
    ''' custom game, and &amp;H8 skips four bytes and then reads a race. Any other value reads
    ''' nothing more.
    ''' </summary>
    Private Function LoadPlayerRecord(ByRef DataStream As IO.Stream, ByRef DataReader As BinaryReader)

        Dim Playerindex As Integer = DataReader.ReadByte - 1
        _Players(Playerindex).Name = DataReader.ReadString

        Select Case DataReader.ReadByte
            Case &H1
                DataStream.Position += 1
                _CustomGame = True
                _LadderGame = False
            Case &H8
                DataStream.Position += 4
                _Players(Playerindex).Race = GetRace(DataReader.ReadInt32)
                _Players(Playerindex).Random = _Players(Playerindex).Race = "Random"
                _CustomGame = False
                _LadderGame = True
        End Select

        ' Tournament replays get default slot values here. Team ids alternate by index (0, 1, 0,
        ' 1, …) and the color index equals the player index.
        If _BNetTournament Then
            _Players(Playerindex).ComputerPlayer = False
            _Players(Playerindex).TeamID = Playerindex Mod 2
            _Players(Playerindex).Observer = False
            _Players(Playerindex).ColorIndex = Playerindex
            _Players(Playerindex).WebColor = GetWebColor(_Players(Playerindex).ColorIndex)
            _Players(Playerindex).Color = GetColor(_Players(Playerindex).ColorIndex)
            _Players(Playerindex).AIStrength = "Normal"
            _Players(Playerindex).Handicap = 100
            _LadderGame = True
        End If

    End Function

    ''' <summary>
    ''' Each race is accepted both with and without &amp;H40 added, for example &amp;H2 and &amp;H42
    ''' both give "Orc". Any unlisted value returns Nothing.
    ''' </summary>
    Private Function GetRace(ByRef RaceIndex As Integer) As String
        Select Case RaceIndex
            Case &H1, &H41
                Return "Human"
            Case &H2, &H42
                Return "Orc"
            Case &H4, &H44
                Return "NightElf"
            Case &H8, &H48
                Return "Undead"
            Case &H10, &H20, &H50, &H60
                Return "Random"
        End Select
    End Function

    ''' <summary>
    ''' Skips one byte, then reads bytes up to a zero. In each group of eight bytes, the first one
    ''' is a mask. A later byte at position k in the group is kept if mask bit k is set; otherwise
    ''' it is reduced by one. With mask &amp;H03, the byte at k=1 is kept and a byte of &amp;H31 at
    ''' k=2 becomes &amp;H30. The result is prefixed with "M" and decoded as UTF-8.
    ''' </summary>
    Private Function GetMapInfo(ByRef DataStream As IO.Stream, ByRef DataReader As BinaryReader) As String

        Dim BitByte, MapByte As Byte, ReadStart As Integer, MapString As String, MapBytes As New List(Of Byte)

        DataStream.Position += 1
        MapString = "M"

        BitByte = DataReader.ReadByte
        Do Until BitByte = 0
            If ReadStart Mod 8 = 0 Then
                MapByte = BitByte
            ElseIf (MapByte And CByte(2 ^ (ReadStart Mod 8))) > 0 Then
                MapBytes.Add(BitByte)
            Else
                MapBytes.Add(BitByte - 1)
            End If
            BitByte = DataReader.ReadByte
            ReadStart += 1
        Loop

        Return MapString & System.Text.Encoding.UTF8.GetString(MapBytes.ToArray())

    End Function

#End Region

#Region "LoadSlotRecord"

    ''' <summary>
    ''' The id byte is 1-based, and 0 gives index -1, meaning an empty slot. An empty slot is
    ''' skipped by the same size a filled one reads. Six bytes are always read, plus the AI byte
    ''' from v3 and the handicap byte from v7, so the skip is 6, 7 or 8 bytes.
    ''' </summary>
    Private Function LoadSlotRecord(ByRef DataStream As IO.Stream, ByRef DataReader As BinaryReader)

        Dim PlayerIndex As Integer = DataReader.ReadByte - 1

        If PlayerIndex >= 0 Then
            DataStream.Position += 1
            _Players(PlayerIndex).SlotStatus = DataReader.ReadByte
            _Players(PlayerIndex).ComputerPlayer = DataReader.ReadByte = 1
            _Players(PlayerIndex).TeamID = DataReader.ReadByte
            ' Team id 12 marks an observer. Observers are also added to _Observers, and SortTeams
            ' leaves them out of the teams.
            _Players(PlayerIndex).Observer = _Players(PlayerIndex).TeamID = 12
            _Players(PlayerIndex).ColorIndex = DataReader.ReadByte
            _Players(PlayerIndex).WebColor = GetWebColor(_Players(PlayerIndex).ColorIndex)
            _Players(PlayerIndex).Color = GetColor(_Players(PlayerIndex).ColorIndex)
            _Players(PlayerIndex).Race = GetRace(DataReader.ReadByte)
            _Players(PlayerIndex).Random = _Players(PlayerIndex).Race = "Random"
            If _Version >= 3 Then _Players(PlayerIndex).AIStrength = GetAIStrength(DataStream, DataReader)
            If _Version >= 7 Then _Players(PlayerIndex).Handicap = DataReader.ReadByte
            If _Players(PlayerIndex).Observer Then _Observers.Add(_Players(PlayerIndex))
        Else
            Select Case _Version
                Case 0 To 2
                    DataStream.Position += 6
                Case 3 To 6
                    DataStream.Position += 7
                Case Is >= 7
                    DataStream.Position += 8
            End Select
        End If

    End Function

    ''' <summary>
    ''' Values other than 0, 1 and 2 return Nothing.
    ''' </summary>
    Private Function GetAIStrength(ByRef DataStream As IO.Stream, ByRef DataReader As BinaryReader) As String
        Select Case DataReader.ReadByte
            Case 0
                Return "Easy"
            Case 1
                Return "Normal"
            Case 2
                Return "Insane"
        End Select
    End Function

#End Region

#Region "ParseData"

    ''' <summary>
    ''' Layout is a 2-byte length, a 2-byte time increment added to Time, then per-player
    ''' sub-blocks. Each sub-block has a 1-based player id and a 2-byte length. Inside it, each
    ''' action id decides how many bytes to skip and whether _flagCounter lets the action count
    ''' toward TotalActions.
    ''' </summary>
    Private Function ParseActionBlock(ByRef DataStream As IO.Stream, ByRef DataReader As BinaryReader)

        Dim BlockLength As Integer = DataReader.ReadInt16, _flagCounter As Boolean
        Dim BlockEnd, NextPlayerBlock As Long, PlayerId, ActionId As Integer
        Dim KeepGoing, Resync As Boolean, Checksum As Integer

        Time += DataReader.ReadInt16
        'BLock_XX beginnt mit 2 bytes timeincrement
        BlockEnd = DataStream.Position + BlockLength - 2

        ' The length counts from just after the length field and includes the two time bytes
        ' already read, hence the -2. A length of 10 at position 100 gives a position of 104 after
        ' the time read, so BlockEnd is 104 + 10 - 2 = 112.
        Do While DataStream.Position < BlockEnd

            PlayerId = DataReader.ReadByte - 1
            ' ReadInt16 is evaluated before Position, so the end is measured from just after the
            ' length field.
            NextPlayerBlock = DataReader.ReadInt16 + DataStream.Position
            'next Player beginnt immer mit PlayerNr & LengthToNextPlayer
            Do While DataStream.Position < NextPlayerBlock
                'Time increment, 2 bytes
                'PlayerNr, 1 byte
                'Flag, 1 byte
                ActionId = DataReader.ReadByte
                'Command
                Select Case ActionId

                    ' An id not listed here consumes only its own byte and keeps the previous
                    ' _flagCounter, so it counts the same way as the action before it.
                    Case &H1
                        _flagCounter = False
                        PauseStart = Time
                    Case &H2
                        _flagCounter = False
                        ' The span from the &H1 time to this time is added to PauseTime, which is
                        ' later taken out of each player's time.
                        PauseTime += Time - PauseStart
                    Case &H6
                        _flagCounter = False
                        DataReader.ReadString() 'playername
                    Case &H7
                        _flagCounter = False
                        DataStream.Position += 4
                    Case &H10
                        _flagCounter = True
                        DataStream.Position += 1 'TechtypeIndex
                        If _Version >= 13 Then DataStream.Position += 1 'Unknown
                        ' For a random-race player, the four-character tag read here replaces
                        ' "Random" with a race; an unlisted tag leaves Race unchanged. Other
                        ' players skip those four bytes.
                        If _Players(PlayerId).Random Then
                            Select Case DataReader.ReadLittleEndianString
                                Case "opeo"
                                    _Players(PlayerId).Race = "Orc"
                                Case "ewsp"
                                    _Players(PlayerId).Race = "NightElf"
                                Case "uaco"
                                    _Players(PlayerId).Race = "Undead"
                                Case "hpea"
                                    _Players(PlayerId).Race = "Human"
                            End Select
                        Else
                            DataStream.Position += 4
                        End If
                        If _Version >= 7 Then DataStream.Position += 8 'unknown
                    Case &H11
                        _flagCounter = True
                        ' Skip sizes grow by 8 bytes from v7 and by one more from v13. Ids &H12 to
                        ' &H14 follow the same pattern.
                        Select Case _Version
                            Case Is <= 6
                                DataStream.Position += 13
                            Case 7 To 12
                                DataStream.Position += 21
                            Case Is >= 13
                                DataStream.Position += 22
                        End Select
                    Case &H12
                        _flagCounter = True
                        Select Case _Version
                            Case Is <= 6
                                DataStream.Position += 21
                            Case 7 To 12
                                DataStream.Position += 29
                            Case Is >= 13
                                DataStream.Position += 30
                        End Select
                    Case &H13
                        _flagCounter = True
                        Select Case _Version
                            Case Is <= 6
                                DataStream.Position += 29
                            Case 7 To 12
                                DataStream.Position += 37
                            Case Is >= 13
                                DataStream.Position += 38
                        End Select
                    Case &H14
                        _flagCounter = True
                        Select Case _Version
                            Case Is <= 6
                                DataStream.Position += 34
                            Case 7 To 12
                                DataStream.Position += 42
                            Case Is >= 13
                                DataStream.Position += 43
                        End Select
                    Case &H16
                        ' A byte other than 1 counts the action and sets Resync. A later byte of 1
                        ' counts only if Resync was not set, and it clears Resync. Then a count of
                        ' 8-byte entries is skipped; a count of 3 skips 24 bytes.
                        If DataReader.ReadByte = 1 Then
                            _flagCounter = Not Resync
                            Resync = False
                        Else
                            _flagCounter = True
                            Resync = True
                        End If
                        BlockLength = DataReader.ReadInt16
                        DataStream.Position += BlockLength * 8
                    Case &H17
                        _flagCounter = True
                        DataStream.Position += 1
                        BlockLength = DataReader.ReadInt16
                        DataStream.Position += BlockLength * 8
                    Case &H18
                        _flagCounter = True
                        DataStream.Position += 2
                    Case &H19
                        _flagCounter = False
                        ' KeepGoing pairs like Resync. A value of 255 sets it, and the next value
                        ' other than 0 or 255 counts only if KeepGoing was not set, then clears
                        ' it.
                        Checksum = DataReader.ReadByte
                        If Checksum <> 255 And Checksum <> 0 Then
                            _flagCounter = Not KeepGoing
                            KeepGoing = False
                        Else
                            If Checksum = 255 Then KeepGoing = True
                        End If
                    'ActionbufferOver?
                    Case &H1A
                        _flagCounter = False
                        ' From v14 on, except for build 6039, the next byte is peeked. If it is
                        ' &H19, 12 more bytes are skipped; otherwise the position steps back so
                        ' that byte is read as the next action id.
                        If _Build <> 6039 And _Version >= 14 Then
                            If DataReader.ReadByte = &H19 Then
                                DataStream.Position += 12
                            Else
                                DataStream.Position -= 1
                            End If
                        Else
                            DataStream.Position += 9
                        End If
                    Case &H1B
                        _flagCounter = True
                        DataStream.Position += 9
                    Case &H1C
                        _flagCounter = False
                        If _Build <> 6039 And _Version >= 14 Then
                            DataStream.Position += 9
                        Else
                            DataStream.Position += 8
                        End If
                    Case &H1D
                        _flagCounter = True
                        If _Build <> 6039 And _Version >= 14 Then
                            DataStream.Position += 8
                        Else
                            DataStream.Position += 5
                        End If
                    Case &H1E
                        _flagCounter = False
                        DataStream.Position += 5
                    Case &H21
                        _flagCounter = False
                        DataStream.Position += 8
                    Case &H50
                        _flagCounter = False
                        DataStream.Position += 5
                    Case &H51
                        _flagCounter = False
                        DataStream.Position += 9
                    Case &H60
                        _flagCounter = False
                        DataStream.Position += 8
                        DataReader.ReadString()
                    Case &H61
                        _flagCounter = True
                    Case &H62
                        _flagCounter = False
                        DataStream.Position += 8
                        If _Version >= 7 Then DataStream.Position += 4
                    Case &H65
                        _flagCounter = True
                    Case &H66
                        _flagCounter = True
                    Case &H67 'Unit/Building creation?
                        _flagCounter = True
                        ' From v7 on, this id reads no further bytes.
                        If _Version <= 6 Then
                            DataStream.Position += 12
                        End If
                    Case &H68 'Unit/Building ability usage?
                        _flagCounter = True
                        If _Version >= 7 Then
                            DataStream.Position += 12
                        Else
                            DataStream.Position += 16
                        End If
                    Case &H69 'ChangeSelection (Unit/Structure)
                        _flagCounter = False
                        DataStream.Position += 16
                    Case &H6A 'AssignGroupHotkey
                        _flagCounter = False
                        DataStream.Position += 16
                    Case &HFA
                        _flagCounter = False
                End Select
                'Flag anschauen -- true->Messwert weiter erhöhen
                'bei 3.Minuten anfangen zu erhöhen, weil vorher 'questions and so on'.
                If Time > 60000 * 3 And _flagCounter Then _Players(PlayerId).TotalActions += 1
            Loop
            ' Set after every sub-block, so it ends as the pause-free clock at the player's last
            ' action block. LoadFromFile divides by this value to get APM.
            _Players(PlayerId).Time = Time - PauseTime
        Loop

    End Function

    ''' <summary>
    ''' Chat is parsed only from v7; earlier versions skip 5 bytes. The player id is 1-based.
    ''' ChatMode is read only when the flag byte is &amp;H20 and otherwise stays 0. Time is the raw
    ''' clock in milliseconds, pauses included, stored as text.
    ''' </summary>
    Private Function ParseChatBlock(ByRef DataStream As IO.Stream, ByRef DataReader As BinaryReader)

        If _Version >= 7 Then
            Dim ChatMessage As New ChatMessage
            ChatMessage.Player = _Players(DataReader.ReadByte - 1)
            DataStream.Position += 2
            If DataReader.ReadByte = &H20 Then ChatMessage.ChatMode = DataReader.ReadInt32
            ChatMessage.Message = DataReader.ReadString
            ChatMessage.Time = Time.ToString
            _ChatMessages.Add(ChatMessage)
        Else
            DataStream.Position += 5
        End If

    End Function

    ''' <summary>
    ''' Indexes 0 to 11 are the twelve slot colors and 12 is white. Any other value returns the
    ''' default Color.
    ''' </summary>
    Private Function GetColor(ByVal ColorIndex As Integer) As Color
        Select Case ColorIndex
            Case 0 : Return Color.FromArgb(255, 3, 3) 'red
            Case 1 : Return Color.FromArgb(0, 66, 255) 'dark-blue
            Case 2 : Return Color.FromArgb(28, 230, 185) 'teal
            Case 3 : Return Color.FromArgb(84, 0, 129) 'purple
            Case 4 : Return Color.FromArgb(255, 252, 1) 'yellow
            Case 5 : Return Color.FromArgb(254, 138, 14) 'orange
            Case 6 : Return Color.FromArgb(32, 192, 0) 'green
            Case 7 : Return Color.FromArgb(229, 91, 176) 'pink
            Case 8 : Return Color.FromArgb(149, 150, 151) 'gray
            Case 9 : Return Color.FromArgb(126, 191, 241) 'light-blue
            Case 10 : Return Color.FromArgb(16, 98, 70) 'darkgreen
            Case 11 : Return Color.FromArgb(78, 42, 4) 'brown
            Case 12 : Return Color.FromArgb(255, 255, 255) 'white/unknown
        End Select
    End Function

    ''' <summary>
    ''' Same table as GetColor, written as RRGGBB hex without a leading '#', so the two must be kept
    ''' in step. Unlisted values return Nothing.
    ''' </summary>
    Private Function GetWebColor(ByVal ColorIndex As Integer) As String
        Select Case ColorIndex
            Case 0 : Return "FF0303" 'red
            Case 1 : Return "0042FF" 'dark-blue
            Case 2 : Return "1CE6B9" 'teal
            Case 3 : Return "540081" 'purple
            Case 4 : Return "FFFC01" 'yellow
            Case 5 : Return "FE8A0E" 'orange
            Case 6 : Return "20C000" 'green
            Case 7 : Return "E55BB0" 'pink
            Case 8 : Return "959697" 'gray
            Case 9 : Return "7EBFF1" 'light-blue
            Case 10 : Return "106246" 'darkgreen
            Case 11 : Return "4E2A04" 'brown
            Case 12 : Return "FFFFFF" 'white/unknown
        End Select
    End Function

#End Region

#Region "Decompress"

    ''' <summary>
    ''' Each block has a 2-byte compressed size and a 2-byte inflated size, then 4 skipped bytes,
    ''' then the compressed bytes. Blocks are inflated in order and appended into one array.
    ''' </summary>
    Private Function Decompress(ByRef DataStream As IO.Stream, ByRef DataReader As BinaryReader) As Byte()

        Dim DataBlock As Byte()
        Dim DecompressedDataBlock As Byte()
        Dim DataBlockSize, DecompressedDataBlockSize As Integer
        ' The array starts with one element. The first ReDim Preserve resizes it to exactly the
        ' first block's length, so with zero blocks the result is a single zero byte.
        Dim DecompressedStream(0) As Byte, DecompressedStreamLen As Integer

        For i As Integer = 0 To DataBlockCount - 1

            ' ReadInt16 is signed, so a size above 32767 reads as negative and is rejected by the
            ' check below.
            DataBlockSize = DataReader.ReadInt16
            DecompressedDataBlockSize = DataReader.ReadInt16

            ReDim DataBlock(DataBlockSize - 1)
            ReDim DecompressedDataBlock(DecompressedDataBlockSize - 1)

            DataStream.Position += 4
            ' ReadBytes returns fewer bytes at the end of the stream, which the length check
            ' catches.
            DataBlock = DataReader.ReadBytes(DataBlockSize)

            If DataBlockSize <= 0 OrElse DecompressedDataBlockSize <= 0 OrElse DataBlock.Length <> DataBlockSize Then
                Throw New ReplayException("Invalid data block, replay file could be invalid.")
            End If

            Dim Result As Integer
            Try
                ' The Catch covers a failure to load or call the native library. A nonzero Result
                ' covers corrupt data or a destination that is too small.
                Result = Uncompress(DecompressedDataBlock(0), DecompressedDataBlockSize, DataBlock(0), DataBlockSize)
            Catch
                Throw New ReplayException("Decompression Error, make sure zlib.dll is located in the same directory as the executable file.")
            End Try
            If Result <> 0 Then Throw New ReplayException("Invalid data block, replay file could be invalid.")

            ' DestLen is this same variable passed ByRef, so the size used here is what zlib
            ' actually wrote. Two 8192-byte blocks grow the array to indexes 0 to 16383.
            ReDim Preserve DecompressedStream(DecompressedStreamLen + DecompressedDataBlockSize - 1)
            Array.Copy(DecompressedDataBlock, 0, DecompressedStream, DecompressedStreamLen, DecompressedDataBlockSize)
            DecompressedStreamLen += DecompressedDataBlockSize

        Next

        Return DecompressedStream

    End Function

#End Region

End Class

''' <summary>
''' Filled by LoadPlayerRecord, LoadSlotRecord and ParseActionBlock; Team and APM are set later by
''' SortTeams and LoadFromFile.
''' </summary>
Public Class Player

    '-- in game position
    Public Name As String
    Public Team As PlayerCollection
    Public TeamID As Integer
    Public Race As String
    ''' <summary>
    ''' Set once from the slot race. It stays True even after ParseActionBlock replaces Race with
    ''' the actual race.
    ''' </summary>
    Public Random As Boolean
    Public APM As Integer
    ''' <summary>
    ''' Counts only flagged actions that occur after three minutes of game clock.
    ''' </summary>
    Public TotalActions As Integer
    Public Observer As Boolean
    '-- slotrecord
    Public ColorIndex As Integer
    Public Color As Color
    Public WebColor As String
    Public Handicap As Integer
    '-- 
    Public Time As Long
    '-- slotrecord v3
    Public AIStrength As String
    '-- slotrecord v4
    Public ComputerPlayer As Boolean
    ''' <summary>
    ''' Raw status byte from the slot record.
    ''' </summary>
    Public SlotStatus As Integer

End Class

''' <summary>
''' ChatMode stays 0 unless the chat record carried the &amp;H20 flag, and Time is milliseconds
''' stored as text.
''' </summary>
Public Class ChatMessage

    Public Player As Player
    Public ChatMode As Integer
    Public Message, Time As String

End Class

#End Region

''' <summary>
''' Holds the parsed replay. A subclass fills the protected fields and the read-only properties
''' expose them. The constructor creates twelve empty players up front so loaders can index by
''' player id without adding entries; unused slots keep no name and are skipped by SortTeams.
''' FileReplay does not set Gateway, EventName or Winner, which are settable from outside.
''' </summary>
Public MustInherit Class ReplayBase

#Region "declarations"

    '-- filename
    Protected _Filename As String
    Protected _Gateway As String
    Protected _EventName As String
    Protected _Winner As Integer
    '-- Header
    Protected _Game As String
    Protected _Version As Integer
    Protected _Build As Integer
    Protected _MultiPlayer As Boolean
    Protected _BNetTournament As Boolean
    Protected _LadderGame As Boolean
    Protected _Length As Long
    '-- gamename + patchversion + CustomGame
    Protected _GameName As String 'v1-v4 
    Protected _CustomGame As Boolean
    '-- GameType, MapName, CreatorName
    Protected _GameType As String
    Protected _MapName As String 'typically in A\\maps\\xx\\xx\0mapname\0
    Protected _CreatorName As String
    '-- teams & observers
    Protected _Players As PlayerCollection
    ''' <summary>
    ''' Filled by SortTeams, one PlayerCollection per team id, in the order each id is first seen.
    ''' </summary>
    Protected _Teams As TeamCollection
    Protected _Observers As PlayerCollection
    '-- messages
    Protected _ChatMessages As ChatMessageCollection

#End Region

#Region "properties"

    Public ReadOnly Property Game() As String
        Get
            Return _Game
        End Get
    End Property

    Public ReadOnly Property Version() As Integer
        Get
            Return _Version
        End Get
    End Property

    Public ReadOnly Property Build() As Integer
        Get
            Return _Build
        End Get
    End Property

    Public ReadOnly Property MultiPlayer() As Boolean
        Get
            Return _MultiPlayer
        End Get
    End Property

    Public ReadOnly Property BNetTournament() As Boolean
        Get
            Return _BNetTournament
        End Get
    End Property

    Public ReadOnly Property LadderGame() As Boolean
        Get
            Return _LadderGame
        End Get
    End Property

    Public ReadOnly Property Length() As Long
        Get
            Return _Length
        End Get
    End Property

    Public ReadOnly Property GameName() As String
        Get
            Return _GameName
        End Get
    End Property

    Public ReadOnly Property CustomGame() As Boolean
        Get
            Return _CustomGame
        End Get
    End Property

    Public ReadOnly Property GameType() As String
        Get
            Return _GameType
        End Get
    End Property

    Public ReadOnly Property MapName() As String
        Get
            Return _MapName
        End Get
    End Property

    Public ReadOnly Property CreatorName() As String
        Get
            Return _CreatorName
        End Get
    End Property

    Public ReadOnly Property Players() As PlayerCollection
        Get
            Return _Players
        End Get
    End Property

    Public ReadOnly Property Teams() As TeamCollection
        Get
            Return _Teams
        End Get
    End Property

    Public ReadOnly Property Observers() As PlayerCollection
        Get
            Return _Observers
        End Get
    End Property

    Public ReadOnly Property ChatMessages() As ChatMessageCollection
        Get
            Return _ChatMessages
        End Get
    End Property

    Public ReadOnly Property Filename() As String
        Get
            Return _Filename
        End Get
    End Property

    Public Property Gateway() As String
        Get
            Return _Gateway
        End Get
        Set(ByVal Value As String)
            _Gateway = Value
        End Set
    End Property

    Public Property EventName() As String
        Get
            Return _EventName
        End Get
        Set(ByVal Value As String)
            _EventName = Value
        End Set
    End Property

    Public Property Winner() As Integer
        Get
            Return _Winner
        End Get
        Set(ByVal Value As Integer)
            _Winner = Value
        End Set
    End Property

#End Region

#Region "Sub New"

    ''' <summary>
    ''' Runs before the subclass constructor body, so these collections exist when LoadFromFile
    ''' starts.
    ''' </summary>
    Public Sub New()
        '-- init collections
        _Players = New PlayerCollection
        _Teams = New TeamCollection
        _Observers = New PlayerCollection
        _ChatMessages = New ChatMessageCollection
        '-- fo dat shit
        For i As Integer = 0 To 11
            _Players.Add(New Player)
        Next
    End Sub

#End Region

#Region "sort teams"

    ''' <summary>
    ''' Groups named non-observer players by TeamID, comparing each one with the first member of
    ''' each existing team. Players keep slot order, so team ids 1, 0, 1 give teams [p0, p2] and
    ''' [p1].
    ''' </summary>
    Protected Function SortTeams()
        Dim _addedToTeam As Boolean
        For Each _Player As Player In _Players
            ' A name that was never set compares equal to "" in VB, so empty slots are excluded
            ' here.
            If _Player.Name <> "" And Not _Player.Observer Then
                _addedToTeam = False
                For Each _Team As PlayerCollection In _Teams
                    If _Player.TeamID = _Team(0).TeamID Then
                        _Team.Add(_Player)
                        _Player.Team = _Team
                        _addedToTeam = True
                    End If
                Next
                If Not _addedToTeam Then
                    _Player.Team = _Teams(_Teams.Add(New PlayerCollection))
                    _Player.Team.Add(_Player)
                End If
            End If
        Next
    End Function

#End Region

End Class
