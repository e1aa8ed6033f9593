Option Strict Off
Option Explicit On
''' <summary>
''' Typed wrapper around a generic source group. Every member forwards to m_objSrcGroup, so
''' SourceGroup must be set before anything else is called. The typed item and CentrePosition
''' accessors only return values once MakeFromTemplate or a built SourceGroup has connected them.
''' </summary>
Public Class DetunningBaffle
	Implements _IDGSpecialisation, _IGroupCallbackSource, _IDataObject, _IDataGroup
	'local variable to hold the source group object
	Private WithEvents m_objSrcGroup As _IDataGroup
	Private m_intSrcGroupObj As _IDataObject
	Private m_intSrcGroupCBS As _IGroupCallbackSource
	
	'Member Variables - Special Refs
	Private m_var_thickness As IDataItem
	Private m_var_width As IDataItem
	Private m_var_degreesFromVertical As IDataItem
	
	'Member Variables - Special Groups
	Private m_grp_CentrePosition As CentrePosition
	
	' Event Declarations

    Public Event CreatedSubGroup(ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup) Implements _IDataGroup.CreatedSubGroup
	Public Event DeletingSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletingSubGroup
	Public Event DeletedSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletedSubGroup
	''' <summary>
	''' Private, but it implements FreeMe, so handlers can only attach through the _IDataGroup
	''' interface.
	''' </summary>
	Private Event ReleaseMe(ByRef intGroup As _IDataGroup) Implements _IDataGroup.FreeMe
	
	'Declarations
	Public ReadOnly Property thickness() As _IDataItem
		Get
			thickness = m_var_thickness
		End Get
	End Property
    ''' <summary>
    ''' Until MakeFromTemplate runs or a built group is assigned, m_var_thickness is Nothing, so
    ''' reading or writing this throws.
    ''' eSource picks which value of the item is used and defaults to dsStdOrder.
    ''' </summary>
    Public Property thicknessValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
        Get
            thicknessValue = m_var_thickness.Value(eSource)
        End Get
        Set(ByVal Value As Double)
            m_var_thickness.Value(eSource) = Value
        End Set
    End Property
    Public ReadOnly Property width() As _IDataItem
        Get
            width = m_var_width
        End Get
    End Property
    Public Property widthValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
        Get
            widthValue = m_var_width.Value(eSource)
        End Get
        Set(ByVal Value As Double)
            m_var_width.Value(eSource) = Value
        End Set
    End Property
    Public ReadOnly Property degreesFromVertical() As _IDataItem
        Get
            degreesFromVertical = m_var_degreesFromVertical
        End Get
    End Property
    Public Property degreesFromVerticalValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
        Get
            degreesFromVerticalValue = m_var_degreesFromVertical.Value(eSource)
        End Get
        Set(ByVal Value As Double)
            m_var_degreesFromVertical.Value(eSource) = Value
        End Set
    End Property

    Public ReadOnly Property CentrePosition() As _CentrePosition
        Get
            CentrePosition = m_grp_CentrePosition
        End Get
    End Property
    Public Property SourceGroup() As _IDataGroup Implements _IDGSpecialisation.SourceGroup
        Get
            SourceGroup = m_objSrcGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            m_objSrcGroup = Value
            ' The same object is held under three interfaces so each forwarded call can use the
            ' one it needs. A built source (Template set) reconnects the item refs here; with an
            ' unbuilt group or Nothing they keep pointing into the previous group until
            ' MakeFromTemplate runs again.
            m_intSrcGroupObj = m_objSrcGroup
            m_intSrcGroupCBS = m_objSrcGroup
            If Not m_objSrcGroup Is Nothing AndAlso Not m_objSrcGroup.Template Is Nothing Then sb_ConnectSpecialRefs()
        End Set
    End Property
    Public Property RootGroup() As _IDataGroup Implements _IDataObject.RootGroup
        Get
            ' TryCast gives Nothing if the source group does not implement _IDataObject, and the
            ' member access then throws.
            RootGroup = TryCast(m_objSrcGroup, _IDataObject).RootGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            TryCast(m_objSrcGroup, _IDataObject).RootGroup = Value
        End Set
    End Property
    Public ReadOnly Property Items() As IDataItems Implements _IDataGroup.Items
        Get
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
            ParentGroup = TryCast(m_objSrcGroup, _IDataObject).ParentGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            TryCast(m_objSrcGroup, _IDataObject).ParentGroup = Value
        End Set
    End Property

    Public ReadOnly Property SubGroupList(ByVal sGroupName) As _IDataGroups Implements _IDataGroup.SubGroupList
        Get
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
	
	
	Private Sub sb_ConnectSpecialRefs()
		' These keys must match the item keys that DetunningBaffleTempl registers ("thickness",
		' "width", "degreesFromVertical").
		m_var_thickness = m_objSrcGroup.Items.Item("thickness")
		m_var_width = m_objSrcGroup.Items.Item("width")
		m_var_degreesFromVertical = m_objSrcGroup.Items.Item("degreesFromVertical")
		
		' The template fixes the CentrePosition count at exactly one, so this list is expected to
		' hold a single entry. With Option Strict Off the assignment converts at run time and
		' fails if that entry is not a CentrePosition.
		m_grp_CentrePosition = m_objSrcGroup.SubGroupList("CentrePosition")(1)
		
	End Sub
	
	
	
	Public Function CanCreateSubGroup(ByVal sGroupName As String) As Boolean Implements _IDataGroup.CanCreateSubGroup
		CanCreateSubGroup = m_objSrcGroup.CanCreateSubGroup(sGroupName)
	End Function
	
	Public Function CanDeleteSubGroup(ByVal sGroupName As String) As Boolean Implements _IDataGroup.CanDeleteSubGroup
		CanDeleteSubGroup = m_objSrcGroup.CanDeleteSubGroup(sGroupName)
	End Function
	
	Public Function CreateSubGroup(ByVal sGroupName As String) As _IDataGroup Implements _IDataGroup.CreateSubGroup
		CreateSubGroup = m_objSrcGroup.CreateSubGroup(sGroupName)
	End Function
	
	Public Sub DeleteSubGroup(ByVal sID As String) Implements _IDataGroup.DeleteSubGroup
		m_objSrcGroup.DeleteSubGroup(sID)
	End Sub
	
	Public Function FindObject(ByVal sID As String) As _IDataObject Implements _IDataGroup.FindObject
		FindObject = m_objSrcGroup.FindObject(sID)
	End Function

	 Public Sub MakeFromTemplate(ByVal intTempl As _ITemplatePackage, ByVal sGroupName As String, ByVal sID As String, ByVal bTopLevel As Boolean) Implements _IDataGroup.MakeFromTemplate
	
		m_objSrcGroup.MakeFromTemplate(intTempl, sGroupName, sID, bTopLevel)

        ' Must come after the source group has built its items and sub groups from the template,
        ' otherwise the lookups find nothing to connect.
        sb_ConnectSpecialRefs()

	End Sub
	
	''' <summary>
	''' The connected item refs and CentrePosition still point into the freed group afterwards.
	''' </summary>
	Public Sub Free() Implements _IDataGroup.Free
		m_objSrcGroup.Free()
	End Sub
	
	Public Sub SetSubGroupCount(ByVal sGroupName As String, ByVal iCount As Integer) Implements _IDataGroup.SetSubGroupCount
		m_objSrcGroup.SetSubGroupCount(sGroupName, iCount)
	End Sub
	
	
	Public Sub Reset(Optional ByVal bDeep As Boolean = True) Implements _IDataGroup.Reset
		m_objSrcGroup.Reset(bDeep)
	End Sub
	
	Public Sub LoadXML(ByRef intElement As System.Xml.XmlElement) Implements _IDataObject.LoadXML
		m_intSrcGroupObj.LoadXML(intElement)
	End Sub
	
	Public Function MakeXMLContent(ByRef XMLDoc As System.Xml.XmlDocument) As System.Xml.XmlDocumentFragment Implements _IDataObject.MakeXMLContent
		MakeXMLContent = m_intSrcGroupObj.MakeXMLContent(XMLDoc)
	End Function
	
	Public Sub AddHandler_Renamed(ByVal intHandler As IGroupCallbackHandler, Optional ByVal bCheckForExisting As Boolean = False) Implements _IGroupCallbackSource.AddHandler_Renamed
		m_intSrcGroupCBS.AddHandler_Renamed(intHandler, bCheckForExisting)
	End Sub
	
	Public Sub RemoveHandler_Renamed(ByVal intHandler As IGroupCallbackHandler) Implements _IGroupCallbackSource.RemoveHandler_Renamed
		m_intSrcGroupCBS.RemoveHandler_Renamed(intHandler)
	End Sub
	
	'-------------------------------------------------------------
	'These events are reraised as coming from me (since I was
	'potentially dynamically defined).
	Private Sub m_objSrcGroup_CreatedSubGroup(ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup) Handles m_objSrcGroup.CreatedSubGroup
		' intParent is passed on unchanged, so handlers receive whatever the source group supplied
		' rather than this wrapper.
		RaiseEvent CreatedSubGroup(intParent, intNewGroup)
	End Sub
	
	'-------------------------------------------------------------
	'These events are reraised as coming from me (since I was
	'potentially dynamically defined).
	Private Sub m_objSrcGroup_DeletedSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Handles m_objSrcGroup.DeletedSubGroup
		RaiseEvent DeletedSubGroup(intParent, sSubGroupID)
	End Sub
	
	'-------------------------------------------------------------
	'These events are reraised as coming from me (since I was
	'potentially dynamically defined).
	Private Sub m_objSrcGroup_DeletingSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Handles m_objSrcGroup.DeletingSubGroup
		RaiseEvent DeletingSubGroup(intParent, sSubGroupID)
	End Sub
	
	
	'-------------------------------------------------------------
	'These events are reraised as coming from me (since I was
	'potentially dynamically defined).
	Private Sub m_objSrcGroup_FreeMe(ByRef intGroup As _IDataGroup) Handles m_objSrcGroup.FreeMe
		' Forwards the source group's FreeMe so handlers on this wrapper see the release request.
		RaiseEvent ReleaseMe(intGroup)
	End Sub
	
	

End Class
