' Presents a pass region as a typed view over a separate data group. Every data, XML, subgroup and
' callback member forwards to the group held in SourceGroup, and the subgroup events that group
' raises are raised again from this object. The source must be assigned first. It must then be
' built through MakeFromTemplate, or already carry a Template, before the six named items and the
' TubeLine subgroup set can be looked up and cached. The typed properties read and write through
' those cached references, while the generic members go to the current source group.
Imports System.Xml

Public Class PassRegion
    Implements _PassRegion
    Implements _IDGSpecialisation
    Implements _IGroupCallbackSource
    Implements _IDataObject
    Implements _IDataGroup

    ''' <summary>
    ''' Declared WithEvents, so assigning a new group here unhooks the four Handles procedures below
    ''' from the old group and hooks them to the new one. While it is Nothing, no subgroup events
    ''' are forwarded.
    ''' </summary>
    Private WithEvents m_objSrcGroup As _IDataGroup


    ''' <summary>
    ''' A second view of the source group, used by the XML, ID and name members. It is set only in
    ''' the SourceGroup setter.
    ''' </summary>
    Private m_intSrcGroupObj As _IDataObject
    ''' <summary>
    ''' Used only by AddHandler_Renamed and RemoveHandler_Renamed.
    ''' </summary>
    Private m_intSrcGroupCBS As _IGroupCallbackSource

    ''/// References to special members
    Private m_var_nBlankedTubes As IDataItem
    ''' <summary>
    ''' Each of these fields backs one pair of properties below. The bare property returns the item
    ''' itself, and the matching ...Value property reads or writes that item's value for a chosen
    ''' data source.
    ''' </summary>
    Private m_var_passNumber As IDataItem
    Private m_var_xMin As IDataItem
    Private m_var_xMax As IDataItem
    Private m_var_yMin As IDataItem
    Private m_var_yMax As IDataItem

    ''' <summary>
    ''' This and the item fields above stay Nothing until MakeFromTemplate has run or a built group
    ''' is assigned. Until then, the typed properties return Nothing and the Value properties fail.
    ''' </summary>
    Private m_grpset_TubeLine As TubeLines

    Public Event CreatedSubGroup(ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup) Implements _IDataGroup.CreatedSubGroup
    Public Event DeletingSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletingSubGroup
    Public Event DeletedSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletedSubGroup
    Private Event ReleaseMe(ByRef intGroup As _IDataGroup) Implements _IDataGroup.FreeMe

#Region " Local flow functions "

    ReadOnly Property nBlankedTubes() As _IDataItem Implements _PassRegion.nBlankedTubes
        Get
            Return m_var_nBlankedTubes
        End Get
    End Property
    ''' <summary>
    ''' eSource defaults to dsStdOrder. The item's value is converted to Integer when read and
    ''' passed on unchanged when written.
    ''' </summary>
    Public Property nBlankedTubesValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Integer
        Get
            Return m_var_nBlankedTubes.Value(eSource)
        End Get
        Set(ByVal Value As Integer)
            m_var_nBlankedTubes.Value(eSource) = Value
        End Set
    End Property


    ReadOnly Property passNumber() As _IDataItem Implements _PassRegion.passNumber
        Get
            Return m_var_passNumber
        End Get
    End Property
    Public Property passNumberValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Integer Implements _PassRegion.passNumberValue
        Get
            Return m_var_passNumber.Value(eSource)
        End Get
        Set(ByVal Value As Integer)
            m_var_passNumber.Value(eSource) = Value
        End Set
    End Property


    ReadOnly Property xMin() As _IDataItem Implements _PassRegion.xMin
        Get
            Return m_var_xMin
        End Get
    End Property
    ''' <summary>
    ''' xMin through yMax are exposed as Double here, while PassRegionTempl declares them as
    ''' dotSingle items.
    ''' </summary>
    Public Property xMinValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double Implements _PassRegion.xMinValue
        Get
            Return m_var_xMin.Value(eSource)
        End Get
        Set(ByVal Value As Double)
            m_var_xMin.Value(eSource) = Value
        End Set
    End Property


    ReadOnly Property xMax() As _IDataItem Implements _PassRegion.xMax
        Get
            Return m_var_xMax
        End Get
    End Property
    Public Property xMaxValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double Implements _PassRegion.xMaxValue
        Get
            Return m_var_xMax.Value(eSource)
        End Get
        Set(ByVal Value As Double)
            m_var_xMax.Value(eSource) = Value
        End Set
    End Property


    ReadOnly Property yMin() As _IDataItem Implements _PassRegion.yMin
        Get
            Return m_var_yMin
        End Get
    End Property
    Public Property yMinValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double Implements _PassRegion.yMinValue
        Get
            Return m_var_yMin.Value(eSource)
        End Get
        Set(ByVal Value As Double)
            m_var_yMin.Value(eSource) = Value
        End Set
    End Property


    ReadOnly Property yMax() As _IDataItem Implements _PassRegion.yMax
        Get
            Return m_var_yMax
        End Get
    End Property
    Public Property yMaxValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double Implements _PassRegion.yMaxValue
        Get
            Return m_var_yMax.Value(eSource)
        End Get
        Set(ByVal Value As Double)
            m_var_yMax.Value(eSource) = Value
        End Set
    End Property


    ''' <summary>
    ''' Returns the cached subgroup set through its _TubeLines interface. It is Nothing until the
    ''' special references have been connected.
    ''' </summary>
    Public ReadOnly Property TubeLine() As _TubeLines Implements _PassRegion.TubeLine
        Get
            Return m_grpset_TubeLine

        End Get

    End Property

    ''' <summary>Get/set the object that holds our data</summary>
    Public Property SourceGroup() As _IDataGroup Implements _IDGSpecialisation.SourceGroup
        Get
            Return m_objSrcGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            ' A built source (Template set) reconnects the special references here. Otherwise they
            ' keep pointing at the previous group's items until MakeFromTemplate is called again.
            m_objSrcGroup = Value
            ' The three fields always hold the same object, so assigning Nothing clears all three
            ' and leaves the forwarding members to fail until a new group is set. The implicit
            ' conversions make this setter throw for a source that lacks _IDataObject or
            ' _IGroupCallbackSource.
            m_intSrcGroupObj = m_objSrcGroup
            m_intSrcGroupCBS = m_objSrcGroup
            If Not m_objSrcGroup Is Nothing AndAlso Not m_objSrcGroup.Template Is Nothing Then sb_ConnectSpecialRefs()
        End Set
    End Property

#End Region

#Region " _IDataGroup interface "

    Public Property RootGroup() As _IDataGroup Implements _IDataObject.RootGroup
        Get
            ' Goes through TryCast rather than the cached m_intSrcGroupObj. Both name the same
            ' object, but if the cast yielded Nothing, the property access would throw a null
            ' reference.
            Return TryCast(m_objSrcGroup, _IDataObject).RootGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            TryCast(m_objSrcGroup, _IDataObject).RootGroup = Value
        End Set
    End Property

    Public ReadOnly Property Items() As IDataItems Implements _IDataGroup.Items
        Get
            Return m_objSrcGroup.Items
        End Get
    End Property

    ''' <summary>
    ''' The parent data set is only passed on to the source and never kept here.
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
        Set(ByVal Value As _IDataGroup)
            TryCast(m_objSrcGroup, _IDataObject).ParentGroup = Value
        End Set
    End Property

    ''' <summary>
    ''' The default property, so writing region("TubeLine") on this object returns the source's
    ''' subgroup set of that name. sb_ConnectSpecialRefs uses the source's own default property in
    ''' the same way.
    ''' </summary>
    Default Public ReadOnly Property SubGroupList(ByVal sGroupName) As _IDataGroups Implements _IDataGroup.SubGroupList
        Get
            Return m_objSrcGroup(sGroupName)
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

    ''' <summary>
    ''' Setting Template only replaces it on the source. The cached items are not rebuilt or
    ''' reconnected here; that happens only through the SourceGroup setter or MakeFromTemplate.
    ''' </summary>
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

    ''' <summary>
    ''' The names here must match the keys used in PassRegionTempl. This is called from
    ''' MakeFromTemplate and, for a built group, from the SourceGroup setter.
    ''' </summary>
    Private Sub sb_ConnectSpecialRefs()

        m_var_nBlankedTubes = m_objSrcGroup.Items("nBlankedTubes")
        m_var_passNumber = m_objSrcGroup.Items("passNumber")
        m_var_xMin = m_objSrcGroup.Items("xMin")
        m_var_xMax = m_objSrcGroup.Items("xMax")
        m_var_yMin = m_objSrcGroup.Items("yMin")
        m_var_yMax = m_objSrcGroup.Items("yMax")
        ' TubeLine is a subgroup set, not an item, so it is taken from the default indexer rather
        ' than from Items. The result is converted to TubeLines at run time.
        m_grpset_TubeLine = m_objSrcGroup("TubeLine")


    End Sub

    '_IDataGroup_Property_Definitions
    Public Function CanCreateSubGroup(ByVal sGroupName As String) As Boolean Implements _IDataGroup.CanCreateSubGroup
        Return m_objSrcGroup.CanCreateSubGroup(sGroupName)
    End Function
    Public Function CanDeleteSubGroup(ByVal sGroupName As String) As Boolean Implements _IDataGroup.CanDeleteSubGroup
        Return m_objSrcGroup.CanDeleteSubGroup(sGroupName)
    End Function
    ''' <summary>
    ''' Any CreatedSubGroup event the source raises reaches this object's listeners through
    ''' m_objSrcGroup_CreatedSubGroup below.
    ''' </summary>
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
        ' The source builds its items first, and only then can sb_ConnectSpecialRefs find them.
        ' Swapping these two lines would look up the items before they exist.
        m_objSrcGroup.MakeFromTemplate(intTempl, sGroupName, sID, bTopLevel)
        sb_ConnectSpecialRefs()
    End Sub

    '_IDataGroup_Method_Definitions
    Public Sub Free() Implements _IDataGroup.Free
        ' Frees only the source. The source reference and the cached item and TubeLine references
        ' all stay assigned here.
        m_objSrcGroup.Free()
    End Sub
    Public Sub SetSubGroupCount(ByVal sGroupName As String, ByVal iCount As Integer) Implements _IDataGroup.SetSubGroupCount
        m_objSrcGroup.SetSubGroupCount(sGroupName, iCount)
    End Sub
    ''' <summary>
    ''' bDeep defaults to True at this level, whatever default the source itself declares.
    ''' </summary>
    Public Sub Reset(Optional ByVal bDeep As Boolean = True) Implements _IDataGroup.Reset
        m_objSrcGroup.Reset(bDeep)
    End Sub

    '_IDataObject_Method_Definitions
    Public Sub LoadXML(ByRef intElement As System.Xml.XmlElement) Implements _IDataObject.LoadXML
        ' Loading goes straight to the source and does not reconnect the special references.
        m_intSrcGroupObj.LoadXML(intElement)
    End Sub
    Public Function MakeXMLContent(ByRef XMLDoc As System.Xml.XmlDocument) As System.Xml.XmlDocumentFragment Implements _IDataObject.MakeXMLContent
        Return m_intSrcGroupObj.MakeXMLContent(XMLDoc)
    End Function

#End Region

#Region " Callback procedures "
    '_IGroupCallbackSource_Method_Definitions
    Public Sub AddHandler_Renamed(ByVal intHandler As IGroupCallbackHandler, Optional ByVal bCheckForExisting As Boolean = False) Implements _IGroupCallbackSource.AddHandler_Renamed
        ' No list of handlers is kept here; they are registered on the current source. Replacing
        ' SourceGroup therefore leaves earlier registrations with the old group.
        m_intSrcGroupCBS.AddHandler_Renamed(intHandler, bCheckForExisting)
    End Sub
    Public Sub RemoveHandler_Renamed(ByVal intHandler As IGroupCallbackHandler) Implements _IGroupCallbackSource.RemoveHandler_Renamed
        m_intSrcGroupCBS.RemoveHandler_Renamed(intHandler)
    End Sub
    ''' <summary>
    ''' The parameters arrive ByRef and are passed on ByRef, so a listener that reassigns an
    ''' argument changes the variable the source raised the event with.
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
    ''' FreeMe is re-raised as ReleaseMe, the private event that implements _IDataGroup.FreeMe, so
    ''' only listeners subscribed through that interface receive it.
    ''' </summary>
    Private Sub m_objSrcGroup_FreeMe(ByRef intGroup As _IDataGroup) Handles m_objSrcGroup.FreeMe
        RaiseEvent ReleaseMe(intGroup)
    End Sub

#End Region

End Class
