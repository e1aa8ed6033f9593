' Exposes a collection of tube-plugged groups through _IDataGroups and _TubePluggeds. Every call
' passes to the source set given through SourceGroupSet, which must be assigned before any other
' member is called. Count, Add, Exists and Remove add no rules of their own. Option Strict Off
' permits the run-time element conversion in the typed accessor.
Option Strict Off
Option Explicit On

Public Class TubePluggeds
    Implements _TubePluggeds
	Implements _IDGSSpecialisation
	Implements _IDataGroups
	
	Private m_objSrcSet As IDataGroups
	
	''' <summary>
	''' Returns the same element as Item, converted to _TubePlugged at run time. An element that
	''' does not implement that interface raises InvalidCastException.
	''' </summary>
	Private ReadOnly Property _TubePluggeds_Item(ByVal vntIndexKey As Object) As _TubePlugged Implements _TubePluggeds.Item
        Get
            _TubePluggeds_Item = m_objSrcSet.Item(vntIndexKey)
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

    Public ReadOnly Property Item(ByVal vntIndexKey As Object) As _IDataGroup Implements _IDataGroups.Item
        Get
            Return m_objSrcSet.Item(vntIndexKey)
        End Get
    End Property

    Public ReadOnly Property UniqueIndex() As Integer Implements _IDataGroups.UniqueIndex
        Get
            Return m_objSrcSet.UniqueIndex
        End Get
    End Property

    ''' <summary>
    ''' Assigning a different set redirects all later calls to it. Nothing from the earlier set is
    ''' carried over.
    ''' </summary>
    Public WriteOnly Property SourceGroupSet() As IDataGroups Implements _IDGSSpecialisation.SourceGroupSet
        Set(ByVal Value As IDataGroups)
            m_objSrcSet = value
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
