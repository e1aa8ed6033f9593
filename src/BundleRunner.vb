
''' <summary>
''' Typed view over a generic data group. Every member forwards to the source group, so SourceGroup
''' must be set before any other member is used. The typed item properties stay Nothing until
''' MakeFromTemplate has run or a built group is assigned.
''' </summary>
Public Class BundleRunner
    Implements _BundleRunner, _IDGSpecialisation, _IGroupCallbackSource, _IDataObject, _IDataGroup

    ''' <summary>
    ''' Held WithEvents so the source group's subgroup and free events reach the handlers at the end
    ''' of the class; assigning a new group through SourceGroup moves those subscriptions to it.
    ''' </summary>
    Private WithEvents m_objSrcGroup As _IDataGroup
    ''' <summary>
    ''' The same object as m_objSrcGroup, seen through _IDataObject; the SourceGroup setter fills it
    ''' so the ID, name and XML members can call through it directly.
    ''' </summary>
    Private m_intSrcGroupObj As _IDataObject
    ''' <summary>
    ''' The same object again, seen as a callback source; the handler add and remove members forward
    ''' through it.
    ''' </summary>
    Private m_intSrcGroupCBS As _IGroupCallbackSource

    Public Event CreatedSubGroup(ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup) Implements _IDataGroup.CreatedSubGroup
    Public Event DeletingSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletingSubGroup
    Public Event DeletedSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletedSubGroup
    ''' <summary>
    ''' Private, but it implements FreeMe, so callers can only subscribe to it through the
    ''' _IDataGroup interface.
    ''' </summary>
    Private Event ReleaseMe(ByRef intGroup As _IDataGroup) Implements _IDataGroup.FreeMe

    ''' <summary>
    ''' Binds the typed fields to the source group's items by the keys that BundleRunnerTempl
    ''' registers. Renaming a key in the template breaks the lookup here. This runs from
    ''' MakeFromTemplate and on assigning a built SourceGroup; an unbuilt group or Nothing leaves
    ''' the fields pointing at whatever they were bound to before.
    ''' </summary>
    Private Sub sb_ConnectSpecialRefs()
        ' Each key must equal the key passed to AddItem in BundleRunnerTempl, for example
        ' "RunnerType", or the lookup finds a different item or none.
        m_var_RunnerType = m_objSrcGroup.Items("RunnerType")
        m_var_thickness = m_objSrcGroup.Items("thickness")
        m_var_width = m_objSrcGroup.Items("width")
        m_var_degreesFromVertical = m_objSrcGroup.Items("degreesFromVertical")
        ' The list is indexed from 1, and the template fixes the CentrePosition count at exactly
        ' one, so once the group is built index 1 is that single subgroup; the stored group must
        ' be a CentrePosition instance to fit this field.
        m_grp_CentrePosition = m_objSrcGroup.SubGroupList("CentrePosition")(1)
    End Sub

    Private m_var_RunnerType As IDataItem
    Public ReadOnly Property RunnerType() As _IDataItem Implements _BundleRunner.RunnerType
        Get
            Return m_var_RunnerType
        End Get
    End Property

    ''' <summary>
    ''' Unlike the three Double value properties, this one carries no Implements clause, so it is
    ''' reachable only through the class type. The item stores the enumeration as an integer; the
    ''' template registers it with CInt of these same enum members, so CType maps a stored number
    ''' back to the matching BundleRunnerType.
    ''' </summary>
    Public Property RunnerTypeValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As ExchangerPackage.BundleRunnerType
        Get
            Return CType(m_var_RunnerType.Value(eSource), ExchangerPackage.BundleRunnerType)
        End Get
        Set(ByVal Value As ExchangerPackage.BundleRunnerType)
            m_var_RunnerType.Value(eSource) = Value
        End Set
    End Property

    Private m_var_thickness As IDataItem
    Public ReadOnly Property thickness() As _IDataItem Implements _BundleRunner.thickness
        Get
            Return m_var_thickness
        End Get
    End Property

    ''' <summary>
    ''' eSource selects which data source of the item is read or written, dsStdOrder by default. The
    ''' template declares the item as dotSingle, and the getter converts the stored value to Double;
    ''' if Value returns Nothing, CType yields 0.0.
    ''' </summary>
    Public Property thicknessValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double Implements _BundleRunner.thicknessValue
        Get
            Return CType(m_var_thickness.Value(eSource), Double)
        End Get
        Set(ByVal Value As Double)
            m_var_thickness.Value(eSource) = Value
        End Set
    End Property

    Private m_var_width As IDataItem
    Public ReadOnly Property width() As _IDataItem Implements _BundleRunner.width
        Get
            Return m_var_width
        End Get
    End Property

    Public Property widthValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double Implements _BundleRunner.widthValue
        Get
            Return CType(m_var_width.Value(eSource), Double)
        End Get
        Set(ByVal Value As Double)
            m_var_width.Value(eSource) = Value
        End Set
    End Property

    Private m_var_degreesFromVertical As IDataItem
    Public ReadOnly Property degreesFromVertical() As _IDataItem Implements _BundleRunner.degreesFromVertical
        Get
            Return m_var_degreesFromVertical
        End Get
    End Property

    Public Property degreesFromVerticalValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double Implements _BundleRunner.degreesFromVerticalValue
        Get
            Return CType(m_var_degreesFromVertical.Value(eSource), Double)
        End Get
        Set(ByVal Value As Double)
            m_var_degreesFromVertical.Value(eSource) = Value
        End Set
    End Property

    ''' <summary>
    ''' Typed as the concrete CentrePosition class, while the property exposes only the
    ''' _CentrePosition interface.
    ''' </summary>
    Private m_grp_CentrePosition As CentrePosition
    Public ReadOnly Property CentrePosition() As _CentrePosition Implements _BundleRunner.CentrePosition
        Get
            Return m_grp_CentrePosition
        End Get
    End Property

    ''' <summary>
    ''' Goes through a TryCast of the source group rather than the cached m_intSrcGroupObj; both
    ''' refer to the same object.
    ''' </summary>
    Public Property RootGroup() As _IDataGroup Implements _IDataObject.RootGroup
        Get
            Return TryCast(m_objSrcGroup, _IDataObject).RootGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            TryCast(m_objSrcGroup, _IDataObject).RootGroup = Value
        End Set
    End Property

    Public Property SourceGroup() As _IDataGroup Implements _IDGSpecialisation.SourceGroup
        Get
            Return m_objSrcGroup
        End Get
        Set(ByVal RHS As _IDataGroup)
            ' Assigning the WithEvents field first moves the event subscriptions before the cached
            ' interface views are refreshed from it.
            m_objSrcGroup = RHS
            m_intSrcGroupObj = m_objSrcGroup
            m_intSrcGroupCBS = m_objSrcGroup
            ' A source group with a Template is taken as already built, so its items exist and can
            ' be bound now. An unbuilt group is bound later by MakeFromTemplate. Nothing clears
            ' the cached views, but the typed fields keep their old bindings.
            If Not m_objSrcGroup Is Nothing AndAlso Not m_objSrcGroup.Template Is Nothing Then sb_ConnectSpecialRefs()
        End Set
    End Property

    Public ReadOnly Property Items() As IDataItems Implements _IDataGroup.Items
        Get
            Return m_objSrcGroup.Items
        End Get
    End Property

    ''' <summary>
    ''' Write-only: the parent data set can be handed to the source but not read back here.
    ''' </summary>
    Public WriteOnly Property ParentDataSet() As DataSet Implements _IDataGroup.ParentDataSet
        Set(ByVal Value As DataSet)
            m_objSrcGroup.ParentDataSet = Value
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

    Public ReadOnly Property SubGroupList(ByVal sGroupName As Object) As _IDataGroups Implements _IDataGroup.SubGroupList
        Get
            Return m_objSrcGroup.SubGroupList(sGroupName)
        End Get
    End Property

    Public ReadOnly Property SubGroups() As IDataGroups Implements _IDataGroup.SubGroups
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
    ''' This and the following subgroup members defer entirely to the source, including any count
    ''' limits its template sets, such as the one-to-one limit on CentrePosition.
    ''' </summary>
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
    ''' <summary>
    ''' The source group must be built first, because sb_ConnectSpecialRefs looks up items and the
    ''' CentrePosition subgroup that only exist once the template has been applied; reversing the
    ''' two calls would bind to missing entries.
    ''' </summary>
    Public Sub MakeFromTemplate(ByVal intTempl As _ITemplatePackage, ByVal sGroupName As String, ByVal sID As String, ByVal bTopLevel As Boolean) Implements _IDataGroup.MakeFromTemplate
        m_objSrcGroup.MakeFromTemplate(intTempl, sGroupName, sID, bTopLevel)
        sb_ConnectSpecialRefs()
    End Sub

    ''' <summary>
    ''' The typed fields still reference the source's items after this call; the source's FreeMe, if
    ''' raised, comes back out through ReleaseMe.
    ''' </summary>
    Public Sub Free() Implements _IDataGroup.Free
        m_objSrcGroup.Free()
    End Sub

    Public Sub SetSubGroupCount(ByVal sGroupName As String, ByVal iCount As Integer) Implements _IDataGroup.SetSubGroupCount
        m_objSrcGroup.SetSubGroupCount(sGroupName, iCount)
    End Sub

    ''' <summary>
    ''' Deep by default, so the whole subtree of the source group is reset unless False is passed.
    ''' </summary>
    Public Sub Reset(Optional bDeep As Boolean = True) Implements _IDataGroup.Reset
        m_objSrcGroup.Reset(bDeep)
    End Sub

    ''' <summary>
    ''' XML loading and saving run through the cached _IDataObject view of the source group.
    ''' </summary>
    Public Sub LoadXML(ByRef intElement As System.Xml.XmlElement) Implements _IDataObject.LoadXML
        m_intSrcGroupObj.LoadXML(intElement)
    End Sub

    Public Function MakeXMLContent(ByRef XMLDoc As System.Xml.XmlDocument) As System.Xml.XmlDocumentFragment Implements _IDataObject.MakeXMLContent
        Return m_intSrcGroupObj.MakeXMLContent(XMLDoc)
    End Function

    ''' <summary>
    ''' Handlers are registered on the source group itself, so callbacks originate from the source
    ''' rather than from this wrapper.
    ''' </summary>
    Public Sub AddHandler_Renamed(ByVal intHandler As IGroupCallbackHandler, Optional ByVal bCheckForExisting As Boolean = False) Implements _IGroupCallbackSource.AddHandler_Renamed
        m_intSrcGroupCBS.AddHandler_Renamed(intHandler, bCheckForExisting)
    End Sub

    Public Sub RemoveHandler_Renamed(ByVal intHandler As IGroupCallbackHandler) Implements _IGroupCallbackSource.RemoveHandler_Renamed
        m_intSrcGroupCBS.RemoveHandler_Renamed(intHandler)
    End Sub

    ''' <summary>
    ''' The arguments are passed on unchanged and ByRef, so a subscriber that alters them changes
    ''' the values seen by the source group's own RaiseEvent.
    ''' </summary>
    Private Sub m_objSrcGroup_CreatedSubGroup(ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup) Handles m_objSrcGroup.CreatedSubGroup
        RaiseEvent CreatedSubGroup(intParent, intNewGroup)
    End Sub

    Private Sub m_objSrcGroup_DeletedSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Handles m_objSrcGroup.DeletedSubGroup
        RaiseEvent DeletedSubGroup(intParent, sSubGroupID)
    End Sub

    ''' <summary>
    ''' Raised before the source deletes the subgroup; DeletedSubGroup follows once the deletion is
    ''' done.
    ''' </summary>
    Private Sub m_objSrcGroup_DeletingSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Handles m_objSrcGroup.DeletingSubGroup
        RaiseEvent DeletingSubGroup(intParent, sSubGroupID)
    End Sub

    ''' <summary>
    ''' The source's FreeMe is re-raised as ReleaseMe, which outside code sees as this object's
    ''' FreeMe.
    ''' </summary>
    Private Sub m_objSrcGroup_FreeMe(ByRef intGroup As _IDataGroup) Handles m_objSrcGroup.FreeMe
        RaiseEvent ReleaseMe(intGroup)
    End Sub


End Class
