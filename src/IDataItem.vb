Imports System.Xml
''' <summary>
''' A single data item that keeps one value per eDataSource slot. Every set fires the callback
''' helper and then the Changed event, and the item reads and writes its own elements in XML.
''' </summary>
Friend Class IDataItem
    Implements _IDataItem, _IDataObject, _IDataCallbackSource

    'This class implements a strict Data Item.
    'The original implementation allowed for up to Double precision values
    'but has been re-implemented to support Integer values to preserve their
    'status as officially Integer.

    'Handle the callback side of things..
    Dim m_objCBHandler As New DataCBSourceHelper

    Private m_intParentGroup As IDataGroup
    Private m_intItemDef As IDataItemDef
    Private m_sID As String
    ''' <summary>
    ''' Slots are indexed by eDataSource (0 to 5). GetValue never reads slots 4 and 5 directly; it
    ''' resolves those sources to slots 0-3 first.
    ''' </summary>
    Private ReadOnly m_vValue(5) As Object 'to account for six end-user sources..
    Private m_vTag As Object
    Private m_sScreenVal As String
    Private m_sScreenUnits As String

    Public Event Changed(ByRef intItem As _IDataItem, ByRef vPrevVal As Object, ByRef vNewVal As Object, ByRef eSource As eDataSource)
    Public Event FreeMe(ByRef intItem As _IDataItem)

    Public Property ID() As String Implements _IDataObject.ID
        Get
            Return m_sID
        End Get
        Set(ByVal Value As String)
            m_sID = Value
        End Set
    End Property

    Public ReadOnly Property ScreenValue() As String
        Get
            Return m_sScreenVal
        End Get
    End Property

    Public Property ParentGroup() As _IDataGroup Implements _IDataObject.ParentGroup
        Get
            Return m_intParentGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            m_intParentGroup = Value
        End Set
    End Property

    Public ReadOnly Property ScreenUnits() As String
        Get
            Return m_sScreenUnits
        End Get
    End Property

    Public ReadOnly Property ItemDef() As IDataItemDef
        Get
            Return m_intItemDef
        End Get
    End Property

    Public Property Tag() As Object
        Get
            Return m_vTag
        End Get
        Set(ByVal Value As Object)
            'Store object or value as appropriate...
            m_vTag = Value
        End Set
    End Property

    ''' <summary>
    ''' Resolves a composite source to a concrete slot. dsStdOrder tries user, then engine, then
    ''' gui, then default. For example, with user empty and engine set it gives dsEngine.
    ''' dsUserThenEngine gives dsEngine whenever user is empty, even if engine is empty too. Any
    ''' other source is returned as is.
    ''' </summary>
    Public Default ReadOnly Property OrderedSource(ByVal eSource As eDataSource) As eDataSource
        Get
            Select Case eSource
                Case Is = eDataSource.dsUserThenEngine
                    If IsNothing(m_vValue(eDataSource.dsUser)) Then
                        Return eDataSource.dsEngine
                    Else
                        Return eDataSource.dsUser
                    End If
                Case Is = eDataSource.dsStdOrder
                    If Not IsNothing(m_vValue(eDataSource.dsUser)) Then
                        Return eDataSource.dsUser
                    ElseIf Not IsNothing(m_vValue(eDataSource.dsEngine)) Then
                        Return eDataSource.dsEngine
                    ElseIf Not IsNothing(m_vValue(eDataSource.dsGUI)) Then
                        Return eDataSource.dsGUI
                    Else
                        Return eDataSource.dsDefault
                    End If
                Case Else
                    Return eSource
            End Select
        End Get
    End Property

    ''' <summary>
    ''' A source outside 0 to 5 matches no case and returns Nothing.
    ''' </summary>
    Private Function GetValue(Optional ByVal eSource As eDataSource = eDataSource.dsStdOrder) As Object
        Dim vVal As Object = Nothing
        Select Case eSource
            Case eDataSource.dsDefault, eDataSource.dsEngine, eDataSource.dsGUI, eDataSource.dsUser
                vVal = m_vValue(eSource)
            Case eDataSource.dsStdOrder, eDataSource.dsUserThenEngine
                'Use supplied value...
                vVal = m_vValue(OrderedSource(eSource))
        End Select
        Return vVal
    End Function

    Property Value(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Object
        Get
            Return GetValue(eSource)
        End Get
        Set(ByVal Value As Object)
            Dim vOldVal As Object = Nothing
            Dim sStrVal As String
            Dim sngStrVal As Single
            ' Only values above dsStdOrder are rejected here. A composite source writes the user's
            ' value, the first slot that both orders read.
            If eSource > _IDataItem.eDataSource.dsStdOrder Then
                Throw New ArgumentException("Illegal Source value")
            ElseIf eSource >= _IDataItem.eDataSource.dsUserThenEngine Then
                eSource = _IDataItem.eDataSource.dsUser
            End If

            ' The old value is read before the slot is overwritten, so handlers get the true
            ' before/after pair.
            vOldVal = GetValue(eSource)

            If Me.m_intItemDef.DataType = IDataItemDef.eDataObjectType.dotEnumeration Then
                ' For enumerations, text is looked up as an abbreviation and stored as its index,
                ' and Nothing clears the slot. Anything else must convert to Short, or CShort
                ' throws.
                If VarType(Value) = VariantType.String Then
                    'Replace abbreviation with relevant value...
                    m_vValue(eSource) = Me.m_intItemDef.EnumerationList.IndexOfAbbrev(CStr(Value))
                ElseIf IsNothing(Value) Then
                    m_vValue(eSource) = Nothing
                Else
                    m_vValue(eSource) = CShort(Value)
                End If

            ElseIf Me.m_intItemDef.DataType = IDataItemDef.eDataObjectType.dotSingle AndAlso TypeOf (Value) Is String Then
                'store as best single-precision approximation as possible.
                'Default storage is as string (ensures accuracy)...
                sStrVal = CStr(Value)
                ' The text is parsed without regard to culture, and the slot then holds the
                ' Single's string form rather than a Single.
                sngStrVal = CIntlSafeConversion.CIntlSafeSng(sStrVal)
                ' Handlers receive the original text, not the rounded string stored in the slot.
                Value = sStrVal
                m_vValue(eSource) = sngStrVal.ToString

            Else
                m_vValue(eSource) = Value
            End If

            'Raise callback if needed...
            Me.m_objCBHandler.TriggerCallback(IDataCallbackSource.eDataCallbackTypes.dctValueChanged, Me, vOldVal, Value, eSource)
            ' Callback handlers run before Changed event subscribers.
            RaiseEvent Changed(Me, vOldVal, Value, eSource)
        End Set
    End Property

    ''' <summary>
    ''' The default source here is dsUser, not dsStdOrder. Enumerations show the Text of the stored
    ''' index, or an empty string if none matches. Other types are returned converted to string.
    ''' </summary>
    Public ReadOnly Property DisplayValue(Optional ByVal eSource As eDataSource = eDataSource.dsUser) As String
        Get
            'Return current value as string...
            Dim vVal As Object = Me.Value(eSource)

            If m_intItemDef.DataType = IDataItemDef.eDataObjectType.dotEnumeration Then
                Dim intEnumItem As IEnumerationItem
                With m_intItemDef.EnumerationList
                    intEnumItem = .Item(vVal)
                    If intEnumItem Is Nothing Then
                        Return ""
                    Else
                        Return intEnumItem.Text
                    End If
                End With
            Else
                Return vVal
            End If
        End Get
    End Property

    Public ReadOnly Property ContainerDataSet() As DataSet Implements _IDataObject.ContainerDataSet
        Get
            ' Depends on the parent group being set. With no parent, the member access throws
            ' NullReferenceException.
            Return m_intParentGroup.ContainerDataSet
        End Get
    End Property

    Public ReadOnly Property DisplayName() As String Implements _IDataObject.DisplayName
        Get
            Return m_intItemDef.ItemName
        End Get
    End Property

    Public ReadOnly Property ObjectName() As String Implements _IDataObject.ObjectName
        Get
            Return m_intItemDef.ItemName
        End Get
    End Property

    Public ReadOnly Property ObjectType() As IDataItemDef.eDataObjectType Implements _IDataObject.ObjectType
        Get
            Return m_intItemDef.DataType
        End Get
    End Property

    ''' <summary>
    ''' The root always comes from the parent group, and assignments are ignored.
    ''' </summary>
    Public Property RootGroup() As _IDataGroup Implements _IDataObject.RootGroup
        Get
            Return m_intParentGroup.RootGroup
        End Get
        Set(ByVal Value As _IDataGroup)

        End Set
    End Property

    Public Sub SetID(ByVal sVal As String)
        m_sID = sVal
    End Sub

    ''' <summary>
    ''' Stores only the display text and units; no value slot is touched.
    ''' </summary>
    Public Sub SetScreenValue(ByVal sVal As String, ByVal sUnits As String, Optional ByVal bSetValue As Boolean = False)
        m_sScreenVal = sVal
        m_sScreenUnits = sUnits
        If bSetValue Then
        End If
    End Sub

    ''' <summary>
    ''' Notifications go out while the handler and parent are still set. After this, the callback
    ''' helper is Nothing, so a later Value assignment throws NullReferenceException.
    ''' </summary>
    Public Sub Free()
        Me.m_objCBHandler.TriggerCallback(IDataCallbackSource.eDataCallbackTypes.dctFreeMe, Me, 0, 0, eDataSource.dsDefault)
        RaiseEvent FreeMe(Me)
        m_objCBHandler = Nothing
        m_intParentGroup = Nothing
    End Sub

    ''' <summary>
    ''' The ID joins the parent ID and item name with a backslash, for example "Root" and "Speed"
    ''' give "Root\Speed". The default is assigned through Value, so it raises Changed.
    ''' </summary>
    Public Sub MakeFromDef(ByVal intDef As IDataItemDef, ByVal sParentID As String)
        m_intItemDef = intDef
        m_sID = sParentID & "\" & Me.ObjectName
        If Not IsNothing(m_intItemDef.DefaultVal) Then
            Me.Value(eDataSource.dsDefault) = m_intItemDef.DefaultVal
        End If
    End Sub

    ''' <summary>
    ''' The default is reset first, and then slots 1 to 3 are emptied one by one. Each step raises
    ''' its own Changed.
    ''' </summary>
    Public Sub Clear() Implements _IDataItem.Clear
        'Clear default slot as well as all override values...

        'This operation is carried out in order to ensure that any change in value
        'is correctly exposed to the user.
        Value(eDataSource.dsDefault) = Me.m_intItemDef.DefaultVal

        Dim i As eDataSource
        For i = eDataSource.dsUser To eDataSource.dsGUI
            Value(i) = Nothing
        Next
    End Sub

    Public Sub AddHandler_Renamed(ByVal intHandler As IDataCallbackHandler, Optional ByVal bCheckForExisting As Boolean = False) Implements _IDataCallbackSource.AddHandler_Renamed
        Me.m_objCBHandler.AddHandler_Renamed(intHandler, bCheckForExisting)
    End Sub

    Public Sub RemoveHandler_Renamed(ByVal intHandler As IDataCallbackHandler) Implements _IDataCallbackSource.RemoveHandler_Renamed
        Me.m_objCBHandler.RemoveHandler_Renamed(intHandler)
    End Sub

    Public Sub LoadXML(ByRef intElement As XmlElement) Implements _IDataObject.LoadXML
        Dim colChildren As DBS2NodeList
        Dim vValue As Object
        Dim eSrc As eDataSource
        Dim intXMLEl As Xml.XmlElement
        ' Each matching child element carries one source. A later element for the same source
        ' overwrites an earlier one.
        colChildren = gobGlobals.getChildElementsByTagName(intElement, Me.m_intItemDef.ItemName, clsGlobal.eChildElementSearchMode.csmChildNodes)
        For Each intXMLEl In colChildren.NodeList
            'Load the value for this source to override the previous one...
            eSrc = fn_eSrcEnum(intXMLEl.GetAttribute("source"))
            vValue = intXMLEl.GetAttribute("value")
            Select Case Me.m_intItemDef.DataType
                Case Is = IDataItemDef.eDataObjectType.dotString
                    Me.Value(eSrc) = vValue
                Case Is = IDataItemDef.eDataObjectType.dotEnumeration
                    ' MakeXMLContent writes the item's Text, so it is looked up as Text here.
                    Me.Value(eSrc) = Me.m_intItemDef.EnumerationList.IndexOfText(vValue)
                Case Is = IDataItemDef.eDataObjectType.dotInteger
                    'Integer values are never sourced.
                    'ANy 'source' attribute defined in previous releases is ignored. 
                    'The only DefValue ever used is eDefault (0)...
                    Me.Value(eSrc) = If(IsNumeric(vValue), CType(CShort(vValue), Integer), vValue)
                Case Is = IDataItemDef.eDataObjectType.dotSingle
                    'Singles are stored as strings; enforce dec pt...

                    vValue = Replace(vValue, ".", gobGlobals.gsDecimalPoint)
                    If IsNumeric(vValue) Then
                        vValue = Replace(vValue, gobGlobals.gsDecimalPoint, ".")
                        Me.Value(eSrc) = Val(vValue)

                    Else
                        'Non-numeric; store as string
                        vValue = Replace(vValue, gobGlobals.gsDecimalPoint, ".")
                        Me.Value(eSrc) = vValue
                    End If

                Case Else
                    Throw New Exception(gobGlobals.gsNON_FATAL_PREFIX & "IDataItem.LoadXML:  Unknown data type: " & Me.m_intItemDef.DataType.ToString)
            End Select

            If Not (intXMLEl.Attributes.GetNamedItem("screenVal") Is Nothing) Then
                'Decode, if possible, a 'screen val' item to set equivalent 
                'screenunits string/ Note that as we have no way of identifying
                'which units were used, this can only work if the units used
                'when writing the file were the same as when the DB is read in
                m_sScreenVal = intXMLEl.GetAttribute("screenVal")
                m_sScreenUnits = intXMLEl.GetAttribute("screenUnits")
            End If
        Next

    End Sub

    ''' <summary>
    ''' Writes one element, named after the item, for each non-empty slot, in slot order.
    ''' </summary>
    Public Function MakeXMLContent(ByRef XMLDoc As Xml.XmlDocument) As Xml.XmlDocumentFragment Implements _IDataObject.MakeXMLContent
        Dim intXMLElem As Xml.XmlElement
        Dim vVal As Object 'Tuple
        Dim i As eDataSource
        'Step through each value, saving any valid tuples..
        Dim intFrag As XmlDocumentFragment
        'Step through each value, saving any valid tuples.
        intFrag = XMLDoc.CreateDocumentFragment

        For i = LBound(Me.m_vValue) To UBound(Me.m_vValue)
            vVal = Me.m_vValue(i)

            'Export any valid value to XML
            If Not (IsNothing(vVal)) Then
                intXMLElem = XMLDoc.CreateElement(m_intItemDef.ItemName)

                ' User values are written without a source attribute. On load, a missing source
                ' maps back to user.
                If i <> eDataSource.dsUser Then
                    intXMLElem.SetAttribute("source", fn_sSrcName(i))
                End If
                Select Case m_intItemDef.DataType
                    Case IDataItemDef.eDataObjectType.dotSingle, IDataItemDef.eDataObjectType.dotInteger
                        'Sngs and Integers are stored as numbers...
                        If IsNumeric(vVal) Then
                            ' Str always uses "." and pads positive numbers with a leading space,
                            ' for example 2.5 becomes " 2.5", so it is trimmed.
                            intXMLElem.SetAttribute("value", Trim$(Str(vVal)))
                        Else
                            intXMLElem.SetAttribute("value", CStr(vVal))
                        End If
                    Case IDataItemDef.eDataObjectType.dotString
                        'Just save as is...
                        intXMLElem.SetAttribute("value", CStr(vVal))
                    Case IDataItemDef.eDataObjectType.dotEnumeration
                        'Save the name as XMLValue attribute...
                        intXMLElem.SetAttribute("value", Me.DisplayValue(i))
                    Case Else
                        'ignore...
                End Select

                'For sngl values, also save screen value as unsourced attribute; value is for info only...
                If Len(m_sScreenVal) > 0 And Me.m_intItemDef.DataType = IDataItemDef.eDataObjectType.dotSingle Then
                    intXMLElem.SetAttribute("screenVal", m_sScreenVal)
                    intXMLElem.SetAttribute("screenUnits", m_sScreenUnits)
                End If

                intFrag.AppendChild(intXMLElem)

            End If
        Next

        Return intFrag

    End Function

    ''' <summary>
    ''' These names must match those read by fn_eSrcEnum. Composite sources give an empty string.
    ''' </summary>
    Private Function fn_sSrcName(ByVal iSrc As eDataSource) As String
        Dim sName As String = ""
        Select Case iSrc
            Case eDataSource.dsDefault : sName = "default"
            Case eDataSource.dsEngine : sName = "engine"
            Case eDataSource.dsGUI : sName = "gui"
            Case eDataSource.dsUser : sName = "user"
        End Select
        Return sName
    End Function

    Private Function fn_eSrcEnum(ByRef vSrc As Object) As eDataSource

        ' DBNull or empty text means user.
        If IsDBNull(vSrc) Or vSrc = "" Then
            Return eDataSource.dsUser
        Else
            'Source is specified; convert to enumeration value
            Select Case vSrc
                Case Is = "default"
                    Return eDataSource.dsDefault
                Case Is = "engine"
                    Return eDataSource.dsEngine
                Case Is = "gui"
                    Return eDataSource.dsGUI
                Case Is = "user"
                    Return eDataSource.dsUser
                Case Else
                    Return -1
            End Select


        End If
    End Function

    ''' <summary>
    ''' Values 0 to 3 are storage slots. Values 4 and 5 are selectors that OrderedSource resolves to
    ''' one of them.
    ''' </summary>
    Public Enum eDataSource
        dsDefault = 0
        dsUser = 1
        dsEngine = 2
        dsGUI = 3
        dsUserThenEngine = 4
        dsStdOrder = 5
    End Enum

End Class
