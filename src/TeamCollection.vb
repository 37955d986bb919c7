''' <summary>
''' Typed list of teams, each a PlayerCollection, built on CollectionBase; the indexer casts stored
''' items back, and Add returns the new item's index.
''' </summary>
Public Class TeamCollection
    Inherits System.Collections.CollectionBase
    Public Default Property Item(ByVal Index As Integer) As PlayerCollection
        Get
            Return CType(Me.List.Item(Index), PlayerCollection)
        End Get
        Set(ByVal Value As PlayerCollection)
            Me.List.Item(Index) = Value
        End Set
    End Property
    Public Function Add(ByVal Team As PlayerCollection) As Integer
        Return MyBase.List.Add(Team)
    End Function
End Class
