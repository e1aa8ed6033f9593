Imports System.Xml
Imports System.Reflection

''' <summary>
''' Provides common functionality to all groups in a group set.
''' </summary>
''' <remarks>
''' </remarks>
Public Class DummyTubeLine
    Implements _IDataGroup, _IGroupCallbackSource, _IDataObject, _IDGSpecialisation

#Region "Class Properties"

#Region "Member Variables"


    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below follow whatever object SourceGroup
    ''' assigns. Reassigning it unhooks the old source's events and hooks the new one's, so only
    ''' the current source's events are relayed.
    ''' </summary>
    Private WithEvents m_objSrcGroup As _IDataGroup
    ''' <summary>
    ''' This is the same object as m_objSrcGroup, held through the other two interfaces. Both
    ''' fields are refreshed only by the SourceGroup setter.
    ''' </summary>
    Private m_intSrcGroupObj As _IDataObject
    Private m_intSrcGroupCBS As _IGroupCallbackSource

    'Declare a variable for each data item...
    Private m_var_outsideDiameter As IDataItem

    'Declare a variable for each special group reference...
    Private m_grpset_CentrePosition As CentrePositions

#End Region 'Member Variables

#End Region 'Class Properties

#Region "Public Interface"

    ''' <summary>
    ''' indicates that a sub-group has been created.
    ''' </summary>
    ''' <param>intParent</param>
    ''' <param>intNewGroup </param>
    ''' <remarks>
    ''' </remarks>
    Public Event CreatedSubGroup(ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup) _
        Implements _IDataGroup.CreatedSubGroup

    ''' <summary>
    ''' indicates that a sub-group is about to be deleted.
    ''' </summary>
    ''' <param>intParent</param>
    ''' <param>sSubGroupID </param>
    ''' <remarks>
    ''' </remarks>
    Public Event DeletingSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) _
        Implements _IDataGroup.DeletingSubGroup

    ''' <summary>
    ''' Indicates that a sub-group has been deleted
    ''' </summary>
    ''' <param>intParent</param>
    ''' <param>sSubGroupID </param>
    ''' <remarks>
    ''' </remarks>
    Public Event DeletedSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) _
        Implements _IDataGroup.DeletedSubGroup

    ''' <summary>
    ''' Indicates that a group object can now be safely released by the main application.
    ''' </summary>
    ''' <param name="intGroup"></param>
    ''' <remarks></remarks>
    Private Event ReleaseMe(ByRef intGroup As _IDataGroup) Implements _IDataGroup.FreeMe

    ''' <summary>
    ''' A direct reference to the data item object: "." may be used in place of this property
    ''' if you don't want to pass strings inside quotes to the Value property.
    ''' </summary>
    ''' <value> </value>
    ''' <remarks> 
    ''' </remarks>
    Public ReadOnly Property outsideDiameter() As _IDataItem
        Get
            'Return a reference to the actual item...
            Return m_var_outsideDiameter
        End Get
    End Property

    'Methods for accessing data items within the group
    Public Property outsideDiameterValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
        Get
            ' If Value yields Nothing, the conversion gives 0, so an unset diameter reads as
            ' 0. This throws NullReferenceException if sb_ConnectSpecialRefs has not run yet.
            Return CType(m_var_outsideDiameter.Value(eSource), Double)
        End Get
        Set(ByVal Value As Double)
            ' The same eSource selects the value on read and on write; the default is
            ' dsStdOrder. The template declares this item as single, in metres, and no unit
            ' conversion is done here.
            m_var_outsideDiameter.Value(eSource) = Value
        End Set
    End Property

    'for each special group ref...
    Public ReadOnly Property CentrePosition() As _CentrePositions
        Get
            'show a reference to the group
            Return m_grpset_CentrePosition
        End Get
    End Property

    ''' <summary>
    ''' A pointer to the source group set that this group is based on.
    ''' The application should us this to connect the group so that it can respond
    ''' to events on the source group.
    ''' </summary>
    ''' <value> </value>
    ''' <remarks>
    ''' </remarks>
    Public Property SourceGroup() As _IDataGroup Implements _IDGSpecialisation.SourceGroup
        Get
            'return the pointer to the source group
            Return m_objSrcGroup
        End Get
        Set(ByVal Value As _IDataGroup)

            'store the reference
            m_objSrcGroup = Value

            'make references to the interfaces
            'for use in delegating their properties and methods
            'NOTE: this class implements IDataGroup entirely
            'as a simple delegation wrapper for that on the source group...
            m_intSrcGroupObj = CType(m_objSrcGroup, _IDataObject)
            ' CType on Nothing gives Nothing, so clearing the source clears all three fields.
            ' A source lacking _IDataObject or _IGroupCallbackSource throws
            ' InvalidCastException here. Every member below dereferences these fields, so each
            ' throws NullReferenceException until a source is set.
            m_intSrcGroupCBS = CType(m_objSrcGroup, _IGroupCallbackSource)
            If Not m_objSrcGroup Is Nothing AndAlso Not m_objSrcGroup.Template Is Nothing Then sb_ConnectSpecialRefs()

        End Set
    End Property


    Public Property RootGroup() As _IDataGroup Implements _IDataObject.RootGroup
        Get
            ' Once SourceGroup has been set, this TryCast gives the same reference as
            ' m_intSrcGroupObj.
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
        Set(value As DataSet)
            m_objSrcGroup.ParentDataSet = value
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
    ''' This uses the source group's default indexed property, the same lookup
    ''' sb_ConnectSpecialRefs uses to fetch "CentrePosition".
    ''' </summary>
    Public ReadOnly Property SubGroupList(ByVal sGroupName As Object) As _IDataGroups Implements _IDataGroup.SubGroupList
        Get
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

    ''' <summary>
    ''' This is not bound to _IDataGroup, and setting it replaces the source group's template.
    ''' </summary>
    Public Property Template() As _IDataGroupTemplate Implements _IDataGroup.Template
        Get
            Return m_objSrcGroup.Template
        End Get
        Set(ByVal value As _IDataGroupTemplate)
            m_objSrcGroup.Template = value
        End Set
    End Property


    ''' <summary>
    ''' Returns the DataSet that this object instance is a part of.
    ''' </summary>
    ''' <value></value>
    ''' <remarks>
    ''' </remarks>
    Public ReadOnly Property ContainerDataSet() As DataSet Implements _IDataObject.ContainerDataSet
        Get
            ' ContainerDataSet and DisplayName implement _IDataObject, so any reference reaches them.
            Return m_intSrcGroupObj.ContainerDataSet
        End Get
    End Property

    Public ReadOnly Property DisplayName As String Implements _IDataObject.DisplayName
        Get
            Return m_intSrcGroupObj.DisplayName
        End Get
    End Property

    ''' <summary>
    ''' A unique identifier for this object instance.
    ''' </summary>
    ''' <value> </value>
    ''' <remarks> 
    ''' </remarks>
    Public Property ID() As String Implements _IDataObject.ID
        Get
            ID = m_intSrcGroupObj.ID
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

    ''' <summary>
    ''' Returns a value indicating what type of object this is.
    ''' </summary>
    ''' <value>
    ''' </value>
    ''' <remarks>
    ''' </remarks>
    Public ReadOnly Property ObjectType() As IDataItemDef.eDataObjectType Implements _IDataObject.ObjectType
        Get
            Return m_intSrcGroupObj.ObjectType
        End Get
    End Property


    ''' <summary>
    ''' This must run after the source group holds its items and sub-groups: it is called from
    ''' MakeFromTemplate, or when an already built group is assigned to SourceGroup. Until then
    ''' outsideDiameter and CentrePosition return Nothing. The keys
    ''' "outsideDiameter" and "CentrePosition" must match those added in DummyTubeLineTempl. The
    ''' sub-group list must be a CentrePositions, or the CType throws InvalidCastException.
    ''' </summary>
    Private Sub sb_ConnectSpecialRefs()

        'Connect special refs...

        'Note - special data items should always exist!
        'so no need to check for this (unlike group refs)
        'these are all statically defined and are part of VB code
        'that makes use of them will fail at compile time if they dont exist
        'therefore the code is tested and not run-time dependent

        'outsideDiameter 
        m_var_outsideDiameter = CType(m_objSrcGroup.Items("outsideDiameter"), IDataItem)

        'CentrePosition 
        m_grpset_CentrePosition = CType(m_objSrcGroup("CentrePosition"), CentrePositions)

    End Sub


    ''' <summary>
    ''' This function will determine whether the specified sub-group can be created.
    ''' </summary>
    ''' <param name="sGroupName">Sub-group name(s) in the format {GROUP1.KEY1,GROUP2.KEY2...}</param>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    Public Function CanCreateSubGroup(ByVal sGroupName As String) As Boolean Implements _IDataGroup.CanCreateSubGroup
        Return m_objSrcGroup.CanCreateSubGroup(sGroupName)
    End Function

    ''' <summary>
    ''' Determines whether or not the specified sub-group can be deleted.
    ''' </summary>
    ''' <param name="sGroupName">Sub-group name(s) in the format GROUP1.KEY1</param>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    Public Function CanDeleteSubGroup(ByVal sGroupName As String) As Boolean Implements _IDataGroup.CanDeleteSubGroup
        Return m_objSrcGroup.CanDeleteSubGroup(sGroupName)
    End Function

    ''' <summary>
    ''' Creates a sub-group and adds it to the nominated sub-group list.
    ''' </summary>
    ''' <param name="sGroupName">Sub-group name(s) in the format {GROUP1.KEY1}</param>
    ''' <returns>
    ''' The object reference of the created group.
    ''' </returns>
    ''' <remarks>
    ''' </remarks>
    Public Function CreateSubGroup(ByVal sGroupName As String) As _IDataGroup _
        Implements _IDataGroup.CreateSubGroup
        Return m_objSrcGroup.CreateSubGroup(sGroupName)
    End Function

    ''' <summary>
    ''' Deletes a sub-group from the nominated sub-group list
    ''' </summary>
    ''' <param name="sID">The index of the sub-group in the list.</param>
    ''' <remarks>
    ''' </remarks>
    Public Sub DeleteSubGroup(ByVal sID As String) Implements _IDataGroup.DeleteSubGroup
        m_objSrcGroup.DeleteSubGroup(sID)
    End Sub

    ''' <summary>
    ''' Iterates through the data item defs defined in the XML template
    ''' and scans to see if data items of those names exist in the data set.
    ''' If so, then it makes a data item instance for the item.
    ''' If not, then it makes one anyway - but does not set the tag property.
    ''' the routine does not iterate items in the data set.
    ''' </summary>
    ''' <param>intTempl </param>
    ''' <remarks>
    ''' </remarks>
    Public Sub MakeFromTemplate(ByVal intTempl As _ITemplatePackage, _
    ByVal sGroupName As String, ByVal sID As String, ByVal bTopLevel As Boolean) _
    Implements _IDataGroup.MakeFromTemplate

        m_objSrcGroup.MakeFromTemplate(intTempl, sGroupName, sID, bTopLevel)

        ' This runs after the source call so the lookups see the items and sub-groups the
        ' template has just built.
        sb_ConnectSpecialRefs()

    End Sub

    Public Function FindObject(ByVal sID As String) As _IDataObject Implements _IDataGroup.FindObject
        FindObject = m_objSrcGroup.FindObject(sID)
    End Function


    ''' <summary>
    ''' Frees the group instance, removing its reference to the 
    ''' source group and trashing all contained object references.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub Free() Implements _IDataGroup.Free
        ' The source is freed first, so its FreeMe still reaches this wrapper's listeners. Then
        ' the wrapper lets go of the source, the item and the sub-group list.
        m_objSrcGroup.Free()
        m_objSrcGroup = Nothing
        m_intSrcGroupObj = Nothing
        m_intSrcGroupCBS = Nothing
        m_var_outsideDiameter = Nothing
        m_grpset_CentrePosition = Nothing
    End Sub

    Public Sub SetSubGroupCount(ByVal sGroupName As String, ByVal iCount As Integer) Implements _IDataGroup.SetSubGroupCount
        m_objSrcGroup.SetSubGroupCount(sGroupName, iCount)
    End Sub

    ''' <summary>
    ''' Sets all data item tags to nothing.
    ''' </summary>
    ''' <remarks>
    ''' NOTE: if called with bDeep=TRUE, does NOT free and destroy sub-groups.
    ''' </remarks>
    Public Sub Reset(Optional ByVal bDeep As Boolean = True) Implements _IDataGroup.Reset
        ' bDeep is forwarded unchanged, and the cached outsideDiameter and CentrePosition
        ' references are not refreshed here.
        m_objSrcGroup.Reset(bDeep)
    End Sub

    ''' <summary>
    ''' push the data from the element passed into the data structure of this object,
    ''' </summary>
    ''' <param name="intElement"></param>
    ''' <remarks>
    ''' Note: this method must deal with all the cases where the data structure
    ''' may not match the XML node passed here.
    ''' </remarks>
    Public Sub LoadXML(ByRef intElement As XmlElement) Implements _IDataObject.LoadXML
        m_intSrcGroupObj.LoadXML(intElement)
    End Sub

    ''' <summary>
    ''' Generates an XML node containing all the information for this
    ''' object.
    ''' </summary>
    ''' <param name="XMLDoc">Must be passed to allow the method to access the factory
    ''' functionality of the dom object.</param>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    Public Function MakeXMLContent(ByRef XMLDoc As XmlDocument) As XmlDocumentFragment Implements _IDataObject.MakeXMLContent
        MakeXMLContent = m_intSrcGroupObj.MakeXMLContent(XMLDoc)
    End Function

    ''' <summary>
    ''' Registers the calling form so that it can be notified of changes 
    ''' made by other forms. 
    ''' </summary>
    ''' <param >intHandler</param>
    ''' <remarks>
    ''' </remarks>
    Public Sub AddHandler_Renamed(ByVal intHandler As IGroupCallbackHandler, Optional ByVal bCheckForExisting As Boolean = False) Implements _IGroupCallbackSource.AddHandler_Renamed
        ' Handlers register on the source group, not on this wrapper, so they stay with that
        ' source if SourceGroup is later reassigned. Remove them through the same source.
        m_intSrcGroupCBS.AddHandler_Renamed(intHandler, bCheckForExisting)
    End Sub

    Public Sub RemoveHandler_Renamed(ByVal intHandler As IGroupCallbackHandler) Implements _IGroupCallbackSource.RemoveHandler_Renamed
        m_intSrcGroupCBS.RemoveHandler_Renamed(intHandler)
    End Sub

#End Region 'Public Interface

#Region "Event/Method Hooks for sub-class"

#Region "Events"

    ''' <summary>
    ''' Each source event is relayed unchanged, and intParent is whatever the source passed, not
    ''' replaced by this wrapper. The ByRef arguments are passed straight through to the
    ''' listeners.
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
    ''' ReleaseMe is Private, so listeners can only subscribe through _IDataGroup.FreeMe on an
    ''' interface-typed reference.
    ''' </summary>
    Private Sub m_objSrcGroup_FreeMe(ByRef intGroup As _IDataGroup) Handles m_objSrcGroup.FreeMe

        RaiseEvent ReleaseMe(intGroup)

    End Sub

#End Region 'Events

#End Region 'Event/Method Hooks for sub-class


End Class 'DummyTubeLine
