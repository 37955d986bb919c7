Imports Warcraft3.WarCraft3
Namespace Global.Warcraft3.WarCraft

    Public Class BinaryReader
        Inherits System.IO.BinaryReader

        Public Sub New(ByVal Stream As IO.Stream)
            MyBase.New(Stream)
        End Sub

        ''' <summary>
        ''' Reads bytes up to a zero, which is consumed but not returned, then decodes them as
        ''' UTF-8, instead of reading the framework's length-prefixed format.
        ''' </summary>
        Public Overrides Function ReadString() As String
            Dim ReadChar As Byte, Result As New List(Of Byte)
            ReadChar = ReadByte
            Do Until ReadChar = 0
                Result.Add(ReadChar)
                ReadChar = ReadByte
            Loop
            Return System.Text.Encoding.UTF8.GetString(Result.ToArray())
        End Function

        ''' <summary>
        ''' Reads four bytes and prepends each one, so bytes "P", "X", "3", "W" produce "W3XP".
        ''' </summary>
        Public Function ReadLittleEndianString() As String
            Dim Result As String
            For i As Integer = 0 To 3
                Result = Chr(ReadByte) & Result
            Next
            Return Result
        End Function

    End Class

End Namespace
