''' <summary>
''' Wraps a generic data group and presents it as a baffle support plate, giving typed access to
''' five of its named items (Cut, OuterDiameter, BaffleType, TopRHDistance, BottomLHDistance). Every
''' other member forwards to the wrapped group, through one of three references to it: as
''' _IDataGroup, as _IDataObject, or as _IGroupCallbackSource. SourceGroup must be assigned before
''' anything else is used, because until then all of these references are Nothing. Item references
''' are cached when SourceGroup is set on a group that already has a template, and again after
''' MakeFromTemplate builds the group. Subgroup and free events raised by the wrapped group are
''' re-raised from this object to its own subscribers.
''' </summary>
Public Class BaffleSupportPlate

   Implements _BaffleSupportPlate
   Implements _IDGSpecialisation
   Implements _IGroupCallbackSource
   Implements _IDataObject
   Implements _IDataGroup

   Public Event CreatedSubGroup As _IDataGroup.CreatedSubGroupEventHandler Implements _IDataGroup.CreatedSubGroup
   Public Event DeletingSubGroup As _IDataGroup.DeletingSubGroupEventHandler Implements _IDataGroup.DeletingSubGroup
   Public Event DeletedSubGroup As _IDataGroup.DeletedSubGroupEventHandler Implements _IDataGroup.DeletedSubGroup
   ''' <summary>
   ''' Declared Private yet bound to _IDataGroup.FreeMe, so clients that hold this object as
   ''' _IDataGroup can still subscribe; it is raised only from m_objSrcGroup_FreeMe.
   ''' </summary>
   Private Event ReleaseMe As _IDataGroup.FreeMeEventHandler Implements _IDataGroup.FreeMe

   '###################################################################################################################
   ' Client implements a property of each type to be specialised and delegates to the underlying encapsulated group
   ' The specialisations need to implement this type of property with eDataObjType stored in a property
   '###################################################################################################################
   ' eg public any client required specialisations here

   'private member variables required for _IDataGroup
   Dim m_intSrcGroupObj As _IDataObject
   ''' <summary>
   ''' This field and m_intSrcGroupObj refer to the same object as m_objSrcGroup, seen through other
   ''' interfaces; the SourceGroup setter assigns all three together.
   ''' </summary>
   Dim m_intSrcGroupCBS As _IGroupCallbackSource

   ''' <summary>
   ''' WithEvents lets the Handles clauses at the end receive this group's events; assigning a new
   ''' group moves those subscriptions to it automatically.
   ''' </summary>
   Private WithEvents m_objSrcGroup As _IDataGroup

   ''' <summary>
   ''' These cached item references stay Nothing until sb_ConnectSpecialRefs runs, so reading or
   ''' writing any ...Value property before then throws NullReferenceException.
   ''' </summary>
   Dim m_var_Cut As IDataItem
   Dim m_var_OuterDiameter As IDataItem
   Dim m_var_BaffleType As IDataItem
   Dim m_var_TopRHDistance As IDataItem
   Dim m_var_BottomLHDistance As IDataItem

   'client property of specialised type for each possible sub-group
   '##############################################################
   Public ReadOnly Property Cut() As _IDataItem Implements _BaffleSupportPlate.Cut
      Get
         Cut = m_var_Cut
      End Get
   End Property

   ''' <summary>
   ''' Reads or writes the Cut item for the chosen data source, which defaults to dsStdOrder; other
   ''' sources select a different stored value of the same item.
   ''' </summary>
   Public Property CutValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As ExchangerPackage.BaffleCut
      Get
         CutValue = m_var_Cut.Value(eSource)
      End Get
      Set(ByVal Value As ExchangerPackage.BaffleCut)
         m_var_Cut.Value(eSource) = Value
      End Set
   End Property

   Public ReadOnly Property OuterDiameter() As _IDataItem Implements _BaffleSupportPlate.OuterDiameter
      Get
         OuterDiameter = m_var_OuterDiameter
      End Get
   End Property

   ''' <summary>
   ''' For example, OuterDiameterValue() reads the dsStdOrder value, while passing another
   ''' eDataSource reads or writes that source's value on the same cached item.
   ''' </summary>
   Public Property OuterDiameterValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double Implements _BaffleSupportPlate.OuterDiameterValue
      Get
         OuterDiameterValue = m_var_OuterDiameter.Value(eSource)
      End Get
      Set(ByVal Value As Double)
         m_var_OuterDiameter.Value(eSource) = Value
      End Set
   End Property

   Public ReadOnly Property BaffleType() As _IDataItem Implements _BaffleSupportPlate.BaffleType
      Get
         BaffleType = m_var_BaffleType
      End Get
   End Property

   Public Property BaffleTypeValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As ExchangerPackage.BaffleType Implements _BaffleSupportPlate.BaffleTypeValue
      Get
         BaffleTypeValue = m_var_BaffleType.Value(eSource)
      End Get
      Set(ByVal Value As ExchangerPackage.BaffleType)
         m_var_BaffleType.Value(eSource) = Value
      End Set
   End Property

   Public ReadOnly Property TopRHDistance() As _IDataItem Implements _BaffleSupportPlate.TopRHDistance
      Get
         TopRHDistance = m_var_TopRHDistance
      End Get
   End Property

   Public Property TopRHDistanceValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double Implements _BaffleSupportPlate.TopRHDistanceValue
      Get
         TopRHDistanceValue = m_var_TopRHDistance.Value(eSource)
      End Get
      Set(ByVal Value As Double)
         m_var_TopRHDistance.Value(eSource) = Value
      End Set
   End Property

   Public ReadOnly Property BottomLHDistance() As _IDataItem Implements _BaffleSupportPlate.BottomLHDistance
      Get
         BottomLHDistance = m_var_BottomLHDistance
      End Get
   End Property

   Public Property BottomLHDistanceValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double Implements _BaffleSupportPlate.BottomLHDistanceValue
      Get
         BottomLHDistanceValue = m_var_BottomLHDistance.Value(eSource)
      End Get
      Set(ByVal Value As Double)
         m_var_BottomLHDistance.Value(eSource) = Value
      End Set
   End Property

   '###################################################################################################################
   ' remaining part of implements the _IDataGroup interface by storing the source interfaces and delegating
   '###################################################################################################################

   Public Property SourceGroup() As _IDataGroup Implements _IDGSpecialisation.SourceGroup
      Get
         SourceGroup = m_objSrcGroup

      End Get
      Set(ByVal Value As _IDataGroup)
         ' The new group is stored first so that the two interface views below, and
         ' sb_ConnectSpecialRefs, all work on it.
         m_objSrcGroup = Value

         'get interface and delegate to this
         m_intSrcGroupObj = m_objSrcGroup
         ' These implicit conversions fail with InvalidCastException at run time if the group does
         ' not implement _IDataObject and _IGroupCallbackSource; assigning Nothing clears all
         ' three references.
         m_intSrcGroupCBS = m_objSrcGroup
         ' AndAlso prevents Template from being read on Nothing; a group without a template leaves
         ' the cached items as they were, and they are connected later by MakeFromTemplate.
         If Not m_objSrcGroup Is Nothing AndAlso Not m_objSrcGroup.Template Is Nothing Then sb_ConnectSpecialRefs()

      End Set
   End Property

   ''' <summary>
   ''' Forwards through m_intSrcGroupObj, so the ID is the wrapped group's own ID.
   ''' </summary>
   Public Property ID() As String Implements _IDataObject.ID
      Get
         ID = m_intSrcGroupObj.ID
      End Get
      Set(ByVal Value As String)
         m_intSrcGroupObj.ID = Value
      End Set
   End Property

   Public ReadOnly Property Items() As IDataItems Implements _IDataGroup.Items
      Get
         Items = m_objSrcGroup.Items

      End Get
   End Property

   ''' <summary>
   ''' Write-only; the data set is passed to the wrapped group, and ContainerDataSet below reads it
   ''' back through _IDataObject.
   ''' </summary>
   Public WriteOnly Property ParentDataSet() As DataSet Implements _IDataGroup.ParentDataSet
      Set(ByVal Value As DataSet)
         m_objSrcGroup.ParentDataSet = Value
      End Set
   End Property

   Public Property ParentGroup() As _IDataGroup Implements _IDataObject.ParentGroup
      Get
         ' Unlike ID, this casts on each call; if the group is not an _IDataObject, TryCast gives
         ' Nothing and the member access then throws NullReferenceException.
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

   ''' <summary>
   ''' sGroupName has no declared type, so it is an Object and is passed to the source group
   ''' unchanged.
   ''' </summary>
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

   ''' <summary>
   ''' Replacing the template here does not refresh the cached items; only the SourceGroup setter
   ''' and MakeFromTemplate do that.
   ''' </summary>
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
         ContainerDataSet = m_intSrcGroupObj.ContainerDataSet
      End Get
   End Property

   Public ReadOnly Property DisplayName() As String Implements _IDataObject.DisplayName
      Get
         DisplayName = m_intSrcGroupObj.DisplayName
      End Get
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

   ''' <summary>
   ''' Looks up each item by its literal name in the wrapped group's Items, so these strings must
   ''' match the item names in the group's template.
   ''' </summary>
   Private Sub sb_ConnectSpecialRefs()
      m_var_Cut = m_objSrcGroup.Items("Cut")
      m_var_OuterDiameter = m_objSrcGroup.Items("OuterDiameter")
      m_var_BaffleType = m_objSrcGroup.Items("BaffleType")
      m_var_TopRHDistance = m_objSrcGroup.Items("TopRHDistance")
      m_var_BottomLHDistance = m_objSrcGroup.Items("BottomLHDistance")
   End Sub

   Public Function CanCreateSubGroup(ByVal sGroupName As String) As Boolean Implements _IDataGroup.CanCreateSubGroup
      CanCreateSubGroup = m_objSrcGroup.CanCreateSubGroup(sGroupName)

   End Function

   Public Function CanDeleteSubGroup(ByVal sGroupName As String) As Boolean Implements _IDataGroup.CanDeleteSubGroup
      CanDeleteSubGroup = m_objSrcGroup.CanDeleteSubGroup(sGroupName)

   End Function

   Public Function CreateSubGroup(ByVal sGroupName As String) As _IDataGroup Implements _IDataGroup.CreateSubGroup
      ' Returns the subgroup exactly as the source group creates it; it is not wrapped in any
      ' specialisation here.
      CreateSubGroup = m_objSrcGroup.CreateSubGroup(sGroupName)

   End Function

   Public Sub DeleteSubGroup(ByVal sID As String) Implements _IDataGroup.DeleteSubGroup
      m_objSrcGroup.DeleteSubGroup(sID)

   End Sub

   Public Function FindObject(ByVal sID As String) As _IDataObject Implements _IDataGroup.FindObject
      FindObject = m_objSrcGroup.FindObject(sID)

   End Function

   Public Sub MakeFromTemplate(ByVal intTempl As _ITemplatePackage, ByVal sGroupName As String, ByVal sID As String, ByVal bTopLevel As Boolean) Implements _IDataGroup.MakeFromTemplate
      ' The template must be expanded before connecting, because the named items exist in Items
      ' only after the group is built from it.
      m_objSrcGroup.MakeFromTemplate(intTempl, sGroupName, sID, bTopLevel)

      'connect up the various client interfaces to the various
      sb_ConnectSpecialRefs()

   End Sub

   Public Sub Free() Implements _IDataGroup.Free
      ' The wrapped group's FreeMe event, if it raises one, reaches this object's subscribers
      ' through m_objSrcGroup_FreeMe and ReleaseMe.
      m_objSrcGroup.Free()

   End Sub

   Public Sub SetSubGroupCount(ByVal sGroupName As String, ByVal iCount As Integer) Implements _IDataGroup.SetSubGroupCount
      m_objSrcGroup.SetSubGroupCount(sGroupName, iCount)

   End Sub

   Public Sub Reset(Optional ByVal bDeep As Boolean = True) Implements _IDataGroup.Reset
      ' bDeep defaults to True and is passed on unchanged, so how deep the reset goes is decided
      ' by the source group.
      m_objSrcGroup.Reset(bDeep)

   End Sub

   Public Sub LoadXML(ByRef intElement As System.Xml.XmlElement) Implements _IDataObject.LoadXML
      ' The element is passed by reference to the wrapped group, which does all the parsing;
      ' nothing here refreshes the cached items afterwards.
      m_intSrcGroupObj.LoadXML(intElement)

   End Sub

   Public Function MakeXMLContent(ByRef XMLDoc As System.Xml.XmlDocument) As System.Xml.XmlDocumentFragment Implements _IDataObject.MakeXMLContent
      ' The fragment comes entirely from the wrapped group; this wrapper adds no content of its
      ' own.
      MakeXMLContent = m_intSrcGroupObj.MakeXMLContent(XMLDoc)

   End Function

   Public Sub AddHandler_Renamed(ByVal intHandler As IGroupCallbackHandler, Optional ByVal bCheckForExisting As Boolean = False) Implements _IGroupCallbackSource.AddHandler_Renamed
      ' Handlers are registered on the wrapped group, not on this wrapper, so callbacks they
      ' receive come from that group.
      m_intSrcGroupCBS.AddHandler_Renamed(intHandler, bCheckForExisting)

   End Sub

   Public Sub RemoveHandler_Renamed(ByVal intHandler As IGroupCallbackHandler) Implements _IGroupCallbackSource.RemoveHandler_Renamed
      ' Removal also goes to the wrapped group, which holds the handler list registered through
      ' AddHandler_Renamed.
      m_intSrcGroupCBS.RemoveHandler_Renamed(intHandler)

   End Sub

   Public Sub m_objSrcGroup_CreatedSubGroup(ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup) Handles m_objSrcGroup.CreatedSubGroup
      ' Arguments are re-raised unchanged, so intParent is whatever the source group reported, not
      ' this wrapper.
      RaiseEvent CreatedSubGroup(intParent, intNewGroup)

   End Sub

   Public Sub m_objSrcGroup_DeletedSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Handles m_objSrcGroup.DeletedSubGroup
      ' The subgroup ID from the source is passed through as it stands to this object's
      ' subscribers.
      RaiseEvent DeletedSubGroup(intParent, sSubGroupID)

   End Sub

   Public Sub m_objSrcGroup_DeletingSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Handles m_objSrcGroup.DeletingSubGroup
      ' Relayed before deletion completes, giving this object's subscribers the same notice the
      ' source group gave.
      RaiseEvent DeletingSubGroup(intParent, sSubGroupID)

   End Sub

   Public Sub m_objSrcGroup_FreeMe(ByRef intGroup As _IDataGroup) Handles m_objSrcGroup.FreeMe
      ' Re-raised through the private ReleaseMe event, which implements _IDataGroup.FreeMe for
      ' this wrapper.
      RaiseEvent ReleaseMe(intGroup)

   End Sub

End Class
