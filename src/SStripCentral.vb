' Wraps a generic data group as a typed strip object. Members of _IDataGroup, _IDataObject and
' _IGroupCallbackSource are forwarded to one source group. Four named items and the CentrePosition
' subgroup are also cached so callers can reach them as typed properties. SourceGroup must be
' assigned first, because every forwarding member dereferences the stored source. The cached
' references are filled only when SourceGroup is set to a group that already has a Template, or
' after MakeFromTemplate builds the source. Events raised by the source are re-raised from this
' object, so subscribers never need the source itself.
Option Strict On
Option Explicit On

Imports System.Xml

Public Class SStripCentral
    Implements _SStripCentral, _IDGSpecialisation, _IGroupCallbackSource, _IDataObject, _IDataGroup

#Region "Definitions"
    ''' <summary>
    ''' WithEvents makes the Handles clauses below follow whatever object is assigned here;
    ''' reassigning the field detaches them from the old source and attaches them to the new one.
    ''' </summary>
    Private WithEvents m_objSrcGroup As _IDataGroup
    ''' <summary>
    ''' This field and the next hold the same object as m_objSrcGroup, viewed through other
    ''' interfaces; the SourceGroup setter is the only place that updates all three together.
    ''' </summary>
    Private m_intSrcGroupObj As _IDataObject
    Private m_intSrcGroupCBS As _IGroupCallbackSource

    ''' <summary>
    ''' Each item field is found by its exact name in sb_ConnectSpecialRefs, and the names must
    ''' match the ItemName strings defined in SStripCentralTempl.
    ''' </summary>
    Private m_var_setNumber As IDataItem
    Private m_var_thickness As IDataItem
    Private m_var_width As IDataItem
    Private m_var_degreesFromVertical As IDataItem

    ''' <summary>
    ''' Filled only by sb_ConnectSpecialRefs. Until MakeFromTemplate runs or a built group is
    ''' assigned, this and the four item fields are Nothing.
    ''' </summary>
    Private m_grp_CentrePosition As CentrePosition
#End Region

    Public ReadOnly Property setNumber As _IDataItem Implements _SStripCentral.setNumber
        Get
            Return m_var_setNumber
        End Get
    End Property
    ''' <summary>
    ''' eSource selects which stored value is read or written, defaulting to dsStdOrder; CType uses
    ''' VB conversion from Object, so a stored 3.6 reads back as 4 and 2.5 as 2 (banker's rounding).
    ''' </summary>
    Public Property setNumberValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Integer
        Get
            Return CType(m_var_setNumber.Value(eSource), Integer)
        End Get
        Set(ByVal Value As Integer)
            m_var_setNumber.Value(eSource) = Value
        End Set
    End Property

    Public ReadOnly Property thickness As _IDataItem Implements _SStripCentral.thickness
        Get
            Return m_var_thickness
        End Get
    End Property
    ''' <summary>
    ''' The template declares thickness, width and degreesFromVertical as dotSingle, and these
    ''' getters convert the stored value to Double with CType.
    ''' </summary>
    Public Property thicknessValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double Implements _SStripCentral.thicknessValue
        Get
            Return CType(m_var_thickness.Value(eSource), Double)
        End Get
        Set(ByVal Value As Double)
            m_var_thickness.Value(eSource) = Value
        End Set
    End Property

    Public ReadOnly Property width As _IDataItem Implements _SStripCentral.width
        Get
            Return m_var_width
        End Get
    End Property
    Public Property widthValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double Implements _SStripCentral.widthValue
        Get
            Return CType(m_var_width.Value(eSource), Double)
        End Get
        Set(ByVal Value As Double)
            m_var_width.Value(eSource) = Value
        End Set
    End Property

    Public ReadOnly Property degreesFromVertical As _IDataItem Implements _SStripCentral.degreesFromVertical
        Get
            Return m_var_degreesFromVertical
        End Get
    End Property
    Public Property degreesFromVerticalValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double Implements _SStripCentral.degreesFromVerticalValue
        Get
            Return CType(m_var_degreesFromVertical.Value(eSource), Double)
        End Get
        Set(ByVal Value As Double)
            m_var_degreesFromVertical.Value(eSource) = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the concrete CentrePosition cached by sb_ConnectSpecialRefs, exposed only through
    ''' its _CentrePosition interface.
    ''' </summary>
    Public ReadOnly Property CentrePosition As _CentrePosition Implements _SStripCentral.CentrePosition
        Get
            Return m_grp_CentrePosition
        End Get
    End Property

    ''' <summary>
    ''' Setting a built source (Template set) refreshes the cached item and subgroup references.
    ''' For an unbuilt group only MakeFromTemplate does that.
    ''' </summary>
    Public Property SourceGroup As _IDataGroup Implements _IDGSpecialisation.SourceGroup
        Get
            Return m_objSrcGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            m_objSrcGroup = Value
            ' These CType casts throw InvalidCastException when the assigned group does not
            ' implement _IDataObject or _IGroupCallbackSource; a Nothing source passes through as
            ' Nothing.
            m_intSrcGroupObj = CType(m_objSrcGroup, _IDataObject)
            m_intSrcGroupCBS = CType(m_objSrcGroup, _IGroupCallbackSource)
            ' AndAlso keeps Template from being read on a Nothing source; an unbuilt group has no
            ' items yet, so the lookup is left to MakeFromTemplate.
            If Not m_objSrcGroup Is Nothing AndAlso Not m_objSrcGroup.Template Is Nothing Then sb_ConnectSpecialRefs()
        End Set
    End Property

    Public Property RootGroup As _IDataGroup Implements _IDataObject.RootGroup
        Get
            ' This reads through a fresh TryCast of the source rather than the cached
            ' m_intSrcGroupObj; both refer to the same object.
            RootGroup = TryCast(m_objSrcGroup, _IDataObject).RootGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            TryCast(m_objSrcGroup, _IDataObject).RootGroup = Value
        End Set
    End Property

    Public ReadOnly Property Items As IDataItems Implements _IDataGroup.Items
        Get
            Return m_objSrcGroup.Items
        End Get
    End Property

    Public WriteOnly Property ParentDataSet As DataSet Implements _IDataGroup.ParentDataSet
        Set(ByVal Value As DataSet)
            m_objSrcGroup.ParentDataSet = Value
        End Set
    End Property

    Public Property ParentGroup As _IDataGroup Implements _IDataObject.ParentGroup
        Get
            Return TryCast(m_objSrcGroup, _IDataObject).ParentGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            TryCast(m_objSrcGroup, _IDataObject).ParentGroup = Value
        End Set
    End Property

    ''' <summary>
    ''' As the default member, obj("CentrePosition") on this wrapper returns that subgroup list;
    ''' sb_ConnectSpecialRefs uses the source's own default member in the same way.
    ''' </summary>
    Default Public ReadOnly Property SubGroupList(ByVal sGroupName As Object) As _IDataGroups Implements _IDataGroup.SubGroupList
        Get
            Return m_objSrcGroup.SubGroupList(sGroupName)
        End Get
    End Property

    Public ReadOnly Property SubGroups As IDataGroups Implements _IDataGroup.SubGroups
        Get
            Return m_objSrcGroup.SubGroups
        End Get
    End Property

    Public Property Tag As Object Implements _IDataGroup.Tag
        Get
            Tag = m_objSrcGroup.Tag
        End Get
        Set(ByVal Value As Object)
            m_objSrcGroup.Tag = Value
        End Set
    End Property

    Public Property Template As _IDataGroupTemplate Implements _IDataGroup.Template
        Get
            Return m_objSrcGroup.Template
        End Get
        Set(ByVal Value As _IDataGroupTemplate)
            m_objSrcGroup.Template = Value
        End Set
    End Property

    Public ReadOnly Property ContainerDataSet As DataSet Implements _IDataObject.ContainerDataSet
        Get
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
        Set(ByVal Value As String)
            m_intSrcGroupObj.ID = Value
        End Set
    End Property

    Public ReadOnly Property ObjectName As String Implements _IDataObject.ObjectName
        Get
            Return m_intSrcGroupObj.ObjectName
        End Get
    End Property

    Public ReadOnly Property ObjectType As IDataItemDef.eDataObjectType Implements _IDataObject.ObjectType
        Get
            Return m_intSrcGroupObj.ObjectType
        End Get
    End Property

#Region "sb_ConnectSpecialRefs"
    ''' <summary>
    ''' Refreshes all five cached references from the current source. Statements run in order, so if
    ''' one lookup or cast throws, the fields assigned before it keep their new values and the rest
    ''' keep their old ones; the caller gets no error.
    ''' </summary>
    Private Sub sb_ConnectSpecialRefs()
        Try
            m_var_setNumber = CType(m_objSrcGroup.Items("setNumber"), IDataItem)
            m_var_thickness = CType(m_objSrcGroup.Items("thickness"), IDataItem)
            m_var_width = CType(m_objSrcGroup.Items("width"), IDataItem)
            m_var_degreesFromVertical = CType(m_objSrcGroup.Items("degreesFromVertical"), IDataItem)

            ' The template defines exactly one CentrePosition subgroup, and element 1 of that list
            ' is taken here; the CType to the concrete class requires the built subgroup to be a
            ' CentrePosition instance.
            m_grp_CentrePosition = CType(m_objSrcGroup("CentrePosition")(1), CentrePosition)

        Catch
            'Catch any silly runtime errors and get on with it.
        End Try
    End Sub
#End Region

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
    ''' The order matters: the source must build its items and subgroups before
    ''' sb_ConnectSpecialRefs can look them up by name.
    ''' </summary>
    Public Sub MakeFromTemplate(ByVal intTempl As _ITemplatePackage, ByVal sGroupName As String, ByVal sID As String, ByVal bTopLevel As Boolean) Implements _IDataGroup.MakeFromTemplate
        m_objSrcGroup.MakeFromTemplate(intTempl, sGroupName, sID, bTopLevel)
        sb_ConnectSpecialRefs()
    End Sub

    ''' <summary>
    ''' The cached item and subgroup fields are left as they are after the source is freed.
    ''' </summary>
    Public Sub Free() Implements _IDataGroup.Free
        m_objSrcGroup.Free()
    End Sub

    Public Sub SetSubGroupCount(ByVal sGroupName As String, ByVal iCount As Integer) Implements _IDataGroup.SetSubGroupCount
        m_objSrcGroup.SetSubGroupCount(sGroupName, iCount)
    End Sub

    Public Sub Reset(Optional ByVal bDeep As Boolean = True) Implements _IDataGroup.Reset
        m_objSrcGroup.Reset(bDeep)
    End Sub

    ''' <summary>
    ''' Loading goes straight to the source, and sb_ConnectSpecialRefs is not called afterwards.
    ''' </summary>
    Public Sub LoadXML(ByRef intElement As System.Xml.XmlElement) Implements _IDataObject.LoadXML
        m_intSrcGroupObj.LoadXML(intElement)
    End Sub

    Public Function MakeXMLContent(ByRef XMLDoc As XmlDocument) As XmlDocumentFragment Implements _IDataObject.MakeXMLContent
        Return m_intSrcGroupObj.MakeXMLContent(XMLDoc)
    End Function

    ''' <summary>
    ''' Handlers are registered on the source itself, so the source, not this wrapper, is the object
    ''' that invokes them.
    ''' </summary>
    Public Sub AddHandler_Renamed(ByVal intHandler As IGroupCallbackHandler, Optional ByVal bCheckForExisting As Boolean = False) Implements _IGroupCallbackSource.AddHandler_Renamed
        m_intSrcGroupCBS.AddHandler_Renamed(intHandler, bCheckForExisting)
    End Sub

    Public Sub RemoveHandler_Renamed(ByVal intHandler As IGroupCallbackHandler) Implements _IGroupCallbackSource.RemoveHandler_Renamed
        m_intSrcGroupCBS.RemoveHandler_Renamed(intHandler)
    End Sub

    ''' <summary>
    ''' Every event parameter is ByRef through the relay handlers below, so a subscriber's
    ''' assignment to an argument passes back to the source's RaiseEvent.
    ''' </summary>
    Public Event CreatedSubGroup(ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup) Implements _IDataGroup.CreatedSubGroup
    Public Event DeletingSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletingSubGroup
    Public Event DeletedSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletedSubGroup
    ''' <summary>
    ''' FreeMe is implemented by a private event, so clients can subscribe to it only through the
    ''' _IDataGroup interface.
    ''' </summary>
    Private Event ReleaseMe(ByRef intGroup As _IDataGroup) Implements _IDataGroup.FreeMe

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
    ''' Relays the source's FreeMe as this object's ReleaseMe, which is the event behind
    ''' _IDataGroup.FreeMe.
    ''' </summary>
    Private Sub m_objSrcGroup_FreeMe(ByRef intGroup As _IDataGroup) Handles m_objSrcGroup.FreeMe
        RaiseEvent ReleaseMe(intGroup)
    End Sub
End Class
