''' <summary>
''' Typed wrapper around a generic data group. Every data-group, serialisation and callback call is
''' forwarded to that group; only the strip fields are cached here, after MakeFromTemplate or when a
''' built group is assigned.
''' </summary>
Public Class SStripPeripheral
    Implements _SStripPeripheral, _IDGSpecialisation, _IGroupCallbackSource, _IDataObject, _IDataGroup

    ''' <summary>
    ''' Events raised by whatever group is assigned here reach the four handlers at the end of the
    ''' class. SourceGroup also stores the same object in m_intSrcGroupObj and m_intSrcGroupCBS, so
    ''' all three fields point to one group and change together.
    ''' </summary>
    Private WithEvents m_objSrcGroup As _IDataGroup
    Private m_intSrcGroupObj As _IDataObject
    Private m_intSrcGroupCBS As _IGroupCallbackSource

    ''' <summary>
    ''' These cached items and the CentrePosition group below stay Nothing until
    ''' sb_ConnectSpecialRefs runs. Until then, the Value properties that read them fail with a
    ''' NullReferenceException.
    ''' </summary>
    Private m_var_setNumber As IDataItem
    Private m_var_thickness As IDataItem
    Private m_var_width As IDataItem
    Private m_var_degreesFromVertical As IDataItem
    Private m_grp_CentrePosition As CentrePosition

#Region "Event handling - passthroughs and pointers"

	''' <summary>
	''' These events are declared again here so that listeners on this wrapper get what the inner
	''' group raises. The Private handlers at the end of the class relay each one.
	''' </summary>
	Public Event CreatedSubGroup(ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup) Implements _IDataGroup.CreatedSubGroup
	Public Event DeletingSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletingSubGroup
	Public Event DeletedSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletedSubGroup
	''' <summary>
	''' Declared Private under another name, so it can only be reached through _IDataGroup.FreeMe.
	''' m_objSrcGroup_FreeMe raises it.
	''' </summary>
	Private Event ReleaseMe(ByRef intGroup As _IDataGroup) Implements _IDataGroup.FreeMe

#End Region

#Region "Properties"

#Region "IDataset Interface"

    Public ReadOnly Property setNumber() As _IDataItem Implements _SStripPeripheral.setNumber
        Get
            setNumber = m_var_setNumber
        End Get
    End Property

    ''' <summary>
    ''' Reads and writes the same cached item through the chosen data source, which defaults to
    ''' dsStdOrder. CInt rounds a fractional stored value to the nearest integer, with halves going
    ''' to the even number, so 2.5 reads as 2 and 3.5 reads as 4.
    ''' </summary>
    Public Property setNumberValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Integer
        Get
            Return CInt(m_var_setNumber.Value(eSource))
        End Get
        Set(ByVal Value As Integer)
            m_var_setNumber.Value(eSource) = Value
        End Set
    End Property

    Public ReadOnly Property thickness() As _IDataItem Implements _SStripPeripheral.thickness
        Get
            thickness = m_var_thickness
        End Get
    End Property

    ''' <summary>
    ''' CDbl widens whatever the item holds; the template declares it as a Single in metres. The
    ''' eSource given to a write picks which source takes the new value, and a read with another
    ''' eSource may return something different.
    ''' </summary>
    Public Property thicknessValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double _
                                    Implements _SStripPeripheral.thicknessValue
        Get
            thicknessValue = CDbl(m_var_thickness.Value(eSource))
        End Get
        Set(ByVal Value As Double)
            m_var_thickness.Value(eSource) = Value
        End Set
    End Property

    Public ReadOnly Property width() As _IDataItem Implements _SStripPeripheral.width
        Get
            width = m_var_width
        End Get
    End Property

    Public Property widthValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double _
                                    Implements _SStripPeripheral.widthValue
        Get
            widthValue = CDbl(m_var_width.Value(eSource))
        End Get
        Set(ByVal Value As Double)
            m_var_width.Value(eSource) = Value
        End Set
    End Property

    Public ReadOnly Property degreesFromVertical() As _IDataItem Implements _SStripPeripheral.degreesFromVertical
        Get
            degreesFromVertical = m_var_degreesFromVertical
        End Get
    End Property

    Public Property degreesFromVerticalValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double _
                                    Implements _SStripPeripheral.degreesFromVerticalValue
        Get
            degreesFromVerticalValue = CDbl(m_var_degreesFromVertical.Value(eSource))
        End Get
        Set(ByVal Value As Double)
            m_var_degreesFromVertical.Value(eSource) = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the one CentrePosition sub-group that sb_ConnectSpecialRefs cached. The template
    ''' fixes its count at exactly one.
    ''' </summary>
    Public ReadOnly Property CentrePosition() As _CentrePosition Implements _SStripPeripheral.CentrePosition
        Get
            CentrePosition = m_grp_CentrePosition
        End Get
    End Property


#End Region


#Region "DataObject implementation handlers"

    ' IDataObject / IGroupCallbackSource implementations
    Public Property SourceGroup() As _IDataGroup Implements _IDGSpecialisation.SourceGroup
        Get
            SourceGroup = m_objSrcGroup
        End Get
        Set(ByVal RHS As _IDataGroup)
            ' The WithEvents field is set first, which moves event handling to the new group
            ' before the interface references are copied from it. Items are cached only if the
            ' group already has a template. Assigning Nothing, or a group with no template, leaves
            ' the cached strip fields holding the previous group's items.
            m_objSrcGroup = RHS
            'Set references
            m_intSrcGroupObj = m_objSrcGroup
            m_intSrcGroupCBS = m_objSrcGroup
            If Not m_objSrcGroup Is Nothing AndAlso Not m_objSrcGroup.Template Is Nothing Then sb_ConnectSpecialRefs()
        End Set
    End Property

    Public Property RootGroup() As _IDataGroup Implements _IDataObject.RootGroup
        Get
            ' The cast is redone on every call, so it always targets the current group, which is
            ' the same object held in m_intSrcGroupObj.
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
        Set(ByVal RHS As DataSet)
            m_objSrcGroup.ParentDataSet = RHS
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

    Public ReadOnly Property SubGroupList(ByVal sGroupName As Object) As _IDataGroups Implements _IDataGroup.SubGroupList
        Get
            ' Uses the group's default indexed member to get the list of sub-groups with this
            ' name. sb_ConnectSpecialRefs uses the same lookup for CentrePosition.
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
            Tag = m_objSrcGroup.Tag
        End Get
        Set(ByVal RHS As Object)
            m_objSrcGroup.Tag = RHS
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


    ''' <summary>
    ''' ContainerDataSet and DisplayName implement _IDataObject, so any reference reaches them.
    ''' </summary>
    Public ReadOnly Property ContainerDataSet() As DataSet Implements _IDataObject.ContainerDataSet
        Get
            ' Goes through the _IDataObject reference that the SourceGroup setter stored, so it
            ' needs a group to have been assigned first.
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
            ID = m_intSrcGroupObj.ID
        End Get
        Set(ByVal RHS As String)
            m_intSrcGroupObj.ID = RHS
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

#End Region

#End Region 'Properties

#Region "Methods"

    ''' <summary>
    ''' Caches the four items and the sub-group that the typed properties use. The names must match
    ''' the keys registered in SStripPeripheralTempl. It only works on a group already built from
    ''' that template, which is why MakeFromTemplate builds before calling it and SourceGroup checks
    ''' for a template.
    ''' </summary>
    Private Sub sb_ConnectSpecialRefs()

        m_var_setNumber = m_objSrcGroup.Items("setNumber")
        m_var_thickness = m_objSrcGroup.Items("thickness")
        m_var_width = m_objSrcGroup.Items("width")
        m_var_degreesFromVertical = m_objSrcGroup.Items("degreesFromVertical")

        ' Takes element 1 of the CentrePosition list and converts it to the CentrePosition class
        ' when assigning it. The template's AutoMakeCount of 1 ensures this element exists once
        ' the group is built.
        m_grp_CentrePosition = m_objSrcGroup("CentrePosition")(1)

    End Sub

#Region "IDataset Interface"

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

    Public Sub MakeFromTemplate(ByVal intTempl As _ITemplatePackage, ByVal sGroupName As String, _
                     ByVal sID As String, ByVal bTopLevel As Boolean) Implements _IDataGroup.MakeFromTemplate
        ' Building must happen before caching. In the other order, sb_ConnectSpecialRefs would
        ' look up items that do not exist yet.
        m_objSrcGroup.MakeFromTemplate(intTempl, sGroupName, sID, bTopLevel)
        sb_ConnectSpecialRefs()
    End Sub

    Public Sub Free() Implements _IDataGroup.Free
        ' If the inner group raises FreeMe while freeing, m_objSrcGroup_FreeMe passes it on as
        ' ReleaseMe.
        m_objSrcGroup.Free()
    End Sub

    Public Sub SetSubGroupCount(ByVal sGroupName As String, ByVal iCount As Integer) Implements _IDataGroup.SetSubGroupCount
        m_objSrcGroup.SetSubGroupCount(sGroupName, iCount)
    End Sub

    Public Sub Reset(Optional ByVal bDeep As Boolean = True) Implements _IDataGroup.Reset
        m_objSrcGroup.Reset(bDeep)
    End Sub

#End Region

#Region "Serialisation Interface"

    Public Sub LoadXML(ByRef intElement As System.Xml.XmlElement) Implements _IDataObject.LoadXML
        m_intSrcGroupObj.LoadXML(intElement)
    End Sub

    Public Function MakeXMLContent(ByRef XMLDoc As System.Xml.XmlDocument) As System.Xml.XmlDocumentFragment Implements _IDataObject.MakeXMLContent
        Return m_intSrcGroupObj.MakeXMLContent(XMLDoc)
    End Function

#End Region

#Region "Callback Interface"

    Public Sub AddHandler_Renamed(ByVal intHandler As IGroupCallbackHandler, Optional ByVal bCheckForExisting As Boolean = False) Implements _IGroupCallbackSource.AddHandler_Renamed
        ' Handlers are registered on the inner group's callback source, not on this wrapper.
        ' Callbacks therefore come from that group, and removal must go through the same path.
        m_intSrcGroupCBS.AddHandler_Renamed(intHandler, bCheckForExisting)
    End Sub

    Public Sub RemoveHandler_Renamed(ByVal intHandler As IGroupCallbackHandler) Implements _IGroupCallbackSource.RemoveHandler_Renamed
        m_intSrcGroupCBS.RemoveHandler_Renamed(intHandler)
    End Sub

#End Region

#Region "Pastthrough event handlers - the object being used is not a data object subclass, so we can't just connect the event"

    ''' <summary>
    ''' Each relay passes its arguments on as received. Because both sides are ByRef, a listener
    ''' that changes an argument changes the variable the inner group raised with.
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
		' Raised under the Private name ReleaseMe, which listeners see as the FreeMe event of
		' _IDataGroup.
		RaiseEvent ReleaseMe(intGroup)
	End Sub
#End Region

#End Region


End Class

''' <summary>
''' Wraps a generic set of groups and forwards every member to it. SourceGroupSet must be assigned
''' before any other member is used, since nothing here checks for Nothing.
''' </summary>
Public Class SStripPeripherals
	Implements _SStripPeripherals, _IDGSSpecialisation, _IDataGroups

	''' <summary>
	''' Set only through SourceGroupSet, which cannot be read back.
	''' </summary>
	Private m_objSrcSet As IDataGroups

#Region "Properties"

	''' <summary>
	''' Converts the element it finds into _SStripPeripheral. The stored group must implement that
	''' interface, or the conversion fails.
	''' </summary>
	Private ReadOnly Property _SStripPeripherals_Item(ByVal vntIndexKey As Object) As _SStripPeripheral Implements _SStripPeripherals.Item
		Get
			_SStripPeripherals_Item = m_objSrcSet(vntIndexKey)
		End Get
	End Property

	Public ReadOnly Property Items() As Collection Implements _IDataGroups.Items
		Get
			Items = m_objSrcSet.Items
		End Get
	End Property

	Public ReadOnly Property Count() As Integer Implements _IDataGroups.Count
		Get
			Count = m_objSrcSet.Count
		End Get
	End Property

	Public ReadOnly Property Item(ByVal vntIndexKey As Object) As _IDataGroup Implements _IDataGroups.Item
		Get
			' Returns the same element as the typed Item, but as a plain _IDataGroup with no
			' conversion.
			Item = m_objSrcSet(vntIndexKey)
		End Get
	End Property

	Public ReadOnly Property UniqueIndex() As Integer Implements _IDataGroups.UniqueIndex
		Get
			UniqueIndex = m_objSrcSet.UniqueIndex
		End Get
	End Property

	Public WriteOnly Property SourceGroupSet() As IDataGroups Implements _IDGSSpecialisation.SourceGroupSet
		Set(ByVal RHS As IDataGroups)
			m_objSrcSet = RHS
		End Set
	End Property


#End Region 'Properties

#Region "Methods"

	Public Function Add(ByVal objNewMember As _IDataGroup) As _IDataGroup Implements _IDataGroups.Add
		' Returns whatever the inner set returns, which may not be the object that was passed in.
		Add = m_objSrcSet.Add(objNewMember)
	End Function

	Public Function Exists(ByVal sKey As String) As Boolean Implements _IDataGroups.Exists
		Exists = m_objSrcSet.Exists(sKey)
	End Function

	Public Sub Remove(ByVal vntIndexKey As Object) Implements _IDataGroups.Remove
		m_objSrcSet.Remove(vntIndexKey)
	End Sub

#End Region
End Class

''' <summary>
''' Defines the shape of a strip peripheral group: exactly one CentrePosition sub-group and four
''' items. Every template member then forwards to the inner template that the constructor builds.
''' </summary>
Public Class SStripPeripheralTempl
    Implements _IDataGroupTemplate

    ''' <summary>
    ''' Becomes the GroupName of the inner template, unless GroupName is assigned again later.
    ''' </summary>
    Private Const sName As String = "SStripPeripheral"

    Private m_intGrp As IDataGroupTemplate

    Private Sub Class_Initialize_Renamed()
        Dim intItem As IDataItemDef
        Dim intGroupRef As IGroupRef

        m_intGrp = New IDataGroupTemplate
        m_intGrp.GroupName = sName

        'the CentrePosition subgroup
        intGroupRef = New IGroupRef
        ' The name and key match the lookup in sb_ConnectSpecialRefs.
        intGroupRef.GroupName = "CentrePosition"
        ' Setting auto-make to one and both limits to one means a built group always has exactly
        ' one CentrePosition. That is what lets sb_ConnectSpecialRefs take element 1 without
        ' checking.
        intGroupRef.AutoMakeCount = 1
        intGroupRef.LowCountLimit = 1
        intGroupRef.HighCountLimit = 1
        m_intGrp.AddGroupRef(intGroupRef, "CentrePosition")

        'the setNumber
        intItem = New IDataItemDef
        With intItem
            ' The item name and the key passed to AddItem must both stay equal to the string used
            ' in sb_ConnectSpecialRefs. Renaming only one of them breaks the cached lookup.
            .ItemName = "setNumber"
            ' Stored as an integer and read back through CInt in setNumberValue.
            .DataType = IDataItemDef.eDataObjectType.dotInteger
            .DefaultVal = Nothing
            .Units = " "
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(intItem, "setNumber")

        'The linear thickness part of the object size
        intItem = New IDataItemDef
        With intItem
            .ItemName = "thickness"
            ' Declared as Single, but the wrapper reads and writes it as Double. Values written
            ' with more precision than a Single holds may come back slightly changed.
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            .DefaultVal = Nothing
            .Units = "m"
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(intItem, "thickness")

        'the linear width part of the object size
        intItem = New IDataItemDef
        With intItem
            .ItemName = "width"
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            .DefaultVal = Nothing
            .Units = "m"
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(intItem, "width")

        'the angle from vertical
        intItem = New IDataItemDef
        With intItem
            ' The same naming rule applies here: degreesFromVertical must match the lookup in
            ' sb_ConnectSpecialRefs.
            .ItemName = "degreesFromVertical"
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            .DefaultVal = Nothing
            .Units = " "
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(intItem, "degreesFromVertical")

    End Sub

    Public Sub New()
        MyBase.New()
        ' Building the definition in the constructor means every forwarder below finds m_intGrp
        ' already set.
        Class_Initialize_Renamed()
    End Sub

    Public Function AddGroupRef(ByVal intRef As IGroupRef, Optional ByVal sKey As String = "") As IGroupRef Implements _IDataGroupTemplate.AddGroupRef
        ' Refs added later extend the same definition that the constructor filled in. They do not
        ' replace the CentrePosition ref.
        Return m_intGrp.AddGroupRef(intRef, sKey)
    End Function

    Public Function AddItem(ByVal intItem As IDataItemDef, Optional ByVal sKey As String = "") As IDataItemDef Implements _IDataGroupTemplate.AddItem
        ' Items added later sit next to the four built-in items. A key that is already in use
        ' behaves however the inner template handles duplicates.
        Return m_intGrp.AddItem(intItem, sKey)
    End Function

    Public Property GroupName() As String Implements _IDataGroupTemplate.GroupName
        Get
            GroupName = m_intGrp.GroupName
        End Get
        Set(ByVal Value As String)
            m_intGrp.GroupName = Value
        End Set
    End Property

    Public ReadOnly Property GroupRefCount() As Integer Implements _IDataGroupTemplate.GroupRefCount
        Get
            Return m_intGrp.GroupRefCount
        End Get
    End Property

    Public ReadOnly Property GroupRefs(ByVal Index As Object) As IGroupRef Implements _IDataGroupTemplate.GroupRefs
        Get
            GroupRefs = m_intGrp.GroupRefs(Index)
        End Get
    End Property

    Public ReadOnly Property ItemCount() As Integer Implements _IDataGroupTemplate.ItemCount
        Get
            Return m_intGrp.ItemCount
        End Get
    End Property

    Public ReadOnly Property Item(ByVal Index As Object) As IDataItemDef Implements _IDataGroupTemplate.Item
        Get
            Item = m_intGrp.Item(Index)
        End Get
    End Property

    Public Property ParentPackage() As _ITemplatePackage Implements _IDataGroupTemplate.ParentPackage
        Get
            ParentPackage = m_intGrp.ParentPackage
        End Get
        Set(ByVal Value As _ITemplatePackage)
            m_intGrp.ParentPackage = Value
        End Set
    End Property

    ''' <summary>
    ''' Private, so it can only be called through _IDataGroupTemplate.Free, which frees the inner
    ''' template.
    ''' </summary>
    Private Sub Free() Implements _IDataGroupTemplate.Free
        m_intGrp.Free()
    End Sub

End Class
