''' <summary>
''' Wraps another data group so that callers get typed access to seven named plate items while every
''' _IDataGroup, _IDataObject and _IGroupCallbackSource member is forwarded to that wrapped group.
''' SourceGroup must be assigned first. It sets the wrapped group and two interface views of it, and
''' every other member goes through those references. The typed item references are resolved by
''' sb_ConnectSpecialRefs, either when a group that already has a template is assigned or right
''' after MakeFromTemplate builds the wrapped group. Subgroup and FreeMe events raised by the
''' wrapped group are caught through WithEvents and raised again from this object.
''' </summary>
Public Class HorizontalBSPlate
    Implements _IDGSpecialisation
    Implements _IGroupCallbackSource
    Implements _IDataObject
    Implements _IDataGroup
    ''' <summary>
    ''' These three public events fire only when the wrapped group raises the matching event, and
    ''' the arguments pass through unchanged, so intParent is the wrapped group's own parent
    ''' argument rather than this wrapper.
    ''' </summary>
    Public Event CreatedSubGroup(ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup) Implements _IDataGroup.CreatedSubGroup
    Public Event DeletingSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletingSubGroup
    Public Event DeletedSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletedSubGroup
    ''' <summary>
    ''' FreeMe is implemented by a private event named ReleaseMe, so it can only be subscribed
    ''' through the _IDataGroup interface and not through this class's own public members.
    ''' </summary>
    Private Event ReleaseMe(ByRef intGroup As _IDataGroup) Implements _IDataGroup.FreeMe


    ''' <summary>
    ''' Because the field is declared WithEvents, assigning a new group through SourceGroup unhooks
    ''' the handlers from the previous group and hooks them to the new one, so only the current
    ''' group's events are forwarded.
    ''' </summary>
    Private WithEvents m_objSrcGroup As _IDataGroup

    ''' <summary>
    ''' Views of the same object as m_objSrcGroup, refreshed together in the SourceGroup setter; the
    ''' members that read them fail until a group has been assigned.
    ''' </summary>
    Dim m_intSrcGroupObj As _IDataObject
    Dim m_intSrcGroupCBS As _IGroupCallbackSource

#Region "Public Data Items"
    ''' <summary>
    ''' The seven typed item references stay Nothing until MakeFromTemplate runs or a built group is
    ''' assigned. Until then, any ...Value property dereferences Nothing.
    ''' </summary>
    Dim m_var_top As IDataItem
    ''' <summary>
    ''' Returns the item object itself rather than its value, so callers can reach item-level
    ''' members; it is Nothing until the references are connected.
    ''' </summary>
    Public ReadOnly Property top() As _IDataItem
        Get
            Return m_var_top
        End Get
    End Property
    ''' <summary>
    ''' Passes eSource straight to the item's indexed Value, defaulting to dsStdOrder. The value is
    ''' stored in the wrapped group's own item, so a change made here is also visible through Items.
    ''' </summary>
    Public Property topValue(Optional eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
        Get
            topValue = m_var_top.Value(eSource)
        End Get
        Set(value As Double)
            m_var_top.Value(eSource) = value
        End Set
    End Property
    Dim m_var_bottom As IDataItem
    Public ReadOnly Property bottom() As _IDataItem
        Get
            Return m_var_bottom
        End Get
    End Property
    Public Property bottomValue(Optional eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
        Get
            bottomValue = m_var_bottom.Value(eSource)
        End Get
        Set(value As Double)
            m_var_bottom.Value(eSource) = value
        End Set
    End Property
    Dim m_var_Cut As IDataItem
    Public ReadOnly Property Cut() As _IDataItem
        Get
            Return m_var_Cut
        End Get
    End Property
    ''' <summary>
    ''' The template defines Cut as an enumeration whose codes are CInt of the BaffleCut members, so
    ''' a stored code maps directly back onto a BaffleCut member here.
    ''' </summary>
    Public Property CutValue(Optional eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As ExchangerPackage.BaffleCut
        Get
            CutValue = m_var_Cut.Value(eSource)
        End Get
        Set(value As ExchangerPackage.BaffleCut)
            m_var_Cut.Value(eSource) = value
        End Set
    End Property
    Dim m_var_OuterDiameter As IDataItem
    Public ReadOnly Property OuterDiameter() As _IDataItem
        Get
            Return m_var_OuterDiameter
        End Get
    End Property
    Public Property OuterDiameterValue(Optional eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
        Get
            OuterDiameterValue = m_var_OuterDiameter.Value(eSource)
        End Get
        Set(value As Double)
            m_var_OuterDiameter.Value(eSource) = value
        End Set
    End Property
    Dim m_var_BaffleType As IDataItem
    ''' <summary>
    ''' The property is named BaffleType_Renamed, but the item it returns is looked up under the key
    ''' "BaffleType"; its value accessor is BaffleTypeValue.
    ''' </summary>
    Public ReadOnly Property BaffleType_Renamed() As _IDataItem
        Get
            Return m_var_BaffleType
        End Get
    End Property
    Public Property BaffleTypeValue(Optional eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As ExchangerPackage.BaffleType
        Get
            BaffleTypeValue = m_var_BaffleType.Value(eSource)
        End Get
        Set(value As ExchangerPackage.BaffleType)
            m_var_BaffleType.Value(eSource) = value
        End Set
    End Property
    Dim m_var_TopRHDistance As IDataItem
    Public ReadOnly Property TopRHDistance() As _IDataItem
        Get
            Return m_var_TopRHDistance
        End Get
    End Property
    Public Property TopRHDistanceValue(Optional eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
        Get
            TopRHDistanceValue = m_var_TopRHDistance.Value(eSource)
        End Get
        Set(value As Double)
            m_var_TopRHDistance.Value(eSource) = value
        End Set
    End Property
    Dim m_var_BottomLHDistance As IDataItem
    Public ReadOnly Property BottomLHDistance() As _IDataItem
        Get
            Return m_var_BottomLHDistance
        End Get
    End Property
    Public Property BottomLHDistanceValue(Optional eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
        Get
            BottomLHDistanceValue = m_var_BottomLHDistance.Value(eSource)
        End Get
        Set(value As Double)
            m_var_BottomLHDistance.Value(eSource) = value
        End Set
    End Property
#End Region

#Region "Private methods and properties"
    ''' <summary>
    ''' Looks up each item by the same key that HorizontalBSPlateTempl passes to AddItem, so
    ''' renaming a key in the template must be matched here. It must run only after the wrapped
    ''' group has been built, which is why it is called after MakeFromTemplate and, in the
    ''' SourceGroup setter, only when Template is set.
    ''' </summary>
    Private Sub sb_ConnectSpecialRefs()
        m_var_top = m_objSrcGroup.Items.Item("top")
        m_var_bottom = m_objSrcGroup.Items.Item("bottom")
        m_var_Cut = m_objSrcGroup.Items.Item("Cut")
        m_var_OuterDiameter = m_objSrcGroup.Items.Item("OuterDiameter")
        m_var_BaffleType = m_objSrcGroup.Items.Item("BaffleType")
        m_var_TopRHDistance = m_objSrcGroup.Items.Item("TopRHDistance")
        m_var_BottomLHDistance = m_objSrcGroup.Items.Item("BottomLHDistance")

    End Sub


#End Region

#Region "_IDataGroup implementation"
    ''' <summary>
    ''' A built group (Template set) refreshes the typed item references. With an unbuilt group or
    ''' Nothing they keep pointing at the previous group's items until MakeFromTemplate runs again.
    ''' </summary>
    Public Property SourceGroup() As _IDataGroup Implements _IDGSpecialisation.SourceGroup
        Get
            Return m_objSrcGroup
        End Get
        Set(value As _IDataGroup)
            m_objSrcGroup = value
            ' CType of Nothing gives Nothing, so clearing SourceGroup also clears both views. A
            ' non-Nothing group that lacks either interface makes CType throw
            ' InvalidCastException, so any source must implement _IDataGroup, _IDataObject and
            ' _IGroupCallbackSource.
            m_intSrcGroupObj = CType(m_objSrcGroup, _IDataObject)
            m_intSrcGroupCBS = CType(m_objSrcGroup, _IGroupCallbackSource)
            ' AndAlso short-circuits, so Template is never read when the group is Nothing.
            If Not m_objSrcGroup Is Nothing AndAlso Not m_objSrcGroup.Template Is Nothing Then sb_ConnectSpecialRefs()
        End Set
    End Property

    Public Property RootGroup() As _IDataGroup Implements _IDataObject.RootGroup
        Get
            ' RootGroup and ParentGroup cast m_objSrcGroup on every call instead of using
            ' m_intSrcGroupObj; after SourceGroup is set, both refer to the same object.
            Return TryCast(m_objSrcGroup, _IDataObject).RootGroup
        End Get
        Set(value As _IDataGroup)
            TryCast(m_objSrcGroup, _IDataObject).RootGroup = value
        End Set
    End Property

    Public ReadOnly Property Items() As IDataItems Implements _IDataGroup.Items
        Get
            Return m_objSrcGroup.Items
        End Get
    End Property

    ''' <summary>
    ''' Write-only, so the parent data set can only be pushed down to the wrapped group;
    ''' ContainerDataSet is the member that reads a data set back.
    ''' </summary>
    Public WriteOnly Property ParentDataSet() As DataSet Implements _IDataGroup.ParentDataSet
        Set(value As DataSet)
            m_objSrcGroup.ParentDataSet = value
        End Set
    End Property

    Public Property ParentGroup() As _IDataGroup Implements _IDataObject.ParentGroup
        Get
            Return TryCast(m_objSrcGroup, _IDataObject).ParentGroup
        End Get
        Set(value As _IDataGroup)
            TryCast(m_objSrcGroup, _IDataObject).ParentGroup = value
        End Set
    End Property

    ''' <summary>
    ''' sGroupName has no declared type, so it is passed as Object to the wrapped group's
    ''' SubGroupList.
    ''' </summary>
    Public ReadOnly Property SubGroupList(sGroupName) As _IDataGroups Implements _IDataGroup.SubGroupList
        Get
            Return m_objSrcGroup.SubGroupList(sGroupName)
        End Get
    End Property

    Public ReadOnly Property SubGroups() As IDataGroups Implements _IDataGroup.SubGroups
        Get
            Return m_objSrcGroup.SubGroups
        End Get
    End Property

    Public Property Tag As Object Implements _IDataGroup.Tag
        Get
            Return m_objSrcGroup.Tag
        End Get
        Set(value As Object)
            m_objSrcGroup.Tag = value
        End Set
    End Property

    Public Property Template() As _IDataGroupTemplate Implements _IDataGroup.Template
        Get
            Return m_objSrcGroup.Template
        End Get
        Set(value As _IDataGroupTemplate)
            m_objSrcGroup.Template = value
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
        Set(value As String)
            m_intSrcGroupObj.ID = value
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

    Public Function CanCreateSubGroup(sGroupName As String) As Boolean Implements _IDataGroup.CanCreateSubGroup
        Return m_objSrcGroup.CanCreateSubGroup(sGroupName)
    End Function

    Public Function CanDeleteSubGroup(sGroupName As String) As Boolean Implements _IDataGroup.CanDeleteSubGroup
        Return m_objSrcGroup.CanDeleteSubGroup(sGroupName)
    End Function

    Public Function CreateSubGroup(sGroupName As String) As _IDataGroup Implements _IDataGroup.CreateSubGroup
        Return m_objSrcGroup.CreateSubGroup(sGroupName)
    End Function

    Public Sub DeleteSubGroup(sID As String) Implements _IDataGroup.DeleteSubGroup
        m_objSrcGroup.DeleteSubGroup(sID)
    End Sub

    Public Function FindObject(sID As String) As _IDataObject Implements _IDataGroup.FindObject
        Return m_objSrcGroup.FindObject(sID)
    End Function

    ''' <summary>
    ''' The wrapped group builds its items first, and only then are the typed references resolved.
    ''' In the reverse order they would stay bound to the previous group's items, or to Nothing.
    ''' </summary>
    Public Sub MakeFromTemplate(intTempl As _ITemplatePackage, sGroupName As String, sID As String, bTopLevel As Boolean) Implements _IDataGroup.MakeFromTemplate
        m_objSrcGroup.MakeFromTemplate(intTempl, sGroupName, sID, bTopLevel)
        sb_ConnectSpecialRefs()
    End Sub

    ''' <summary>
    ''' Only the wrapped group is freed; the typed item references and the views are not cleared
    ''' here.
    ''' </summary>
    Public Sub Free() Implements _IDataGroup.Free
        m_objSrcGroup.Free()
    End Sub

    Public Sub SetSubGroupCount(sGroupName As String, iCount As Integer) Implements _IDataGroup.SetSubGroupCount
        m_objSrcGroup.SetSubGroupCount(sGroupName, iCount)
    End Sub

    Public Sub Reset(Optional bDeep As Boolean = True) Implements _IDataGroup.Reset
        m_objSrcGroup.Reset(bDeep)
    End Sub

    Public Sub LoadXML(ByRef intElement As Xml.XmlElement) Implements _IDataObject.LoadXML
        m_intSrcGroupObj.LoadXML(intElement)
    End Sub

    Public Function MakeXMLContent(ByRef XMLDoc As Xml.XmlDocument) As Xml.XmlDocumentFragment Implements _IDataObject.MakeXMLContent
        Return m_intSrcGroupObj.MakeXMLContent(XMLDoc)
    End Function

    ''' <summary>
    ''' Handlers are registered directly on the wrapped group, so that group calls them itself and
    ''' this wrapper does not pass callbacks along.
    ''' </summary>
    Public Sub AddHandler_Renamed(intHandler As IGroupCallbackHandler, Optional bCheckForExisting As Boolean = False) Implements _IGroupCallbackSource.AddHandler_Renamed
        m_intSrcGroupCBS.AddHandler_Renamed(intHandler, bCheckForExisting)
    End Sub

    Public Sub RemoveHandler_Renamed(intHandler As IGroupCallbackHandler) Implements _IGroupCallbackSource.RemoveHandler_Renamed
        m_intSrcGroupCBS.RemoveHandler_Renamed(intHandler)
    End Sub

    ''' <summary>
    ''' Every argument is ByRef in both the handled event and the raised event, so a change a
    ''' subscriber of this object makes to an argument flows back to the variable the wrapped group
    ''' passed.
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
    ''' Forwarded through the private ReleaseMe event, which is what _IDataGroup.FreeMe subscribers
    ''' receive.
    ''' </summary>
    Private Sub m_objSrcGroup_FreeMe(ByRef intGroup As _IDataGroup) Handles m_objSrcGroup.FreeMe
        RaiseEvent ReleaseMe(intGroup)
    End Sub
#End Region

End Class
