' Presents a generic data group as a typed rectangular section with thickness, width and
' degreesFromVertical items and one CentrePosition subgroup, and forwards every _IDataGroup,
' _IDataObject and _IGroupCallbackSource member to that group. A source group must be assigned
' through SourceGroup before anything else, MakeFromTemplate included, because each passthrough
' dereferences one of the three fields that hold it. The typed fields are resolved by name in
' sb_ConnectSpecialRefs, either when a built group is assigned or right after MakeFromTemplate
' builds one. The source group's subgroup and free events are raised again from this object, so
' listeners can subscribe to the wrapper instead of the group it holds.
Imports System.Xml

''' <summary>
''' Typed wrapper over a generic data group built from the RectangularSection template. The
''' typed item fields and CentrePosition are filled by MakeFromTemplate or by assigning a built
''' group to SourceGroup, so they stay Nothing until then.
''' </summary>
Public Class RectangularSection
    Implements _IDGSpecialisation, _IGroupCallbackSource, _IDataObject, _IDataGroup

    ''' <summary>
    ''' Declared WithEvents so that assigning a new group detaches the handlers at the end of the
    ''' class from the old group and attaches them to the new one.
    ''' </summary>
    Private WithEvents m_objSrcGroup As _IDataGroup
    ''' <summary>
    ''' m_intSrcGroupObj and m_intSrcGroupCBS hold the same object as m_objSrcGroup through its
    ''' other interfaces; all three are set together in the SourceGroup setter and must stay in
    ''' step.
    ''' </summary>
    Private m_intSrcGroupObj As _IDataObject
    Private m_intSrcGroupCBS As _IGroupCallbackSource

    ''' <summary>
    ''' Typed handles on items of the source group, looked up by name in sb_ConnectSpecialRefs; the
    ''' names must match the item keys that RectangularSectionTempl registers.
    ''' </summary>
    Private m_var_thickness As IDataItem
    Private m_var_width As IDataItem
    Private m_var_degreesFromVertical As IDataItem

    ''' <summary>
    ''' Taken as the first entry of the CentrePosition subgroup list, which the template declares
    ''' exactly once.
    ''' </summary>
    Private m_grp_CentrePosition As CentrePosition

    Public Event CreatedSubGroup(ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup) Implements _IDataGroup.CreatedSubGroup
    Public Event DeletingSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletingSubGroup
    Public Event DeletedSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletedSubGroup
    ''' <summary>
    ''' Private because it only implements _IDataGroup.FreeMe; callers see it under that interface
    ''' name, and m_objSrcGroup_FreeMe raises it.
    ''' </summary>
    Private Event ReleaseMe(ByRef intGroup As _IDataGroup) Implements _IDataGroup.FreeMe


#Region "Properties - Specialised items"

    Public ReadOnly Property thickness() As _IDataItem
        Get
            Return m_var_thickness
        End Get
    End Property

    ''' <summary>
    ''' Reads or writes the item's value for the chosen data source, dsStdOrder unless given; it
    ''' throws NullReferenceException if the typed fields have not been connected yet.
    ''' </summary>
    Public Property thicknessValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
        Get
            Return m_var_thickness.Value(eSource)
        End Get
        Set(ByVal Value As Double)
            m_var_thickness.Value(eSource) = Value
        End Set
    End Property
    Public ReadOnly Property width() As _IDataItem
        Get
            Return m_var_width
        End Get
    End Property

    ''' <summary>
    ''' Same pattern as thicknessValue, applied to the width item.
    ''' </summary>
    Public Property widthValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
        Get
            Return m_var_width.Value(eSource)
        End Get
        Set(ByVal Value As Double)
            m_var_width.Value(eSource) = Value
        End Set
    End Property
    Public ReadOnly Property degreesFromVertical() As _IDataItem
        Get
            Return m_var_degreesFromVertical
        End Get
    End Property

    ''' <summary>
    ''' Same pattern as thicknessValue, applied to the degreesFromVertical item.
    ''' </summary>
    Public Property degreesFromVerticalValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
        Get
            Return m_var_degreesFromVertical.Value(eSource)
        End Get
        Set(ByVal Value As Double)
            m_var_degreesFromVertical.Value(eSource) = Value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the subgroup through its _CentrePosition interface.
    ''' </summary>
    Public ReadOnly Property CentrePosition() As _CentrePosition
        Get
            Return m_grp_CentrePosition
        End Get
    End Property

#End Region

    Public Property SourceGroup() As _IDataGroup Implements _IDGSpecialisation.SourceGroup
        Get
            SourceGroup = m_objSrcGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            ' Assigning the WithEvents field first moves event handling to the new group;
            ' assigning Nothing clears all three handles but leaves the typed fields as they were.
            m_objSrcGroup = Value
            m_intSrcGroupObj = m_objSrcGroup
            ' Only a built group (Template set) refreshes the typed item fields here. Otherwise
            ' they still point at the previous group's items until MakeFromTemplate runs again.
            m_intSrcGroupCBS = m_objSrcGroup
            ' The Template check separates a group already built from a template, whose named
            ' items exist, from one not yet built, whose lookups are left for MakeFromTemplate.
            If Not m_objSrcGroup Is Nothing AndAlso Not m_objSrcGroup.Template Is Nothing Then sb_ConnectSpecialRefs()
        End Set
    End Property

    ''' <summary>
    ''' Each CType cast throws InvalidCastException if the group holds an object of another type
    ''' under that name.
    ''' </summary>
    Private Sub sb_ConnectSpecialRefs()
        '~~~ Connect up references to subitems and get handles on subgroups.
        m_var_thickness = CType(m_objSrcGroup.Items("thickness"), IDataItem)
        m_var_width = CType(m_objSrcGroup.Items("width"), IDataItem)
        m_var_degreesFromVertical = CType(m_objSrcGroup.Items("degreesFromVertical"), IDataItem)

        ' Takes entry 1 of the CentrePosition list; with the template's AutoMakeCount,
        ' LowCountLimit and HighCountLimit all set to 1, that is the single expected instance, and
        ' CType requires it to be a CentrePosition.
        m_grp_CentrePosition = CType(m_objSrcGroup.SubGroupList("CentrePosition")(1), CentrePosition)
    End Sub



#Region "Passthrough _IDataGroup properties"

    Public ReadOnly Property Items() As IDataItems Implements _IDataGroup.Items
        Get
            Items = m_objSrcGroup.Items
        End Get
    End Property
    Public WriteOnly Property ParentDataSet() As DataSet Implements _IDataGroup.ParentDataSet
        Set(ByVal Value As DataSet)
            m_objSrcGroup.ParentDataSet = Value
        End Set
    End Property
    ''' <summary>
    ''' Goes through TryCast on m_objSrcGroup rather than m_intSrcGroupObj; both refer to the same
    ''' object, so the result is the same.
    ''' </summary>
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
        'Mediate Tag access to source group
        'so that other object can reference this one...
        Get
            Tag = m_objSrcGroup.Tag
        End Get
        Set(ByVal Value As Object)
            m_objSrcGroup.Tag = Value
        End Set
    End Property
    ''' <summary>
    ''' Setting Template here changes only the source group; the typed fields are looked up again
    ''' only by the SourceGroup setter or MakeFromTemplate.
    ''' </summary>
    Public Property Template() As _IDataGroupTemplate Implements _IDataGroup.Template
        Get
            Template = m_objSrcGroup.Template
        End Get
        Set(ByVal Value As _IDataGroupTemplate)
            m_objSrcGroup.Template = Value
        End Set
    End Property
#End Region

#Region "Passthrough _IDataObject properties"

    Public ReadOnly Property ContainerDataSet() As DataSet Implements _IDataObject.ContainerDataSet
        Get
            ContainerDataSet = m_intSrcGroupObj.ContainerDataSet
        End Get
    End Property
    Public ReadOnly Property DisplayName() As String Implements _IDataObject.DisplayName
        Get
            DisplayName = m_intSrcGroupObj.DisplayName
        End Get
    End Property
    Public Property ID() As String Implements _IDataObject.ID
        Get
            ID = m_intSrcGroupObj.ID
        End Get
        Set(ByVal Value As String)
            m_intSrcGroupObj.ID = Value
        End Set
    End Property
    Public ReadOnly Property ObjectName() As String Implements _IDataObject.ObjectName
        Get
            ObjectName = m_intSrcGroupObj.ObjectName
        End Get
    End Property
    Public Property RootGroup() As _IDataGroup Implements _IDataObject.RootGroup
        Get
            RootGroup = TryCast(m_objSrcGroup, _IDataObject).RootGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            TryCast(m_objSrcGroup, _IDataObject).RootGroup = Value
        End Set
    End Property
    Public ReadOnly Property ObjectType() As IDataItemDef.eDataObjectType Implements _IDataObject.ObjectType
        Get
            ObjectType = m_intSrcGroupObj.ObjectType
        End Get
    End Property
#End Region


#Region "Passthrough _IDataGroup methods"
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
    ''' <summary>
    ''' Builds the source group's items and subgroups first and only then connects the typed fields,
    ''' since those lookups depend on the names the build creates.
    ''' </summary>
    Public Sub MakeFromTemplate(ByVal intTempl As _ITemplatePackage, ByVal sGroupName As String, ByVal sID As String, ByVal bTopLevel As Boolean) Implements _IDataGroup.MakeFromTemplate
        m_objSrcGroup.MakeFromTemplate(intTempl, sGroupName, sID, bTopLevel)
        sb_ConnectSpecialRefs()
    End Sub
#End Region
    ''' <summary>
    ''' Goes straight to the source group; if that group then raises FreeMe, m_objSrcGroup_FreeMe
    ''' passes it on through ReleaseMe.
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
    Public Sub LoadXML(ByRef intElement As XmlElement) Implements _IDataObject.LoadXML
        m_intSrcGroupObj.LoadXML(intElement)
    End Sub
    Public Function MakeXMLContent(ByRef XMLDoc As XmlDocument) As XmlDocumentFragment Implements _IDataObject.MakeXMLContent
        MakeXMLContent = m_intSrcGroupObj.MakeXMLContent(XMLDoc)
    End Function
    ''' <summary>
    ''' The registration is held by the source group, so handlers added here stay with that group if
    ''' SourceGroup is later reassigned.
    ''' </summary>
    Public Sub AddHandler_Renamed(ByVal intHandler As IGroupCallbackHandler, Optional ByVal bCheckForExisting As Boolean = False) Implements _IGroupCallbackSource.AddHandler_Renamed
        m_intSrcGroupCBS.AddHandler_Renamed(intHandler, bCheckForExisting)
    End Sub
    Public Sub RemoveHandler_Renamed(ByVal intHandler As IGroupCallbackHandler) Implements _IGroupCallbackSource.RemoveHandler_Renamed
        m_intSrcGroupCBS.RemoveHandler_Renamed(intHandler)
    End Sub

#Region "Set up global event calls"
    ''' <summary>
    ''' Each handler raises the source event again with its arguments unchanged, so intParent is
    ''' whatever the source supplied, not this wrapper.
    ''' </summary>
    Private Sub m_objSrcGroup_CreatedSubGroup(ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup) Handles m_objSrcGroup.CreatedSubGroup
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
#End Region


End Class
