' Presents a SealingStrip data group by wrapping another _IDataGroup object and forwarding its
' group, object, callback and XML members to that object. It also adds typed shortcuts for the
' setNumber, thickness, width and degreesFromVertical items and for the CentrePosition subgroup.
' SourceGroup supplies the wrapped object and caches its three interface views for the forwarding
' members. The shortcuts are looked up by name only once the wrapped group is built, either
' through MakeFromTemplate or by assigning an already built group. Events from the wrapped group
' are raised again, so listeners on this object hear them.
Option Strict Off
Option Explicit On

Public Class SealingStrip
    Implements _IDGSpecialisation
    Implements _IGroupCallbackSource
    Implements _IDataObject
    Implements _IDataGroup

    ''' <summary>
    ''' Holds the wrapped object under its _IDataGroup view. Because the field is WithEvents,
    ''' replacing it moves the Handles subscriptions below from the old group to the new one.
    ''' </summary>
    Private WithEvents m_objSrcGroup As _IDataGroup
    ''' <summary>
    ''' This field and the next hold the same wrapped object seen as _IDataObject and
    ''' _IGroupCallbackSource. Only the SourceGroup setter fills them.
    ''' </summary>
    Private m_intSrcGroupObj As _IDataObject
    Private m_intSrcGroupCBS As _IGroupCallbackSource

    ''' <summary>
    ''' These typed references stay Nothing until MakeFromTemplate runs or a built group is
    ''' assigned; setting an unbuilt SourceGroup does not fill them.
    ''' </summary>
    Private m_var_setNumber As IDataItem
    Private m_var_thickness As IDataItem
    Private m_var_width As IDataItem
    Private m_var_degreesFromVertical As IDataItem

    Private m_grp_CentrePosition As CentrePosition

    ''' <summary>
    ''' Returns the item object rather than its value, so callers can reach any of its data sources.
    ''' It is Nothing until the references are connected.
    ''' </summary>
    Public ReadOnly Property setNumber() As _IDataItem
        Get
            setNumber = m_var_setNumber
        End Get
    End Property

    ''' <summary>
    ''' Reads setNumber through the source that eSource picks (dsStdOrder when omitted).
    ''' CInt rounds halves to even (2.5 gives 2, 3.5 gives 4), turns Nothing into 0 and throws
    ''' OverflowException outside the Integer range.
    ''' </summary>
    Public Property setNumberValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Integer
        Get
            ' Reading or writing this before sb_ConnectSpecialRefs has run throws
            ' NullReferenceException, because m_var_setNumber is still Nothing.
            setNumberValue = CInt(m_var_setNumber.Value(eSource))
        End Get
        Set(ByVal Value As Integer)
            m_var_setNumber.Value(eSource) = Value
        End Set
    End Property

    Public ReadOnly Property thickness() As _IDataItem
        Get
            thickness = m_var_thickness
        End Get
    End Property

    Public Property thicknessValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
        Get
            ' CDbl turns Nothing into 0. The template declares this item dotSingle, but it is read
            ' here as Double.
            thicknessValue = CDbl(m_var_thickness.Value(eSource))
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
            widthValue = CDbl(m_var_width.Value(eSource))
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
            degreesFromVerticalValue = CDbl(m_var_degreesFromVertical.Value(eSource))
        End Get
        Set(ByVal Value As Double)
            m_var_degreesFromVertical.Value(eSource) = Value
        End Set
    End Property

    ''' <summary>
    ''' The template fixes the CentrePosition count at one, so this single reference stands for the
    ''' whole list.
    ''' </summary>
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
            ' m_objSrcGroup is assigned first because the next two lines and the Template check
            ' all read it. With Option Strict Off, the two assignments convert at run time and
            ' throw InvalidCastException if the object lacks _IDataObject or
            ' _IGroupCallbackSource.
            m_objSrcGroup = Value
            m_intSrcGroupObj = m_objSrcGroup
            m_intSrcGroupCBS = m_objSrcGroup
            ' Connects only when a group is present and already has a template, which means its
            ' items exist. AndAlso keeps Template from being read on Nothing. Assigning Nothing or
            ' an unbuilt group leaves the typed references holding whatever they last held.
            If Not m_objSrcGroup Is Nothing AndAlso Not m_objSrcGroup.Template Is Nothing Then sb_ConnectSpecialRefs()

        End Set
    End Property

    Public ReadOnly Property Items() As IDataItems Implements _IDataGroup.Items
        Get
            ' This member and each forwarding member below throw NullReferenceException until
            ' SourceGroup has been assigned.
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
            ' TryCast yields Nothing when the wrapped object is not an _IDataObject, and the
            ' member access then throws NullReferenceException rather than InvalidCastException.
            ParentGroup = TryCast(m_objSrcGroup, _IDataObject).ParentGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            TryCast(m_objSrcGroup, _IDataObject).ParentGroup = Value
        End Set
    End Property

    Public Property RootGroup() As _IDataGroup Implements _IDataObject.RootGroup
        Get
            RootGroup = TryCast(m_objSrcGroup, _IDataObject).RootGroup
        End Get

        Set(ByVal Value As _IDataGroup)
            TryCast(m_objSrcGroup, _IDataObject).RootGroup = Value
        End Set

    End Property

    Public ReadOnly Property SubGroupList(ByVal sGroupName As Object) As _IDataGroups Implements _IDataGroup.SubGroupList
        Get
            ' Indexes the wrapped group through its default member with the group name.
            ' sb_ConnectSpecialRefs uses the same form to reach the CentrePosition list.
            SubGroupList = m_objSrcGroup(sGroupName)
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
            Template = m_objSrcGroup.Template
        End Get
        Set(ByVal Value As _IDataGroupTemplate)
            m_objSrcGroup.Template = Value
        End Set
    End Property

    Public ReadOnly Property ContainerDataSet() As DataSet Implements _IDataObject.ContainerDataSet
        Get
            ' From here on, the object members go through m_intSrcGroupObj, the _IDataObject view
            ' cached by SourceGroup.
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

    Public ReadOnly Property ObjectType() As IDataItemDef.eDataObjectType Implements _IDataObject.ObjectType
        Get
            ObjectType = m_intSrcGroupObj.ObjectType
        End Get
    End Property

    Private Sub sb_ConnectSpecialRefs()
        ' These keys must match the keys SealingStripTempl passes to AddItem. Renaming either side
        ' alone breaks this lookup.
        m_var_setNumber = m_objSrcGroup.Items("setNumber")
        m_var_thickness = m_objSrcGroup.Items("thickness")
        m_var_width = m_objSrcGroup.Items("width")
        m_var_degreesFromVertical = m_objSrcGroup.Items("degreesFromVertical")
        ' Takes element 1 of the CentrePosition list. SealingStripTempl sets AutoMakeCount,
        ' LowCountLimit and HighCountLimit all to 1 for that reference. Under Option Strict Off,
        ' the result converts to CentrePosition at run time.
        m_grp_CentrePosition = m_objSrcGroup("CentrePosition")(1)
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
        Call m_objSrcGroup.DeleteSubGroup(sID)
    End Sub

    Public Function FindObject(ByVal sID As String) As _IDataObject Implements _IDataGroup.FindObject
        FindObject = m_objSrcGroup.FindObject(sID)
    End Function

    Public Sub MakeFromTemplate(ByVal intTempl As _ITemplatePackage, ByVal sGroupName As String, ByVal sID As String, ByVal bTopLevel As Boolean) Implements _IDataGroup.MakeFromTemplate
        ' The wrapped group must be built first, because that creates the items
        ' sb_ConnectSpecialRefs looks up. SourceGroup must already be set, or this call throws
        ' NullReferenceException.
        Call m_objSrcGroup.MakeFromTemplate(intTempl, sGroupName, sID, bTopLevel)
        sb_ConnectSpecialRefs()
    End Sub
    Public Sub Free() Implements _IDataGroup.Free
        Call m_objSrcGroup.Free()
    End Sub
    Public Sub SetSubGroupCount(ByVal sGroupName As String, ByVal iCount As Integer) Implements _IDataGroup.SetSubGroupCount
        Call m_objSrcGroup.SetSubGroupCount(sGroupName, iCount)
    End Sub
    Public Sub Reset(Optional ByVal bDeep As Boolean = True) Implements _IDataGroup.Reset
        Call m_objSrcGroup.Reset(bDeep)
    End Sub

    Public Sub LoadXML(ByRef intElement As System.Xml.XmlElement) Implements _IDataObject.LoadXML
        Call m_intSrcGroupObj.LoadXML(intElement)
    End Sub
    Public Function MakeXMLContent(ByRef XMLDoc As System.Xml.XmlDocument) As System.Xml.XmlDocumentFragment Implements _IDataObject.MakeXMLContent
        MakeXMLContent = m_intSrcGroupObj.MakeXMLContent(XMLDoc)
    End Function

    Public Sub AddHandler_Renamed(ByVal intHandler As IGroupCallbackHandler, Optional ByVal bCheckForExisting As Boolean = False) Implements _IGroupCallbackSource.AddHandler_Renamed
        ' Handlers are registered on the wrapped group's callback view, so that group keeps and
        ' calls them.
        Call m_intSrcGroupCBS.AddHandler_Renamed(intHandler, bCheckForExisting)
    End Sub

    Public Sub RemoveHandler_Renamed(ByVal intHandler As IGroupCallbackHandler) Implements _IGroupCallbackSource.RemoveHandler_Renamed
        Call m_intSrcGroupCBS.RemoveHandler_Renamed(intHandler)
    End Sub

    Private Sub m_objSrcGroup_CreatedSubGroup(ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup) Handles m_objSrcGroup.CreatedSubGroup
        ' The arguments are passed on ByRef, so a change a listener makes to them flows back to
        ' the wrapped group's event.
        RaiseEvent CreatedSubGroup(intParent, intNewGroup)
    End Sub

    Private Sub m_objSrcGroup_DeletedSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Handles m_objSrcGroup.DeletedSubGroup
        RaiseEvent DeletedSubGroup(intParent, sSubGroupID)
    End Sub

    Private Sub m_objSrcGroup_DeletingSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Handles m_objSrcGroup.DeletingSubGroup
        RaiseEvent DeletingSubGroup(intParent, sSubGroupID)
    End Sub

    Public Event CreatedSubGroup(ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup) Implements _IDataGroup.CreatedSubGroup
    Public Event DeletingSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletingSubGroup
    Public Event DeletedSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletedSubGroup

    Private Sub m_objSrcGroup_FreeMe(ByRef intGroup As _IDataGroup) Handles m_objSrcGroup.FreeMe
        ' FreeMe is raised again as the private event ReleaseMe, which implements
        ' _IDataGroup.FreeMe. Listeners receive it only through an _IDataGroup reference.
        RaiseEvent ReleaseMe(intGroup)
    End Sub
    Private Event ReleaseMe(ByRef intGroup As _IDataGroup) Implements _IDataGroup.FreeMe
End Class
