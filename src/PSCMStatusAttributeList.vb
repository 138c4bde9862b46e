''' <summary>
''' Holds PSCMStatusAttribute items in a typed wrapper over CollectionBase, with lookups by
''' StatusRef and by DisplayName. Add returns the new index or -1, and Remove returns False when the
''' list throws.
''' </summary>
Public Class PSCMStatusAttributeList
    Inherits System.Collections.CollectionBase
    Public Function Add(ByVal Item As PSCMStatusAttribute) As Integer
        Try
            Return List.Add(Item)
        Catch ex As Exception
            Return -1
        End Try
    End Function

    Default Public Property Item(ByVal Index As Integer) As PSCMStatusAttribute
        Get
            Return DirectCast(List.Item(Index), PSCMStatusAttribute)
        End Get
        Set(ByVal Value As PSCMStatusAttribute)
            List.Item(Index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the first item whose StatusRef matches exactly. With no match, or if an element is
    ''' not a PSCMStatusAttribute, the function ends without a Return and yields Nothing.
    ''' </summary>
    Public Function GetItem(ByVal StatusRef As String) As PSCMStatusAttribute
        Try
            Dim i As Integer
            For i = 0 To List.Count - 1
                If DirectCast(List.Item(i), PSCMStatusAttribute).StatusRef = StatusRef Then
                    Return DirectCast(List.Item(i), PSCMStatusAttribute)

                End If
            Next
        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Returns the index of the first item whose DisplayName matches. It returns -1 when none
    ''' matches or a cast fails, so with names A, B, B it returns 1 for B.
    ''' </summary>
    Public Function GetItemIndex(ByVal DisplaynameParm As String) As Integer
        Try
            Dim i As Integer
            For i = 0 To List.Count - 1
                If DirectCast(List.Item(i), PSCMStatusAttribute).DisplayName = DisplaynameParm Then
                    Return i
                End If
            Next
        Catch ex As Exception
        End Try
        Return -1

    End Function

    Public Function Remove(ByVal Item As PSCMStatusAttribute) As Boolean
        Try
            List.Remove(Item)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
End Class
