' Holds one instance of a data group built from a group template. The group has its own data
' items, named sets of child groups, and links to its parent group, root group and containing data
' set. MakeFromTemplate fills the group, creating items and the minimum number of child groups
' through CreateSubGroup, which builds each child the same way, recursively. Each child gets a
' backslash-separated ID under its parent, and FindObject walks that path back down. Creating and
' deleting children report to registered callback handlers and raise events, Free tears down the
' whole subtree, and LoadXML and MakeXMLContent move the tree to and from XML, naming child
' elements after group names.
Imports System.Collections.Generic
Imports System.Xml

Public Class IDataGroup
    Implements _IDataGroup
    Implements _IDataObject
    Implements _IGroupCallbackSource
    Public Event CreatedSubGroup As _IDataGroup.CreatedSubGroupEventHandler Implements _IDataGroup.CreatedSubGroup
    Public Event DeletingSubGroup As _IDataGroup.DeletingSubGroupEventHandler Implements _IDataGroup.DeletingSubGroup
    Public Event DeletedSubGroup As _IDataGroup.DeletedSubGroupEventHandler Implements _IDataGroup.DeletedSubGroup
    ''' <summary>
    ''' Raised by Free after the callback notice and before children, items and links are released,
    ''' so handlers still see a complete group.
    ''' </summary>
    Public Event FreeMe As _IDataGroup.FreeMeEventHandler Implements _IDataGroup.FreeMe

    ''' <summary>
    ''' Sends callback notices to the handlers added through AddHandler_Renamed; Free sets it to
    ''' Nothing.
    ''' </summary>
    Private m_objCBHandler As New GroupCBSourceHelper
    ''' <summary>
    ''' Maps each group name to its set of child groups; values are stored as Object and cast to
    ''' _IDataGroups when read. A name gets its entry either up front in MakeFromTemplate or on the
    ''' first CreateSubGroup for it.
    ''' </summary>
    Private ReadOnly m_dctSubGroupSets As New Dictionary(Of String, Object)

    ''' <summary>
    ''' Keys the item by the given ID, whereas MakeFromTemplate keys items by their ObjectName;
    ''' FindObject looks items up by that key.
    ''' </summary>
    Friend Sub AddItem(ByVal intItem As IDataItem, ByVal sID As String)
        m_objDataItems.Add(intItem, sID)
    End Sub
    Friend Function AddSubGroupSet(ByVal sSetName As String) As _IDataGroups
        AddSubGroupSet = m_intGrpTemplate.ParentPackage.CreateDataGroupSet(sSetName)
        ' Dictionary.Add throws if the name already has a set, so each set name can be registered
        ' only once.
        m_dctSubGroupSets.Add(sSetName, AddSubGroupSet)
    End Function

    Public Property ID As String Implements _IDataObject.ID
        Get
            ID = m_sID
        End Get
        Set(value As String)
            m_sID = value
        End Set
    End Property

    Private m_intGrpTemplate As _IDataGroupTemplate
    Public Property Template As _IDataGroupTemplate Implements _IDataGroup.Template
        Get
            Template = m_intGrpTemplate
        End Get
        Set(Value As _IDataGroupTemplate)
            m_intGrpTemplate = Value
        End Set
    End Property


    Private m_objParentDS As DataSet
    Private m_intParentGroup As IDataGroup
    Public Property ParentGroup As _IDataGroup Implements _IDataObject.ParentGroup
        Get
            ParentGroup = m_intParentGroup
        End Get
        Set(value As _IDataGroup)
            m_intParentGroup = value
        End Set
    End Property
    ''' <summary>
    ''' Write-only; the value is read back through ContainerDataSet and handed to every child made
    ''' by CreateSubGroup.
    ''' </summary>
    Public WriteOnly Property ParentDataSet As DataSet Implements _IDataGroup.ParentDataSet
        Set(value As DataSet)
            m_objParentDS = value
        End Set
    End Property

    Private m_intRootGroup As IDataGroup
    Public Property RootGroup As _IDataGroup Implements _IDataObject.RootGroup
        Get
            RootGroup = m_intRootGroup
        End Get
        Set(value As _IDataGroup)
            m_intRootGroup = value
        End Set
    End Property

    Private ReadOnly m_objDataItems As New IDataItems
    Public ReadOnly Property Items As IDataItems Implements _IDataGroup.Items
        Get
            Items = m_objDataItems
        End Get
    End Property

    Public ReadOnly Property SubGroupList(ByVal Group As Object) As _IDataGroups Implements _IDataGroup.SubGroupList
        Get
            ' Returns Nothing for a name with no set rather than throwing.
            If m_dctSubGroupSets.ContainsKey(Group) Then
                SubGroupList = CType(m_dctSubGroupSets(Group), _IDataGroups)
            Else
                SubGroupList = Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Holds every direct child across all the named sets; DeleteSubGroup finds children here by
    ''' ID, and Free and MakeXMLContent walk it.
    ''' </summary>
    Private ReadOnly m_objSubGroups As New IDataGroups
    Public ReadOnly Property SubGroups As IDataGroups Implements _IDataGroup.SubGroups
        Get
            SubGroups = m_objSubGroups
        End Get
    End Property

    Public ReadOnly Property ContainerDataSet As DataSet Implements _IDataObject.ContainerDataSet
        Get
            ContainerDataSet = m_objParentDS
        End Get
    End Property

    ''' <summary>
    ''' DisplayName and ObjectName both give the template's group name, so sibling groups from one
    ''' template share a name and only their IDs tell them apart.
    ''' </summary>
    Public ReadOnly Property DisplayName As String Implements _IDataObject.DisplayName
        Get
            DisplayName = m_intGrpTemplate.GroupName
        End Get
    End Property

    Private m_vTag As Object
    Public Property Tag As Object Implements _IDataGroup.Tag
        Get
            Tag = m_vTag

        End Get
        Set(ByVal value As Object)
            m_vTag = value


        End Set
    End Property
    Public ReadOnly Property ObjectName As String Implements _IDataObject.ObjectName
        Get
            ObjectName = m_intGrpTemplate.GroupName
        End Get
    End Property
    Public ReadOnly Property ObjectType As IDataItemDef.eDataObjectType Implements _IDataObject.ObjectType
        Get
            ObjectType = IDataItemDef.eDataObjectType.dotGroup
        End Get
    End Property

    ''' <summary>
    ''' Resolves a path relative to this group; a leading backslash hands the whole path to the data
    ''' set. For "Addr[]\3\Street" the first part becomes "Addr"; if Addr is a set name, the child
    ''' whose ID ends in "\3" is picked and "Street" is looked up inside it. A bare set name with
    ''' nothing after it yields Nothing, and a name that is not a set is looked up whole among this
    ''' group's items.
    ''' </summary>
    Public Function FindObject(ByVal sID As String) As _IDataObject Implements _IDataGroup.FindObject
        Dim sParts() As String
        Dim objSet As _IDataGroups
        Dim objGrp As _IDataGroup
        Dim sRestID As String
        ' pass to the parent dataset
        If Left(sID, 1) = "\" Then
            FindObject = m_objParentDS.FindObject(sID)
        Else
            FindObject = Nothing
            ' top level obj is a group or a singleton item
            sParts = Split(sID, "\")
            ' check if is a group set or singleton item
            If Right(sParts(0), 2) = "[]" Then sParts(0) = Left(sParts(0), Len(sParts(0)) - 2)
            objGrp = Nothing
            If m_dctSubGroupSets.ContainsKey(sParts(0)) Then
                sRestID = Mid(sID, InStr(1, sID, "\") + 1)
                ' multi group
                If UBound(sParts) > 0 Then
                    ' find the group listed by the ID of this object
                    objSet = m_dctSubGroupSets(sParts(0))
                    ' The added backslash makes the suffix match cover a whole ID segment, so "\3"
                    ' matches an ID ending in "\3" but not one ending in "\13".
                    sParts(1) = "\" + sParts(1)
                    For Each objGrp In objSet.Items
                        If Right(TryCast(objGrp, _IDataObject).ID, Len(sParts(1))) = sParts(1) Then
                            FindObject = objGrp
                            Exit For
                        End If
                    Next
                    If Not FindObject Is Nothing Then
                        ' make the resid
                        If UBound(sParts) > 1 Then
                            ' Drops the index segment, leaving only the path below the matched
                            ' child.
                            sRestID = Mid(sRestID, InStr(1, sRestID, "\") + 1)
                            FindObject = objGrp.FindObject(sRestID)
                        End If
                    End If
                End If
            Else
                If m_objDataItems.Exists(sID) Then
                    FindObject = m_objDataItems.Item(sID)
                End If
            End If
        End If
    End Function

    Private m_sID As String

    ''' <summary>
    ''' Must run after ParentGroup, RootGroup and ParentDataSet are set, because child creation
    ''' below copies the root group and data set down. Each item is built from its definition and
    ''' given this group's ID.
    ''' </summary>
    Public Sub MakeFromTemplate(ByVal intTempl As _ITemplatePackage, ByVal sGroupName As String, ByVal sID As String, ByVal bTopLevel As Boolean) Implements _IDataGroup.MakeFromTemplate
        Dim objTempl As _IDataGroupTemplate
        Dim objTmpItem As IDataItem
        Dim i As Short
        Dim ii As Short
        Dim iii As Short
        Dim objItmDef As IDataItemDef
        Dim iGrpCnt As Short
        Dim objGrpSet As _IDataGroups

        objTempl = intTempl(sGroupName)
        ' Stored before the item loop because CreateDataItem and CreateSubGroup reach the package
        ' through m_intGrpTemplate.
        m_intGrpTemplate = objTempl

        ' our own ID
        m_sID = sID
        ' if it is the top level group
        If bTopLevel Then
            ' Only the top group points its root at itself; CreateSubGroup sets the root on
            ' children before calling this.
            m_intRootGroup = Me
        End If

        ' create items for this level
        For i = 1 To objTempl.ItemCount
            ' base our instance on it
            objItmDef = objTempl.Item(i)
            objTmpItem = m_intGrpTemplate.ParentPackage.CreateDataItem(objItmDef)
            objTmpItem.MakeFromDef(objItmDef, m_sID)

            objTmpItem.ParentGroup = Me

            m_objDataItems.Add(objTmpItem, objTmpItem.ObjectName)

        Next i
        ' now move down any group refs
        Try
            ' An exception from any group ref is passed on, so the caller never gets a group whose
            ' later refs have no set.
            For ii = 1 To objTempl.GroupRefCount
                With objTempl(ii)
                    iGrpCnt = .AutoMakeCount
                    ' Takes the larger of AutoMakeCount and LowCountLimit: AutoMakeCount 1 with
                    ' LowCountLimit 2 makes two children.
                    If .LowCountLimit > iGrpCnt Then iGrpCnt = .LowCountLimit
                    If iGrpCnt = 0 Then
                        ' Even with no children to make, an empty set is registered so that
                        ' SetSubGroupCount, CanCreateSubGroup and Reset find the name.
                        objGrpSet = m_intGrpTemplate.ParentPackage.CreateDataGroupSet(.GroupName)
                        m_dctSubGroupSets.Add(.GroupName, objGrpSet)
                    Else
                        For iii = 1 To iGrpCnt
                            CreateSubGroup(.GroupName)
                        Next
                    End If

                End With
            Next
        Catch excError As Exception
            Throw

        End Try

    End Sub

    ''' <summary>
    ''' Clamps the count into the template's limits, then creates children, or deletes them from the
    ''' end, until the set holds that many. With LowCountLimit 1 and HighCountLimit 3, a request for
    ''' 5 gives 3 and a request for 0 gives 1.
    ''' </summary>
    Public Sub SetSubGroupCount(ByVal sGroupName As String, ByVal iCount As Integer) Implements _IDataGroup.SetSubGroupCount
        Dim objSet As _IDataGroups = Nothing
        Dim objGrpDef As IGroupRef = m_intGrpTemplate(sGroupName)

        If iCount < objGrpDef.LowCountLimit Then iCount = objGrpDef.LowCountLimit
        If objGrpDef.HighCountLimit <> IGroupRef.eGroupLim.glNoLim And iCount > objGrpDef.HighCountLimit Then iCount = objGrpDef.HighCountLimit

        ' now get the set
        If m_dctSubGroupSets.ContainsKey(sGroupName) Then
            Try
                ' A failed cast leaves objSet Nothing, and the count is then left unchanged.
                objSet = CType(m_dctSubGroupSets(sGroupName), _IDataGroups)
            Catch excContErr As Exception

            End Try
        Else
            ' in theory - should never happen
            objSet = m_intGrpTemplate.ParentPackage.CreateDataGroupSet(sGroupName)
            m_dctSubGroupSets.Add(sGroupName, objSet)
        End If


        If Not objSet Is Nothing Then
            ' add groups until we get to the limit
            While objSet.Count < iCount
                Call CreateSubGroup(sGroupName)
            End While

            While objSet.Count > iCount
                ' remove the last entry
                Call DeleteSubGroup(TryCast(objSet(objSet.Count), _IDataObject).ID)
            End While

        End If


    End Sub

    Public Function CanCreateSubGroup(ByVal sGroupName As String) As Boolean Implements _IDataGroup.CanCreateSubGroup
        Dim objRef As IGroupRef
        Dim objSet As _IDataGroups

        Try
            ' A name the template does not know yields False instead of an exception.
            objRef = m_intGrpTemplate(sGroupName)
        Catch excError As Exception
            CanCreateSubGroup = False
            Exit Function
        End Try

        objSet = CType(m_dctSubGroupSets(sGroupName), _IDataGroups)
        ' True while the set is under HighCountLimit, and always when the limit is glNoLim.
        CanCreateSubGroup = (objSet.Count < objRef.HighCountLimit) Or (objRef.HighCountLimit = IGroupRef.eGroupLim.glNoLim)

    End Function

    ''' <summary>
    ''' Builds one child of the named group in this order: ID, set lookup, limit check, the child's
    ''' own template build, storage, and finally the callback and event notices.
    ''' </summary>
    Public Function CreateSubGroup(ByVal sGroupName As String) As _IDataGroup Implements _IDataGroup.CreateSubGroup
        Dim objRef As IGroupRef
        Dim objSet As _IDataGroups
        Dim sSubID As String
        Dim objNewGrp As _IDataGroup


        objRef = m_intGrpTemplate(sGroupName)

        ' For parent ID "Root" and a non-solo group "Addr", the ID becomes "Root\Addr[]\" plus the
        ' set's UniqueIndex, for example "Root\Addr[]\3"; a solo group omits the "[]".
        sSubID = m_sID & "\" & sGroupName
        If Not objRef.IsSoloGroup Then sSubID = sSubID & "[]"
        If m_dctSubGroupSets.ContainsKey(sGroupName) Then
            objSet = m_dctSubGroupSets.Item(sGroupName)
        Else
            objSet = m_intGrpTemplate.ParentPackage.CreateDataGroupSet(sGroupName)
            m_dctSubGroupSets.Add(sGroupName, objSet)
        End If
        ' A HighCountLimit of glNoLim means no upper limit. The check runs before UniqueIndex is read,
        ' so a rejected create uses up no index.
        If objSet.Count >= objRef.HighCountLimit And objRef.HighCountLimit <> IGroupRef.eGroupLim.glNoLim Then
            Throw New Exception("Group limits exceeded")
        End If
        sSubID = sSubID & "\" & CStr(objSet.UniqueIndex)

        ' create the group ready
        objNewGrp = m_intGrpTemplate.ParentPackage.CreateDataGroup(sGroupName)
        ' Parent, root and data set are assigned before MakeFromTemplate so that grandchildren
        ' created inside it inherit the same root and data set.
        TryCast(objNewGrp, _IDataObject).ParentGroup = Me
        TryCast(objNewGrp, _IDataObject).RootGroup = m_intRootGroup
        objNewGrp.ParentDataSet = m_objParentDS
        objNewGrp.MakeFromTemplate(m_intGrpTemplate.ParentPackage, sGroupName, sSubID, False)

        ' The child joins both its named set and the flat list; DeleteSubGroup removes it from
        ' both.
        objSet.Add(objNewGrp)
        m_objSubGroups.Add(objNewGrp)
        CreateSubGroup = objNewGrp

        ' Handlers are told only after the child is fully built and stored.
        m_objCBHandler.TriggerCallback(IGroupCallbackSource.eGroupCallbackTypes.gctNewSubGroup, Me, objNewGrp)
        RaiseEvent CreatedSubGroup(Me, objNewGrp)
    End Function

    Public Function CanDeleteSubGroup(ByVal sGroupName As String) As Boolean Implements _IDataGroup.CanDeleteSubGroup
        Dim objRef As IGroupRef
        Dim objSet As _IDataGroups

        objRef = m_intGrpTemplate(sGroupName)
        objSet = m_dctSubGroupSets.Item(sGroupName)
        ' True only while the set holds more than LowCountLimit, matching the check in
        ' DeleteSubGroup.
        CanDeleteSubGroup = (objSet.Count > objRef.LowCountLimit)

    End Function

    ''' <summary>
    ''' Takes the child's full ID. The deleting notices go out before the low-limit check, so they
    ''' can fire for a delete that then throws.
    ''' </summary>
    Public Sub DeleteSubGroup(ByVal sID As String) Implements _IDataGroup.DeleteSubGroup
        Dim objObj As _IDataObject
        Dim objSet As _IDataGroups
        Dim sGroup As String
        Dim objRef As IGroupRef
        Dim objGrp As _IDataGroup


        ' get the containing item
        objGrp = m_objSubGroups.Item(sID)
        objObj = objGrp
        If objGrp Is Nothing Then Throw New InvalidOperationException("Subgroup not found")

        m_objCBHandler.TriggerCallback(IGroupCallbackSource.eGroupCallbackTypes.gctDeletingSubObject, Me, objGrp)
        RaiseEvent DeletingSubGroup(Me, sID)

        sGroup = objObj.ObjectName
        objRef = m_intGrpTemplate(sGroup)
        objSet = CType(m_dctSubGroupSets(sGroup), _IDataGroups)

        If objSet.Count <= objRef.LowCountLimit Then Throw New Exception("Cannot delete subgroup")

        ' delete it then
        objSet.Remove(sID)
        m_objSubGroups.Remove(sID)
        ' call this to make sure it is all dead toast
        objGrp.Free()

        m_objCBHandler.TriggerCallback(IGroupCallbackSource.eGroupCallbackTypes.gctDeletedSubObject, Me, sID)
        RaiseEvent DeletedSubGroup(Me, sID)

    End Sub

    ''' <summary>
    ''' Notifies first so handlers still see a live group, then frees every direct child (each frees
    ''' its own children) and every item, and drops the links. The callback helper is set to
    ''' Nothing, so AddHandler_Renamed and RemoveHandler_Renamed cannot be used afterward.
    ''' </summary>
    Public Sub Free() Implements _IDataGroup.Free
        Dim objGrp As _IDataGroup
        Dim objItem As IDataItem

        m_objCBHandler.TriggerCallback(IGroupCallbackSource.eGroupCallbackTypes.gctFreeMe, Me, Nothing)
        RaiseEvent FreeMe(Me)
        m_objCBHandler = Nothing

        For Each objGrp In m_objSubGroups.Items
            objGrp.Free()
        Next

        For Each objItem In m_objDataItems.Items
            objItem.Free()
        Next

        m_objParentDS = Nothing
        m_intGrpTemplate = Nothing
        m_intParentGroup = Nothing
        m_intRootGroup = Nothing
    End Sub

    ''' <summary>
    ''' Clears every item, then brings each group ref's set back to the larger of LowCountLimit and
    ''' AutoMakeCount. With LowCountLimit 0, AutoMakeCount 2 and five children, the last three are
    ''' deleted and the remaining two are reset when bDeep is True. With one child, that child is
    ''' reset and one new child is made.
    ''' </summary>
    Public Sub Reset(Optional ByVal bDeep As Boolean = True) Implements _IDataGroup.Reset
        Dim objGrpSet As _IDataGroups
        Dim objGrpRef As IGroupRef
        Dim objGrp As _IDataGroup
        Dim objItem As IDataItem
        Dim iMinCount As Short
        Dim ii As Short

        ' deal with the local items - make them empty
        For Each objItem In m_objDataItems.Items
            objItem.Clear()
        Next

        For ii = 1 To m_intGrpTemplate.GroupRefCount
            objGrpRef = m_intGrpTemplate(ii)
            objGrpSet = CType(m_dctSubGroupSets(objGrpRef.GroupName), _IDataGroups)

            iMinCount = objGrpRef.LowCountLimit

            If iMinCount < objGrpRef.AutoMakeCount Then iMinCount = objGrpRef.AutoMakeCount


            While objGrpSet.Count > iMinCount
                DeleteSubGroup(TryCast(objGrpSet(objGrpSet.Count), _IDataObject).ID)
            End While

            ' now reset the remaining groups
            If bDeep Then
                ' Runs before the top-up so that only surviving children are reset; newly created
                ' ones are already fresh from the template.
                For Each objGrp In objGrpSet.Items
                    objGrp.Reset(bDeep)
                Next
            End If


            While objGrpSet.Count < iMinCount
                CreateSubGroup(objGrpRef.GroupName)
            End While
        Next

    End Sub

    ''' <summary>
    ''' For each group ref, reads the child elements whose tag is the group name and sets the child
    ''' count to their number, clamped by SetSubGroupCount. It then loads the elements into the
    ''' children in order, so with HighCountLimit 3 and five elements only the first three are
    ''' loaded. Items afterwards read from the same element.
    ''' </summary>
    Public Sub LoadXML(ByRef intElement As XmlElement) Implements _IDataObject.LoadXML
        Dim i As Short
        Dim iIndex As Short
        Dim objElement As XmlElement
        Dim objObj As _IDataObject
        Dim sGroup As String
        Dim nodes As DBS2NodeList

        For i = 1 To m_intGrpTemplate.GroupRefCount
            sGroup = m_intGrpTemplate(i).GroupName
            nodes = gobGlobals.getChildElementsByTagName(intElement, sGroup, clsGlobal.eChildElementSearchMode.csmChildNodes)
            ' ensure our group count is correct - which will mean creations and deletions
            SetSubGroupCount(sGroup, nodes.Length)
            iIndex = 1
            For Each objElement In nodes.NodeList
                ' Needed when the clamp left fewer children than there are elements.
                If iIndex > SubGroupList(sGroup).Count Then
                    Exit For
                End If
                ' get the sub-group
                objObj = CType(SubGroupList(sGroup)(iIndex), _IDataObject)
                objObj.LoadXML(objElement)
                iIndex = iIndex + 1
            Next objElement
        Next

        For Each objObj In Items.Items
            objObj.LoadXML(intElement)
        Next

    End Sub

    ''' <summary>
    ''' Writes each direct child as an element named after its group, holding the child's own
    ''' fragment, then appends each item's content directly. LoadXML reads this shape back, finding
    ''' children by tag name.
    ''' </summary>
    Public Function MakeXMLContent(ByRef XMLDoc As XmlDocument) As XmlDocumentFragment Implements _IDataObject.MakeXMLContent
        Dim objFrag As XmlDocumentFragment
        Dim objElement As XmlElement
        Dim objSub As _IDataObject

        objFrag = XMLDoc.CreateDocumentFragment

        For Each objSub In m_objSubGroups.Items
            objElement = XMLDoc.CreateElement(objSub.ObjectName)
            objElement.AppendChild(objSub.MakeXMLContent(XMLDoc))
            objFrag.AppendChild(objElement)
        Next

        ' now do the same with all the defined items
        For Each objSub In m_objDataItems.Items
            objFrag.AppendChild(objSub.MakeXMLContent(XMLDoc))
        Next

        MakeXMLContent = objFrag


    End Function

    ''' <summary>
    ''' Forwards to the helper, which Free sets to Nothing.
    ''' </summary>
    Public Sub AddHandler_Renamed(ByVal intHandler As IGroupCallbackHandler, Optional ByVal bCheckForExisting As Boolean = False) Implements _IGroupCallbackSource.AddHandler_Renamed
        m_objCBHandler.AddHandler_Renamed(intHandler, bCheckForExisting)
    End Sub

    Public Sub RemoveHandler_Renamed(ByVal intHandler As IGroupCallbackHandler) Implements _IGroupCallbackSource.RemoveHandler_Renamed
        m_objCBHandler.RemoveHandler_Renamed(intHandler)
    End Sub
End Class
