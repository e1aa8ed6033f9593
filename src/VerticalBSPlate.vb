''' <summary>
''' VerticalBSPlate forwards every _IDataGroup, _IDataObject and _IGroupCallbackSource member to a
''' source group assigned through SourceGroup, and re-raises that group's events as its own. On top
''' of this it adds direct Double access to the group's items "left" and "right".
''' VerticalBSPlateTempl builds the matching template, which holds two single-precision items in
''' metres; they are added to an inner IDataGroupTemplate, and every template member is forwarded to
''' it. Call order matters. SourceGroup must be assigned before any forwarded member is used, and
''' the item references are cached only when MakeFromTemplate runs or an already built group is
''' assigned. leftValue and rightValue work only after one of those two steps.
''' </summary>
Public Class VerticalBSPlate : Implements _IDGSpecialisation
    Implements _IGroupCallbackSource
    Implements _IDataObject
    Implements _IDataGroup

    ''' <summary>
    ''' These events are raised from the handlers at the end of the class. Subscribers to the
    ''' wrapper therefore see the source group's sub-group changes, with intParent still being the
    ''' value the source group supplied.
    ''' </summary>
    Public Event CreatedSubGroup As _IDataGroup.CreatedSubGroupEventHandler Implements _IDataGroup.CreatedSubGroup
    Public Event DeletingSubGroup As _IDataGroup.DeletingSubGroupEventHandler Implements _IDataGroup.DeletingSubGroup
    Public Event DeletedSubGroup As _IDataGroup.DeletedSubGroupEventHandler Implements _IDataGroup.DeletedSubGroup
    ''' <summary>
    ''' FreeMe is implemented by a private event, so it can only be subscribed to through an
    ''' _IDataGroup reference and not through a VerticalBSPlate variable.
    ''' </summary>
    Private Event ReleaseMe As _IDataGroup.FreeMeEventHandler Implements _IDataGroup.FreeMe

    '-------------------------------------------------------------------------------------------
    ' Source Group: the actual data group, and the interface used to implement it in this class
    '-------------------------------------------------------------------------------------------
    Private WithEvents m_objSrcGroup As _IDataGroup
    ''' <summary>
    ''' This field and the next refer to the same object as m_objSrcGroup, seen through other
    ''' interfaces. Any group assigned must therefore also implement _IDataObject and
    ''' _IGroupCallbackSource, or the implicit conversion in the setter throws InvalidCastException.
    ''' </summary>
    Private m_intSrcGroupObj As _IDataObject
    Private m_intSrcGroupCBS As _IGroupCallbackSource

    '-----------------------------
    ' A-priori data items
    '-----------------------------
    Private m_var_left As IDataItem
    ''' <summary>
    ''' These stay Nothing until MakeFromTemplate, or assigning a built SourceGroup, runs
    ''' sb_ConnectSpecialRefs. Before then, leftValue and rightValue throw NullReferenceException.
    ''' </summary>
    Private m_var_right As IDataItem

    '----------------------------
    'A-priori data items
    '-----------------------------
    Public ReadOnly Property left_Renamed() As _IDataItem
        Get
            ' Returns the cached item itself, which is Nothing until the references have been
            ' connected.
            Return m_var_left
        End Get
    End Property

    Public Property leftValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
        Get
            ' eSource is passed straight to the item, so the plate adds no source-selection rules
            ' of its own.
            leftValue = m_var_left.Value(eSource)
        End Get
        Set(ByVal Value As Double)
            m_var_left.Value(eSource) = Value
        End Set
    End Property
    Public ReadOnly Property right_Renamed() As _IDataItem
        Get
            Return m_var_right
        End Get
    End Property

    ''' <summary>
    ''' Behaves like leftValue but works on the cached "right" item.
    ''' </summary>
    Public Property rightValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
        Get
            rightValue = m_var_right.Value(eSource)
        End Get
        Set(ByVal Value As Double)
            m_var_right.Value(eSource) = Value
        End Set
    End Property

    ''' <summary>
    ''' Assigning the WithEvents field detaches the handlers below from the old group and attaches
    ''' them to the new one. The setter refreshes m_var_left and m_var_right only for a built group;
    ''' otherwise they keep pointing at the previous group's items until MakeFromTemplate runs.
    ''' </summary>
    Property SourceGroup() As _IDataGroup Implements _IDGSpecialisation.SourceGroup
        Get
            SourceGroup = m_objSrcGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            m_objSrcGroup = Value
            ' All three fields are reassigned together, so they always name the same group.
            ' Assigning Nothing clears all three.
            m_intSrcGroupObj = m_objSrcGroup
            m_intSrcGroupCBS = m_objSrcGroup
            ' AndAlso stops a Nothing group from reaching .Template. A group without a template is
            ' treated as not yet built, and the lookups in sb_ConnectSpecialRefs are skipped for
            ' it.
            If Not m_objSrcGroup Is Nothing AndAlso Not m_objSrcGroup.Template Is Nothing Then sb_ConnectSpecialRefs()
        End Set
    End Property

#Region " _IDataGroup Implementation "
    Public ReadOnly Property Items() As IDataItems Implements _IDataGroup.Items
        Get
            ' Like every forwarding member below, this throws NullReferenceException while no
            ' source group is assigned.
            Items = m_objSrcGroup.Items
        End Get
    End Property

    Public WriteOnly Property ParentDataSet() As DataSet Implements _IDataGroup.ParentDataSet
        Set(ByVal Value As DataSet)
            m_objSrcGroup.ParentDataSet = Value
        End Set
    End Property

    Property ParentGroup() As _IDataGroup Implements _IDataObject.ParentGroup
        Get
            ' The cast reaches the same object as the cached m_intSrcGroupObj that ID and
            ' DisplayName use.
            ParentGroup = CType(m_objSrcGroup, _IDataObject).ParentGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            CType(m_objSrcGroup, _IDataObject).ParentGroup = Value
        End Set
    End Property

    Property RootGroup() As _IDataGroup Implements _IDataObject.RootGroup
        Get
            RootGroup = CType(m_objSrcGroup, _IDataObject).RootGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            CType(m_objSrcGroup, _IDataObject).RootGroup = Value
        End Set
    End Property

    Default ReadOnly Property SubGroupList(ByVal sGroupName As Object) As _IDataGroups Implements _IDataGroup.SubGroupList
        Get
            ' As the default property, plate("name") returns the source group's sub-group list for
            ' that name.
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
            Return m_objSrcGroup.Tag
        End Get
        Set(ByVal Value As Object)
            m_objSrcGroup.Tag = Value
        End Set
    End Property

    Property Template() As _IDataGroupTemplate Implements _IDataGroup.Template
        Get
            Template = m_objSrcGroup.Template
        End Get
        Set(ByVal Value As _IDataGroupTemplate)
            m_objSrcGroup.Template = Value
        End Set
    End Property

    ''' <summary>
    ''' Implements _IDataObject.ContainerDataSet.
    ''' </summary>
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

    Property ID() As String Implements _IDataObject.ID
        Get
            ID = m_intSrcGroupObj.ID
        End Get
        Set(ByVal Value As String)
            m_intSrcGroupObj.ID = Value
        End Set
    End Property

    ReadOnly Property ObjectName() As String Implements _IDataObject.ObjectName
        Get
            ObjectName = m_intSrcGroupObj.ObjectName
        End Get
    End Property

    ReadOnly Property ObjectType() As IDataItemDef.eDataObjectType Implements _IDataObject.ObjectType
        Get
            ObjectType = m_intSrcGroupObj.ObjectType
        End Get
    End Property

    Private Sub sb_ConnectSpecialRefs()
        ' The keys "left" and "right" are the same strings VerticalBSPlateTempl uses when it adds
        ' its two item definitions. CType throws if the stored item is not an IDataItem.
        m_var_left = CType(m_objSrcGroup.Items("left"), IDataItem)
        m_var_right = CType(m_objSrcGroup.Items("right"), IDataItem)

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
        ' The build must come first, because the items fetched by sb_ConnectSpecialRefs exist only
        ' afterwards.
        m_objSrcGroup.MakeFromTemplate(intTempl, sGroupName, sID, bTopLevel)
        Call sb_ConnectSpecialRefs()
    End Sub

    Public Sub Free() Implements _IDataGroup.Free
        ' Only the source group is freed. The cached left and right references are not cleared
        ' here.
        m_objSrcGroup.Free()
    End Sub

    Public Sub SetSubGroupCount(ByVal sGroupName As String, ByVal iCount As Integer) Implements _IDataGroup.SetSubGroupCount
        m_objSrcGroup.SetSubGroupCount(sGroupName, iCount)
    End Sub

    Public Sub Reset(Optional ByVal bDeep As Boolean = True) Implements _IDataGroup.Reset
        m_objSrcGroup.Reset(bDeep)
    End Sub
#End Region
#Region " _IDataObject implementation "

    ''' <summary>
    ''' LoadXML does not re-run sb_ConnectSpecialRefs, so left and right keep the items it last
    ''' fetched.
    ''' </summary>
    Public Sub LoadXML(ByRef intElement As System.Xml.XmlElement) Implements _IDataObject.LoadXML
        m_intSrcGroupObj.LoadXML(intElement)
    End Sub

    Public Function MakeXMLContent(ByRef XMLDoc As System.Xml.XmlDocument) As System.Xml.XmlDocumentFragment Implements _IDataObject.MakeXMLContent
        MakeXMLContent = m_intSrcGroupObj.MakeXMLContent(XMLDoc)
    End Function
#End Region
#Region " GroupCallback "
    Public Sub AddHandler_Renamed(ByVal intHandler As IGroupCallbackHandler, Optional ByVal bCheckForExisting As Boolean = False) Implements _IGroupCallbackSource.AddHandler_Renamed
        ' The wrapper keeps no handler list of its own. A handler added here should be removed
        ' while the same source group is still assigned, so that the removal reaches the group
        ' that holds it.
        m_intSrcGroupCBS.AddHandler_Renamed(intHandler, bCheckForExisting)
    End Sub

    Public Sub RemoveHandler_Renamed(ByVal intHandler As IGroupCallbackHandler) Implements _IGroupCallbackSource.RemoveHandler_Renamed
        m_intSrcGroupCBS.RemoveHandler_Renamed(intHandler)
    End Sub
#End Region
    Private Sub m_objSrcGroup_CreatedSubGroup(ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup) Handles m_objSrcGroup.CreatedSubGroup
        ' The ByRef arguments are passed on as the same variables, so a change made by one of the
        ' wrapper's subscribers flows back to the source group's raising code.
        RaiseEvent CreatedSubGroup(intParent, intNewGroup)
    End Sub

    Private Sub m_objSrcGroup_DeletedSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Handles m_objSrcGroup.DeletedSubGroup
        RaiseEvent DeletedSubGroup(intParent, sSubGroupID)
    End Sub

    Private Sub m_objSrcGroup_DeletingSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Handles m_objSrcGroup.DeletingSubGroup
        RaiseEvent DeletingSubGroup(intParent, sSubGroupID)
    End Sub

    Private Sub m_objSrcGroup_FreeMe(ByRef intGroup As _IDataGroup) Handles m_objSrcGroup.FreeMe
        ' The source group's FreeMe reaches subscribers as this class's private ReleaseMe event,
        ' which is the one implementing _IDataGroup.FreeMe.
        RaiseEvent ReleaseMe(intGroup)
    End Sub
End Class

Public Class VerticalBSPlateTempl : Implements _IDataGroupTemplate
    '----------------------------------
    'Compiler-generated variables
    Private Const sName As String = "VerticalBSPlate"
    Private m_intGrp As IDataGroupTemplate
    Private Sub Class_Initialize_Renamed()
        'Created by the compiler
        'COMPILER GENERATED
        'perform the initialisation of the group object
        m_intGrp = New IDataGroupTemplate
        m_intGrp.GroupName = sName

        'set up the data items
        Dim intItemDef As New IDataItemDef
        With intItemDef
            .ItemName = "left"
            ' Each item is single-precision, in metres, with no default value and no enumeration
            ' list.
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            .DefaultVal = Nothing
            .Units = "m"
            .EnumerationList = Nothing
        End With
        Call m_intGrp.AddItem(intItemDef, "left")

        ' A new definition object is needed here. The one just added may still be held by
        ' reference, and editing it would also change the "left" definition.
        intItemDef = New IDataItemDef
        With intItemDef
            .ItemName = "right"
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            .DefaultVal = Nothing
            .Units = "m"
            .EnumerationList = Nothing
        End With
        Call m_intGrp.AddItem(intItemDef, "right")

    End Sub
    Public Sub New()
        ' Because the constructor runs the initializer, both item definitions are present as soon
        ' as an instance exists.
        Call Class_Initialize_Renamed()
    End Sub

    Public Overloads Function AddGroupRef(ByVal intRef As IGroupRef, Optional ByVal sKey As String = "") As IGroupRef Implements _IDataGroupTemplate.AddGroupRef
        ' Each template member below forwards to the inner template without adding checks of its
        ' own.
        AddGroupRef = m_intGrp.AddGroupRef(intRef, sKey)
    End Function

    Public Overloads Function AddItem(ByVal intItem As IDataItemDef, Optional ByVal sKey As String = "") As IDataItemDef Implements _IDataGroupTemplate.AddItem
        AddItem = m_intGrp.AddItem(intItem, sKey)
    End Function
    Public Property GroupName() As String Implements _IDataGroupTemplate.GroupName
        Get
            GroupName = m_intGrp.GroupName
        End Get
        Set(ByVal Value As String)
            m_intGrp.GroupName = Value
        End Set
    End Property

    Public ReadOnly Property GroupRefCount() As Integer Implements _IDataGroupTemplate.GroupRefCount
        Get
            GroupRefCount = m_intGrp.GroupRefCount
        End Get
    End Property

    ''' <summary>
    ''' Implements _IDataGroupTemplate.GroupRefs, the interface's default member.
    ''' </summary>
    Public ReadOnly Property GroupRefs(ByVal Index As Object) As IGroupRef Implements _IDataGroupTemplate.GroupRefs
        Get
            GroupRefs = m_intGrp.GroupRefs(Index)
        End Get
    End Property
    Public ReadOnly Property ItemCount() As Integer Implements _IDataGroupTemplate.ItemCount
        Get
            ItemCount = m_intGrp.ItemCount
        End Get
    End Property

    Public ReadOnly Property Item(ByVal Index As Object) As IDataItemDef Implements _IDataGroupTemplate.Item
        Get
            Item = m_intGrp.Item(Index)
        End Get
    End Property
    Public Property ParentPackage() As _ITemplatePackage Implements _IDataGroupTemplate.ParentPackage
        Get
            ParentPackage = m_intGrp.ParentPackage
        End Get
        Set(ByVal Value As _ITemplatePackage)
            m_intGrp.ParentPackage = Value
        End Set
    End Property

    ''' <summary>
    ''' Free is Private, so it can only be called through an _IDataGroupTemplate reference.
    ''' </summary>
    Private Sub Free() Implements _IDataGroupTemplate.Free
        m_intGrp.Free()
    End Sub
End Class
