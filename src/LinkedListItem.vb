Public Class LinkedListItem
    Private mValue As Object
    Private mNext As LinkedListItem

    Public Sub New(o As Object)
        mValue = o
    End Sub

    Public Property NextItem As LinkedListItem
        Get
            Return mNext
        End Get
        Set(value As LinkedListItem)
            mNext = value
        End Set
    End Property

    Public ReadOnly Property Value As Object
        Get
            Return mValue
        End Get
    End Property
End Class
