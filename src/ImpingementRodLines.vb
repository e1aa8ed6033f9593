''' <summary>
''' Wraps a generic IDataGroups set and forwards count, lookup, add, exists and remove to it, adding
''' a typed Item that casts members to _ImpingementRodLine. The source set must be assigned through
''' the write-only SourceGroupSet before any other member is used, since each one dereferences it.
''' </summary>
Public Class ImpingementRodLines
    Implements _ImpingementRodLines
    Implements _IDGSSpecialisation
    Implements _IDataGroups

    Private m_objSrcSet As IDataGroups

    Private ReadOnly Property _ImpingementRodLines_Item(ByVal vntIndexKey) As _ImpingementRodLine Implements _ImpingementRodLines.Item
        Get
            ' The cast succeeds only when the stored member implements _ImpingementRodLine; CType
            ' on another group type throws InvalidCastException.
            _ImpingementRodLines_Item = CType(m_objSrcSet.Item(vntIndexKey), _ImpingementRodLine)
        End Get
    End Property

    Public ReadOnly Property Count() As Integer Implements _IDataGroups.Count
        Get
            Count = m_objSrcSet.Count()
        End Get
    End Property


    Public ReadOnly Property Item(ByVal vntIndexKey) As _IDataGroup Implements _IDataGroups.Item
        Get
            ' This is the untyped counterpart of the typed Item above and returns the member as a
            ' plain _IDataGroup without any cast.
            Item = m_objSrcSet.Item(vntIndexKey)
        End Get
    End Property


    Public ReadOnly Property Items() As Collection Implements _IDataGroups.Items
        Get
            Items = m_objSrcSet.Items
        End Get
    End Property

    Public ReadOnly Property UniqueIndex() As Integer Implements _IDataGroups.UniqueIndex
        Get
            UniqueIndex = m_objSrcSet.UniqueIndex
        End Get
    End Property

    Public WriteOnly Property SourceGroupSet() As IDataGroups Implements _IDGSSpecialisation.SourceGroupSet
        Set(ByVal intSrcGrpSet As IDataGroups)
            ' The set is stored as given and can be replaced at any time, after which every
            ' forward uses the new set.
            m_objSrcSet = intSrcGrpSet
        End Set
    End Property

    Public Function Add(ByVal objNewMember As _IDataGroup) As _IDataGroup Implements _IDataGroups.Add
        Return m_objSrcSet.Add(objNewMember)
    End Function
    Public Function Exists(ByVal sKey As String) As Boolean Implements _IDataGroups.Exists
        Return m_objSrcSet.Exists(sKey)
    End Function
    Public Sub Remove(ByVal vntIndexKey As Object) Implements _IDataGroups.Remove
        m_objSrcSet.Remove(vntIndexKey)
    End Sub
End Class
