''' <summary>
''' Presents a generic data group as a tube region with five named numeric items, by wrapping
''' another _IDataGroup and forwarding nearly every group, object and callback member to it. The
''' wrapped group is given through SourceGroup, which has to come first, because every forwarding
''' member dereferences m_objSrcGroup or the two interface fields copied from it. Once that group is
''' built, the five item fields are looked up by name in its Items. From then on, OTL, xMin, xMax,
''' yMin and yMax and their ...Value properties act on those items directly. Events from the wrapped
''' group are caught through WithEvents and raised again from this object, with the same arguments.
''' </summary>
Public Class TubeRegion
    Implements _TubeRegion, _IDGSpecialisation, _IGroupCallbackSource, _IDataObject, _IDataGroup

#Region "Special Interface type objects"

    ''' <summary>
    ''' These five fields are filled only by sb_ConnectSpecialRefs, run by MakeFromTemplate or on
    ''' assigning a built group. Until then they are Nothing, and the item properties and the
    ''' ...Value properties cannot be used.
    ''' </summary>
    Private m_var_OTL As IDataItem
    Private m_var_xMin As IDataItem
    Private m_var_xMax As IDataItem
    Private m_var_yMin As IDataItem
    Private m_var_yMax As IDataItem

#End Region

#Region "Interface Type Objects"
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses at the end of the class bind to whatever group is
    ''' assigned; reassigning SourceGroup moves those subscriptions from the old group to the new
    ''' one.
    ''' </summary>
    Private WithEvents m_objSrcGroup As _IDataGroup
    ''' <summary>
    ''' Holds the same object as m_objSrcGroup, reached through the implicit conversion in the
    ''' SourceGroup setter, so a group lacking _IDataObject raises InvalidCastException at
    ''' assignment rather than on first use.
    ''' </summary>
    Private m_intSrcGroupObj As _IDataObject
    Private m_intSrcGroupCBS As _IGroupCallbackSource
#End Region

#Region "Interface DataItem Implementation"
#Region "Interface OTL"
    Public ReadOnly Property OTL As _IDataItem Implements _TubeRegion.OTL
        Get
            Return m_var_OTL
        End Get
    End Property
    ''' <summary>
    ''' Keeps no value of its own: eSource, dsStdOrder by default, is handed unchanged to the item's
    ''' indexed Value. Reading OTL and then its Value therefore reaches the same IDataItem as this
    ''' property does.
    ''' </summary>
    Public Property OTLValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
        Get
            Return m_var_OTL.Value(eSource)
        End Get
        Set(ByVal Value As Double)
            m_var_OTL.Value(eSource) = Value
        End Set
    End Property
#End Region
#Region "Interface xMin"
    Public ReadOnly Property xMin As _IDataItem Implements _TubeRegion.xMin
        Get
            Return m_var_xMin
        End Get
    End Property
    ''' <summary>
    ''' Bound to _TubeRegion.xMinValue, so it is also reachable through that interface; the xMax,
    ''' yMin and yMax value properties below follow the same form.
    ''' </summary>
    Public Property xMinValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double Implements _TubeRegion.xMinValue
        Get
            Return m_var_xMin.Value(eSource)
        End Get
        Set(ByVal Value As Double)
            m_var_xMin.Value(eSource) = Value
        End Set
    End Property
#End Region
#Region "Interface xMax"
    Public ReadOnly Property xMax As _IDataItem Implements _TubeRegion.xMax
        Get
            Return m_var_xMax
        End Get
    End Property
    Public Property xMaxValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double Implements _TubeRegion.xMaxValue
        Get
            Return m_var_xMax.Value(eSource)
        End Get
        Set(ByVal Value As Double)
            m_var_xMax.Value(eSource) = Value
        End Set
    End Property
#End Region
#Region "Interface yMin"
    Public ReadOnly Property yMin As _IDataItem Implements _TubeRegion.yMin
        Get
            Return m_var_yMin
        End Get
    End Property
    Public Property yMinValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double Implements _TubeRegion.yMinValue
        Get
            Return m_var_yMin.Value(eSource)
        End Get
        Set(ByVal Value As Double)
            m_var_yMin.Value(eSource) = Value
        End Set
    End Property
#End Region
#Region "Interface yMax"
    Public ReadOnly Property yMax As _IDataItem Implements _TubeRegion.yMax
        Get
            Return m_var_yMax
        End Get
    End Property
    Public Property yMaxValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double Implements _TubeRegion.yMaxValue
        Get
            Return m_var_yMax.Value(eSource)
        End Get
        Set(ByVal Value As Double)
            m_var_yMax.Value(eSource) = Value
        End Set
    End Property
#End Region
#End Region
#Region "Interface Declarations"

#Region "Interface _IDataObject"

    ''' <summary>
    ''' Setting Nothing clears all three group fields but leaves the five item fields bound to the
    ''' old items; any forwarding member called afterwards throws NullReferenceException.
    ''' </summary>
    Public Property SourceGroup As _IDataGroup _
        Implements _IDGSpecialisation.SourceGroup
        Get
            Return m_objSrcGroup
        End Get
        Set(ByVal value As _IDataGroup)
            ' The same object is held under three interface types. It must also implement
            ' _IDataObject and _IGroupCallbackSource, because ID, XML and handler calls go through
            ' those fields. Only a built group (Template set) rebinds the item fields here; else
            ' they keep pointing at the previous group's items until MakeFromTemplate runs again.
            m_objSrcGroup = value
            m_intSrcGroupObj = m_objSrcGroup
            m_intSrcGroupCBS = m_objSrcGroup
            ' AndAlso stops before Template is read when value is Nothing, so clearing the group
            ' does not throw here.
            If Not m_objSrcGroup Is Nothing AndAlso Not m_objSrcGroup.Template Is Nothing Then sb_ConnectSpecialRefs()
        End Set
    End Property

    Public Property RootGroup As _IDataGroup _
        Implements _IDataObject.RootGroup
        Get
            ' TryCast yields Nothing when the group lacks _IDataObject, and the member access then
            ' throws NullReferenceException rather than InvalidCastException; ParentGroup below
            ' behaves the same way.
            Return TryCast(m_objSrcGroup, _IDataObject).RootGroup
        End Get
        Set(ByVal value As _IDataGroup)
            TryCast(m_objSrcGroup, _IDataObject).RootGroup = value
        End Set
    End Property

#End Region
#Region "Interface _IDataGroup"

    ''' <summary>
    ''' Comes straight from the wrapped group, so it holds the very items that sb_ConnectSpecialRefs
    ''' looked up by name.
    ''' </summary>
    Public ReadOnly Property Items As IDataItems Implements _IDataGroup.Items
        Get
            Return m_objSrcGroup.Items
        End Get
    End Property

    ''' <summary>
    ''' The value is passed to the wrapped group and nothing is kept here.
    ''' </summary>
    Public WriteOnly Property ParentDataSet As DataSet _
        Implements _IDataGroup.ParentDataSet
        Set(ByVal value As DataSet)
            m_objSrcGroup.ParentDataSet = value
        End Set
    End Property

    Public Property ParentGroup As _IDataGroup _
        Implements _IDataObject.ParentGroup
        Get
            Return TryCast(m_objSrcGroup, _IDataObject).ParentGroup
        End Get
        Set(ByVal value As _IDataGroup)
            TryCast(m_objSrcGroup, _IDataObject).ParentGroup = value
        End Set
    End Property

    Public ReadOnly Property SubGroupList(ByVal sGroupName As Object) As _IDataGroups Implements _IDataGroup.SubGroupList
        Get
            Return m_objSrcGroup.SubGroupList(sGroupName)
        End Get
    End Property

    Public ReadOnly Property SubGroups As IDataGroups _
        Implements _IDataGroup.SubGroups
        Get
            Return m_objSrcGroup.SubGroups
        End Get
    End Property

    Public Property Tag As Object Implements _IDataGroup.Tag
        Get
            Return m_objSrcGroup.Tag
        End Get
        Set(ByVal value As Object)
            m_objSrcGroup.Tag = value
        End Set
    End Property


    ''' <summary>
    ''' Assigning a template here only forwards it; the five item fields are rebound solely by
    ''' MakeFromTemplate or by assigning a built group to SourceGroup.
    ''' </summary>
    Public Property Template As _IDataGroupTemplate Implements _IDataGroup.Template
        Get
            Return m_objSrcGroup.Template
        End Get
        Set(ByVal Value As _IDataGroupTemplate)
            m_objSrcGroup.Template = Value
        End Set
    End Property


#End Region
#Region "Interface _IDataObject (continued)"

    Public ReadOnly Property ContainerDataSet As DataSet Implements _IDataObject.ContainerDataSet
        Get
            ' These _IDataObject members go through m_intSrcGroupObj, which the SourceGroup setter
            ' fills, so they act on the same object as the TryCast-based RootGroup and
            ' ParentGroup.
            Return m_intSrcGroupObj.ContainerDataSet
        End Get
    End Property

    Public ReadOnly Property DisplayName As String Implements _IDataObject.DisplayName
        Get
            Return m_intSrcGroupObj.DisplayName
        End Get
    End Property

    Public Property ID As String Implements _IDataObject.ID
        Get
            Return m_intSrcGroupObj.ID
        End Get
        Set(value As String)
            m_intSrcGroupObj.ID = value
        End Set
    End Property


    Public ReadOnly Property ObjectName As String _
        Implements _IDataObject.ObjectName
        Get
            Return m_intSrcGroupObj.ObjectName
        End Get
    End Property

    Public ReadOnly Property ObjectType As IDataItemDef.eDataObjectType _
        Implements _IDataObject.ObjectType
        Get
            Return m_intSrcGroupObj.ObjectType
        End Get
    End Property

#End Region

#End Region
#Region "Interface Events"
    ''' <summary>
    ''' The signatures match the wrapped group's events, so the handlers at the end of the class can
    ''' pass their ByRef arguments straight through.
    ''' </summary>
    Public Event CreatedSubGroup _
        (ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup) _
        Implements _IDataGroup.CreatedSubGroup

    Public Event DeletingSubGroup _
        (ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) _
        Implements _IDataGroup.DeletingSubGroup

    Public Event DeletedSubGroup _
        (ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) _
        Implements _IDataGroup.DeletedSubGroup

    ''' <summary>
    ''' Private, yet it still implements FreeMe, so listeners holding this object as _IDataGroup
    ''' receive it, while code holding the class type cannot subscribe to it by name.
    ''' </summary>
    Private Event ReleaseMe(ByRef intGroup As _IDataGroup) _
        Implements _IDataGroup.FreeMe

#End Region
#Region "Special Reference code"
    ''' <summary>
    ''' Looks up each item by the key TubeRegionTempl registers it under, so the strings here and
    ''' there have to match. It reads m_objSrcGroup, so a group must be assigned before it runs.
    ''' </summary>
    Private Sub sb_ConnectSpecialRefs()
        m_var_OTL = m_objSrcGroup.Items("OTL")
        m_var_xMin = m_objSrcGroup.Items("xMin")
        m_var_xMax = m_objSrcGroup.Items("xMax")
        m_var_yMin = m_objSrcGroup.Items("yMin")
        m_var_yMax = m_objSrcGroup.Items("yMax")
    End Sub

#End Region

#Region "Interface Implementation stubs"
#Region "Interface _IDataGroup"
    Public Function CanCreateSubGroup(ByVal sGroupName As String) As Boolean _
        Implements _IDataGroup.CanCreateSubGroup
        Return m_objSrcGroup.CanCreateSubGroup(sGroupName)
    End Function

    Public Function CanDeleteSubGroup(ByVal sGroupName As String) As Boolean _
        Implements _IDataGroup.CanDeleteSubGroup
        Return m_objSrcGroup.CanDeleteSubGroup(sGroupName)
    End Function

    Public Function CreateSubGroup(ByVal sGroupName As String) As _IDataGroup _
        Implements _IDataGroup.CreateSubGroup
        Return m_objSrcGroup.CreateSubGroup(sGroupName)
    End Function

    Public Sub DeleteSubGroup(ByVal sID As String) _
        Implements _IDataGroup.DeleteSubGroup
        m_objSrcGroup.DeleteSubGroup(sID)
    End Sub

    Public Function FindObject(ByVal sID As String) As _IDataObject _
        Implements _IDataGroup.FindObject
        Return m_objSrcGroup.FindObject(sID)
    End Function

    Public Sub MakeFromTemplate _
        (ByVal intTempl As _ITemplatePackage, ByVal sGroupName As String, ByVal sID As String, ByVal bTopLevel As Boolean) _
    Implements _IDataGroup.MakeFromTemplate
        ' The build comes first, so that the lookup that follows finds the items the template has
        ' just created in the wrapped group.
        m_objSrcGroup.MakeFromTemplate(intTempl, sGroupName, sID, bTopLevel)
        Call sb_ConnectSpecialRefs()
    End Sub

    Public Sub Free() _
        Implements _IDataGroup.Free
        ' Frees the wrapped group but leaves every field here, including the five item fields,
        ' still referring to it and its items.
        m_objSrcGroup.Free()
    End Sub

    Public Sub SetSubGroupCount _
        (ByVal sGroupName As String, ByVal iCount As Integer) _
        Implements _IDataGroup.SetSubGroupCount
        m_objSrcGroup.SetSubGroupCount(sGroupName, iCount)
    End Sub

#End Region
#Region "Interface _IDataObject"
    Public Sub Reset(Optional ByVal bDeep As Boolean = True) _
        Implements _IDataGroup.Reset
        ' bDeep, True by default, is forwarded unchanged; the five item fields are not rebound
        ' afterwards.
        m_objSrcGroup.Reset(bDeep)
    End Sub

    Public Sub LoadXML(ByRef intElement As System.Xml.XmlElement) _
        Implements _IDataObject.LoadXML
        ' The element is passed on ByRef, so an assignment to it by the wrapped object also
        ' changes the caller's variable.
        m_intSrcGroupObj.LoadXML(intElement)
    End Sub

    Public Function MakeXMLContent _
        (ByRef XMLDoc As System.Xml.XmlDocument) _
        As System.Xml.XmlDocumentFragment _
        Implements _IDataObject.MakeXMLContent
        Return m_intSrcGroupObj.MakeXMLContent(XMLDoc)
    End Function

    Public Sub AddHandler_Renamed _
        (ByVal intHandler As IGroupCallbackHandler, _
            Optional ByVal bCheckForExisting As Boolean = False) _
        Implements _IGroupCallbackSource.AddHandler_Renamed
        ' Handlers are registered on the wrapped group's callback source, not on this wrapper. If
        ' SourceGroup changes in between, RemoveHandler_Renamed reaches the new group, not the one
        ' the handler was added to.
        m_intSrcGroupCBS.AddHandler_Renamed(intHandler, bCheckForExisting)
    End Sub

    Public Sub RemoveHandler_Renamed _
        (ByVal intHandler As IGroupCallbackHandler) _
        Implements _IGroupCallbackSource.RemoveHandler_Renamed
        m_intSrcGroupCBS.RemoveHandler_Renamed(intHandler)
    End Sub
#End Region
#End Region
#Region "Callback Handlers"
    Private Sub m_objSrcGroup_CreatedSubGroup _
        (ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup) _
        Handles m_objSrcGroup.CreatedSubGroup
        ' Each handler raises the matching event of this object with the ByRef arguments it
        ' received, so a listener that assigns to an argument passes that change back along the
        ' chain of ByRef parameters.
        RaiseEvent CreatedSubGroup(intParent, intNewGroup)
    End Sub

    Private Sub m_objSrcGroup_DeletedSubGroup _
        (ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) _
        Handles m_objSrcGroup.DeletedSubGroup
        RaiseEvent DeletedSubGroup(intParent, sSubGroupID)
    End Sub

    Private Sub m_objSrcGroup_DeletingSubGroup _
        (ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) _
        Handles m_objSrcGroup.DeletingSubGroup
        RaiseEvent DeletingSubGroup(intParent, sSubGroupID)
    End Sub

    Private Sub m_objSrcGroup_FreeMe(ByRef intGroup As _IDataGroup) _
        Handles m_objSrcGroup.FreeMe
        ' FreeMe from the wrapped group comes out again as ReleaseMe, which implements FreeMe, so
        ' listeners on this object hear when the wrapped group asks to be released.
        RaiseEvent ReleaseMe(intGroup)
    End Sub

#End Region


End Class
