Option Strict Off
Option Explicit On



''' <summary>
''' Specialiser over a source data group. Every group and object member is handed on to
''' m_objSrcGroup. The typed item fields are filled by sb_ConnectSpecialRefs, so this wrapper only
''' adds named, typed access.
''' </summary>
Public Class Shroud
    Implements _Shroud
    Implements _IDGSpecialisation
    Implements _IGroupCallbackSource
    Implements _IDataObject
    Implements _IDataGroup

#Region "Class Data"
    Public Event CreatedSubGroup As _IDataGroup.CreatedSubGroupEventHandler Implements _IDataGroup.CreatedSubGroup
    Public Event DeletingSubGroup As _IDataGroup.DeletingSubGroupEventHandler Implements _IDataGroup.DeletingSubGroup
    Public Event DeletedSubGroup As _IDataGroup.DeletedSubGroupEventHandler Implements _IDataGroup.DeletedSubGroup
    ''' <summary>
    ''' Private, but it implements _IDataGroup.FreeMe, so handlers attach through that interface.
    ''' </summary>
    Private Event ReleaseMe As _IDataGroup.FreeMeEventHandler Implements _IDataGroup.FreeMe

    ''' <summary>
    ''' WithEvents lets the subgroup events of the source group be re-raised from this specialiser.
    ''' </summary>
    Dim WithEvents m_objSrcGroup As _IDataGroup  'Source object group
    ''' <summary>
    ''' These two fields hold the same object as m_objSrcGroup, seen through other interfaces. The
    ''' SourceGroup setter keeps all three in step.
    ''' </summary>
    Dim m_intSrcGroupObj As _IDataObject  'Source group private interface
    Dim m_intSrcGroupCBS As _IGroupCallbackSource

    'Specialisers for the data items
    Dim m_var_internalDiameter As IDataItem
    Dim m_var_wallThickness As IDataItem
    Dim m_var_ShroudType As IDataItem
#End Region
#Region "Reference Data Specialisers"

    Dim m_grpset_CentrePosition As CentrePositions 'SubGroup specialisers

#End Region


    ''' <summary>
    ''' Returns Nothing until sb_ConnectSpecialRefs has run.
    ''' </summary>
    Public ReadOnly Property internalDiameter() As _IDataItem Implements _Shroud.internalDiameter
        Get
            internalDiameter = m_var_internalDiameter
        End Get
    End Property

    ''' <summary>
    ''' eSource picks which data source is read or written, with dsStdOrder as the default. Until
    ''' sb_ConnectSpecialRefs has run the field is Nothing, and this throws NullReferenceException.
    ''' </summary>
    Public Property internalDiameterValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
        Get
            ' The template stores this item as dotSingle, so the value widens to Double on read.
            internalDiameterValue = CDbl(m_var_internalDiameter.Value(eSource))
        End Get
        Set(ByVal Value As Double)
            m_var_internalDiameter.Value(eSource) = Value
        End Set
    End Property


    Public ReadOnly Property wallThickness() As _IDataItem Implements _Shroud.wallThickness
        Get
            wallThickness = m_var_wallThickness
        End Get
    End Property

    Public Property wallThicknessValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double Implements _Shroud.wallThicknessValue
        Get
            wallThicknessValue = CDbl(m_var_wallThickness.Value(eSource))
        End Get
        Set(ByVal Value As Double)
            m_var_wallThickness.Value(eSource) = Value
        End Set
    End Property


    Public ReadOnly Property ShroudType() As _IDataItem Implements _Shroud.ShroudType
        Get
            ShroudType = m_var_ShroudType
        End Get
    End Property

    Public Property ShroudTypeValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As ExchangerPackage.ShroudType Implements _Shroud.ShroudTypeValue
        Get
            ' The stored value is an enumeration value from the template list (1 or 2), cast to
            ' ShroudType.
            ShroudTypeValue = CType(m_var_ShroudType.Value(eSource), ExchangerPackage.ShroudType)
        End Get
        Set(ByVal Value As ExchangerPackage.ShroudType)
            m_var_ShroudType.Value(eSource) = Value
        End Set
    End Property


    Public ReadOnly Property CentrePosition() As _CentrePositions Implements _Shroud.CentrePosition
        Get
            CentrePosition = m_grpset_CentrePosition
        End Get
    End Property


    ''' <summary>
    ''' Set this before any other member is used, because nearly all of them go through these
    ''' fields.
    ''' </summary>
    Public Property SourceGroup() As _IDataGroup Implements _IDGSpecialisation.SourceGroup
        Get
            SourceGroup = m_objSrcGroup
        End Get
        Set
            ' With Option Strict Off the two assignments below are runtime casts. They throw
            ' InvalidCastException if the group does not implement _IDataObject or
            ' _IGroupCallbackSource. The item fields are reconnected here only for a built group;
            ' otherwise they still refer to the previous group's items.
            m_objSrcGroup = Value
            m_intSrcGroupObj = m_objSrcGroup
            m_intSrcGroupCBS = m_objSrcGroup
            If Not m_objSrcGroup Is Nothing AndAlso Not m_objSrcGroup.Template Is Nothing Then sb_ConnectSpecialRefs()
        End Set
    End Property

    ''<summary>Parent root group object</summary>
    Public Property RootGroup() As _IDataGroup Implements _IDataObject.RootGroup
        Get
            ' TryCast gives Nothing when the source group is not an _IDataObject, so the member
            ' access then throws.
            RootGroup = TryCast(m_objSrcGroup, _IDataObject).RootGroup
        End Get
        Set
            TryCast(m_objSrcGroup, _IDataObject).RootGroup = Value
        End Set
    End Property


    Public ReadOnly Property Items() As IDataItems Implements _IDataGroup.Items
        Get
            Items = m_objSrcGroup.Items
        End Get
    End Property

    ''<summary>Parent dataset. This is set by parent dataset when group added to groups</summary>
    Public WriteOnly Property ParentDataSet() As DataSet Implements _IDataGroup.ParentDataSet
        Set(ByVal Value As DataSet)
            m_objSrcGroup.ParentDataSet = Value
        End Set
    End Property

    ''<summary>Parent group for this group </summary>
    Public Property ParentGroup() As _IDataGroup Implements _IDataObject.ParentGroup
        Get
            Return TryCast(m_objSrcGroup, _IDataObject).ParentGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            TryCast(m_objSrcGroup, _IDataObject).ParentGroup = Value
        End Set
    End Property


    ''<summary>Subgroups of this group</summary>
    Public ReadOnly Property SubGroupList(ByVal sGroupName) As _IDataGroups Implements _IDataGroup.SubGroupList
        Get
            Return m_objSrcGroup.SubGroupList(sGroupName)
        End Get
    End Property

    ''<summary>Set of child subgroups created from this group</summary>
    Public ReadOnly Property SubGroups() As IDataGroups Implements _IDataGroup.SubGroups
        Get
            Return m_objSrcGroup.SubGroups
        End Get
    End Property

    ''<summary>Tag is used by specialisers for any purpose</summary>
    Public Property Tag() As Object Implements _IDataGroup.Tag
        Get
            Tag = m_objSrcGroup.Tag
        End Get
        Set(ByVal Value As Object)
            m_objSrcGroup.Tag = Value
        End Set
    End Property


    ''<summary>Group template object</summary>
    Public Property Template() As _IDataGroupTemplate Implements _IDataGroup.Template
        Get
            Template = m_objSrcGroup.Template
        End Get
        Set(ByVal Value As _IDataGroupTemplate)
            m_objSrcGroup.Template = Value
        End Set
    End Property

    ''<summary>Container dataset - the dataset to which this object belongs</summary>
    Public ReadOnly Property ContainerDataSet() As DataSet Implements _IDataObject.ContainerDataSet
        Get
            ContainerDataSet = m_intSrcGroupObj.ContainerDataSet
        End Get
    End Property


    Public ReadOnly Property DisplayName() As String Implements _IDataObject.DisplayName
        Get
            Return m_intSrcGroupObj.DisplayName
        End Get
    End Property

    ''<summary>Data set unique ID - the path for locating this object from the root group</summary>
    Public Property ID() As String Implements _IDataObject.ID
        Get
            ID = m_intSrcGroupObj.ID
        End Get
        Set(ByVal Value As String)
            m_intSrcGroupObj.ID = Value
        End Set
    End Property


    ''<summary>Object Name</summary>
    Public ReadOnly Property ObjectName() As String Implements _IDataObject.ObjectName
        Get
            ObjectName = m_intSrcGroupObj.ObjectName
        End Get
    End Property


    ''<summary>Returns the data object type.</summary>
    Public ReadOnly Property ObjectType() As IDataItemDef.eDataObjectType Implements _IDataObject.ObjectType
        Get
            ObjectType = m_intSrcGroupObj.ObjectType
        End Get
    End Property

#Region "Specialiser Functions"

    ''' <summary>
    ''' The lookup names must match the item and group-ref keys added in ShroudTempl. A name the
    ''' group lacks leaves the field unusable.
    ''' </summary>
    Private Sub sb_ConnectSpecialRefs()
        'Connects object and group specialisers if set in template

        m_var_internalDiameter = m_objSrcGroup.Items("internalDiameter")
        m_var_wallThickness = m_objSrcGroup.Items("wallThickness")
        m_var_ShroudType = m_objSrcGroup.Items("ShroudType")
        ' This goes through the default indexer of the source group. The result is converted to
        ' CentrePositions at run time.
        m_grpset_CentrePosition = m_objSrcGroup("CentrePosition")

    End Sub

    ''<summary>Determines if can create the named subgroup</summary>
    Public Function CanCreateSubGroup(ByVal sGroupName As String) As Boolean Implements _IDataGroup.CanCreateSubGroup
        Return m_objSrcGroup.CanCreateSubGroup(sGroupName)
    End Function

    ''<summary>Determines if the named subgroup can be deleted</summary>
    Public Function CanDeleteSubGroup(ByVal sGroupName As String) As Boolean Implements _IDataGroup.CanDeleteSubGroup
        Return m_objSrcGroup.CanDeleteSubGroup(sGroupName)
    End Function

    ''<summary>Create a new subgroup and add it to the subgroups list. Returns the new group object</summary>
    Public Function CreateSubGroup(ByVal sGroupName As String) As _IDataGroup Implements _IDataGroup.CreateSubGroup
        Return m_objSrcGroup.CreateSubGroup(sGroupName)
    End Function

    ''<summary>Release child subgroup from memory. Also frees any references to the group</summary>
    Public Sub DeleteSubGroup(ByVal sID As String) Implements _IDataGroup.DeleteSubGroup
        m_objSrcGroup.DeleteSubGroup(sID)
    End Sub

    ''<summary>Find the next object in the path. Returns Nothing if not found</summary>
    Public Function FindObject(ByVal sID As String) As _IDataObject Implements _IDataGroup.FindObject
        Return m_objSrcGroup.FindObject(sID)
    End Function

    ''<summary>Create required objects from template. If sId blank root group create all sub groups and items</summary>
    Public Sub MakeFromTemplate(ByVal intTempl As _ITemplatePackage, ByVal sGroupName As String, ByVal sID As String, ByVal bTopLevel As Boolean) Implements _IDataGroup.MakeFromTemplate
        m_objSrcGroup.MakeFromTemplate(intTempl, sGroupName, sID, bTopLevel)

        ' Runs after the source group is built, so the lookups find the items just made rather
        ' than any earlier ones.
        sb_ConnectSpecialRefs() 'Required to re-link to specialisers

    End Sub

    ''<summary>Release group from memory. Also frees items down through the tree</summary>
    Public Sub Free() Implements _IDataGroup.Free
        m_objSrcGroup.Free()
    End Sub

    ''<summary> Set number of subgroups</summary>
    Public Sub SetSubGroupCount(ByVal sGroupName As String, ByVal iCount As Integer) Implements _IDataGroup.SetSubGroupCount
        m_objSrcGroup.SetSubGroupCount(sGroupName, iCount)
    End Sub

    ''<summary>Reset all items to undefined. Reset Autosize flags (except top levels)</summary>
    Public Sub Reset(Optional ByVal bDeep As Boolean = True) Implements _IDataGroup.Reset
        m_objSrcGroup.Reset(bDeep)
    End Sub

    ''<summary>Populate group object from XML node</summary>
    Public Sub LoadXML(ByRef intElement As System.Xml.XmlElement) Implements _IDataObject.LoadXML
        m_intSrcGroupObj.LoadXML(intElement)
    End Sub

    ''<summary>Make the XML content for this object</summary>
    Public Function MakeXMLContent(ByRef XMLDoc As System.Xml.XmlDocument) As System.Xml.XmlDocumentFragment Implements _IDataObject.MakeXMLContent
        Return m_intSrcGroupObj.MakeXMLContent(XMLDoc)
    End Function


    ''<summary>Add a new handler to list. Set bCheckForExisting true to search list for existing reference</summary>
    Public Sub AddHandler_Renamed(ByVal intHandler As IGroupCallbackHandler, Optional ByVal bCheckForExisting As Boolean = False) Implements _IGroupCallbackSource.AddHandler_Renamed
        m_intSrcGroupCBS.AddHandler_Renamed(intHandler, bCheckForExisting)
    End Sub

    ''<summary>Remove a handler from my list.</summary>
    Public Sub RemoveHandler_Renamed(ByVal intHandler As IGroupCallbackHandler) Implements _IGroupCallbackSource.RemoveHandler_Renamed
        m_intSrcGroupCBS.RemoveHandler_Renamed(intHandler)
    End Sub

    ''' <summary>
    ''' Arguments are passed on unchanged. Listeners therefore see the source group, not this
    ''' specialiser, as the parent.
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

    ''' <summary>
    ''' Re-raised through the private ReleaseMe, which is exposed as _IDataGroup.FreeMe.
    ''' </summary>
    Private Sub m_objSrcGroup_FreeMe(ByRef intGroup As _IDataGroup) Handles m_objSrcGroup.FreeMe
        RaiseEvent ReleaseMe(intGroup)
    End Sub

#End Region
End Class

''' <summary>
''' Collection specialiser over a group set. All members delegate to m_objSrcSet, so SourceGroupSet
''' must be set first.
''' </summary>
Public Class Shrouds
    Implements _Shrouds
    Implements _IDGSSpecialisation
    Implements _IDataGroups

#Region "Class Data"
    Dim m_objSrcSet As IDataGroups 'Source object group set

#End Region


    ''' <summary>
    ''' Under Option Strict Off this is a runtime cast to _Shroud. It fails when the stored group is
    ''' not a _Shroud.
    ''' </summary>
    Private ReadOnly Property _Shrouds_Item(ByVal vntIndexKey) As _Shroud Implements _Shrouds.Item
        Get
            _Shrouds_Item = m_objSrcSet.Item(vntIndexKey)
        End Get
    End Property

    ''<summary> Number of items in collection</summary>
    Public ReadOnly Property Count() As Integer Implements _IDataGroups.Count
        Get
            Count = m_objSrcSet.Count
        End Get
    End Property

    Public ReadOnly Property Items() As Collection Implements _IDataGroups.Items
        Get
            Return m_objSrcSet.Items
        End Get
    End Property

    ''' <summary>
    ''' The untyped counterpart of the _Shrouds.Item implementation. It returns the group without
    ''' casting.
    ''' </summary>
    Public ReadOnly Property Item(ByVal vntIndexKey) As _IDataGroup Implements _IDataGroups.Item
        Get
            Item = m_objSrcSet.Item(vntIndexKey)
        End Get
    End Property

    Public ReadOnly Property UniqueIndex() As Integer Implements _IDataGroups.UniqueIndex
        Get
            Return m_objSrcSet.UniqueIndex
        End Get
    End Property


    Public WriteOnly Property SourceGroupSet() As IDataGroups Implements _IDGSSpecialisation.SourceGroupSet
        Set
            m_objSrcSet = Value
        End Set
    End Property


    ''<summary>Add new group to list</summary>
    Public Function Add(ByVal objNewMember As _IDataGroup) As _IDataGroup Implements _IDataGroups.Add
        Return m_objSrcSet.Add(objNewMember)
    End Function

    ''<summary> Returns true if key exists</summary>
    Public Function Exists(ByVal sKey As String) As Boolean Implements _IDataGroups.Exists
        Return m_objSrcSet.Exists(sKey)
    End Function


    ''<summary>Remove the supplied group</summary>
    Public Sub Remove(ByVal vntIndexKey) Implements _IDataGroups.Remove
        m_objSrcSet.Remove(vntIndexKey)
    End Sub

End Class
