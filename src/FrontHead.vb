''' <summary>
''' Presents a front-head data group by wrapping another _IDataGroup and forwarding each interface
''' member to it. On top of that it keeps a cached handle to the group's FrontHeadType item and
''' offers a typed accessor for its value. The SourceGroup setter stores one source object under
''' three fields, one per interface view, so SourceGroup must be assigned before any other member is
''' used. The item is looked up after MakeFromTemplate builds the source, or when a group that
''' already has a template is assigned. Sub-group and free events raised by the source are re-raised
''' here with their arguments unchanged.
''' </summary>
Public Class FrontHead
    Implements _FrontHead, _IDGSpecialisation, _IGroupCallbackSource, _IDataObject, _IDataGroup
    ''' <summary>
    ''' Declared WithEvents so the handlers at the end of the class receive the source's events;
    ''' reassigning it through SourceGroup unhooks the old source and hooks the new one.
    ''' </summary>
    Private WithEvents m_objSrcGroup As _IDataGroup
    ''' <summary>
    ''' Same object as m_objSrcGroup, held as its _IDataObject view; this field and the next are set
    ''' only in the SourceGroup setter.
    ''' </summary>
    Private m_intSrcGroupObj As _IDataObject
    Private m_intSrcGroupCBS As _IGroupCallbackSource
    ''' <summary>
    ''' Cached FrontHeadType item of the source group, filled by sb_ConnectSpecialRefs;
    ''' FrontHeadTypeValue reads and writes the value through it.
    ''' </summary>
    Private m_var_FrontHeadType As IDataItem

#Region "Eventpassing"

    Public Event CreatedSubGroup(ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup) Implements _IDataGroup.CreatedSubGroup
    Public Event DeletingSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletingSubGroup
    Public Event DeletedSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletedSubGroup
    ''' <summary>
    ''' Private, but it implements _IDataGroup.FreeMe, so callers holding this object as _IDataGroup
    ''' can still handle it; it is raised whenever the source raises FreeMe.
    ''' </summary>
    Private Event ReleaseMe(ByRef intGroup As _IDataGroup) Implements _IDataGroup.FreeMe

#End Region

#Region "_IDataObject"
    Public Property ID() As String Implements _IDataObject.ID
        Get
            Return m_intSrcGroupObj.ID
        End Get
        Set(sID As String)
            m_intSrcGroupObj.ID = sID
        End Set
    End Property

    Public Property RootGroup() As _IDataGroup Implements _IDataObject.RootGroup
        Get
            ' Reaches the source through a TryCast of the WithEvents field rather than
            ' m_intSrcGroupObj; both refer to the same object.
            Return TryCast(m_objSrcGroup, _IDataObject).RootGroup
        End Get
        Set(intGrp As _IDataGroup)
            TryCast(m_objSrcGroup, _IDataObject).RootGroup = intGrp
        End Set
    End Property
#End Region

#Region "_IDataGroup"
    Property Template As _IDataGroupTemplate Implements _IDataGroup.Template
        Get
            Return m_objSrcGroup.Template
        End Get
        Set(value As _IDataGroupTemplate)
            m_objSrcGroup.Template = value
        End Set
    End Property


    ''' <summary>
    ''' This stays Nothing until MakeFromTemplate has run or a built group is assigned to
    ''' SourceGroup, because only sb_ConnectSpecialRefs assigns it.
    ''' </summary>
    Public ReadOnly Property FrontHeadType As _IDataItem Implements _FrontHead.FrontHeadType
        Get
            Return m_var_FrontHeadType
        End Get
    End Property

    ''' <summary>
    ''' Not part of any interface. Reading converts the item value of the chosen data source
    ''' (dsStdOrder unless given) to the FrontHeadType enum with CType; writing stores the enum
    ''' value directly. It needs m_var_FrontHeadType to be set, as noted on FrontHeadType.
    ''' </summary>
    Public Property FrontHeadTypeValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As ExchangerPackage.FrontHeadType
        Get
            Return CType(m_var_FrontHeadType.Value(eSource), ExchangerPackage.FrontHeadType)
        End Get
        Set(ByVal Value As ExchangerPackage.FrontHeadType)
            m_var_FrontHeadType.Value(eSource) = Value
        End Set
    End Property

    Public Property SourceGroup As _IDataGroup Implements _IDGSpecialisation.SourceGroup
        Get
            Return m_objSrcGroup
        End Get
        Set(value As _IDataGroup)
            ' The WithEvents field is assigned first, which moves the event hookup; the two
            ' interface views are then taken from the same object, so all three fields stay in
            ' step.
            m_objSrcGroup = value
            m_intSrcGroupObj = m_objSrcGroup
            m_intSrcGroupCBS = m_objSrcGroup
            ' The item lookup runs only for a group that has a template; assigning Nothing or a
            ' group without a template skips it and leaves m_var_FrontHeadType as it was.
            If Not m_objSrcGroup Is Nothing AndAlso Not m_objSrcGroup.Template Is Nothing Then sb_ConnectSpecialRefs()
        End Set
    End Property


    ReadOnly Property Items As IDataItems Implements _IDataGroup.Items
        Get
            Return m_objSrcGroup.Items
        End Get
    End Property

    WriteOnly Property ParentDataSet As DataSet Implements _IDataGroup.ParentDataSet
        Set(value As DataSet)
            m_objSrcGroup.ParentDataSet = value
        End Set
    End Property

    Public Property ParentGroup As _IDataGroup Implements _IDataObject.ParentGroup
        Get
            Return TryCast(m_objSrcGroup, _IDataObject).ParentGroup
        End Get
        Set(intGroup As _IDataGroup)
            TryCast(m_objSrcGroup, _IDataObject).ParentGroup = intGroup
        End Set
    End Property

    Readonly Property SubGroupList(ByVal sGroupName As Object) As _IDataGroups Implements _IDataGroup.SubGroupList
        Get
            Return m_objSrcGroup.SubGroupList(sGroupName)
        End Get
    End Property

    ReadOnly Property SubGroups As IDataGroups Implements _IDataGroup.SubGroups
        Get
            Return m_objSrcGroup.SubGroups
        End Get
    End Property

    Public Property Tag() As Object Implements _IDataGroup.Tag
        Get
            Return m_objSrcGroup.Tag
        End Get
        Set(vTag As Object)
            m_objSrcGroup.Tag = vTag
        End Set
    End Property

#Region "move generic-code from specialization to _IDataGroup"

    ReadOnly Property ContainerDataSet As DataSet Implements _IDataObject.ContainerDataSet
        Get
            Return m_intSrcGroupObj.ContainerDataSet
        End Get
    End Property

    ReadOnly Property DisplayName As String Implements _IDataObject.DisplayName
        Get
            Return m_intSrcGroupObj.DisplayName
        End Get
    End Property

    ReadOnly Property ObjectName As String Implements _IDataObject.ObjectName
        Get
            Return m_intSrcGroupObj.ObjectName
        End Get
    End Property

    ReadOnly Property ObjectType As IDataItemDef.eDataObjectType Implements _IDataObject.ObjectType
        Get
            Return m_intSrcGroupObj.ObjectType
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Looks the item up by the same name FrontHeadTempl gives its only item definition.
    ''' </summary>
    Private Sub sb_ConnectSpecialRefs()
        m_var_FrontHeadType = m_objSrcGroup.Items("FrontHeadType")
    End Sub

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

    Public Sub MakeFromTemplate(intTempl As _ITemplatePackage, sGroupName As String, sID As String, bTopLevel As Boolean) Implements _IDataGroup.MakeFromTemplate
        ' The source must build its items from the template before sb_ConnectSpecialRefs can find
        ' FrontHeadType, so the lookup has to follow the build.
        m_objSrcGroup.MakeFromTemplate(intTempl, sGroupName, sID, bTopLevel)
        sb_ConnectSpecialRefs()
    End Sub

    Public Sub Free() Implements _IDataGroup.Free
        m_objSrcGroup.Free()
    End Sub

    Public Sub SetSubGroupCount(sGroupName As String, iCount As Integer) Implements _IDataGroup.SetSubGroupCount
        m_objSrcGroup.SetSubGroupCount(sGroupName, iCount)
    End Sub

    Public Sub Reset(Optional bDeep As Boolean = True) Implements _IDataGroup.Reset
        m_objSrcGroup.Reset(bDeep)
    End Sub
#End Region

#Region "_IDataObject"
    Public Sub LoadXML(ByRef intElement As Xml.XmlElement) Implements _IDataObject.LoadXML
        m_intSrcGroupObj.LoadXML(intElement)
    End Sub

    Public Function MakeXMLContent(ByRef XMLDoc As System.Xml.XmlDocument) As System.Xml.XmlDocumentFragment Implements _IDataObject.MakeXMLContent
        Return m_intSrcGroupObj.MakeXMLContent(XMLDoc)
    End Function
#End Region

#Region "_IGroupCallbackSource"
    ''' <summary>
    ''' Registration goes to the source group's callback source, so handlers attach to the source
    ''' itself, and RemoveHandler_Renamed removes them there too.
    ''' </summary>
    Public Sub AddHandler_Renamed(intHandler As IGroupCallbackHandler, Optional bCheckForExisting As Boolean = False) Implements _IGroupCallbackSource.AddHandler_Renamed
        m_intSrcGroupCBS.AddHandler_Renamed(intHandler, bCheckForExisting)
    End Sub

    Public Sub RemoveHandler_Renamed(intHandler As IGroupCallbackHandler) Implements _IGroupCallbackSource.RemoveHandler_Renamed
        m_intSrcGroupCBS.RemoveHandler_Renamed(intHandler)
    End Sub
#End Region

#Region "Eventpassing"
    ''' <summary>
    ''' Each handler below re-raises with the source's arguments untouched, so intParent is whatever
    ''' group the source reported, not this wrapper.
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
    ''' Re-raised as ReleaseMe, the private event bound to _IDataGroup.FreeMe.
    ''' </summary>
    Private Sub m_objSrcGroup_FreeMe(ByRef intGroup As _IDataGroup) Handles m_objSrcGroup.FreeMe
        RaiseEvent ReleaseMe(intGroup)
    End Sub
#End Region

End Class
