Public Class LinkedList
    Private mHead As LinkedListItem
    Private mTail As LinkedListItem

    Public Sub Add(o As Object)
        Dim oItem As LinkedListItem = New LinkedListItem(o)
        If mHead Is Nothing Then
            mHead = oItem
        End If
        If mTail Is Nothing Then
            mTail = oItem
        Else
            mTail.NextItem = oItem
            mTail = oItem
        End If
        Exit Sub
    End Sub

    Public Property Head As LinkedListItem
        Get
            Return mHead
        End Get
        Set(value As LinkedListItem)
            mHead = value
        End Set
    End Property

End Class
