' Wraps a generic set of data groups as the tie rod collection, forwarding every _IDataGroups
' member to the set assigned through SourceGroupSet. The only typed member is the _TieRods item
' accessor, which returns the same element as Item but as _TieRod. SourceGroupSet must be assigned
' before any other member is used, because each of them dereferences it.
Option Explicit


Public Class TieRods
    Implements DataObjects._TieRods, DataObjects._IDGSSpecialisation, DataObjects._IDataGroups

    ''' <summary>
    ''' Nothing until SourceGroupSet is assigned; that property is write-only, so this class never
    ''' hands the set back.
    ''' </summary>
    Private m_objSrcSet As DataObjects.IDataGroups
    ''' <summary>
    ''' Private, so it is visible only as _TieRods.Item; on return the element is implicitly
    ''' converted to _TieRod, which throws if it is another kind of group.
    ''' </summary>
    Private ReadOnly Property TieRodItem(ByVal vntIndexKey As Object) As DataObjects._TieRod Implements DataObjects._TieRods.Item
        Get
            ' // The Set will vallidate that the object being added is of the correct Generic Type
            TieRodItem = m_objSrcSet.Item(vntIndexKey)
        End Get
    End Property
    ''' <summary>
    ''' Returns the source set's own Collection object.
    ''' </summary>
    Public ReadOnly Property Items() As Collection Implements DataObjects._IDataGroups.Items
        Get
            Return m_objSrcSet.Items
        End Get
    End Property
    Public ReadOnly Property Count() As Integer Implements DataObjects._IDataGroups.Count
        Get
            Return m_objSrcSet.Count
        End Get
    End Property
    ''' <summary>
    ''' The untyped counterpart of TieRodItem, for callers that use the plain _IDataGroups
    ''' interface.
    ''' </summary>
    Public ReadOnly Property Item(ByVal vntIndexKey As Object) As DataObjects._IDataGroup Implements DataObjects._IDataGroups.Item
        Get
            Item = m_objSrcSet.Item(vntIndexKey)
        End Get
    End Property
    Public ReadOnly Property UniqueIndex() As Integer Implements DataObjects._IDataGroups.UniqueIndex
        Get
            Return m_objSrcSet.UniqueIndex
        End Get
    End Property
    Public WriteOnly Property SourceGroupSet() As DataObjects.IDataGroups Implements DataObjects._IDGSSpecialisation.SourceGroupSet
        Set(ByVal intSet As DataObjects.IDataGroups)
            m_objSrcSet = intSet
        End Set
    End Property
    Public Function Add(ByVal objNewMember As DataObjects._IDataGroup) As DataObjects._IDataGroup Implements DataObjects._IDataGroups.Add
        Add = m_objSrcSet.Add(objNewMember)
    End Function
    Public Function Exists(ByVal sKey As String) As Boolean Implements DataObjects._IDataGroups.Exists
        Exists = m_objSrcSet.Exists(sKey)
    End Function
    Public Sub Remove(ByVal vntIndexKey As Object) Implements DataObjects._IDataGroups.Remove
        m_objSrcSet.Remove(vntIndexKey)
    End Sub
End Class
