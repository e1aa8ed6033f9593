
''' <summary>
''' Wraps a source data group and passes all work on to it, so every member except SourceGroup needs
''' SourceGroup set first. CentrePosition also needs MakeFromTemplate to have run or a built
''' group to be assigned.
''' </summary>
Public Class RodLine
	Implements _IDGSpecialisation, _IGroupCallbackSource, _IDataObject, _IDataGroup

	Public Event CreatedSubGroup As _IDataGroup.CreatedSubGroupEventHandler Implements _IDataGroup.CreatedSubGroup
	Public Event DeletingSubGroup As _IDataGroup.DeletingSubGroupEventHandler Implements _IDataGroup.DeletingSubGroup
	Public Event DeletedSubGroup As _IDataGroup.DeletedSubGroupEventHandler Implements _IDataGroup.DeletedSubGroup
	''' <summary>
	''' Private, but because it implements FreeMe, listeners that use the _IDataGroup interface
	''' still get the relay raised by m_objSrcGroup_FreeMe.
	''' </summary>
	Private Event ReleaseMe As _IDataGroup.FreeMeEventHandler Implements _IDataGroup.FreeMe

	''' <summary>
	''' WithEvents moves the four relay handlers at the end of the class to whichever group is
	''' assigned here, so events from the previous source group are no longer forwarded.
	''' </summary>
	Dim WithEvents m_objSrcGroup As _IDataGroup

	''' <summary>
	''' The same object as m_objSrcGroup, held as _IDataObject; the _IDataObject members except
	''' RootGroup and ParentGroup read through this field.
	''' </summary>
	Dim m_intSrcGroupObj As _IDataObject
	''' <summary>
	''' The same object again, held as _IGroupCallbackSource, for registering and removing callback
	''' handlers.
	''' </summary>
	Dim m_intSrcGroupCBS As _IGroupCallbackSource
	''' <summary>
	''' Nothing until MakeFromTemplate has run or a built group is assigned to SourceGroup.
	''' </summary>
	Public ReadOnly Property CentrePosition As _CentrePositions
		Get
			' Returns whatever sb_ConnectSpecialRefs last stored.
			CentrePosition = m_grpset_CentrePosition
		End Get
	End Property
	Public Property SourceGroup As _IDataGroup Implements _IDGSpecialisation.SourceGroup
		Get
			Return m_objSrcGroup
		End Get
		Set(value As _IDataGroup)
			' The two interface fields are set from this field, so all three stay pointing at one
			' object.
			m_objSrcGroup = value
			m_intSrcGroupObj = m_objSrcGroup
			m_intSrcGroupCBS = m_objSrcGroup
			' A group that has no template yet has no CentrePosition list to link, so linking
			' waits for MakeFromTemplate. Assigning Nothing skips linking and leaves the stored
			' centre positions as they were.
			If Not m_objSrcGroup Is Nothing AndAlso Not m_objSrcGroup.Template Is Nothing Then sb_ConnectSpecialRefs()
		End Set
	End Property
	Public Property RootGroup As _IDataGroup Implements _IDataObject.RootGroup
		Get
			' TryCast gives Nothing when the source does not implement _IDataObject, and reading
			' RootGroup from it then throws NullReferenceException.
			Return TryCast(m_objSrcGroup, _IDataObject).RootGroup
		End Get
		Set(value As _IDataGroup)
			TryCast(m_objSrcGroup, _IDataObject).RootGroup = value
		End Set
	End Property
	Public ReadOnly Property Items As IDataItems Implements _IDataGroup.Items
		Get
			Return m_objSrcGroup.Items
		End Get
	End Property
	Public WriteOnly Property ParentDataSet As DataSet Implements _IDataGroup.ParentDataSet
		Set(value As DataSet)
			m_objSrcGroup.ParentDataSet = value
		End Set
	End Property
	Public Property ParentGroup As _IDataGroup Implements _IDataObject.ParentGroup
		Get
			Return TryCast(m_objSrcGroup, _IDataObject).ParentGroup
		End Get
		Set(value As _IDataGroup)
			TryCast(m_objSrcGroup, _IDataObject).ParentGroup = value
		End Set
	End Property
	''' <summary>
	''' sGroupName has no declared type, so it arrives as Object and is passed on unchanged.
	''' </summary>
	ReadOnly Property SubGroupList(sGroupName) As _IDataGroups Implements _IDataGroup.SubGroupList
		Get
			Return m_objSrcGroup.SubGroupList(sGroupName)
		End Get
	End Property
	ReadOnly Property SubGroups As IDataGroups Implements _IDataGroup.SubGroups
		Get
			Return m_objSrcGroup.SubGroups
		End Get
	End Property
	Property Tag As Object Implements _IDataGroup.Tag
		Get
			Return m_objSrcGroup.Tag
		End Get
		Set(value As Object)
			m_objSrcGroup.Tag = value
		End Set
	End Property
	Property Template As _IDataGroupTemplate Implements _IDataGroup.Template
		Get
			Return m_objSrcGroup.Template
		End Get
		Set(Value As _IDataGroupTemplate)
			m_objSrcGroup.Template = Value
		End Set
	End Property
	Public ReadOnly Property ContainerDataSet As DataSet Implements _IDataObject.ContainerDataSet
		Get
			Return m_intSrcGroupObj.ContainerDataSet
		End Get
	End Property
	ReadOnly Property DisplayName As String Implements _IDataObject.DisplayName
		Get
			DisplayName = m_intSrcGroupObj.DisplayName
		End Get
	End Property
	Property ID As String Implements _IDataObject.ID
		Get
			ID = m_intSrcGroupObj.ID
		End Get
		Set(Value As String)
			m_intSrcGroupObj.ID = Value
		End Set
	End Property
	ReadOnly Property ObjectName As String Implements _IDataObject.ObjectName
		Get
			Return m_intSrcGroupObj.ObjectName
		End Get
	End Property
	ReadOnly Property ObjectType As IDataItemDef.eDataObjectType Implements _IDataObject.ObjectType
		Get
			Return m_intSrcGroupObj.ObjectType
		End Get
	End Property
	''' <summary>
	''' Set only by sb_ConnectSpecialRefs and read by CentrePosition.
	''' </summary>
	Private m_grpset_CentrePosition As CentrePositions
	Private Sub sb_ConnectSpecialRefs()
		' "CentrePosition" is the group name that RodLineTempl registers with its counts fixed at
		' two. DirectCast throws InvalidCastException if the list the source returns is not a
		' CentrePositions.
		m_grpset_CentrePosition = DirectCast(m_objSrcGroup.SubGroupList("CentrePosition"), CentrePositions)
	End Sub
	Function CanCreateSubGroup(sGroupName As String) As Boolean Implements _IDataGroup.CanCreateSubGroup
		Return m_objSrcGroup.CanCreateSubGroup(sGroupName)
	End Function

	Function CanDeleteSubGroup(sGroupName As String) As Boolean Implements _IDataGroup.CanDeleteSubGroup
		Return m_objSrcGroup.CanDeleteSubGroup(sGroupName)
	End Function

	Function CreateSubGroup(sGroupName As String) As _IDataGroup Implements _IDataGroup.CreateSubGroup
		Return m_objSrcGroup.CreateSubGroup(sGroupName)
	End Function

	Sub DeleteSubGroup(sID As String) Implements _IDataGroup.DeleteSubGroup
		m_objSrcGroup.DeleteSubGroup(sID)
	End Sub

	Function FindObject(sID As String) As _IDataObject Implements _IDataGroup.FindObject
		Return m_objSrcGroup.FindObject(sID)
	End Function

	Sub MakeFromTemplate(intTempl As _ITemplatePackage, sGroupName As String, sID As String, bTopLevel As Boolean) Implements _IDataGroup.MakeFromTemplate
		' The source has to build its subgroups first, because the CentrePosition list only exists
		' afterwards.
		m_objSrcGroup.MakeFromTemplate(intTempl, sGroupName, sID, bTopLevel)
		sb_ConnectSpecialRefs()
	End Sub

	Sub Free() Implements _IDataGroup.Free
		' Whether the source raises FreeMe here is up to the source; if it does,
		' m_objSrcGroup_FreeMe passes it on as ReleaseMe.
		m_objSrcGroup.Free()
	End Sub
	Sub SetSubGroupCount(sGroupName As String, iCount As Integer) Implements _IDataGroup.SetSubGroupCount
		m_objSrcGroup.SetSubGroupCount(sGroupName, iCount)
	End Sub
	Sub Reset(Optional bDeep As Boolean = True) Implements _IDataGroup.Reset
		' bDeep defaults to True here, so a call with no argument asks the source for a deep
		' reset.
		m_objSrcGroup.Reset(bDeep)
	End Sub
	Sub LoadXML(ByRef intElement As Xml.XmlElement) Implements _IDataObject.LoadXML
		m_intSrcGroupObj.LoadXML(intElement)
	End Sub

	Function MakeXMLContent(ByRef XMLDoc As Xml.XmlDocument) As Xml.XmlDocumentFragment Implements _IDataObject.MakeXMLContent
		Return m_intSrcGroupObj.MakeXMLContent(XMLDoc)
	End Function
	Sub AddHandler_Renamed(intHandler As IGroupCallbackHandler, Optional bCheckForExisting As Boolean = False) Implements _IGroupCallbackSource.AddHandler_Renamed
		' Handlers are registered on the source group itself, so callbacks come from that object,
		' not from this wrapper.
		m_intSrcGroupCBS.AddHandler_Renamed(intHandler, bCheckForExisting)
	End Sub

	Sub RemoveHandler_Renamed(intHandler As IGroupCallbackHandler) Implements _IGroupCallbackSource.RemoveHandler_Renamed
		m_intSrcGroupCBS.RemoveHandler_Renamed(intHandler)
	End Sub

	Private Sub m_objSrcGroup_CreatedSubGroup(ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup) Handles m_objSrcGroup.CreatedSubGroup
		' The arguments are passed ByRef to this class's subscribers, so any value they assign
		' flows back to the source's raising call.
		RaiseEvent CreatedSubGroup(intParent, intNewGroup)
	End Sub
	Private Sub m_objSrcGroup_DeletedSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Handles m_objSrcGroup.DeletedSubGroup
		RaiseEvent DeletedSubGroup(intParent, sSubGroupID)
	End Sub
	Private Sub m_objSrcGroup_DeletingSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Handles m_objSrcGroup.DeletingSubGroup
		RaiseEvent DeletingSubGroup(intParent, sSubGroupID)
	End Sub
	Private Sub m_objSrcGroup_FreeMe(ByRef intGroup As _IDataGroup) Handles m_objSrcGroup.FreeMe
		RaiseEvent ReleaseMe(intGroup)
	End Sub
End Class


''' <summary>
''' Template for RodLine groups. The group is named "RodLine" and holds exactly two CentrePosition
''' subgroups, and every member hands its work to an inner IDataGroupTemplate built in the
''' constructor.
''' </summary>
Public Class RodLineTempl
	Implements _IDataGroupTemplate
	''' <summary>
	''' Only the starting GroupName; the GroupName setter can replace it on the inner template.
	''' </summary>
	Const sName As String = "RodLine"
	Private m_intGrp As IDataGroupTemplate
	Private Sub Class_Initialize_Renamed()
		m_intGrp = New IDataGroupTemplate
		m_intGrp.GroupName = sName
		Dim intRef As New IGroupRef
		With intRef
			.GroupName = "CentrePosition"
			' AutoMakeCount 2 with both limits at 2 asks for two CentrePosition groups at build
			' time and fixes the allowed count at two.
			.AutoMakeCount = 2
			.LowCountLimit = 2
			.HighCountLimit = 2
			' The key repeats the group name, so this ref can be looked up as "CentrePosition".
			Call m_intGrp.AddGroupRef(intRef, "CentrePosition")
		End With
	End Sub
	Public Sub New()
		MyBase.New()
		' The ref is added at construction, so a new template already holds one group ref before
		' anyone calls AddGroupRef.
		Class_Initialize_Renamed()
	End Sub
	''' <summary>
	''' Added refs join the inner template next to the CentrePosition ref, so GroupRefCount grows
	''' from 1.
	''' </summary>
	Public Function AddGroupRef(intRef As IGroupRef, Optional sKey As String = "") As IGroupRef Implements _IDataGroupTemplate.AddGroupRef
		Return m_intGrp.AddGroupRef(intRef, sKey)
	End Function
	Public Function AddItem(intItem As IDataItemDef, Optional sKey As String = "") As IDataItemDef Implements _IDataGroupTemplate.AddItem
		Return m_intGrp.AddItem(intItem, sKey)
	End Function
	Public Property GroupName As String Implements _IDataGroupTemplate.GroupName
		Get
			Return m_intGrp.GroupName
		End Get
		Set(Value As String)
			m_intGrp.GroupName = Value
		End Set
	End Property
	Public ReadOnly Property GroupRefCount As Integer Implements _IDataGroupTemplate.GroupRefCount
		Get
			Return m_intGrp.GroupRefCount
		End Get
	End Property
	''' <summary>
	''' Index is untyped and passes straight through to the inner template's indexer.
	''' </summary>
	Public ReadOnly Property GroupRefs(Index) As IGroupRef Implements _IDataGroupTemplate.GroupRefs
		Get
			Return m_intGrp.GroupRefs(Index)
		End Get
	End Property
	Public ReadOnly Property ItemCount As Integer Implements _IDataGroupTemplate.ItemCount
		Get
			Return m_intGrp.ItemCount
		End Get
	End Property
	Public ReadOnly Property Item(Index) As IDataItemDef Implements _IDataGroupTemplate.Item
		Get
			Return m_intGrp.Item(Index)
		End Get
	End Property
	Public Property ParentPackage As _ITemplatePackage Implements _IDataGroupTemplate.ParentPackage
		Get
			Return m_intGrp.ParentPackage
		End Get
		Set(Value As _ITemplatePackage)
			m_intGrp.ParentPackage = Value
		End Set
	End Property
	''' <summary>
	''' Declared private, so Free can only be reached through the _IDataGroupTemplate interface.
	''' </summary>
	Private Sub _IDataGroupTemplate_Free() Implements _IDataGroupTemplate.Free
		m_intGrp.Free()
	End Sub
End Class
