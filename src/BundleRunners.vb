
''' <summary>
''' Typed collection of BundleRunner groups that forwards every _IDataGroups member to the set
''' assigned through SourceGroupSet, so that write-only property must be set before any other member
''' is called. Item and the private BundleRunnerItem index the same set by position or key.
''' BundleRunnerItem is exposed only as _BundleRunners.Item and hands back the stored group as
''' _BundleRunner, which relies on each stored member implementing that interface. Add, Remove and
''' Exists pass straight through with no checks of their own.
''' </summary>
Public Class BundleRunners
    Implements _BundleRunners, _IDGSSpecialisation, _IDataGroups

    Private m_objSrcSet As IDataGroups

    Public ReadOnly Property Items() As Microsoft.VisualBasic.Collection Implements _IDataGroups.Items
        Get
            Return m_objSrcSet.Items
        End Get
    End Property

    Public ReadOnly Property Count() As Integer Implements _IDataGroups.Count
        Get
            Return m_objSrcSet.Count
        End Get
    End Property

    Public Function Add(ByVal objNewMember As _IDataGroup) As _IDataGroup Implements _IDataGroups.Add
        Return m_objSrcSet.Add(objNewMember)
    End Function

    Public Function Exists(ByVal sKey As String) As Boolean Implements _IDataGroups.Exists
        Return m_objSrcSet.Exists(sKey)
    End Function

    Public ReadOnly Property Item(ByVal vntIndexKey As Object) As _IDataGroup Implements _IDataGroups.Item
        Get
            Return m_objSrcSet(vntIndexKey)
        End Get
    End Property

    Public ReadOnly Property UniqueIndex() As Integer Implements _IDataGroups.UniqueIndex
        Get
            Return m_objSrcSet.UniqueIndex
        End Get
    End Property

    Public WriteOnly Property SourceGroupSet() As IDataGroups Implements _IDGSSpecialisation.SourceGroupSet
        Set(ByVal RHS As IDataGroups)
            m_objSrcSet = RHS
        End Set
    End Property

    Public Sub Remove(ByVal vntIndexKey As Object) Implements _IDataGroups.Remove
        m_objSrcSet.Remove(vntIndexKey)
    End Sub

    Private ReadOnly Property BundleRunnerItem(ByVal vntIndexKey As Object) As _BundleRunner Implements _BundleRunners.Item
        Get
            Return m_objSrcSet(vntIndexKey)
        End Get
    End Property
End Class
