Option Strict On
'*	CentrePositions and CentrePosition classes handwritten and complete.
'	You may want to customise these classes to create and manage maintenance
'	widgets specific to each of your custom object groups.
'*
Public Class CentrePosition
    Implements _CentrePosition, _IDataObject, _IDataGroup, _IDGSpecialisation, _IGroupCallbackSource
    'Holds reference to the standard CentrePosition "SourceGroup" object.
    '  This defines the CentrePosition datastore and basic behaviour.
    '  See DB2ExchangeTemplates.CentrePositionTmpl class for details of the
    '  definition of this object.
    'This structure is common to many dorlazaDB2 classes - spend sometime understanding
    '  how it works (Note - "Set SourceGroup(intObjSource)")
    Private WithEvents m_objSrcGroup As _IDataGroup         ' Allows data added to group to propagate to this group

    ''' <summary>
    ''' m_intSrcGroupObj and m_intSrcGroupCBS hold the same object as m_objSrcGroup, seen through
    ''' other interfaces. All three are assigned together in the SourceGroup setter.
    ''' </summary>
    Private m_intSrcGroupObj As _IDataObject    'Keep reference to data members of source object
    Private m_intSrcGroupCBS As _IGroupCallbackSource

    'Add references to your key elements here, in same format as x & y below.
    Private m_var_x As IDataItem
    ''' <summary>
    ''' m_var_x and m_var_y stay Nothing until sb_ConnectSpecialRefs runs. Until then x and y return
    ''' Nothing, and xValue and yValue throw NullReferenceException.
    ''' </summary>
    Private m_var_y As IDataItem

    'USE THE FOLLOWING CODE FOR ALL C++/COM CLIENT OBJECT RESOLUTION.
#Region "IDataGroup Interface Implementations"
    'Create an event handler for every event declared in _IDataGroup (L14, Frames, Lines class)
    Public Event CreatedSubGroup(ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup) Implements _IDataGroup.CreatedSubGroup
    Public Event DeletingSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletingSubGroup     'Event Declarations
    Public Event DeletedSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletedSubGroup
    Public Event FreeMe As _IDataGroup.FreeMeEventHandler Implements _IDataGroup.FreeMe 'Raised to request the object be freed


    'For each member of the specialisation, add a Get-Let (read-write) OR Get-only (read-only)
    'Property, and a WithEvents Private declaration for the specialised source object.
    'In this case the delegation is to m_objSrcGroup.
#End Region

    'Add references to your key elements here - read-write example.
    Public ReadOnly Property x() As _IDataItem Implements _CentrePosition.x
        'Key elements are defined in the underlying template, and can be
        ' accessed by name off the Items list. Relies on a reference
        ' supplied by the connlectsourcerefs call triggered when a CP is
        ' created. The Project template must include these elements.
        Get
            Return m_var_x
        End Get
    End Property

    Public Property xValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
        'Propagate "TypedData" comforts. Could now simplify underlying access to
        '  x by declaring as (eg) dbl_xSource as double.
        Get
            ' CDbl turns an unset value (Nothing) into 0. It throws InvalidCastException for text
            ' that is not numeric.
            Return CDbl(m_var_x.Value(eSource))
        End Get
        Set(ByVal Value As Double)
            m_var_x.Value(eSource) = Value
        End Set
    End Property

    'Add references to OTHER key elements here.
    Public ReadOnly Property y() As _IDataItem Implements _CentrePosition.y
        'Key elements are defined in the underlying template, and can be
        ' accessed by name off the Items list. Relies on a reference
        ' supplied by the connlectsourcerefs call triggered when a CP is
        ' created. The Project template must include these elements.
        Get
            Return m_var_y
        End Get
    End Property

    Public Property yValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double Implements _CentrePosition.yValue
        'Propagate "TypedData" comforts for y.
        Get
            Return CDbl(m_var_y.Value(eSource))
        End Get
        Set(ByVal Value As Double)
            m_var_y.Value(eSource) = Value
        End Set
    End Property


    ''' <summary>
    ''' Set this before using any other member, because nearly every property and method here
    ''' delegates to the source group.
    ''' </summary>
    Public Property SourceGroup() As _IDataGroup Implements _IDGSpecialisation.SourceGroup
        Get
            Return m_objSrcGroup
        End Get
        Set(ByVal intGroup As _IDataGroup)
            ' Assigning the WithEvents field moves the event hooks. Events from the previous group
            ' stop reaching this object, and events from the new group are forwarded.
            m_objSrcGroup = intGroup
            ' CType throws InvalidCastException if the group does not also implement _IDataObject
            ' and _IGroupCallbackSource. A Nothing group gives Nothing for all three fields.
            m_intSrcGroupObj = CType(Me.m_objSrcGroup, _IDataObject)
            m_intSrcGroupCBS = CType(Me.m_objSrcGroup, _IGroupCallbackSource)
            If Not m_objSrcGroup Is Nothing AndAlso Not m_objSrcGroup.Template Is Nothing Then sb_ConnectSpecialRefs()
        End Set
    End Property

    Public ReadOnly Property Items() As IDataItems Implements _IDataGroup.Items
        Get
            Return m_objSrcGroup.Items
        End Get
    End Property

    Public WriteOnly Property ParentDataSet() As DataSet Implements _IDataGroup.ParentDataSet
        Set(ByVal Value As DataSet)
            Me.m_objSrcGroup.ParentDataSet = Value
        End Set
    End Property

    Public Property ParentGroup() As _IDataGroup Implements _IDataObject.ParentGroup
        Get
            Return TryCast(Me.m_objSrcGroup, _IDataObject).ParentGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            TryCast(Me.m_objSrcGroup, _IDataObject).ParentGroup() = Value
        End Set
    End Property

    Public Property RootGroup() As _IDataGroup Implements _IDataObject.RootGroup
        Get
            Return TryCast(Me.m_objSrcGroup, _IDataObject).RootGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            TryCast(Me.m_objSrcGroup, _IDataObject).RootGroup() = Value
        End Set
    End Property

    Public ReadOnly Property SubGroupList(ByVal sGroupName As Object) As _IDataGroups Implements _IDataGroup.SubGroupList
        Get
            Return Me.m_objSrcGroup.SubGroupList(sGroupName)
        End Get
    End Property

    Public ReadOnly Property SubGroups() As IDataGroups Implements _IDataGroup.SubGroups
        Get
            Return m_objSrcGroup.SubGroups
        End Get
    End Property

    Public Property Tag() As Object Implements _IDataGroup.Tag
        Get
            Return Me.m_objSrcGroup.Tag
        End Get
        Set(ByVal Value As Object)
            Me.m_objSrcGroup.Tag() = Value
        End Set
    End Property

    Public Property Template() As _IDataGroupTemplate Implements _IDataGroup.Template
        Get
            Return m_objSrcGroup.Template
        End Get
        Set(ByVal Value As _IDataGroupTemplate)
            m_objSrcGroup.Template = Value
        End Set
    End Property

    Public ReadOnly Property ContainerDataSet() As DataSet Implements _IDataObject.ContainerDataSet
        Get
            Return Me.m_intSrcGroupObj.ContainerDataSet
        End Get
    End Property

    Public ReadOnly Property DisplayName() As String Implements _IDataObject.DisplayName
        Get
            Return m_intSrcGroupObj.DisplayName
        End Get
    End Property

    Public Property ID() As String Implements _IDataObject.ID
        Get
            Return m_intSrcGroupObj.ID
        End Get
        Set(ByVal Value As String)
            m_intSrcGroupObj.ID = Value
        End Set
    End Property

    Public ReadOnly Property ObjectName() As String Implements _IDataObject.ObjectName
        Get
            Return m_intSrcGroupObj.ObjectName
        End Get
    End Property

    Public ReadOnly Property ObjectType() As IDataItemDef.eDataObjectType Implements _IDataObject.ObjectType
        Get
            Return m_intSrcGroupObj.ObjectType
        End Get
    End Property


    '*************************END STANDARD CODE*************************
    'This routine called when a CentrePosition is imported (via MakeFromTemplate or
    '  LoadXML), or created (via CreateSubGroup).
    Private Sub sb_ConnectSpecialRefs()
        'Link up key elements - extend Template for CentrePosition, and adapt here.
        m_var_x = CType(m_objSrcGroup.Items.Item("x"), IDataItem)
        ' The keys "x" and "y" must match the keys passed to AddItem in CentrePositionTempl.
        ' Renaming either side breaks this link.
        m_var_y = CType(m_objSrcGroup.Items.Item("y"), IDataItem)
    End Sub

    'USE THE FOLLOWING CODE FOR ALL C++/COM CLIENT OBJECT RESOLUTION
    'Call specialised source object functions as required.
    Public Function CanCreateSubGroup(ByVal sGroupName As String) As Boolean Implements _IDataGroup.CanCreateSubGroup
        Return m_objSrcGroup.CanCreateSubGroup(sGroupName)
    End Function

    Public Function CanDeleteSubGroup(ByVal sGroupName As String) As Boolean Implements _IDataGroup.CanDeleteSubGroup
        Return m_objSrcGroup.CanDeleteSubGroup(sGroupName)
    End Function

    Public Function CreateSubGroup(ByVal sGroupName As String) As _IDataGroup Implements _IDataGroup.CreateSubGroup
        Return m_objSrcGroup.CreateSubGroup(sGroupName)
    End Function

    Public Sub DeleteSubGroup(ByVal sID As String) Implements _IDataGroup.DeleteSubGroup
        m_objSrcGroup.DeleteSubGroup(sID)
    End Sub

    Public Function FindObject(ByVal sID As String) As _IDataObject Implements _IDataGroup.FindObject
        Return m_objSrcGroup.FindObject(sID)
    End Function

    Public Sub MakeFromTemplate(ByVal intTempl As _ITemplatePackage, ByVal sGroupName As String, ByVal sID As String, ByVal bTopLevel As Boolean) Implements _IDataGroup.MakeFromTemplate
        m_objSrcGroup.MakeFromTemplate(intTempl, sGroupName, sID, bTopLevel)
        ' This must follow the source call, because the lookup reads the Items that the source
        ' group has just built from the template.
        sb_ConnectSpecialRefs()
    End Sub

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
        sb_ConnectSpecialRefs()
    End Sub

    Public Function MakeXMLContent(ByRef XMLDoc As System.Xml.XmlDocument) _
            As System.Xml.XmlDocumentFragment Implements _IDataObject.MakeXMLContent
        Return m_intSrcGroupObj.MakeXMLContent(XMLDoc)
    End Function


    ''' <summary>
    ''' Handlers are registered on the source group, so the source raises the callbacks. Removal
    ''' must go through the same source.
    ''' </summary>
    Public Sub AddHandler_Renamed(ByVal intHandler As IGroupCallbackHandler, Optional ByVal bCheckForExisting As Boolean = False) Implements _IGroupCallbackSource.AddHandler_Renamed
        'Link to specialisation of _IDataObject required if interface directly implemented.
        Me.m_intSrcGroupCBS.AddHandler_Renamed(intHandler, bCheckForExisting)
    End Sub

    Public Sub RemoveHandler_Renamed(ByVal intHandler As IGroupCallbackHandler) Implements _IGroupCallbackSource.RemoveHandler_Renamed
        'Link to specialisation of _IDataObject required if interface directly implemented.
        Me.m_intSrcGroupCBS.RemoveHandler_Renamed(intHandler)
    End Sub

    'Map events for your specialisation here.
    Private Sub m_objSrcGroup_CreatedSubGroup(ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup) Handles m_objSrcGroup.CreatedSubGroup
        ' intParent is passed on as received from the source group. It is not replaced with this
        ' object.
        RaiseEvent CreatedSubGroup(intParent, intNewGroup)
    End Sub

    Private Sub m_objSrcGroup_DeletedSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Handles m_objSrcGroup.DeletedSubGroup
        RaiseEvent DeletedSubGroup(intParent, sSubGroupID)
    End Sub

    Private Sub m_objSrcGroup_DeletingSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Handles m_objSrcGroup.DeletingSubGroup
        RaiseEvent DeletingSubGroup(intParent, sSubGroupID)
    End Sub

    Private Sub m_objSrcGroup_FreeMe(ByRef intGroup As _IDataGroup) Handles m_objSrcGroup.FreeMe
        RaiseEvent FreeMe(intGroup)
    End Sub
End Class

''' <summary>
''' A wrapper over an IDataGroups set. SourceGroupSet must be assigned before any member is used, or
''' each call throws NullReferenceException.
''' </summary>
Public Class CentrePositions
    Implements _CentrePositions, _IDGSSpecialisation, _IDataGroups
    'EXTEND THIS CLASS TO PROVIDE LOOK-UP FACILITY, IF REQUIRED.
    Private m_objSrcSet As IDataGroups

    ''' <summary>
    ''' Private, so this is reachable only through the _CentrePositions interface. It throws
    ''' InvalidCastException if the stored member is not a _CentrePosition.
    ''' </summary>
    Private ReadOnly Property CentrePositionItem(ByVal vntIndexKey As Object) As _CentrePosition Implements _CentrePositions.Item
        Get
            Return CType(Me.m_objSrcSet.Item(vntIndexKey), _CentrePosition)
        End Get
    End Property

    Public ReadOnly Property Items() As Collection Implements _IDataGroups.Items
        Get
            Return m_objSrcSet.Items
        End Get
    End Property

    Public ReadOnly Property Count() As Integer Implements _IDataGroups.Count
        Get
            Return Me.m_objSrcSet.Count
        End Get
    End Property

    'All code below here is common to ALL SPECIALISED GROUP COLLECTIONS, unless
    '  otherwise stated.
    Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As _IDataGroup Implements _IDataGroups.Item
        Get
            'Used when retrieving element from collection item referenced
            '  by vntIndexKey.  Because this is the default property, the
            '  following statements are equivalent--
            '      Set x = MyUnits(1)
            '      Set x = MyUnits.Item(1)
            Item = Me.m_objSrcSet.Item(vntIndexKey)
        End Get
    End Property

    Public ReadOnly Property UniqueIndex() As Integer Implements _IDataGroups.UniqueIndex
        Get
            Return Me.m_objSrcSet.UniqueIndex
        End Get
    End Property

    Public WriteOnly Property SourceGroupSet() As IDataGroups Implements _IDGSSpecialisation.SourceGroupSet
        Set(ByVal Value As IDataGroups)
            Me.m_objSrcSet = Value
        End Set
    End Property

    Public Function Add(ByVal objNewMember As _IDataGroup) As _IDataGroup Implements _IDataGroups.Add
        Return Me.m_objSrcSet.Add(objNewMember)
    End Function

    Public Function Exists(ByVal sKey As String) As Boolean Implements _IDataGroups.Exists
        Return Me.m_objSrcSet.Exists(sKey)
    End Function

    Public Sub Remove(ByVal vntIndexKey As Object) Implements _IDataGroups.Remove
        Me.m_objSrcSet.Remove(vntIndexKey)
    End Sub

    'OTHER FUNCTIONS CAN BE ADDED HERE, IF REQUIRED.

End Class

'!!!!Group tempate class goes in standard DB2ExchangeTemplates library - add
'   additional items to which you have reference here.
Public Class CentrePositionTempl
    Implements _IDataGroupTemplate
    ''' <summary>
    ''' The constructor uses this as GroupName. The GroupName setter can replace it later.
    ''' </summary>
    Private Const sName As String = "CentrePosition"
    Private m_intGrp As IDataGroupTemplate

    Private Sub Class_Initialize_Renamed()
        ' Each template instance builds its own definition, so changing one template leaves the
        ' others as they were.
        Me.m_intGrp = New IDataGroupTemplate
        m_intGrp.GroupName = sName

        '==REM PUT REQUIRED ITEMS HERE. The following is an example.
        Dim intDataItemDef As IDataItemDef
        intDataItemDef = New IDataItemDef
        With intDataItemDef
            .ItemName = "x"
            ' Both coordinates are declared Single, in metres, with no default value and no
            ' enumeration list.
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            .DefaultVal() = Nothing
            .Units = "m"
            .EnumerationList = Nothing
        End With 'One of x items.
        ' The key "x" is the one sb_ConnectSpecialRefs looks up.
        m_intGrp.AddItem(intDataItemDef, "x") '***Each item must be defined. Then added with a call like this.
        'x.Item("x") can be used to access the value of the item within future instances of this class.
        '==END REM

        'Repeat code below for every item to be added.
        '==REM Repeat for other items.
        intDataItemDef = New IDataItemDef
        ' A new definition object was made just above, so the y settings below do not alter the x
        ' definition already added.
        With intDataItemDef
            .ItemName = "y"
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            .DefaultVal() = Nothing
            .Units = "m"
            .EnumerationList = Nothing
        End With 'One of y items.
        m_intGrp.AddItem(intDataItemDef, "y") '***Each item must be defined. Then added with a call like this.
        '==END REM

        'Etc for all items.
    End Sub

    Public Sub New()
        MyBase.New()
        ' Items are added here, so a template is complete as soon as it is constructed.
        Class_Initialize_Renamed()
    End Sub

    Public Function AddGroupRef(ByVal intRef As IGroupRef, Optional ByVal sKey As String = "") As IGroupRef Implements _IDataGroupTemplate.AddGroupRef
        Return m_intGrp.AddGroupRef(intRef, sKey)
    End Function

    Public Function AddItem(ByVal intItem As IDataItemDef, Optional ByVal sKey As String = "") As IDataItemDef Implements _IDataGroupTemplate.AddItem
        Return m_intGrp.AddItem(intItem, sKey)
    End Function

    Public Property GroupName() As String Implements _IDataGroupTemplate.GroupName
        Get
            Return m_intGrp.GroupName
        End Get
        Set(ByVal Value As String)
            m_intGrp.GroupName() = Value
        End Set
    End Property

    Public ReadOnly Property GroupRefCount() As Integer Implements _IDataGroupTemplate.GroupRefCount
        Get
            Return m_intGrp.GroupRefCount
        End Get
    End Property

    Public ReadOnly Property GroupRefs(ByVal Index As Object) As IGroupRef Implements _IDataGroupTemplate.GroupRefs
        Get
            Return m_intGrp.GroupRefs(Index)
        End Get
    End Property

    Public ReadOnly Property ItemCount() As Integer Implements _IDataGroupTemplate.ItemCount
        Get
            Return m_intGrp.ItemCount
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Object) As IDataItemDef Implements _IDataGroupTemplate.Item
        Get
            Return m_intGrp.Item(Index)
        End Get
    End Property

    Public Property ParentPackage() As _ITemplatePackage Implements _IDataGroupTemplate.ParentPackage
        Get
            Return m_intGrp.ParentPackage
        End Get
        Set(ByVal Value As _ITemplatePackage)
            m_intGrp.ParentPackage() = Value
        End Set
    End Property

    ''' <summary>
    ''' Private, yet still callable through _IDataGroupTemplate.
    ''' </summary>
    Private Sub Free() Implements _IDataGroupTemplate.Free
        m_intGrp.Free()
    End Sub

End Class
