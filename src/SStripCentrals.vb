' Gives a plain IDataGroups set a typed view as a collection of SStripCentral groups. Every member
' forwards to the set supplied through SourceGroupSet, so that set must be assigned before
' anything else is called. The only added behaviour is the typed Item, which casts each element to
' _SStripCentral.
Option Strict On
Option Explicit On

Public Class SStripCentrals
    Implements _SStripCentrals, _IDGSSpecialisation, _IDataGroups

#Region "Definitions"
    Private m_objSrcSet As IDataGroups
#End Region

    ''' <summary>
    ''' Private, so it is reachable only as _SStripCentrals.Item; CType throws InvalidCastException
    ''' when the indexed element does not implement _SStripCentral.
    ''' </summary>
    Private ReadOnly Property SStripCentralItem(ByVal vntIndexKey As Object) As _SStripCentral Implements _SStripCentrals.Item
        Get
            Return CType(m_objSrcSet.Item(vntIndexKey), _SStripCentral)
        End Get
    End Property

    Public ReadOnly Property Items As Collection Implements _IDataGroups.Items
        Get
            Return m_objSrcSet.Items
        End Get
    End Property

    Public ReadOnly Property Count() As Integer Implements _IDataGroups.Count
        Get
            Return m_objSrcSet.Count
        End Get
    End Property

    Public ReadOnly Property Item(ByVal vntIndexKey As Object) As _IDataGroup Implements _IDataGroups.Item
        Get
            Return m_objSrcSet.Item(vntIndexKey)
        End Get
    End Property

    Public ReadOnly Property UniqueIndex As Integer Implements _IDataGroups.UniqueIndex
        Get
            Return m_objSrcSet.UniqueIndex
        End Get
    End Property

    ''' <summary>
    ''' The only way to supply the set; there is no getter, and every other member reads this field.
    ''' </summary>
    Public WriteOnly Property SourceGroupSet As IDataGroups Implements _IDGSSpecialisation.SourceGroupSet
        Set(ByVal Value As IDataGroups)
            m_objSrcSet = Value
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
