
''' <summary>
''' Presents a set of pass region groups through both typed and generic collection interfaces. Every
''' member forwards to the IDataGroups assigned through SourceGroupSet. Until that assignment is
''' made, each member fails with a null reference.
''' </summary>
Public Class PassRegions
    Implements _PassRegions
    Implements _IDGSSpecialisation
    Implements _IDataGroups

    Private m_objSrcSet As IDataGroups

    ''' <summary>
    ''' Does the same lookup as Item, but converts the result to _PassRegion at run time, so an
    ''' element that does not implement that interface throws.
    ''' </summary>
    Private ReadOnly Property PassRegions_Item(ByVal vntIndexKey As Object) As _PassRegion Implements _PassRegions.Item
        Get
            Return m_objSrcSet(vntIndexKey)
        End Get
    End Property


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

    Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As _IDataGroup Implements _IDataGroups.Item
        Get
            Return m_objSrcSet(vntIndexKey)
        End Get
    End Property

    Public ReadOnly Property UniqueIndex() As Integer Implements _IDataGroups.UniqueIndex
        Get
            Return m_objSrcSet.UniqueIndex
        End Get
    End Property

    ''' <summary>
    ''' Write-only, so the underlying set cannot be read back through this class.
    ''' </summary>
    WriteOnly Property SourceGroupSet() As IDataGroups Implements _IDGSSpecialisation.SourceGroupSet
        Set(ByVal intSet As IDataGroups)
            m_objSrcSet = intSet
        End Set
    End Property

    Public Overloads Function Add(ByVal objNewMember As _IDataGroup) As _IDataGroup Implements _IDataGroups.Add
        Return m_objSrcSet.Add(objNewMember)
    End Function

    Public Function Exists(ByVal sKey As String) As Boolean Implements _IDataGroups.Exists
        Return m_objSrcSet.Exists(sKey)
    End Function

    Public Overloads Sub Remove(ByVal vntIndexKey As Object) Implements _IDataGroups.Remove
        m_objSrcSet.Remove(vntIndexKey)
    End Sub


End Class
