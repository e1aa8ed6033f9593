' Wraps a generic data group so it can be used as a typed tube line. Almost every member forwards
' to the source group set through SourceGroup, which is reached through three views: _IDataGroup,
' _IDataObject and _IGroupCallbackSource. After the source is built, sb_ConnectSpecialRefs caches
' two items and three sub-group sets, which the typed properties then return. Source-group events
' are caught through WithEvents and re-raised with the same arguments.
Option Strict On
Option Explicit On

Imports System.Xml

Public Class TubeLine

  Implements _TubeLine
  Implements _IDGSpecialisation
  Implements _IGroupCallbackSource
  Implements _IDataObject
  Implements _IDataGroup
  
  ''' <summary>
  ''' Declared WithEvents so the handlers at the end of the class receive the source group's events.
  ''' Assigning a new source moves the subscription from the old object to the new one.
  ''' </summary>
  Private WithEvents m_objSrcGroup As _IDataGroup
  'pointer to default interface of source group
  Private m_intSrcGroupObj As _IDataObject
  'pointer to callback interface of source group
  Private m_intSrcGroupCBS As _IGroupCallbackSource
  
  ''' <summary>
  ''' These five fields are set only in sb_ConnectSpecialRefs. They stay Nothing until
  ''' MakeFromTemplate has run or a built group is assigned, so the typed properties must not be
  ''' used before then.
  ''' </summary>
  Private m_var_tubeLineIdentifier As IDataItem
  Private m_var_tubeType As IDataItem
  
  ''' <summary>
  ''' These hold sub-group sets cast to their typed collection classes. The casts in
  ''' sb_ConnectSpecialRefs throw if the source holds a different type under these names.
  ''' </summary>
  Private m_grpset_TubeVibration As TubeVibrations
  Private m_grpset_TubePlugged As TubePluggeds
  Private m_grpset_CentrePosition As CentrePositions
  
  Public Event CreatedSubGroup(ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup) _
      Implements _IDataGroup.CreatedSubGroup
  Public Event DeletingSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) _
      Implements _IDataGroup.DeletingSubGroup
  Public Event DeletedSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) _
      Implements _IDataGroup.DeletedSubGroup
  
  ''' <summary>
  ''' This event is private but implements _IDataGroup.FreeMe, so it can be handled only through
  ''' that interface. It is raised whenever the source group raises FreeMe.
  ''' </summary>
  Private Event ReleaseMe(ByRef intGroup As _IDataGroup) Implements _IDataGroup.FreeMe
  
  Public ReadOnly Property tubeLineIdentifier() As _IDataItem Implements _TubeLine.tubeLineIdentifier
    Get
      Return m_var_tubeLineIdentifier
    End Get
  End Property
  
  ''' <summary>
  ''' Not part of _TubeLine, so it is reachable only through a TubeLine reference. The getter
  ''' converts the stored value with CType to Integer. Both getter and setter use the same source
  ''' selector, which defaults to dsStdOrder.
  ''' </summary>
  Public Property tubeLineIdentifierValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Integer
    Get
      Return CType(m_var_tubeLineIdentifier.Value(eSource), Integer)
    End Get
    Set(Value As Integer)
      m_var_tubeLineIdentifier.Value(eSource) = Value
    End Set
  End Property
  
  Public ReadOnly Property tubeType() As _IDataItem Implements _TubeLine.tubeType
    Get
      Return m_var_tubeType
    End Get
  End Property
  
  ''' <summary>
  ''' Converts the stored value to ExchangerPackage.TubeLineType. Enum conversions do not check
  ''' membership, so a number with no matching member still comes back as that enum type.
  ''' </summary>
  Public Property tubeTypeValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As ExchangerPackage.TubeLineType Implements _TubeLine.tubeTypeValue
    Get
      Return CType(m_var_tubeType.Value(eSource), ExchangerPackage.TubeLineType)
    End Get
    Set(Value As ExchangerPackage.TubeLineType)
      m_var_tubeType.Value(eSource) = Value
    End Set
  End Property
  
  
  Public ReadOnly Property TubeVibration() As _TubeVibrations Implements _TubeLine.TubeVibration
    Get
      Return m_grpset_TubeVibration
    End Get
  End Property
  
  Public ReadOnly Property TubePlugged() As _TubePluggeds Implements _TubeLine.TubePlugged
    Get
      Return m_grpset_TubePlugged
    End Get
  End Property
  
  Public ReadOnly Property CentrePosition() As _CentrePositions Implements _TubeLine.CentrePosition
    Get
      Return m_grpset_CentrePosition
    End Get
  End Property
  
  ''' <summary>
  ''' Set this before any other member is used, since they all dereference these fields. CType
  ''' throws at once if the source lacks _IDataObject or _IGroupCallbackSource. Setting a built
  ''' group refreshes the cached items; for an unbuilt group only MakeFromTemplate does.
  ''' </summary>
  Public Property SourceGroup() As _IDataGroup Implements _IDGSpecialisation.SourceGroup
    Get
      Return m_objSrcGroup
    End Get
    Set(ByVal Value As _IDataGroup)
      
      m_objSrcGroup = Value
      
      ' Both casts also run when Value is Nothing, which leaves both fields Nothing.
      m_intSrcGroupObj = CType(m_objSrcGroup, _IDataObject)
      m_intSrcGroupCBS = CType(m_objSrcGroup, _IGroupCallbackSource)
      ' Only a group that already has a template is connected. Nothing, or a group not yet built,
      ' leaves the cached references as they were, not cleared.
      If Not m_objSrcGroup Is Nothing AndAlso Not m_objSrcGroup.Template Is Nothing Then sb_ConnectSpecialRefs()
    
    End Set
  End Property
  
  Public Property RootGroup() As _IDataGroup Implements _IDataObject.RootGroup
    Get
      ' TryCast yields Nothing for a source without _IDataObject, and the member access would then
      ' fail. The SourceGroup setter's CType already rejects such a source.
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
  ''' Returns the source group's sub-group set for the given name, for _IDataGroup.SubGroupList.
  ''' </summary>
  Public ReadOnly Property SubGroupList(ByVal sGroupName As Object) As _IDataGroups Implements _IDataGroup.SubGroupList
    Get
      ' Uses the source group's default indexed property, the same lookup sb_ConnectSpecialRefs
      ' uses for TubeVibration and the other sub-group sets.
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
    Set(ByVal Value As Object)
      m_objSrcGroup.Tag = Value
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
  ''' Looks up items by name in the source's Items, and sub-group sets through the source's default
  ''' indexer. It must run on a built source, which is why only MakeFromTemplate and the SourceGroup
  ''' setter call it, the setter only when a template is present.
  ''' </summary>
  Private Sub sb_ConnectSpecialRefs()
    
    m_var_tubeLineIdentifier = CType(m_objSrcGroup.Items("tubeLineIdentifier"), IDataItem)
    m_var_tubeType = CType(m_objSrcGroup.Items("tubeType"), IDataItem)
    
    m_grpset_TubeVibration = CType(m_objSrcGroup("TubeVibration"), TubeVibrations)
    m_grpset_TubePlugged = CType(m_objSrcGroup("TubePlugged"), TubePluggeds)
    m_grpset_CentrePosition = CType(m_objSrcGroup("CentrePosition"), CentrePositions)
    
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
  
  ''' <summary>
  ''' Builds the source first, then caches the references. Reversing the order would cache lookups
  ''' made before the build.
  ''' </summary>
  Public Sub MakeFromTemplate(ByVal intTempl As _ITemplatePackage, ByVal sGroupName As String, ByVal sID As String, ByVal bTopLevel As Boolean) Implements _IDataGroup.MakeFromTemplate
    
    m_objSrcGroup.MakeFromTemplate(intTempl, sGroupName, sID, bTopLevel)
    
    sb_ConnectSpecialRefs()
    
  End Sub
  
  ''' <summary>
  ''' Frees only the source group; the cached item and sub-group set references are kept.
  ''' </summary>
  Sub Free() Implements _IDataGroup.Free
    
    m_objSrcGroup.Free()
    
  End Sub
  
  Public Sub SetSubGroupCount(ByVal sGroupName As String, ByVal iCount As Integer) Implements _IDataGroup.SetSubGroupCount
    
    m_objSrcGroup.SetSubGroupCount(sGroupName, iCount)
    
  End Sub
  
  
  ''' <summary>
  ''' Deep reset is the default, and the flag is passed to the source as given.
  ''' </summary>
  Public Sub Reset(Optional ByVal bDeep As Boolean = True) Implements _IDataGroup.Reset
    
    m_objSrcGroup.Reset(bDeep)
    
  End Sub
  
  ''' <summary>
  ''' This does not call sb_ConnectSpecialRefs. The cached references stay as it last set
  ''' them.
  ''' </summary>
  Public Sub LoadXML(ByRef intElement As XmlElement) Implements _IDataObject.LoadXML
    
    m_intSrcGroupObj.LoadXML(intElement)
    
  End Sub
  
  Public Function MakeXMLContent(ByRef XMLDoc As XmlDocument) As XmlDocumentFragment Implements _IDataObject.MakeXMLContent
    
    Return m_intSrcGroupObj.MakeXMLContent(XMLDoc)
    
  End Function
  
  ''' <summary>
  ''' Handlers are registered on the source group's callback interface, not on this wrapper.
  ''' </summary>
  Public Sub AddHandler_Renamed(ByVal intHandler As IGroupCallbackHandler, Optional ByVal bCheckForExisting As Boolean = False) Implements _IGroupCallbackSource.AddHandler_Renamed
    
    m_intSrcGroupCBS.AddHandler_Renamed(intHandler, bCheckForExisting)
    
  End Sub
  
  Public Sub RemoveHandler_Renamed(ByVal intHandler As IGroupCallbackHandler) Implements _IGroupCallbackSource.RemoveHandler_Renamed
    
    m_intSrcGroupCBS.RemoveHandler_Renamed(intHandler)
    
  End Sub
  
  
  ''' <summary>
  ''' Arguments are passed on exactly as the source gave them, so intParent is not replaced with
  ''' this wrapper.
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
  
  Private Sub m_objSrcGroup_FreeMe(ByRef intGroup As _IDataGroup) Handles m_objSrcGroup.FreeMe
    
    RaiseEvent ReleaseMe(intGroup)
    
  End Sub
  
End Class
