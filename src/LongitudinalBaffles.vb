''' <summary>
''' Typed view over a set of data groups, where every member forwards to the IDataGroups assigned
''' through SourceGroupSet. That assignment must happen before any other member is used.
''' </summary>
Public Class LongitudinalBaffles
    Implements _LongitudinalBaffles, _IDGSSpecialisation, _IDataGroups

    Private m_objSrcSet As IDataGroups


    ''' <summary>
    ''' Implements _LongitudinalBaffles.Item privately and narrows the element to
    ''' _LongitudinalBaffle. The element must implement that interface, while the public Item
    ''' returns the same element typed as _IDataGroup.
    ''' </summary>
    Private ReadOnly Property LongitudinalBaffleItem(ByVal vntIndexKey) As _LongitudinalBaffle Implements _LongitudinalBaffles.Item
        Get
            LongitudinalBaffleItem = m_objSrcSet.Item(vntIndexKey)
        End Get
    End Property

    Public ReadOnly Property Items() As Collection Implements _IDataGroups.Items
        Get
            Items = m_objSrcSet.Items
        End Get
    End Property

    Public ReadOnly Property Count() As Integer Implements _IDataGroups.Count
        Get
            Count = m_objSrcSet.Count
        End Get
    End Property

    Public ReadOnly Property Item(ByVal vntIndexKey) As _IDataGroup Implements _IDataGroups.Item
        Get
            Item = m_objSrcSet.Item(vntIndexKey)
        End Get
    End Property


    Public ReadOnly Property UniqueIndex() As Integer Implements _IDataGroups.UniqueIndex
        Get
            UniqueIndex = m_objSrcSet.UniqueIndex
        End Get
    End Property

    ''' <summary>
    ''' No check is made on the value, so assigning Nothing makes every other member dereference
    ''' Nothing.
    ''' </summary>
    Public WriteOnly Property SourceGroupSet() As IDataGroups Implements _IDGSSpecialisation.SourceGroupSet
        Set(ByVal Value As IDataGroups)
            m_objSrcSet = Value
        End Set
    End Property

    Public Function Add(ByVal objNewMember As _IDataGroup) As _IDataGroup Implements _IDataGroups.Add
        Add = m_objSrcSet.Add(objNewMember)
    End Function

    Public Function Exists(ByVal sKey As String) As Boolean Implements _IDataGroups.Exists
        Exists = m_objSrcSet.Exists(sKey)
    End Function

    Public Sub Remove(ByVal vntIndexKey) Implements _IDataGroups.Remove
        m_objSrcSet.Remove(vntIndexKey)
    End Sub

End Class
