''' <summary>
''' Declares the contracts of a template-driven data model. Template packages hold group templates,
''' which list item definitions and group references, and packages create groups, group sets and
''' data items from those templates. Groups own items and named sub-group lists, and raise events as
''' sub-groups are created, deleted or freed. Data objects also read and write themselves as XML.
''' The exchanger interfaces sit on top and expose many fields twice: once as the _IDataItem itself,
''' and once as a ...Value property that reads or writes the value for a chosen eDataSource.
''' Collection interfaces look members up by an Object index or key through a default Item property.
''' </summary>
Public Interface _BaffleSupportPlate
    ReadOnly Property Cut() As _IDataItem
    ReadOnly Property OuterDiameter() As _IDataItem
    ''' <summary>
    ''' The optional eSource picks which source's value is read or written. Callers that omit it get
    ''' dsStdOrder, the same default used by every Value property in this file.
    ''' </summary>
    Property OuterDiameterValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
    ReadOnly Property BaffleType() As _IDataItem
    Property BaffleTypeValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As ExchangerPackage.BaffleType
    ReadOnly Property TopRHDistance() As _IDataItem
    Property TopRHDistanceValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
    ReadOnly Property BottomLHDistance() As _IDataItem
    Property BottomLHDistanceValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
End Interface

Public Interface _BaffleSupportPlates
    ''' <summary>
    ''' As the default property, plates(k) resolves to this Item. Typing k as Object leaves it to
    ''' the implementation whether k is treated as a position or as a key.
    ''' </summary>
    Default ReadOnly Property Item(ByVal vntIndexKey As Object) As _BaffleSupportPlate
End Interface

Public Interface _BundleRunner
    ReadOnly Property RunnerType() As _IDataItem
    ReadOnly Property thickness() As _IDataItem
    Property thicknessValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
    ReadOnly Property width() As _IDataItem
    Property widthValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
    ReadOnly Property degreesFromVertical() As _IDataItem
    Property degreesFromVerticalValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
    ''' <summary>
    ''' CentrePosition returns a nested object rather than an _IDataItem, so a runner's coordinate
    ''' is reached as runner.CentrePosition.yValue.
    ''' </summary>
    ReadOnly Property CentrePosition() As _CentrePosition
End Interface

Public Interface _BundleRunners
    Default ReadOnly Property Item(ByVal vntIndexKey As Object) As _BundleRunner
End Interface

Public Interface _CentrePosition
    ReadOnly Property x() As _IDataItem
    ReadOnly Property y() As _IDataItem
    Property yValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
End Interface

Public Interface _CentrePositions
    Default ReadOnly Property Item(ByVal vntIndexKey As Object) As _CentrePosition
End Interface

Public Interface _Exchanger
    ReadOnly Property HXShell() As _HXShell
    ReadOnly Property TubeBundle() As _TubeBundle
    ReadOnly Property FrontHead() As _FrontHead
    ReadOnly Property RearHead() As _RearHead
End Interface

Public Interface _FrontHead
    ReadOnly Property FrontHeadType() As _IDataItem
End Interface

Public Interface _HXShell
    ReadOnly Property internalDiameter() As _IDataItem
    ReadOnly Property wallThickness() As _IDataItem
    Property wallThicknessValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
    ReadOnly Property shellType() As _IDataItem
    Property shellTypeValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As ExchangerPackage.shellType
    ReadOnly Property kettleLargeShellDiameter() As _IDataItem
    Property kettleLargeShellDiameterValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
    ReadOnly Property kettleLargeShellThickness() As _IDataItem
    Property kettleLargeShellThicknessValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
    ''' <summary>
    ''' Nozzle returns the whole _Nozzles collection rather than a single item.
    ''' </summary>
    ReadOnly Property Nozzle() As _Nozzles
End Interface

Public Interface _IDGSSpecialisation
    ''' <summary>
    ''' Write-only: a specialisation receives its group set but cannot hand it back through this
    ''' interface.
    ''' </summary>
    WriteOnly Property SourceGroupSet() As IDataGroups
End Interface

Public Interface _IDGSpecialisation
    ''' <summary>
    ''' Unlike the group set above, the single source group can be read back; VerticalBSPlate's
    ''' SourceGroup getter does exactly that.
    ''' </summary>
    Property SourceGroup() As _IDataGroup
End Interface

Public Interface _IDataCallbackSource
    ''' <summary>
    ''' Handlers are passed as IDataCallbackHandler objects rather than delegates, so registration
    ''' goes through this pair of methods and not through the VB AddHandler statement.
    ''' </summary>
    Sub AddHandler_Renamed(ByVal intHandler As IDataCallbackHandler, Optional ByVal bCheckForExisting As Boolean = False)
    Sub RemoveHandler_Renamed(ByVal intHandler As IDataCallbackHandler)
End Interface

Partial Public Interface _IDataGroup
    ''' <summary>
    ''' Every event argument is ByRef, so a handler can replace the caller's variables. A wrapper
    ''' that re-raises an event with the same variables passes those changes back to the original
    ''' raiser.
    ''' </summary>
    Event CreatedSubGroup(ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup)
    Event DeletingSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String)
    Event DeletedSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String)
    Event FreeMe(ByRef intGroup As _IDataGroup)
    Property Tag() As Object
    ReadOnly Property Items() As IDataItems
    ReadOnly Property SubGroups() As IDataGroups
    ''' <summary>
    ''' Write-only here; _IDataObject exposes a separate read-only ContainerDataSet.
    ''' </summary>
    WriteOnly Property ParentDataSet() As DataSet
    Sub DeleteSubGroup(ByVal sID As String)
    Sub Free()
    Sub Reset(Optional ByVal bDeep As Boolean = True)
    Sub SetSubGroupCount(ByVal sGroupName As String, ByVal iCount As Integer)
    ''' <summary>
    ''' VerticalBSPlate forwards this call unchanged and caches its item references only after it
    ''' returns, because the group's items exist only once it is built.
    ''' </summary>
    Sub MakeFromTemplate(ByVal intTempl As _ITemplatePackage, ByVal sGroupName As String, ByVal sID As String, ByVal bTopLevel As Boolean)
    Function CanCreateSubGroup(ByVal sGroupName As String) As Boolean
    Function CanDeleteSubGroup(ByVal sGroupName As String) As Boolean
    Function CreateSubGroup(ByVal sGroupName As String) As _IDataGroup
    Function FindObject(ByVal sID As String) As _IDataObject
    ''' <summary>
    ''' Default property keyed by sub-group name, returning that name's _IDataGroups list; SubGroups
    ''' above returns the different IDataGroups type.
    ''' </summary>
    Default ReadOnly Property SubGroupList(ByVal sGroupName As Object) As _IDataGroups
    Property Template() As _IDataGroupTemplate
End Interface

Public Interface _IDataGroupTemplate
    Property GroupName() As String
    ReadOnly Property GroupRefCount() As Integer
    ReadOnly Property ItemCount() As Integer
    ReadOnly Property Item(ByVal Index As Object) As IDataItemDef
    Property ParentPackage() As _ITemplatePackage
    Sub Free()
    Function AddGroupRef(ByVal intRef As IGroupRef, Optional ByVal sKey As String = "") As IGroupRef
    ''' <summary>
    ''' sKey defaults to an empty string. VerticalBSPlateTempl passes each item's own name as its
    ''' key.
    ''' </summary>
    Function AddItem(ByVal intItem As IDataItemDef, Optional ByVal sKey As String = "") As IDataItemDef
    Default ReadOnly Property GroupRefs(ByVal Index As Object) As IGroupRef
End Interface

Public Interface _IDataGroups
    ReadOnly Property UniqueIndex() As Integer
    Function Add(ByVal objNewMember As _IDataGroup) As _IDataGroup
    Sub Remove(ByVal vntIndexKey As Object)
    Function Exists(ByVal sKey As String) As Boolean
    ReadOnly Property Count() As Integer
    ReadOnly Property Items() As Collection
    Default ReadOnly Property Item(ByVal vntIndexKey As Object) As _IDataGroup
End Interface

Public Interface _IDataItem
    Sub Clear()
    ''' <summary>
    ''' dsStdOrder (value 5) is the default eSource of every Value property declared in these files.
    ''' </summary>
    Enum eDataSource
        dsDefault = 0
        dsUser = 1
        dsEngine = 2
        dsGUI = 3
        dsUserThenEngine = 4
        dsStdOrder = 5
    End Enum
End Interface

Partial Public Interface _IDataObject
    Property ID() As String
    Property ParentGroup() As _IDataGroup
    Property RootGroup() As _IDataGroup
    ReadOnly Property ObjectName() As String
    ReadOnly Property ObjectType() As IDataItemDef.eDataObjectType
    ''' <summary>
    ''' An XmlDocumentFragment can only be created by the XmlDocument it will belong to, so the
    ''' caller supplies that document.
    ''' </summary>
    Function MakeXMLContent(ByRef XMLDoc As System.Xml.XmlDocument) As System.Xml.XmlDocumentFragment
    Sub LoadXML(ByRef intElement As System.Xml.XmlElement)
    ReadOnly Property ContainerDataSet() As DataSet
    ReadOnly Property DisplayName() As String
End Interface

Public Interface _IGroupCallbackSource
    Sub AddHandler_Renamed(ByVal intHandler As IGroupCallbackHandler, Optional ByVal bCheckForExisting As Boolean = False)
    Sub RemoveHandler_Renamed(ByVal intHandler As IGroupCallbackHandler)
End Interface

Public Interface _ITemplatePackage
    ReadOnly Property Count() As Integer
    ReadOnly Property Items() As Collection
    Property TemplatePackageName() As String
    Property HandlerName() As String
    Sub Free()
    Function Add(ByVal objNewMember As _IDataGroupTemplate, Optional ByVal sKey As String = "") As _IDataGroupTemplate
    ''' <summary>
    ''' CreateDataGroup makes one group from the named template, while CreateDataGroupSet returns an
    ''' _IDataGroups collection for the same kind of name.
    ''' </summary>
    Function CreateDataGroup(ByVal sGroupName As String) As _IDataGroup
    Function CreateDataGroupSet(ByVal sGroupName As String) As _IDataGroups
    Function CreateDataItem(ByVal intItemDef As IDataItemDef) As _IDataItem
    Default ReadOnly Property Item(ByVal vntIndexKey As Object) As _IDataGroupTemplate
End Interface

Public Interface _ITemplatePackageHandler
    ''' <summary>
    ''' Builds a complete template package from a file named by the caller.
    ''' </summary>
    Function MakeTemplatePackage(ByVal sFileName As String) As _ITemplatePackage
End Interface
