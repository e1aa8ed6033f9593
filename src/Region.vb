' Region exposes a data group as a region bounded by xMin, xMax, yMin and yMax. Every group,
' object and callback member passes straight through to a wrapped source group, and that group's
' sub-group and free events are raised again as Region's own. The four bound items are looked up
' once by key and cached, so typed Double reads and writes skip the Items lookup. SourceGroup must
' be assigned before any other member is used, because every member goes through m_objSrcGroup or
' the interface views cast from it.
Option Explicit On
Option Strict On

Public Class Region
    Implements _IDGSpecialisation, _IGroupCallbackSource, _IDataObject, _IDataGroup

    ''' <summary>
    ''' Looks up each bound by the keys "xMin", "xMax", "yMin" and "yMax" in the source group's
    ''' Items and caches the results. It runs from the SourceGroup setter when the group has a
    ''' template, and again after MakeFromTemplate. Until one of those runs, the four fields stay
    ''' Nothing and every bound property fails.
    ''' </summary>
    Private Sub sb_ConnectSpecialRefs()
        m_var_xMin = DirectCast(m_objSrcGroup.Items("xMin"), IDataItem)
        m_var_xMax = DirectCast(m_objSrcGroup.Items("xMax"), IDataItem)
        m_var_yMin = DirectCast(m_objSrcGroup.Items("yMin"), IDataItem)
        m_var_yMax = DirectCast(m_objSrcGroup.Items("yMax"), IDataItem)
    End Sub

    ''' <summary>
    ''' The source group's sub-group events are raised again as Region's events, so listeners
    ''' attached to the Region hear them. Because both the handler parameters and the event
    ''' parameters are ByRef, a listener that reassigns an argument changes the variable the source
    ''' group passed.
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
    ''' The source's FreeMe is raised as ReleaseMe. ReleaseMe is the private event that implements
    ''' _IDataGroup.FreeMe, so it reaches only listeners that subscribe through that interface.
    ''' </summary>
    Private Sub m_objSrcGroup_FreeMe(ByRef intGroup As _IDataGroup) Handles m_objSrcGroup.FreeMe
        RaiseEvent ReleaseMe(intGroup)
    End Sub

    Public Event CreatedSubGroup(ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup) Implements _IDataGroup.CreatedSubGroup
    Public Event DeletingSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletingSubGroup
    Public Event DeletedSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletedSubGroup
    Private Event ReleaseMe(ByRef intGroup As _IDataGroup) Implements _IDataGroup.FreeMe
    ''' <summary>
    ''' m_objSrcGroup owns all state. The two interface fields below are the same object cast to
    ''' other views, and the four item fields are cached lookups into its Items.
    ''' </summary>
    Private WithEvents m_objSrcGroup As _IDataGroup
    Private m_intSrcGroupObj As _IDataObject
    Private m_intSrcGroupCBS As _IGroupCallbackSource
    Private m_var_xMin As IDataItem
    Private m_var_xMax As IDataItem
    Private m_var_yMin As IDataItem
    Private m_var_yMax As IDataItem

    ReadOnly Property xMin() As _IDataItem
        Get
            Return m_var_xMin
        End Get
    End Property
    ''' <summary>
    ''' Reads or writes the cached xMin item for the given data source, which defaults to
    ''' dsStdOrder. Reads go through CDbl, so an item value of Nothing reads as 0. For example,
    ''' after setting xMinValue = 2.5, xMinValue returns 2.5 from the same source.
    ''' </summary>
    Property xMinValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
        Get
            Return CDbl(m_var_xMin.Value(eSource))
        End Get
        Set
            m_var_xMin.Value(eSource) = Value
        End Set
    End Property

    ReadOnly Property xMax() As _IDataItem
        Get
            Return m_var_xMax
        End Get
    End Property
    ''' <summary>
    ''' Works like xMinValue, on the cached xMax item.
    ''' </summary>
    Property xMaxValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
        Get
            Return CDbl(m_var_xMax.Value(eSource))
        End Get
        Set
            m_var_xMax.Value(eSource) = Value
        End Set
    End Property

    ReadOnly Property yMin() As _IDataItem
        Get
            Return m_var_yMin
        End Get
    End Property
    ''' <summary>
    ''' Works like xMinValue, on the cached yMin item.
    ''' </summary>
    Property yMinValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
        Get
            Return CDbl(m_var_yMin.Value(eSource))
        End Get
        Set
            m_var_yMin.Value(eSource) = Value
        End Set
    End Property

    ReadOnly Property yMax() As _IDataItem
        Get
            Return m_var_yMax
        End Get
    End Property
    ''' <summary>
    ''' Works like xMinValue, on the cached yMax item.
    ''' </summary>
    Property yMaxValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
        Get
            Return CDbl(m_var_yMax.Value(eSource))
        End Get
        Set
            m_var_yMax.Value(eSource) = Value
        End Set
    End Property

    Public Property SourceGroup() As _IDataGroup Implements _IDGSpecialisation.SourceGroup
        Get
            Return m_objSrcGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            ' Because the field is declared WithEvents, assigning it also moves the forwarded
            ' event handlers below onto the new group. The cached coordinate items are refreshed
            ' here only for a built group; otherwise MakeFromTemplate sets them.
            m_objSrcGroup = Value
            ' DirectCast throws InvalidCastException if the group does not also implement
            ' _IDataObject and _IGroupCallbackSource. Assigning Nothing leaves both views Nothing.
            m_intSrcGroupObj = DirectCast(m_objSrcGroup, _IDataObject)
            m_intSrcGroupCBS = DirectCast(m_objSrcGroup, _IGroupCallbackSource)
            If Not m_objSrcGroup Is Nothing AndAlso Not m_objSrcGroup.Template Is Nothing Then sb_ConnectSpecialRefs()
        End Set
    End Property

    ''' <summary>
    ''' The group members from here down forward unchanged to the source group, with the same
    ''' arguments and the same results.
    ''' </summary>
    ReadOnly Property Items() As IDataItems Implements _IDataGroup.Items
        Get
            Return m_objSrcGroup.Items
        End Get
    End Property

    WriteOnly Property ParentDataSet() As DataSet Implements _IDataGroup.ParentDataSet
        Set(ByVal Value As DataSet)
            m_objSrcGroup.ParentDataSet = Value
        End Set
    End Property

    Property ParentGroup() As _IDataGroup Implements _IDataObject.ParentGroup
        Get
            ' This casts the source group at each call instead of using the cached
            ' m_intSrcGroupObj view. RootGroup does the same.
            Return TryCast(m_objSrcGroup, _IDataObject).ParentGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            TryCast(m_objSrcGroup, _IDataObject).ParentGroup = Value
        End Set
    End Property

    Property RootGroup() As _IDataGroup Implements _IDataObject.RootGroup
        Get
            Return TryCast(m_objSrcGroup, _IDataObject).RootGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            TryCast(m_objSrcGroup, _IDataObject).RootGroup = Value
        End Set
    End Property

    Public ReadOnly Property SubGroupList(ByVal sGroupName As Object) As _IDataGroups Implements _IDataGroup.SubGroupList
        Get
            Return m_objSrcGroup.SubGroupList(sGroupName)
        End Get
    End Property

    ReadOnly Property SubGroups() As IDataGroups Implements _IDataGroup.SubGroups
        Get
            Return m_objSrcGroup.SubGroups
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
            Return m_objSrcGroup.Template
        End Get
        Set(ByVal Value As _IDataGroupTemplate)
            m_objSrcGroup.Template = Value
        End Set
    End Property

    ReadOnly Property ContainerDataSet() As DataSet Implements _IDataObject.ContainerDataSet
        Get
            ' The _IDataObject members read from and write to the view cached in the SourceGroup
            ' setter.
            Return m_intSrcGroupObj.ContainerDataSet
        End Get
    End Property

    ReadOnly Property DisplayName() As String Implements _IDataObject.DisplayName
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

    ReadOnly Property ObjectName() As String Implements _IDataObject.ObjectName
        Get
            Return m_intSrcGroupObj.ObjectName
        End Get
    End Property

    ReadOnly Property ObjectType() As IDataItemDef.eDataObjectType Implements _IDataObject.ObjectType
        Get
            Return m_intSrcGroupObj.ObjectType
        End Get
    End Property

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
        ' The bound references are connected after the build, so the cached fields point at items
        ' of the newly built group rather than at anything cached earlier.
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
        ' Loading XML goes to the source group, and the cached bound items are not looked up again
        ' here.
        m_intSrcGroupObj.LoadXML(intElement)
    End Sub

    Public Function MakeXMLContent(ByRef XMLDoc As System.Xml.XmlDocument) As System.Xml.XmlDocumentFragment Implements _IDataObject.MakeXMLContent
        Return m_intSrcGroupObj.MakeXMLContent(XMLDoc)
    End Function

    Public Sub AddHandler_Renamed(ByVal intHandler As IGroupCallbackHandler, Optional ByVal bCheckForExisting As Boolean = False) Implements _IGroupCallbackSource.AddHandler_Renamed
        ' Callback handlers are registered on the source group itself, so they receive that
        ' group's callbacks directly.
        m_intSrcGroupCBS.AddHandler_Renamed(intHandler, bCheckForExisting)
    End Sub

    Public Sub RemoveHandler_Renamed(ByVal intHandler As IGroupCallbackHandler) Implements _IGroupCallbackSource.RemoveHandler_Renamed
        m_intSrcGroupCBS.RemoveHandler_Renamed(intHandler)
    End Sub

End Class
