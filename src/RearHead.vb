' Wraps an existing data group and makes it behave as a RearHead, forwarding nearly every
' interface member and event to that inner group, while keeping a direct handle on its
' "RearHeadType" item. Setting SourceGroup stores the same object under three interface views, and
' connects the handle if the group already has a template. MakeFromTemplate connects it again
' after the group is built. Until one of those two paths has run, RearHeadType and
' RearHeadTypeValue have no item to work with. Events from the inner group reach listeners of the
' wrapper through the handlers at the end of the class.
Imports System.Xml

Public Class RearHead
    Implements _IDataGroup
    Implements _RearHead
    Implements _IDGSpecialisation
    Implements _IGroupCallbackSource
    Implements _IDataObject

    Public Event CreatedSubGroup(ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup) Implements _IDataGroup.CreatedSubGroup
    Public Event DeletingSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletingSubGroup
    Public Event DeletedSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletedSubGroup
    Public Event FreeMe(ByRef intGroup As _IDataGroup) Implements _IDataGroup.FreeMe

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below follow whichever group is assigned;
    ''' assigning a new group unhooks the handlers from the previous one.
    ''' </summary>
    Private WithEvents m_objSrcGroup As _IDataGroup

    ''' <summary>
    ''' These two fields point at the same object as m_objSrcGroup, viewed through other interfaces;
    ''' the SourceGroup setter converts to them, so the source group must implement both.
    ''' </summary>
    Private m_intSrcGroupObj As _IDataObject
    Private m_intSrcGroupCBS As _IGroupCallbackSource

    'Special Class references
    Dim m_var_RearHeadType As IDataItem


    Public ReadOnly Property RearHeadType() As _IDataItem Implements _RearHead.RearHeadType
      Get
        RearHeadType = m_var_RearHeadType
      End Get
    End Property

    ''' <summary>
    ''' Reads and writes through the item's Value for the chosen data source, which defaults to
    ''' dsStdOrder; the item must already be connected.
    ''' </summary>
    Property RearHeadTypeValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As ExchangerPackage.RearHeadType
      Get
        RearHeadTypeValue = m_var_RearHeadType.Value(eSource)
      End Get
      Set(ByVal Value As ExchangerPackage.RearHeadType)
        m_var_RearHeadType.Value(eSource) = Value
      End Set
    End Property

    Public Property SourceGroup() As _IDataGroup Implements _IDGSpecialisation.SourceGroup
      Get
        SourceGroup = m_objSrcGroup
      End Get
      Set(ByVal intSrc As _IDataGroup)
        ' The WithEvents field is assigned first so event forwarding follows the new group before
        ' the other two views are refreshed from it.
        m_objSrcGroup = intSrc
        m_intSrcGroupObj = m_objSrcGroup
        m_intSrcGroupCBS = m_objSrcGroup
        ' Connection is skipped for a missing group or one without a template, so the special
        ' reference is only looked up when those are in place.
        If Not m_objSrcGroup Is Nothing AndAlso Not m_objSrcGroup.Template Is Nothing Then sb_ConnectSpecialRefs()
      End Set
    End Property
    Public Property RootGroup() As _IDataGroup Implements _IDataObject.RootGroup
      Get
        ' Relies on the source group also implementing _IDataObject, since TryCast gives Nothing
        ' otherwise.
        RootGroup = TryCast(m_objSrcGroup, _IDataObject).RootGroup
      End Get
      Set(ByVal Value As _IDataGroup)
        TryCast(m_objSrcGroup, _IDataObject).RootGroup = Value
      End Set
    End Property
    Public ReadOnly Property Items() As IDataItems Implements _IDataGroup.Items
      Get
        Items = m_objSrcGroup.Items
      End Get
    End Property
    ''' <summary>
    ''' Write-only here, so the set is only passed on to the inner group and never read back through
    ''' this wrapper.
    ''' </summary>
    Public WriteOnly Property ParentDataSet() As DataSet Implements _IDataGroup.ParentDataSet
      Set(ByVal intSet As DataSet)
        m_objSrcGroup.ParentDataSet = intSet
      End Set
    End Property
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
        ' Members from here on use the _IDataObject view stored by the SourceGroup setter rather
        ' than m_objSrcGroup.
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
      Set(ByVal sID As String)
        m_intSrcGroupObj.ID = sID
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
      'put as many special references here for direct access - useful for restricted item list tabs
      m_var_RearHeadType = DirectCast(m_objSrcGroup.Items.Item("RearHeadType"), IDataItem)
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
      m_objSrcGroup.MakeFromTemplate(intTempl, sGroupName, sID, bTopLevel)
      ' The inner group only has its items after MakeFromTemplate, so the special reference is
      ' connected again here.
      sb_ConnectSpecialRefs()
    End Sub
    Public Sub Free() Implements _IDataGroup.Free
      ' Only the inner group is freed; the fields of this wrapper still refer to it afterwards.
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
    Public Sub AddHandler_Renamed(ByVal intHandler As IGroupCallbackHandler, Optional ByVal bCheckForExisting As Boolean = False) Implements _IGroupCallbackSource.AddHandler_Renamed
      ' Handlers are registered on the inner group, so callbacks come from it, not from this
      ' wrapper.
      m_intSrcGroupCBS.AddHandler_Renamed(intHandler, bCheckForExisting)
    End Sub
    Public Sub RemoveHandler_Renamed(ByVal intHandler As IGroupCallbackHandler) Implements _IGroupCallbackSource.RemoveHandler_Renamed
      m_intSrcGroupCBS.RemoveHandler_Renamed(intHandler)
    End Sub

    'Pass through to any wrapper object events
    Private Sub m_objSrcGroup_CreatedSubGroup(ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup) Handles m_objSrcGroup.CreatedSubGroup
      ' The same ByRef arguments are handed on, so listeners of the wrapper get the inner group's
      ' parent reference, not this wrapper.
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
