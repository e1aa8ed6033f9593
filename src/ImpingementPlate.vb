' Wraps a generic data group as a typed impingement plate. Each data-object, data-group and
' callback-source member forwards to the wrapped source group, and the source group's four
' sub-group events are raised again as this object's own. The plate's four items and its
' CentrePosition sub-group are exposed as typed properties over references cached by
' sb_ConnectSpecialRefs. That cache is filled by MakeFromTemplate after the source group builds
' itself, or when SourceGroup is given a group that already has a template. The names looked up
' there must match the ones defined in ImpingementPlateTempl.
Option Strict Off
Option Explicit On

Public Class ImpingementPlate
	Implements _ImpingementPlate
	Implements _IDGSpecialisation
	Implements _IGroupCallbackSource
	Implements _IDataObject
	Implements _IDataGroup

	''' <summary>
	''' WithEvents, so assigning a new group in the SourceGroup setter moves the event handlers at
	''' the end of the class to it, and events from the previous group stop arriving.
	''' </summary>
	Private WithEvents m_objSrcGroup As _IDataGroup

	''' <summary>
	''' The source group again, seen as a callback source; under Option Strict Off the assignment
	''' casts at run time and throws if the group lacks that interface.
	''' </summary>
	Private m_intSrcGroupCBS As _IGroupCallbackSource

	Public Event CreatedSubGroup As _IDataGroup.CreatedSubGroupEventHandler Implements _IDataGroup.CreatedSubGroup
	Public Event DeletingSubGroup As _IDataGroup.DeletingSubGroupEventHandler Implements _IDataGroup.DeletingSubGroup
	Public Event DeletedSubGroup As _IDataGroup.DeletedSubGroupEventHandler Implements _IDataGroup.DeletedSubGroup
	Public Event FreeMe As _IDataGroup.FreeMeEventHandler Implements _IDataGroup.FreeMe

	''' <summary>
	''' The source group again, seen as a data object; ID, DisplayName, ObjectName, ObjectType,
	''' ContainerDataSet and the XML methods go through this view.
	''' </summary>
	Private m_intSrcGroupObj As _IDataObject

    ''' <summary>
    ''' The cached fields stay Nothing until sb_ConnectSpecialRefs runs (from MakeFromTemplate or on
    ''' assigning a built SourceGroup). Until then the ...Value properties fail.
    ''' </summary>
    Private m_var_PlateType As IDataItem
    '~~> ImpingementPlateType
    Public ReadOnly Property PlateType() As _IDataItem Implements _ImpingementPlate.PlateType
		Get
			PlateType = m_var_PlateType
		End Get
    End Property
    ''' <summary>
    ''' eSource defaults to dsStdOrder, and the item's value is converted to ImpingementPlateType on
    ''' the way out.
    ''' </summary>
    Public Property PlateTypeValue(Optional eSource as _IDataItem.eDataSource=_IDataItem.eDataSource.dsStdOrder) _
        As ExchangerPackage.ImpingementPlateType
        Get
            ' Reads through the cached item, so it throws a NullReferenceException until
            ' sb_ConnectSpecialRefs has run.
            PlateTypeValue = m_var_PlateType.Value(eSource)
        End Get
        Set(ByVal Value As ExchangerPackage.ImpingementPlateType)
            m_var_PlateType.Value(eSource) = Value
        End Set
    End Property
    Private m_var_thickness As IDataItem
    '~~> m
    Public ReadOnly Property thickness() As _IDataItem Implements _ImpingementPlate.thickness
        Get
            thickness = m_var_thickness
        End Get
    End Property
    ''' <summary>
    ''' The value is in metres, matching the Units "m" given for thickness in ImpingementPlateTempl.
    ''' </summary>
    Public Property thicknessValue(Optional eSource as _IDataItem.eDataSource=_IDataItem.eDataSource.dsStdOrder) _
        As Double Implements _ImpingementPlate.thicknessValue
        Get
            thicknessValue = m_var_thickness.Value(eSource)
        End Get
        Set(ByVal Value As Double)
            m_var_thickness.Value(eSource) = Value
        End Set
    End Property
    Private m_var_width As IDataItem
    '~~> m
    Public ReadOnly Property width() As _IDataItem Implements _ImpingementPlate.width
        Get
            width = m_var_width
        End Get
    End Property
    ''' <summary>
    ''' The value is in metres, as defined for width in ImpingementPlateTempl; it uses the same
    ''' eSource default as the other value properties.
    ''' </summary>
    Public Property widthValue(Optional eSource as _IDataItem.eDataSource=_IDataItem.eDataSource.dsStdOrder) _
        As Double Implements _ImpingementPlate.widthValue
        Get
            widthValue = m_var_width.Value(eSource)
        End Get
        Set(ByVal Value As Double)
            m_var_width.Value(eSource) = Value
        End Set
    End Property
    Private m_var_degreesFromVertical As IDataItem
    Public ReadOnly Property degreesFromVertical() As _IDataItem Implements _ImpingementPlate.degreesFromVertical
        Get
            degreesFromVertical = m_var_degreesFromVertical
        End Get
    End Property
    ''' <summary>
    ''' Goes through the cached degreesFromVertical item, with the same eSource default and the same
    ''' need for a prior connect.
    ''' </summary>
    Public Property degreesFromVerticalValue(Optional eSource as _IDataItem.eDataSource=_IDataItem.eDataSource.dsStdOrder) _
        As Double Implements _ImpingementPlate.degreesFromVerticalValue
        Get
            degreesFromVerticalValue = m_var_degreesFromVertical.Value(eSource)
        End Get
        Set(ByVal Value As Double)
            m_var_degreesFromVertical.Value(eSource) = Value
        End Set
    End Property
    ''' <summary>
    ''' Holds the first member of the CentrePosition sub-group list; the template auto-makes exactly
    ''' one, with limits 1 and 1.
    ''' </summary>
    Private m_grp_CentrePosition As CentrePosition
    Public ReadOnly Property CentrePosition() As _CentrePosition Implements _ImpingementPlate.CentrePosition
        Get
            CentrePosition = m_grp_CentrePosition
        End Get
    End Property


    '***************************************************************************
    Public Property SourceGroup() As _IDataGroup Implements _IDGSpecialisation.SourceGroup
        Get
            SourceGroup = m_objSrcGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            ' All three views of the group are assigned before connecting, because the connect
            ' step reads through m_objSrcGroup.
            m_objSrcGroup = Value
            m_intSrcGroupObj = m_objSrcGroup
            m_intSrcGroupCBS = m_objSrcGroup
            ' The connect step runs only for a group that already has a template, since an unbuilt
            ' group has no named items yet; assigning Nothing skips it, and the cached item fields
            ' keep their earlier values.
            If Not m_objSrcGroup Is Nothing AndAlso Not m_objSrcGroup.Template Is Nothing Then sb_ConnectSpecialRefs()
        End Set
    End Property
    Public Property RootGroup() As _IDataGroup Implements _IDataObject.RootGroup
        Get
            ' TryCast gives Nothing when the source does not implement _IDataObject, and the
            ' member access then throws.
            RootGroup = TryCast(m_objSrcGroup, _IDataObject).RootGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            TryCast(m_objSrcGroup, _IDataObject).RootGroup = Value
        End Set
    End Property
    Public ReadOnly Property Items() as IDataItems Implements _IDataGroup.Items
        Get
            Items = m_objSrcGroup.Items
        End Get
    End Property
    Public WriteOnly Property ParentDataSet() As DataSet Implements _IDataGroup.ParentDataSet
        Set(ByVal Value As DataSet)
            m_objSrcGroup.ParentDataSet = Value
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
    Public ReadOnly Property SubGroupList(sGroupName As Object) As _IDataGroups Implements _IDataGroup.SubGroupList
        Get
            ' Calls the source group's default member with the name, which returns the list of
            ' sub-groups under that name.
            SubGroupList = m_objSrcGroup(sGroupName)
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
        Set(ByVal Value As String)
            m_intSrcGroupObj.ID = Value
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
        ' The keys here are the item names given to AddItem in ImpingementPlateTempl; renaming an
        ' item there without changing it here leaves the lookup unable to find the item.
        m_var_PlateType = m_objSrcGroup.Items("PlateType")
        m_var_thickness = m_objSrcGroup.Items("thickness")
        m_var_width = m_objSrcGroup.Items("width")
        m_var_degreesFromVertical = m_objSrcGroup.Items("degreesFromVertical")
        ' The first call returns the CentrePosition sub-group list and (1) picks its single
        ' member; the result is cast to CentrePosition at run time, so that member must be of that
        ' type.
        m_grp_CentrePosition = m_objSrcGroup("CentrePosition")(1)

    End Sub
    Public Function CanCreateSubGroup(sGroupName As String) as Boolean _
                             Implements _IDataGroup.CanCreateSubGroup
        CanCreateSubGroup = m_objSrcGroup.CanCreateSubGroup(sGroupName)
    End Function

    Public Function CanDeleteSubGroup(sGroupName as string) as boolean _
                             Implements _IDataGroup.CanDeleteSubGroup
        CanDeleteSubGroup = m_objSrcGroup.CanDeleteSubGroup(sGroupName)
    End Function

    Public Function CreateSubGroup(sGroupName as string) as _IDataGroup _
                             Implements _IDataGroup.CreateSubGroup
        CreateSubGroup = m_objSrcGroup.CreateSubGroup(sGroupName)
    End Function

    Public Sub DeleteSubGroup(sID as string) _
                             Implements _IDataGroup.DeleteSubGroup
        m_objSrcGroup.DeleteSubGroup(sID)
    End Sub

    Public Function FindObject(sID as string) as _IDataObject Implements _IDataGroup.FindObject

        FindObject = m_objSrcGroup.FindObject(sID)

    End Function

    Public Sub MakeFromTemplate (intTempl as _ITemplatePackage, sGroupName  as string, _
                                  sID as string, bTopLevel as boolean) Implements _IDataGroup.MakeFromTemplate
            ' Builds the source group first, because connecting earlier would find none of the
            ' named items or the CentrePosition sub-group.
            m_objSrcGroup.MakeFromTemplate(intTempl, sGroupName, sID, bTopLevel)
            sb_ConnectSpecialRefs()

    End Sub


    Public Sub Free() _
                             Implements _IDataGroup.Free
        ' Only the source group is freed; this wrapper keeps its references to the source and to
        ' the cached items.
        m_objSrcGroup.Free()
    End Sub

    Public Sub SetSubGroupCount(sGroupName As String, iCount as integer) _
                             Implements _IDataGroup.SetSubGroupCount
        m_objSrcGroup.SetSubGroupCount(sGroupName, iCount)
    End Sub

    Public Sub Reset(Optional Byval bDeep as boolean = True) _
                            Implements _IDataGroup.Reset
        ' bDeep is passed through unchanged and is True when omitted.
        m_objSrcGroup.Reset(bDeep)
    End Sub

     'Load the DataObject current properties, items and subgroups
    ' from supplied XMLElement
    '--------------------------------------------------------------------------------
    Public Sub LoadXML(ByRef intElement as system.Xml.XmlElement) _
                            Implements _IDataObject.LoadXML
        ' The cached item fields are not rebound here and stay as last bound.
        m_intSrcGroupObj.LoadXML(intElement)

    End Sub


    ' Make the XML content as a child of the supplied parent
    ' node for saving to the XML file.
    ' Return the node just created
    '----------------------------------------------------------
    Public Function MakeXMLContent(ByRef XMLDoc as System.Xml.XmlDocument) _
                        as System.Xml.XmlDocumentFragment _
                            Implements _IDataObject.MakeXMLContent

        ' The fragment comes from the source group as it is; the wrapper adds nothing of its own
        ' to the XML.
        MakeXMLContent = m_intSrcGroupObj.MakeXMLContent(XMLDoc)

    End Function

    Public Sub AddHandler_Renamed(intHandler As IGroupCallbackHandler, optional bCheckForExisting as Boolean=False) _
                            Implements _IGroupCallbackSource.AddHandler_Renamed
        ' Handler registration goes through the callback-source view of the source group and fails
        ' if SourceGroup has not been set.
        m_intSrcGroupCBS.AddHandler_Renamed(intHandler, bCheckForExisting)
    End Sub

    Public Sub RemoveHandler_Renamed(intHandler as IGroupCallbackHandler) _
                            Implements _IGroupCallbackSource.RemoveHandler_Renamed
        m_intSrcGroupCBS.RemoveHandler_Renamed(intHandler)
    End Sub


    '==============================================================
    Private Sub m_objSrcGroup_CreatedSubGroup(ByRef intParent As _IDataGroup, _
                                                ByRef intNewGroup As _IDataGroup) Handles m_objSrcGroup.CreatedSubGroup

        ' Raised again with the same arguments, so subscribers to this wrapper see exactly what
        ' the source group reported.
        RaiseEvent CreatedSubGroup(intParent, intNewGroup)

    End Sub
    '==============================================================
    Private Sub m_objSrcGroup_DeletedSubGroup(ByRef intParent As _IDataGroup, _
                                                ByRef sSubGroupID As String) Handles m_objSrcGroup.DeletedSubGroup

        ' Passes on the deleted sub-group's ID exactly as the source reported it.
        RaiseEvent DeletedSubGroup(intParent, sSubGroupID)

    End Sub
    '==============================================================
    Private Sub m_objSrcGroup_DeletingSubGroup(ByRef intParent As _IDataGroup, _
                                                ByRef sSubGroupID As String) Handles m_objSrcGroup.DeletingSubGroup

        ' Raised before the deletion, passing on the same parent and ID.
        RaiseEvent DeletingSubGroup(intParent, sSubGroupID)

    End Sub
    '==============================================================
    Private Sub m_objSrcGroup_FreeMe(ByRef intGroup As _IDataGroup) Handles m_objSrcGroup.FreeMe

        ' The group argument is passed on as the source gave it, not replaced by this wrapper.
        RaiseEvent FreeMe(intGroup)

    End Sub
    '==============================================================

End Class
