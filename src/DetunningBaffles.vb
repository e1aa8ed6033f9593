' Typed view over a generic set of groups. Counting, lookup, adding and removal all forward to the
' source set, which must be assigned through SourceGroupSet before any other member is used. The
' default indexer returns each group as a DetunningBaffle.
Option Strict Off
Option Explicit On
Public Class DetunningBaffles
	Implements _IDGSSpecialisation, _IDataGroups

	'local variable to hold the source set object
	Private m_objSrcSet As IDataGroups



	'----------------------------------------------------------------------------------------------------
	'No special indexing functionality (at this level)
	'----------------------------------------------------------------------------------------------------
	
	Default Public ReadOnly Property DetunningBaffle_Item(ByVal vntIndexKey As Object) As DetunningBaffle
		Get
			' TryCast gives Nothing instead of throwing when the stored group is not a
			' DetunningBaffle.
			DetunningBaffle_Item = TryCast(m_objSrcSet.Item(vntIndexKey), DetunningBaffle)
		End Get
	End Property
	
	
	Public ReadOnly Property Count() As Integer Implements _IDataGroups.Count
		Get
			Count = m_objSrcSet.Count
		End Get
	End Property
	
	Public ReadOnly Property Items() As Collection Implements _IDataGroups.Items
		Get
			Items = m_objSrcSet.Items
		End Get
	End Property
	
	Public ReadOnly Property Item(ByVal vntIndexKey As Object) As _IDataGroup Implements _IDataGroups.Item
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
	''' Write-only, so the wrapped set can be replaced but not read back through this class.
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
	
	Public Sub Remove(ByVal vntIndexKey As Object) Implements _IDataGroups.Remove
		m_objSrcSet.Remove(vntIndexKey)
	End Sub
	
	
End Class
