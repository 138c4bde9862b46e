''' <summary>
''' Holds PSCMSearchContact items in a typed wrapper over CollectionBase's inner list. Add returns
''' the new index, or -1 if the list throws.
''' </summary>
Public Class PSCMSearchContactList
    Inherits System.Collections.CollectionBase
    Public Function Add(ByVal Item As PSCMSearchContact) As Integer
        Try
            Return List.Add(Item)
        Catch ex As Exception
            Return -1
        End Try
    End Function

    Default Public Property Item(ByVal Index As Integer) As PSCMSearchContact
        Get
            Return DirectCast(List.Item(Index), PSCMSearchContact)
        End Get
        Set(ByVal Value As PSCMSearchContact)
            List.Item(Index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns False when the list throws, as CollectionBase does for an item that is not present.
    ''' </summary>
    Public Function Remove(ByVal Item As PSCMSearchContact) As Boolean
        Try
            List.Remove(Item)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
End Class
