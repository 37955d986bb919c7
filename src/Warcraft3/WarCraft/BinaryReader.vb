Imports Warcraft3.WarCraft3
Namespace Global.Warcraft3.WarCraft

    Public Class BinaryReader
        Inherits System.IO.BinaryReader

        Public Sub New(ByVal Stream As IO.Stream)
            MyBase.New(Stream)
        End Sub

        Public Overrides Function ReadString() As String
            Dim ReadChar, Result As String
            ReadChar = Chr(ReadByte)
            Do Until ReadChar = Chr(0)
                Result &= ReadChar
                ReadChar = Chr(ReadByte)
            Loop
            Return Result
        End Function

        Public Function ReadLittleEndianString() As String
            Dim ReadString As String
            For i As Integer = 0 To 3
                ReadString = Chr(ReadByte) & ReadString
            Next
            Return ReadString
        End Function

    End Class

End Namespace
