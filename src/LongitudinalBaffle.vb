' Gives typed access to a generic data group's three numeric items and to its single
' CentrePosition subgroup, while passing nearly all other work to that group. The source group is
' held through three interface fields, and SourceGroup assigns all three together.
' sb_ConnectSpecialRefs looks up the typed references by name, so it has to run after the source
' group has been built from its template. The source group's events are raised again as this
' object's own events, so handlers attached to the wrapper see changes made to the group.
Imports System.Xml

''' <summary>
''' Typed wrapper over a generic data group. Every interface member forwards to the source group.
''' The typed item and CentrePosition accessors return references cached by sb_ConnectSpecialRefs,
''' so they are Nothing until MakeFromTemplate has run or a built group is assigned.
''' </summary>
Public Class LongitudinalBaffle
    Implements _LongitudinalBaffle, _IDGSpecialisation, _IGroupCallbackSource, _IDataObject, _IDataGroup

    ''' <summary>
    ''' WithEvents hooks the four Handles subs at the end of the class to whichever group is
    ''' assigned here. Reassigning the field unhooks the old group and hooks the new one.
    ''' </summary>
    Private WithEvents m_objSrcGroup As _IDataGroup

    ''' <summary>
    ''' Holds the same object as m_objSrcGroup, seen through its data-object interface. The ID,
    ''' naming and XML members go through this field.
    ''' </summary>
    Private m_intSrcGroupObj As _IDataObject

    ''' <summary>
    ''' Holds the same object again, seen through its callback-source interface, for adding and
    ''' removing callback handlers.
    ''' </summary>
    Private m_intSrcGroupCBS As _IGroupCallbackSource

'comms for data item thickness
    Private m_var_thickness As IDataItem
'reading using the value property
    Public ReadOnly Property thickness() As _IDataItem Implements _LongitudinalBaffle.thickness
        Get
            Return m_var_thickness
        End Get
    End Property
    ''' <summary>
    ''' The Get and Set both go through the cached item, so this needs MakeFromTemplate or a built
    ''' SourceGroup to have connected it first.
    ''' </summary>
    Public Property thicknessValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
        Get
            Return m_var_thickness.Value(eSource)
        End Get
        Set(ByVal Value As Double)
            m_var_thickness.Value(eSource) = Value
        End Set
    End Property
'comms for data item width
    Private m_var_width As IDataItem
'reading using the value property
    Public ReadOnly Property width() As _IDataItem Implements _LongitudinalBaffle.width
        Get
            Return m_var_width
        End Get
    End Property
    ''' <summary>
    ''' Works like thicknessValue: eSource picks which source of the value is read or written, and
    ''' it defaults to dsStdOrder. Reading or writing before the references are connected
    ''' dereferences Nothing.
    ''' </summary>
    Public Property widthValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double Implements _LongitudinalBaffle.widthValue
        Get
            Return m_var_width.Value(eSource)
        End Get
        Set(ByVal Value As Double)
            m_var_width.Value(eSource) = Value
        End Set
    End Property
'comms for data item degreesFromVertical
    Private m_var_degreesFromVertical As IDataItem
'reading using the value property
    Public ReadOnly Property degreesFromVertical() As _IDataItem Implements _LongitudinalBaffle.degreesFromVertical
        Get
            Return m_var_degreesFromVertical
        End Get
    End Property
    ''' <summary>
    ''' Is exchanged as Double, like the other two values, although the template declares the item
    ''' as dotSingle.
    ''' </summary>
    Public Property degreesFromVerticalValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double Implements _LongitudinalBaffle.degreesFromVerticalValue
        Get
            Return m_var_degreesFromVertical.Value(eSource)
        End Get
        Set(ByVal Value As Double)
            m_var_degreesFromVertical.Value(eSource) = Value
        End Set
    End Property
'SubGroup CentrePosition
    Private m_grp_CentrePosition As CentrePosition
    ''' <summary>
    ''' Returns the group cached at connect time. The template fixes the CentrePosition count at
    ''' exactly one, so this is the only such subgroup.
    ''' </summary>
    Public ReadOnly Property CentrePosition() As _CentrePosition Implements _LongitudinalBaffle.CentrePosition
        Get
            Return m_grp_CentrePosition
        End Get
    End Property

    Public Property SourceGroup() As _IDataGroup Implements _IDGSpecialisation.SourceGroup
        Get
            Return m_objSrcGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            ' A built group (Template set) refreshes the cached item and CentrePosition references
            ' here. For an unbuilt group only MakeFromTemplate reconnects them.
            m_objSrcGroup = Value
            ' The next two assignments copy the same reference into the other interface fields, so
            ' all three always point at one group.
            m_intSrcGroupObj = m_objSrcGroup
            m_intSrcGroupCBS = m_objSrcGroup
            ' Without a Template the cached item and CentrePosition references are left as they
            ' were. They may still point into a group assigned earlier.
            If Not m_objSrcGroup Is Nothing AndAlso Not m_objSrcGroup.Template Is Nothing Then sb_ConnectSpecialRefs()
        End Set
    End Property

    Public ReadOnly Property Items() As IDataItems Implements _IDataGroup.Items
        Get
            ' Assigning to the property name sets the value the Get returns.
            Items = m_objSrcGroup.Items
        End Get
    End Property

    Public WriteOnly Property ParentDataSet() As DataSet Implements _IDataGroup.ParentDataSet
        Set(ByVal Value As DataSet)
            m_objSrcGroup.ParentDataSet = Value
        End Set
    End Property

    Public Property ParentGroup() As _IDataGroup Implements _IDataObject.ParentGroup
        Get
            ' Casts afresh instead of using m_intSrcGroupObj, but both refer to the same object.
            Return TryCast(m_objSrcGroup, _IDataObject).ParentGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            TryCast(m_objSrcGroup, _IDataObject).ParentGroup = Value
        End Set
    End Property

    Public ReadOnly Property SubGroupList(ByVal sGroupName) As _IDataGroups Implements _IDataGroup.SubGroupList
        Get
            Return m_objSrcGroup.SubGroupList(sGroupName)
        End Get
    End Property

    Public ReadOnly Property SubGroups() As IDataGroups Implements _IDataGroup.SubGroups
        Get
            Return m_objSrcGroup.SubGroups
        End Get
    End Property

    Public Property RootGroup() As _IDataGroup Implements _IDataObject.RootGroup
        Get
            Return TryCast(m_objSrcGroup, _IDataObject).RootGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            TryCast(m_objSrcGroup, _IDataObject).RootGroup = Value
        End Set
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
            Return m_objSrcGroup.Template
        End Get
        Set(ByVal Value As _IDataGroupTemplate)
            m_objSrcGroup.Template = Value
        End Set
    End Property

    Public ReadOnly Property ContainerDataSet() As DataSet Implements _IDataObject.ContainerDataSet
        Get
            Return m_intSrcGroupObj.ContainerDataSet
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

    ''' <summary>
    ''' Looks up the items by the keys LongitudinalBaffleTempl registers. A renamed item in the
    ''' template makes the lookup here fail or return nothing.
    ''' </summary>
    Private Sub sb_ConnectSpecialRefs()
        m_var_thickness = m_objSrcGroup.Items.Item("thickness")
        m_var_width = m_objSrcGroup.Items.Item("width")
        m_var_degreesFromVertical = m_objSrcGroup.Items.Item("degreesFromVertical")
        ' Item(1) is the first group in the list, which matches the template's count of exactly
        ' one. The assignment narrows it to CentrePosition, so the list must hold that specialised
        ' type.
        m_grp_CentrePosition = m_objSrcGroup.SubGroupList("CentrePosition").Item(1)
    End Sub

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
        FindObject = m_objSrcGroup.FindObject(sID)
    End Function

    ''' <summary>
    ''' Order matters: the group is built first so the items and subgroup exist when
    ''' sb_ConnectSpecialRefs looks them up.
    ''' </summary>
    Public Sub MakeFromTemplate(ByVal intTempl As _ITemplatePackage, ByVal sGroupName As String, ByVal sID As String, ByVal bTopLevel As Boolean) Implements _IDataGroup.MakeFromTemplate
        m_objSrcGroup.MakeFromTemplate(intTempl, sGroupName, sID, bTopLevel)
        sb_ConnectSpecialRefs()
    End Sub

    ''' <summary>
    ''' The cached typed references are not cleared here and still point into the freed group.
    ''' </summary>
    Public Sub Free() Implements _IDataGroup.Free
        m_objSrcGroup.Free()
    End Sub

    ''' <summary>
    ''' No reconnect happens here, so changing the CentrePosition count leaves m_grp_CentrePosition
    ''' pointing at the group cached earlier.
    ''' </summary>
    Public Sub SetSubGroupCount(ByVal sGroupName As String, ByVal iCount As Integer) Implements _IDataGroup.SetSubGroupCount
        m_objSrcGroup.SetSubGroupCount(sGroupName, iCount)
    End Sub

    ''' <summary>
    ''' bDeep defaults to True and is passed through unchanged.
    ''' </summary>
    Public Sub Reset(Optional bDeep as Boolean = True) Implements _IDataGroup.Reset
        m_objSrcGroup.Reset(bDeep)
    End Sub

    Public Sub LoadXML(ByRef intElement As XmlElement) Implements _IDataObject.LoadXML
        m_intSrcGroupObj.LoadXML(intElement)
    End Sub

    Public Function MakeXMLContent(ByRef XMLDoc As XmlDocument) As XmlDocumentFragment Implements _IDataObject.MakeXMLContent
        Return m_intSrcGroupObj.MakeXMLContent(XMLDoc)
    End Function

    Public Sub AddHandler_Renamed(ByVal intHandler As IGroupCallbackHandler, Optional ByVal bCheckForExisting as Boolean = False) Implements _IGroupCallbackSource.AddHandler_Renamed
        m_intSrcGroupCBS.AddHandler_Renamed(intHandler, bCheckForExisting)
    End Sub

    Public Sub RemoveHandler_Renamed(ByVal intHandler As IGroupCallbackHandler) Implements _IGroupCallbackSource.RemoveHandler_Renamed
        m_intSrcGroupCBS.RemoveHandler_Renamed(intHandler)
    End Sub

    ''' <summary>
    ''' These three events are raised only when the matching handler below receives the source
    ''' group's event.
    ''' </summary>
    Public Event CreatedSubGroup(ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup) Implements _IDataGroup.CreatedSubGroup
    Public Event DeletingSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletingSubGroup
    Public Event DeletedSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletedSubGroup
    ''' <summary>
    ''' The interface's FreeMe event is implemented by this private ReleaseMe event, so it can be
    ''' subscribed to only through _IDataGroup.
    ''' </summary>
    Private Event ReleaseMe(ByRef intGroup As _IDataGroup) Implements _IDataGroup.FreeMe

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
    ''' Raises FreeMe again as ReleaseMe, so listeners on this wrapper's _IDataGroup.FreeMe are told
    ''' when the source group asks to be released.
    ''' </summary>
    Private Sub m_objSrcGroup_FreeMe(ByRef intGroup As _IDataGroup) Handles m_objSrcGroup.FreeMe
        RaiseEvent ReleaseMe(intGroup)
    End Sub

End Class
