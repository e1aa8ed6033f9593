''' <summary>
''' Keeps data groups in a VB Collection keyed by each group's ID, so members are fetched by 1-based
''' position or by ID, and hands out a counter through UniqueIndex. The constructor starts the
''' counter at 1, and each read returns the current value before incrementing it, so successive
''' reads give 1, 2, 3. Items exposes the underlying collection itself, so changes made through it
''' bypass Add.
''' </summary>
Public Class IDataGroups
    Implements _IDataGroups

    Private _Collection As New Collection
    Private m_lUniqueIndex As Integer

    Public ReadOnly Property Items() As Collection Implements _IDataGroups.Items
        Get
            Items = _Collection
        End Get
    End Property

    Public ReadOnly Property UniqueIndex As Integer Implements _IDataGroups.UniqueIndex
        Get
            ' returns and increments it
            UniqueIndex = m_lUniqueIndex
            m_lUniqueIndex = m_lUniqueIndex + 1
        End Get
    End Property

    Public Default ReadOnly Property Item(ByVal vntIndexKey As Object) As _IDataGroup Implements _IDataGroups.Item
        Get
            ' Accepts a 1-based position or an ID key.
            Item = _Collection.Item(vntIndexKey)
        End Get
    End Property

    Public ReadOnly Property Count() As Integer Implements _IDataGroups.Count
        Get
            Count = _Collection.Count()
        End Get
    End Property

    Public Function Add(ByVal objNewMember As _IDataGroup) As _IDataGroup Implements _IDataGroups.Add
        ' Members are keyed by ID, so adding a duplicate ID throws.
        _Collection.Add(objNewMember, TryCast(objNewMember, _IDataObject).ID)
        Add = objNewMember
    End Function

    Public Function Exists(ByVal sKey As String) As Boolean Implements _IDataGroups.Exists
        ' Contains checks keys only, so this tests for an ID, not a position.
        Exists = _Collection.Contains(sKey)
    End Function

    Public Sub Remove(ByVal vntIndexKey As Object) Implements _IDataGroups.Remove
        _Collection.Remove(vntIndexKey)
    End Sub

    Private Sub Class_Initialize_Renamed()
        ' Replaces the collection made by the field initializer and sets the counter's first
        ' value.
        _Collection = New Collection
        m_lUniqueIndex = 1

    End Sub
    Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()
        'destroy collection when class is terminated
        _Collection = Nothing
    End Sub

End Class
