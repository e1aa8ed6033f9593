Option Strict Off
Option Explicit On
''' <summary>
''' Typed wrapper around a generic BaffDrainNotch source group, which holds no items. Every member
''' forwards to m_objSrcGroup, so SourceGroup must be set before anything else is called.
''' </summary>
Public Class BaffDrainNotch
	Implements _IDGSpecialisation, _IGroupCallbackSource, _IDataObject, _IDataGroup
	'local variable to hold the source group object
	Private WithEvents m_objSrcGroup As _IDataGroup
	''' <summary>
	''' Holds the same object as m_objSrcGroup, seen as _IDataObject; root, parent, ID, name and XML
	''' calls go through it.
	''' </summary>
	Private m_intSrcGroupObj As _IDataObject
	''' <summary>
	''' Holds the same object again, seen as a callback source; handler registration goes through
	''' it.
	''' </summary>
	Private m_intSrcGroupCBS As _IGroupCallbackSource

	' Event Declarations
	Public Event CreatedSubGroup(ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup) Implements _IDataGroup.CreatedSubGroup
	Public Event DeletingSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletingSubGroup
	Public Event DeletedSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletedSubGroup
	''' <summary>
	''' ReleaseMe is Private but implements FreeMe, so only code holding this object as _IDataGroup
	''' can handle the event; code holding a BaffDrainNotch cannot see it.
	''' </summary>
	Private Event ReleaseMe(ByRef intGroup As _IDataGroup) Implements _IDataGroup.FreeMe

	Public Property SourceGroup() As _IDataGroup Implements _IDGSpecialisation.SourceGroup
		Get
			SourceGroup = m_objSrcGroup
		End Get
		Set(ByVal Value As _IDataGroup)
			' Because the field is WithEvents, assigning it detaches the handlers below from the
			' previous group and attaches them to the new one.
			m_objSrcGroup = Value
			' With Option Strict Off these two assignments are implicit casts, which throw
			' InvalidCastException at run time if the group does not implement _IDataObject or
			' _IGroupCallbackSource; assigning Nothing leaves all three fields Nothing.
			m_intSrcGroupObj = m_objSrcGroup
			m_intSrcGroupCBS = m_objSrcGroup
		End Set
	End Property

	Public Property RootGroup() As _IDataGroup Implements _IDataObject.RootGroup
		Get
			RootGroup = m_intSrcGroupObj.RootGroup
		End Get
		Set(ByVal Value As _IDataGroup)
			m_intSrcGroupObj.RootGroup = Value
		End Set
	End Property

	Public ReadOnly Property Items() As IDataItems Implements _IDataGroup.Items
		Get
			' Items is passed straight through; no item references are cached in this wrapper, so
			' nothing here needs rebinding after a load or rebuild.
			Items = m_objSrcGroup.Items()
		End Get
	End Property

	Public WriteOnly Property ParentDataSet() As DataSet Implements _IDataGroup.ParentDataSet
		Set(ByVal Value As DataSet)
			m_objSrcGroup.ParentDataSet = Value
		End Set
	End Property

	Public Property ParentGroup() As _IDataGroup Implements _IDataObject.ParentGroup
		Get
			ParentGroup = m_intSrcGroupObj.ParentGroup
		End Get
		Set(ByVal Value As _IDataGroup)
			m_intSrcGroupObj.ParentGroup = Value
		End Set
	End Property

	Public ReadOnly Property SubGroupList(ByVal sGroupName As Object) As _IDataGroups Implements _IDataGroup.SubGroupList
		Get
			' The group name is passed on unchanged as Object, so whatever lookup rules the source
			' group uses apply here too.
			SubGroupList = m_objSrcGroup.SubGroupList(sGroupName)
		End Get
	End Property

	Public ReadOnly Property SubGroups() As IDataGroups Implements _IDataGroup.SubGroups
		Get
			SubGroups = m_objSrcGroup.SubGroups
		End Get
	End Property

	Public Property Tag() As Object Implements _IDataGroup.Tag
		Get
			Tag = m_objSrcGroup.Tag
		End Get
		Set(ByVal Value As Object)
			m_objSrcGroup.Tag = Value
		End Set
	End Property

	Public Property Template() As _IDataGroupTemplate Implements _IDataGroup.Template
		Get
			Template = m_objSrcGroup.Template()
		End Get
		Set(ByVal Value As _IDataGroupTemplate)
			m_objSrcGroup.Template = Value
		End Set
	End Property

	'-------------------------------------------------------------
	'Make available + pass through standard object properties
	Public ReadOnly Property ContainerDataSet() As DataSet Implements _IDataObject.ContainerDataSet
		Get
			ContainerDataSet = m_intSrcGroupObj.ContainerDataSet()
		End Get
	End Property

	Public ReadOnly Property DisplayName() As String Implements _IDataObject.DisplayName
		Get
			DisplayName = m_intSrcGroupObj.DisplayName()
		End Get
	End Property

	Public Property ID() As String Implements _IDataObject.ID
		Get
			ID = m_intSrcGroupObj.ID()
		End Get
		Set(ByVal Value As String)
			m_intSrcGroupObj.ID = Value
		End Set
	End Property

	Public ReadOnly Property ObjectName() As String Implements _IDataObject.ObjectName
		Get
			ObjectName = m_intSrcGroupObj.ObjectName()
		End Get
	End Property

	Public ReadOnly Property ObjectType() As IDataItemDef.eDataObjectType Implements _IDataObject.ObjectType
		Get
			ObjectType = m_intSrcGroupObj.ObjectType()
		End Get
	End Property

	Public Function CanCreateSubGroup(ByVal sGroupName As String) As Boolean Implements _IDataGroup.CanCreateSubGroup
		CanCreateSubGroup = m_objSrcGroup.CanCreateSubGroup(sGroupName)
	End Function

	Public Function CanDeleteSubGroup(ByVal sGroupName As String) As Boolean Implements _IDataGroup.CanDeleteSubGroup
		CanDeleteSubGroup = m_objSrcGroup.CanDeleteSubGroup(sGroupName)
	End Function

	Public Function CreateSubGroup(ByVal sGroupName As String) As _IDataGroup Implements _IDataGroup.CreateSubGroup
		' The new sub group comes from the source group, which also raises CreatedSubGroup; that
		' event reaches this wrapper's handlers through the re-raise below.
		CreateSubGroup = m_objSrcGroup.CreateSubGroup(sGroupName)
	End Function

	Public Sub DeleteSubGroup(ByVal sID As String) Implements _IDataGroup.DeleteSubGroup
		m_objSrcGroup.DeleteSubGroup(sID)
	End Sub

	Public Function FindObject(ByVal sID As String) As _IDataObject Implements _IDataGroup.FindObject
		FindObject = m_objSrcGroup.FindObject(sID)
	End Function

	Public Sub MakeFromTemplate(ByVal intTempl As _ITemplatePackage, ByVal sGroupName As String, ByVal sID As String, ByVal bTopLevel As Boolean) Implements _IDataGroup.MakeFromTemplate
		' Only forwards; nothing is bound afterwards because this wrapper keeps no references to
		' items or sub groups.
		m_objSrcGroup.MakeFromTemplate(intTempl, sGroupName, sID, bTopLevel)
	End Sub

	Public Sub Free() Implements _IDataGroup.Free
		' The three fields keep referring to the source group after Free, so later calls still
		' reach the freed object.
		m_objSrcGroup.Free()
	End Sub

	Public Sub SetSubGroupCount(ByVal sGroupName As String, ByVal iCount As Integer) Implements _IDataGroup.SetSubGroupCount
		m_objSrcGroup.SetSubGroupCount(sGroupName, iCount)
	End Sub

	Public Sub Reset(Optional ByVal bDeep As Boolean = True) Implements _IDataGroup.Reset
		' bDeep defaults to True here and is passed on as given, so a plain Reset() call is a deep
		' reset.
		m_objSrcGroup.Reset(bDeep)
	End Sub

	Public Sub LoadXML(ByRef intElement As System.Xml.XmlElement) Implements _IDataObject.LoadXML
		' intElement is ByRef here and at the source, so a reassignment made by the source is seen
		' by the caller.
		m_intSrcGroupObj.LoadXML(intElement)
	End Sub

	Public Function MakeXMLContent(ByRef XMLDoc As System.Xml.XmlDocument) As System.Xml.XmlDocumentFragment Implements _IDataObject.MakeXMLContent
		MakeXMLContent = m_intSrcGroupObj.MakeXMLContent(XMLDoc)
	End Function

	Public Sub AddHandler_Renamed(ByVal intHandler As IGroupCallbackHandler, Optional ByVal bCheckForExisting As Boolean = False) Implements _IGroupCallbackSource.AddHandler_Renamed
		' Handlers are registered on the source group's callback source, not on this wrapper, and
		' bCheckForExisting is passed on unchanged.
		m_intSrcGroupCBS.AddHandler_Renamed(intHandler, bCheckForExisting)
	End Sub

	Public Sub RemoveHandler_Renamed(ByVal intHandler As IGroupCallbackHandler) Implements _IGroupCallbackSource.RemoveHandler_Renamed
		m_intSrcGroupCBS.RemoveHandler_Renamed(intHandler)
	End Sub

	'-------------------------------------------------------------
	'These events are reraised as coming from me.
	Private Sub m_objSrcGroup_CreatedSubGroup(ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup) Handles m_objSrcGroup.CreatedSubGroup
		' Arguments pass through unchanged, so intParent is whatever the source group reported,
		' not this wrapper.
		RaiseEvent CreatedSubGroup(intParent, intNewGroup)
	End Sub

	Private Sub m_objSrcGroup_DeletedSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Handles m_objSrcGroup.DeletedSubGroup
		RaiseEvent DeletedSubGroup(intParent, sSubGroupID)
	End Sub

	Private Sub m_objSrcGroup_DeletingSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Handles m_objSrcGroup.DeletingSubGroup
		RaiseEvent DeletingSubGroup(intParent, sSubGroupID)
	End Sub

	Private Sub m_objSrcGroup_FreeMe(ByRef intGroup As _IDataGroup) Handles m_objSrcGroup.FreeMe
		' The source's FreeMe is re-raised through the private ReleaseMe, so it reaches only
		' handlers attached through _IDataGroup.FreeMe.
		RaiseEvent ReleaseMe(intGroup)
	End Sub

End Class
