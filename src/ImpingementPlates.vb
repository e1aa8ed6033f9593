' Presents a set of data groups as a collection of impingement plates by forwarding every member
' to the set assigned through SourceGroupSet. The typed Item returns the same member as the
' generic one, converted to _ImpingementPlate at run time. Every member throws until
' SourceGroupSet has been assigned.
Option Strict Off
Option Explicit On

Public Class ImpingementPlates
	Implements _ImpingementPlates
	Implements _IDGSSpecialisation
	Implements _IDataGroups

	Private m_objSrcSet As IDataGroups

    Private ReadOnly Property _ImpingementPlates_Item(vntIndexKey as Object) As _ImpingementPlate Implements _ImpingementPlates.Item
        Get
            ' Under Option Strict Off the member is cast at run time, so a member that does not
            ' implement _ImpingementPlate makes this throw an InvalidCastException.
            _ImpingementPlates_Item = m_objSrcSet.Item(vntIndexKey)
        End Get
    End Property

    Public Function Exists(sKey As String) As Boolean _
                             Implements _IDataGroups.Exists


        Exists = m_objSrcSet.Exists(sKey)

    End Function

    Public Function Add(objNewMember as _IDataGroup) as _IDataGroup _
                                Implements _IDataGroups.Add

        Add = m_objSrcSet.Add(objNewMember)
    End Function

    Public Sub Remove(vntIndexKey as object) _
                                Implements _IDataGroups.Remove
        m_objSrcSet.Remove(vntIndexKey)
    End Sub

    ''' <summary>
    ''' Write-only, so the set cannot be read back through this property; each forwarding member
    ''' uses the set assigned most recently.
    ''' </summary>
    Public WriteOnly Property SourceGroupSet() as IDataGroups Implements _IDGSSpecialisation.SourceGroupSet
		Set(Value As IDataGroups)
			m_objSrcSet = Value
		End Set
	End Property

    Public ReadOnly Property Items() as Collection Implements _IDataGroups.Items
        Get
            Items = m_objSrcSet.Items
        End Get
    End Property

    Public ReadOnly Property Count() as Integer Implements _IDataGroups.Count
        Get
            Count = m_objSrcSet.Count
        End Get
    End Property

    Public ReadOnly Property Item(vntIndexKey as Object) as _IDataGroup Implements _IDataGroups.Item
        Get
            Item = m_objSrcSet.Item(vntIndexKey)
        End Get
    End Property
    Public ReadOnly Property UniqueIndex() as integer Implements _IDataGroups.UniqueIndex
        Get
            UniqueIndex = m_objSrcSet.UniqueIndex
        End Get
    End Property

End Class
