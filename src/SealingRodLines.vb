' Wraps an IDataGroups source set as a collection of SealingRodLine groups, forwarding counts,
' lookups, additions and removals unchanged. SourceGroupSet must be assigned first, because every
' other member reads m_objSrcSet and would dereference Nothing without it. The default indexer
' adds a typed view on top of the untyped Item lookup.
Option Strict On
Option Explicit On
'
'
Public Class SealingRodLines
    Implements _IDGSSpecialisation, _IDataGroups
    '
    Private m_objSrcSet As IDataGroups
    '
    Public ReadOnly Property Items() As Collection Implements _IDataGroups.Items
        Get
            Items = Me.m_objSrcSet.Items
        End Get
    End Property
    '
    Default Public ReadOnly Property SealingRodLineItem(ByVal vntIndexKey As Object) As SealingRodLine
        Get
            ' Under Option Strict, CType raises an InvalidCastException at run time if the stored
            ' group is not a SealingRodLine. Item returns the same object without the cast.
            Return CType(Me.m_objSrcSet(vntIndexKey), SealingRodLine)
        End Get
    End Property
    '
    Public ReadOnly Property Count() As Integer Implements _IDataGroups.Count
        Get
            Count = Me.m_objSrcSet.Count
        End Get
    End Property
    '
    Public ReadOnly Property Item(ByVal vntIndexKey As Object) As _IDataGroup Implements _IDataGroups.Item
        Get
            Return (Me.m_objSrcSet.Item(vntIndexKey))
        End Get
    End Property
    '
    Public ReadOnly Property UniqueIndex() As Integer Implements _IDataGroups.UniqueIndex
        Get
            Return (Me.m_objSrcSet.UniqueIndex)
        End Get
    End Property
    '
    Public WriteOnly Property SourceGroupSet() As IDataGroups Implements _IDGSSpecialisation.SourceGroupSet
        Set(ByVal Value As IDataGroups)
            ' The setter is write-only and stores a reference to the caller's set, so changes made
            ' through this wrapper act on that shared set.
            Me.m_objSrcSet = Value
        End Set
    End Property
    '
    Public Function Add(ByVal objNewMember As _IDataGroup) As _IDataGroup Implements _IDataGroups.Add
        Return Me.m_objSrcSet.Add(objNewMember)
    End Function
    '
    Public Function Exists(ByVal sKey As String) As Boolean Implements _IDataGroups.Exists
        Exists = Me.m_objSrcSet.Exists(sKey)
    End Function
    '
    Public Sub Remove(ByVal vntIndexKey As Object) Implements _IDataGroups.Remove
        Me.m_objSrcSet.Remove(vntIndexKey)
    End Sub
    '
End Class
'
