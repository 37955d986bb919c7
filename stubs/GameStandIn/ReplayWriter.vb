' Part of the game's stand-in: records a game as a replay file, laid out the way
' FileReplay.LoadFromFile reads it, its text in UTF-8 and its data compressed with the machine's zlib.
Imports System.Text

''' <summary>
''' Record takes a plain text description, one item a line (# starts a comment; a later line wins):
'''   game TFT | RoC, version 0 to 14 (below 7 the header is of version 0 and holds no chat),
'''   build N (0 for a tournament game), custom for a custom game (else ladder), name GAME NAME, map Maps\...\MAP.w3x,
'''   creator NAME, length SECONDS,
'''   player ID NAME TEAM COLOUR RACE ACTIONS [computer]: the first player is the host; TEAM 12 is
'''     an observer; RACE is Human, Orc, NightElf, Undead, or Random:Orc for a random race and the
'''     race it picked; ACTIONS are counted from the third minute, so all stand at the game's end,
'''   chat ID MODE TEXT: MODE 0 to all, 1 to allies, 2 to observers.
''' </summary>
Public Module ReplayWriter

    Private Declare Function Compress Lib "libz.so.1" Alias "compress" (ByRef Dest As Byte, ByRef DestLen As Long, ByRef Src As Byte, ByVal SrcLen As Long) As Integer

    Public Function Record(ByVal Description As String) As Byte()
        Dim Settings As New Dictionary(Of String, String), Players As New List(Of String()), Chat As New List(Of String())
        For Each Line As String In Description.Split({vbLf}, StringSplitOptions.None)
            Line = Line.Trim()
            If Line = "" OrElse Line.StartsWith("#") Then Continue For
            Dim Key As String = Line.Split(" "c)(0), Rest As String = Line.Substring(Key.Length).Trim()
            If Key = "player" Then
                Players.Add(Rest.Split(" "c))
            ElseIf Key = "chat" Then
                Chat.Add(Rest.Split(New Char() {" "c}, 3))
            Else
                Settings(Key) = Rest
            End If
        Next
        Dim Version As Integer = CInt(Settings("version")), Ladder As Boolean = Not Settings.ContainsKey("custom")

        Dim Data As New MemoryStream(), W As New BinaryWriter(Data)
        W.Write(0)
        For i As Integer = 0 To Players.Count - 1
            W.Write(CByte(If(i = 0, 0, &H16)))
            W.Write(CByte(Players(i)(0)))
            WriteString(W, Players(i)(1))
            If Ladder Then
                W.Write(CByte(8)) : W.Write(0) : W.Write(CInt(RaceFlag(Players(i)(4))))
            Else
                W.Write(CByte(1)) : W.Write(CByte(0))
            End If
            If i = 0 Then
                WriteString(W, Settings("name"))
                W.Write(CByte(0))
                ' 13 bytes of game settings, then the map's path and its creator.
                Dim MapInfo As New List(Of Byte)(New Byte(12) {})
                MapInfo.AddRange(Encoding.UTF8.GetBytes(Settings("map") & Chr(0) & Settings("creator") & Chr(0)))
                W.Write(EncodeMapInfo(MapInfo.ToArray()))
                W.Write(Players.Count) : W.Write(If(Ladder, 1, 9)) : W.Write(0)
            Else
                W.Write(0)
            End If
        Next

        ' The game start record: its length, then the slots and what follows them.
        Dim Slots As New MemoryStream(), S As New BinaryWriter(Slots)
        S.Write(CByte(Players.Count))
        For Each Player As String() In Players
            S.Write(CByte(Player(0))) : S.Write(CByte(100)) : S.Write(CByte(2))
            S.Write(CByte(If(Player.Length > 6 AndAlso Player(6) = "computer", 1, 0)))
            S.Write(CByte(Player(2))) : S.Write(CByte(Player(3))) : S.Write(RaceFlag(Player(4)))
            If Version >= 3 Then S.Write(CByte(1))
            If Version >= 7 Then S.Write(CByte(100))
        Next
        S.Write(0) : S.Write(CByte(0)) : S.Write(CByte(Players.Count))
        W.Write(CByte(&H19)) : W.Write(CShort(Slots.Length)) : W.Write(Slots.ToArray())

        ' At the start each random player trains its race's first worker, which tells the race.
        Dim Block As New MemoryStream(), B As New BinaryWriter(Block)
        For Each Player As String() In Players
            If Player(4).StartsWith("Random:") Then
                Dim Command As New MemoryStream(), C As New BinaryWriter(Command)
                C.Write(CByte(&H10)) : C.Write(CByte(0))
                If Version >= 13 Then C.Write(CByte(0))
                C.Write(Encoding.ASCII.GetBytes(StrReverse(Worker(Player(4).Substring(7)))))
                If Version >= 7 Then C.Write(New Byte(7) {})
                B.Write(CByte(Player(0))) : B.Write(CShort(Command.Length)) : B.Write(Command.ToArray())
            End If
        Next
        WriteTimeBlock(W, 0, Block.ToArray())
        If Version >= 7 Then
            For Each Line As String() In Chat
                Dim Text As Byte() = Encoding.UTF8.GetBytes(Line(2))
                W.Write(CByte(&H20)) : W.Write(CByte(Line(0))) : W.Write(CShort(Text.Length + 6))
                W.Write(CByte(&H20)) : W.Write(CInt(Line(1))) : W.Write(Text) : W.Write(CByte(0))
            Next
        End If
        Dim Length As Integer = CInt(Settings("length")) * 1000
        For Time As Integer = 0 To Length - 1 Step 30000
            WriteTimeBlock(W, Math.Min(30000, Length - Time), New Byte() {})
        Next
        For Each Player As String() In Players
            If CInt(Player(5)) > 0 Then
                Block = New MemoryStream() : B = New BinaryWriter(Block)
                B.Write(CByte(Player(0))) : B.Write(CShort(Player(5)))
                For i As Integer = 1 To CInt(Player(5))
                    B.Write(CByte(&H66))
                Next
                WriteTimeBlock(W, 0, Block.ToArray())
            End If
        Next
        W.Write(CByte(0))

        ' The data goes in blocks of 8192 bytes, the last one filled up with zeros.
        Dim Raw As Byte() = Data.ToArray()
        ReDim Preserve Raw(CInt(Math.Ceiling(Raw.Length / 8192)) * 8192 - 1)
        Dim Blocks As New MemoryStream(), BW As New BinaryWriter(Blocks)
        For Start As Integer = 0 To Raw.Length - 1 Step 8192
            Dim Packed(8299) As Byte, PackedLength As Long = Packed.Length
            If Compress(Packed(0), PackedLength, Raw(Start), 8192) <> 0 Then Throw New IOException("zlib could not compress the replay")
            BW.Write(CShort(PackedLength)) : BW.Write(CShort(8192)) : BW.Write(0)
            BW.Write(Packed, 0, CInt(PackedLength))
        Next

        Dim HeaderVersion As Integer = If(Version < 7, 0, 1), HeaderSize As Integer = If(Version < 7, &H40, &H44)
        Dim Replay As New MemoryStream(), F As New BinaryWriter(Replay)
        WriteString(F, "Warcraft III recorded game" & Chr(26))
        F.Write(HeaderSize) : F.Write(CInt(HeaderSize + Blocks.Length)) : F.Write(HeaderVersion)
        F.Write(Raw.Length) : F.Write(Raw.Length \ 8192)
        If HeaderVersion = 0 Then
            F.Write(CShort(0)) : F.Write(CShort(Version))
        Else
            F.Write(Encoding.ASCII.GetBytes(StrReverse(If(Settings("game") = "TFT", "W3XP", "WAR3")))) : F.Write(Version)
        End If
        F.Write(CShort(Settings("build"))) : F.Write(Short.MinValue) : F.Write(Length) : F.Write(0)
        F.Write(Blocks.ToArray())
        Return Replay.ToArray()
    End Function

    Private Sub WriteString(ByVal W As BinaryWriter, ByVal Text As String)
        W.Write(Encoding.UTF8.GetBytes(Text & Chr(0)))
    End Sub

    Private Sub WriteTimeBlock(ByVal W As BinaryWriter, ByVal TimeIncrement As Integer, ByVal Commands As Byte())
        W.Write(CByte(&H1F)) : W.Write(CShort(Commands.Length + 2)) : W.Write(CShort(TimeIncrement)) : W.Write(Commands)
    End Sub

    ''' <summary>
    ''' Seven bytes at a time, each behind a mask byte: an even byte is stored plus one with its bit
    ''' clear, an odd one as it is with its bit set, so no stored byte is zero. A zero ends it.
    ''' </summary>
    Private Function EncodeMapInfo(ByVal Decoded As Byte()) As Byte()
        Dim Encoded As New List(Of Byte)
        For Start As Integer = 0 To Decoded.Length - 1 Step 7
            Dim Mask As Integer = 1, Group As New List(Of Byte)
            For i As Integer = 0 To Math.Min(6, Decoded.Length - 1 - Start)
                If Decoded(Start + i) Mod 2 = 0 Then
                    Group.Add(CByte(Decoded(Start + i) + 1))
                Else
                    Group.Add(Decoded(Start + i))
                    Mask = Mask Or (1 << (i + 1))
                End If
            Next
            Encoded.Add(CByte(Mask))
            Encoded.AddRange(Group)
        Next
        Encoded.Add(0)
        Return Encoded.ToArray()
    End Function

    Private Function RaceFlag(ByVal Race As String) As Byte
        Select Case Race.Split(":"c)(0)
            Case "Human" : Return &H1
            Case "Orc" : Return &H2
            Case "NightElf" : Return &H4
            Case "Undead" : Return &H8
            Case Else : Return &H20
        End Select
    End Function

    Private Function Worker(ByVal Race As String) As String
        Select Case Race
            Case "Orc" : Return "opeo"
            Case "NightElf" : Return "ewsp"
            Case "Undead" : Return "uaco"
            Case Else : Return "hpea"
        End Select
    End Function

End Module
