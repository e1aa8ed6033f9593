''' <summary>
''' Wraps a source group set and passes each _IDataGroups member straight through to the set stored
''' by SourceGroupSet. The wrapper keeps no other state, so SourceGroupSet must be assigned before
''' any other member is called.
''' </summary>
Public Class DummyTubeLines
    Implements _IDataGroups, _IDGSSpecialisation

    ''' <summary>
    ''' Set only by SourceGroupSet, and read by every other member.
    ''' </summary>
    Private m_objSrcSet As IDataGroups

    ''' <summary>
    ''' Items, Count and Item implement _IDataGroups, so callers holding only that interface reach
    ''' them.
    ''' </summary>
    Public ReadOnly Property Items() As Collection Implements _IDataGroups.Items
        Get
            Return m_objSrcSet.Items
        End Get
    End Property
    Public Function Exists(ByVal sKey As String) As Boolean Implements _IDataGroups.Exists
        Return m_objSrcSet.Exists(sKey)
    End Function

    Public ReadOnly Property Count() As Integer Implements _IDataGroups.Count
        Get
            Return m_objSrcSet.Count
        End Get
    End Property
    Public ReadOnly Property Item(ByVal vntIndexKey As Object) As _IDataGroup Implements _IDataGroups.Item
        Get
            ' Passes vntIndexKey unchanged to the source set's default Item property.
            Return m_objSrcSet(vntIndexKey)
        End Get
    End Property
    Public ReadOnly Property UniqueIndex() As Integer Implements _IDataGroups.UniqueIndex
        Get
            Return m_objSrcSet.UniqueIndex
        End Get
    End Property

    ''' <summary>
    ''' Write-only, so callers cannot read the source set back through this wrapper; assigning again
    ''' redirects all later calls.
    ''' </summary>
    Public WriteOnly Property SourceGroupSet() As IDataGroups Implements _IDGSSpecialisation.SourceGroupSet
        Set(ByVal Value As IDataGroups)
            'store the reference to the source group set
            m_objSrcSet = Value
        End Set
    End Property


    Public Function Add(ByVal objNewMember As _IDataGroup) As _IDataGroup Implements _IDataGroups.Add
        ' Returns whatever the source set's Add returns.
        Return m_objSrcSet.Add(objNewMember)
    End Function
    Public Sub Remove(ByVal vntIndexKey As Object) Implements _IDataGroups.Remove
        m_objSrcSet.Remove(vntIndexKey)
    End Sub

End Class 'DummyTubeLines
