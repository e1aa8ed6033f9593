
''' <summary>
''' HXShell wraps another data group and hands almost every group, object and callback-source call
''' straight to it, so the wrapper and the wrapped group behave as one node. On top of that it gives
''' typed access to five named items and to the "Nozzle" subgroup set. Those references are cached
''' by sb_ConnectSpecialRefs, which runs after MakeFromTemplate or when SourceGroup is set to a
''' group that already has a template. Until one of those happens, the typed properties return
''' Nothing and their Value accessors throw. Events from the wrapped group are raised again from the
''' wrapper, so subscribers on either object see the same notifications.
''' </summary>
Public Class HXShell
    Implements _HXShell, _IDGSpecialisation, _IGroupCallbackSource, _IDataObject, _IDataGroup

    Public Event CreatedSubGroup As _IDataGroup.CreatedSubGroupEventHandler Implements _IDataGroup.CreatedSubGroup
    Public Event DeletingSubGroup As _IDataGroup.DeletingSubGroupEventHandler Implements _IDataGroup.DeletingSubGroup
    Public Event DeletedSubGroup As _IDataGroup.DeletedSubGroupEventHandler Implements _IDataGroup.DeletedSubGroup
    Private Event ReleaseMe As _IDataGroup.FreeMeEventHandler Implements _IDataGroup.FreeMe

    ''' <summary>
    ''' Declared WithEvents so the handlers at the end of the class attach to whatever group is
    ''' assigned here. Reassigning the field in the SourceGroup setter moves those handlers to the
    ''' new group.
    ''' </summary>
    Private WithEvents m_objSrcGroup As _IDataGroup
    ''' <summary>
    ''' Holds the same object as m_objSrcGroup, seen through a second interface. The SourceGroup
    ''' setter assigns it at the same time as the group.
    ''' </summary>
    Private m_intSrcGroupObj As _IDataObject
    ''' <summary>
    ''' Same object again, used only to forward callback-handler registration.
    ''' </summary>
    Private m_intSrcGroupCBS As _IGroupCallbackSource

    ''' <summary>
    ''' These five item references and the nozzle set stay Nothing until sb_ConnectSpecialRefs fills
    ''' them from the source group's items.
    ''' </summary>
    Private m_var_internalDiameter As IDataItem
    Private m_var_wallThickness As IDataItem
    Private m_var_shellType As IDataItem
    Private m_var_kettleLargeShellDiameter As IDataItem
    Private m_var_kettleLargeShellThickness As IDataItem
    Private m_grpset_Nozzle As Nozzles

    Public ReadOnly Property internalDiameter() As _IDataItem Implements _HXShell.internalDiameter
        Get
            Return m_var_internalDiameter
        End Get
    End Property

    ''' <summary>
    ''' eSource chooses which stored value of the item is read or written, defaulting to dsStdOrder.
    ''' CDbl turns an unset (Nothing) value into 0 and throws if the stored object cannot convert.
    ''' </summary>
    Public Property internalDiameterValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
        Get
            Return CDbl(m_var_internalDiameter.Value(eSource))
        End Get
        Set(ByVal Value As Double)
            m_var_internalDiameter.Value(eSource) = Value
        End Set
    End Property

    Public ReadOnly Property wallThickness() As _IDataItem Implements _HXShell.wallThickness
        Get
            Return m_var_wallThickness
        End Get
    End Property

    Public Property wallThicknessValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double Implements _HXShell.wallThicknessValue
        Get
            Return CDbl(m_var_wallThickness.Value(eSource))
        End Get
        Set(ByVal Value As Double)
            m_var_wallThickness.Value(eSource) = Value
        End Set
    End Property

    Public ReadOnly Property shellType() As _IDataItem Implements _HXShell.shellType
        Get
            Return m_var_shellType
        End Get
    End Property

    Public Property shellTypeValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As ExchangerPackage.shellType Implements _HXShell.shellTypeValue
        Get
            ' The stored object is converted to the enum without a range check, so a number
            ' outside the defined members passes through unchanged.
            Return CType(m_var_shellType.Value(eSource), ExchangerPackage.shellType)
        End Get
        Set(ByVal Value As ExchangerPackage.shellType)
            m_var_shellType.Value(eSource) = Value
        End Set
    End Property

    Public ReadOnly Property kettleLargeShellDiameter() As _IDataItem Implements _HXShell.kettleLargeShellDiameter
        Get
            Return m_var_kettleLargeShellDiameter
        End Get
    End Property

    Public Property kettleLargeShellDiameterValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double Implements _HXShell.kettleLargeShellDiameterValue
        Get
            Return CDbl(m_var_kettleLargeShellDiameter.Value(eSource))
        End Get
        Set(ByVal Value As Double)
            m_var_kettleLargeShellDiameter.Value(eSource) = Value
        End Set
    End Property

    Public ReadOnly Property kettleLargeShellThickness() As _IDataItem Implements _HXShell.kettleLargeShellThickness
        Get
            Return m_var_kettleLargeShellThickness
        End Get
    End Property

    Public Property kettleLargeShellThicknessValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double Implements _HXShell.kettleLargeShellThicknessValue
        Get
            Return CDbl(m_var_kettleLargeShellThickness.Value(eSource))
        End Get
        Set(ByVal Value As Double)
            m_var_kettleLargeShellThickness.Value(eSource) = Value
        End Set
    End Property

    Public ReadOnly Property Nozzle() As _Nozzles Implements _HXShell.Nozzle
        Get
            Return m_grpset_Nozzle
        End Get
    End Property

    ''' <summary>
    ''' Setting a built group (Template set) refreshes the cached item references; for an unbuilt
    ''' group only MakeFromTemplate does that.
    ''' </summary>
    Public Property SourceGroup() As _IDataGroup Implements _IDGSpecialisation.SourceGroup
        Get
            Return m_objSrcGroup
        End Get
        Set(ByVal value As _IDataGroup)
            ' The two interface views below are recast from the new group, so all three fields
            ' always refer to one object. Assigning Nothing clears all three.
            m_objSrcGroup = value
            ' CType throws InvalidCastException if the group does not implement _IDataObject,
            ' leaving m_objSrcGroup already replaced.
            m_intSrcGroupObj = CType(m_objSrcGroup, _IDataObject)
            m_intSrcGroupCBS = CType(m_objSrcGroup, _IGroupCallbackSource)
            ' AndAlso stops before .Template when the group is Nothing. When the refresh is
            ' skipped, the cached item fields keep whatever they referenced before.
            If Not m_objSrcGroup Is Nothing AndAlso Not m_objSrcGroup.Template Is Nothing Then sb_ConnectSpecialRefs()
        End Set
    End Property

    Public Property RootGroup() As _IDataGroup Implements _IDataObject.RootGroup
        Get
            ' TryCast yields Nothing for a group without _IDataObject, so this line then throws
            ' NullReferenceException rather than returning Nothing. The setter below behaves the
            ' same way.
            Return TryCast(m_objSrcGroup, _IDataObject).RootGroup
        End Get
        Set(ByVal value As _IDataGroup)
            TryCast(m_objSrcGroup, _IDataObject).RootGroup = value
        End Set
    End Property

    Public ReadOnly Property Items() As IDataItems Implements _IDataGroup.Items
        Get
            Return m_objSrcGroup.Items
        End Get
    End Property

    Public WriteOnly Property ParentDataSet() As DataSet Implements _IDataGroup.ParentDataSet
        Set(ByVal value As DataSet)
            m_objSrcGroup.ParentDataSet = value
        End Set
    End Property

    Public Property ParentGroup() As _IDataGroup Implements _IDataObject.ParentGroup
        Get
            Return TryCast(m_objSrcGroup, _IDataObject).ParentGroup
        End Get
        Set(ByVal value As _IDataGroup)
            TryCast(m_objSrcGroup, _IDataObject).ParentGroup = value
        End Set
    End Property

    Public ReadOnly Property SubGroupList(ByVal sGroupName As Object) As _IDataGroups Implements _IDataGroup.SubGroupList
        Get
            ' Uses the wrapped group's default indexed property, the same lookup
            ' sb_ConnectSpecialRefs uses to fetch the "Nozzle" set.
            Return m_objSrcGroup(sGroupName)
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
        Set(ByVal value As Object)
            m_objSrcGroup.Tag = value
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
        Set(ByVal value As String)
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

    Private Sub sb_ConnectSpecialRefs()
        ' Items are looked up by these exact name strings, so a renamed template item must be
        ' renamed here too. The casts throw if an entry is not an IDataItem.
        m_var_internalDiameter = CType(m_objSrcGroup.Items("internalDiameter"), IDataItem)
        m_var_wallThickness = CType(m_objSrcGroup.Items("wallThickness"), IDataItem)
        m_var_shellType = CType(m_objSrcGroup.Items("shellType"), IDataItem)
        m_var_kettleLargeShellDiameter = CType(m_objSrcGroup.Items("kettleLargeShellDiameter"), IDataItem)
        m_var_kettleLargeShellThickness = CType(m_objSrcGroup.Items("kettleLargeShellThickness"), IDataItem)
        ' The subgroup list named "Nozzle" must be a Nozzles instance, or CType throws
        ' InvalidCastException.
        m_grpset_Nozzle = CType(m_objSrcGroup("Nozzle"), Nozzles)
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
        Return m_objSrcGroup.FindObject(sID)
    End Function

    Public Sub MakeFromTemplate(ByVal intTempl As _ITemplatePackage, ByVal sGroupName As String, ByVal sID As String, ByVal bTopLevel As Boolean) Implements _IDataGroup.MakeFromTemplate
        ' The wrapped group builds its items and subgroups from the template first. The references
        ' can only be cached after that.
        m_objSrcGroup.MakeFromTemplate(intTempl, sGroupName, sID, bTopLevel)
        ' Without this call, the typed properties would keep stale or Nothing references after a
        ' rebuild.
        sb_ConnectSpecialRefs()
    End Sub

    Public Sub Free() Implements _IDataGroup.Free
        ' Only the wrapped group is freed. Any FreeMe it raises reaches this wrapper's subscribers
        ' through the handler at the end of the class.
        m_objSrcGroup.Free()
    End Sub

    ''' <summary>
    ''' Forwarded as is; the wrapped group decides how the named subgroup list grows or shrinks to
    ''' iCount.
    ''' </summary>
    Public Sub SetSubGroupCount(ByVal sGroupName As String, ByVal iCount As Integer) Implements _IDataGroup.SetSubGroupCount
        m_objSrcGroup.SetSubGroupCount(sGroupName, iCount)
    End Sub

    Public Sub Reset(Optional ByVal bDeep As Boolean = True) Implements _IDataGroup.Reset
        ' bDeep defaults to True here and is passed through unchanged.
        m_objSrcGroup.Reset(bDeep)
    End Sub

    Public Sub LoadXML(ByRef intElement As System.Xml.XmlElement) Implements _IDataObject.LoadXML
        ' Loading replaces content in the wrapped group, but the cached item references are not
        ' refreshed here.
        m_intSrcGroupObj.LoadXML(intElement)
    End Sub

    Public Function MakeXMLContent(ByRef XMLDoc As System.Xml.XmlDocument) As System.Xml.XmlDocumentFragment Implements _IDataObject.MakeXMLContent
        Return m_intSrcGroupObj.MakeXMLContent(XMLDoc)
    End Function

    ''' <summary>
    ''' Handlers are registered on the wrapped group, not on this wrapper. bCheckForExisting is
    ''' passed through to control duplicate registration.
    ''' </summary>
    Public Sub AddHandler_Renamed(ByVal intHandler As IGroupCallbackHandler, Optional ByVal bCheckForExisting As Boolean = False) Implements _IGroupCallbackSource.AddHandler_Renamed
        m_intSrcGroupCBS.AddHandler_Renamed(intHandler, bCheckForExisting)
    End Sub

    Public Sub RemoveHandler_Renamed(ByVal intHandler As IGroupCallbackHandler) Implements _IGroupCallbackSource.RemoveHandler_Renamed
        m_intSrcGroupCBS.RemoveHandler_Renamed(intHandler)
    End Sub

    ''' <summary>
    ''' Arguments are passed through unchanged, so handlers receive the parent reference supplied by
    ''' the wrapped group.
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
    ''' Raised under the private name ReleaseMe, which implements _IDataGroup.FreeMe, so subscribers
    ''' reach it only through the interface.
    ''' </summary>
    Private Sub m_objSrcGroup_FreeMe(ByRef intGroup As _IDataGroup) Handles m_objSrcGroup.FreeMe
        RaiseEvent ReleaseMe(intGroup)
    End Sub
End Class
