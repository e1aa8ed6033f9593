' Presents a collection of tube-line groups through _IDataGroups and _TubeLines by passing every
' call to a source collection supplied through SourceGroupSet. The source must be assigned before
' any other member is used, because no member checks for Nothing. Option Strict Off lets the typed
' Item accessor convert elements at run time.
Option Strict Off
Option Explicit On

Public Class TubeLines
	Implements _IDGSSpecialisation
	Implements ATVInterfacesVB._IDataGroups
    Implements _TubeLines
	
	Private m_objSrcSet As ATVInterfacesVB.IDataGroups
	
	''' <summary>
	''' Returns the same element as Item, converted to _TubeLine at run time. An element that does
	''' not implement _TubeLine raises InvalidCastException.
	''' </summary>
	Private ReadOnly Property _TubeLines_Item(ByVal vntIndexKey As Object) As _TubeLine Implements _TubeLines.Item
        Get
            _TubeLines_Item = m_objSrcSet.Item(vntIndexKey)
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
	
	Public ReadOnly Property Item(ByVal vntIndexKey As Object) As _IDataGroup Implements ATVInterfacesVB._IDataGroups.Item
        Get
            Return m_objSrcSet.Item(vntIndexKey)
        End Get
	End Property
	
	Public ReadOnly Property UniqueIndex() As Integer Implements ATVInterfacesVB._IDataGroups.UniqueIndex
        Get
            Return m_objSrcSet.UniqueIndex
        End Get
	End Property
	
    ''' <summary>
    ''' Replacing the source redirects every later call to the new collection. The previous
    ''' collection is neither copied nor freed.
    ''' </summary>
    Public WriteOnly Property SourceGroupSet() As IDataGroups Implements _IDGSSpecialisation.SourceGroupSet
        Set(ByVal Value As IDataGroups)
            m_objSrcSet = value
        End Set
    End Property
	
	Public Function Add(ByVal objNewMember As _IDataGroup) As _IDataGroup Implements ATVInterfacesVB._IDataGroups.Add
        Return m_objSrcSet.Add(objNewMember)
	End Function
	
	Public Function Exists(ByVal sKey As String) As Boolean Implements ATVInterfacesVB._IDataGroups.Exists
        Return m_objSrcSet.Exists(sKey)
	End Function
	
	Public Sub Remove(ByVal vntIndexKey As Object) Implements ATVInterfacesVB._IDataGroups.Remove
        m_objSrcSet.Remove(vntIndexKey)
	End Sub
End Class
