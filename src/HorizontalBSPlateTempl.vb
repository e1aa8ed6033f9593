''' <summary>
''' Builds, at construction, a group template named "HorizontalBSPlate" that defines seven items:
''' four single-precision lengths in metres, the top and bottom values, and two enumerations built
''' from the ExchangerPackage BaffleCut and BaffleType values. Every _IDataGroupTemplate member is
''' forwarded to an inner IDataGroupTemplate that holds these definitions. The item keys given to
''' AddItem are the keys HorizontalBSPlate uses to find its typed items, so the two classes must
''' agree on them.
''' </summary>
Public Class HorizontalBSPlateTempl
    Implements _IDataGroupTemplate
    ''' <summary>
    ''' The group name given to the inner template; it matches the name of the wrapper class that
    ''' reads this template's items.
    ''' </summary>
    Const sName As String = "HorizontalBSPlate"
    Dim m_intGrp As IDataGroupTemplate

    ''' <summary>
    ''' Each item is described by setting name, data type, default, units and enumeration list, then
    ''' added under a key equal to its ItemName. Every default is left as Nothing.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        m_intGrp = New IDataGroupTemplate
        m_intGrp.GroupName = sName
        Dim intItemDef As IDataItemDef
        Dim intEnumList As IEnumerationList
        ' A new definition object is created for each item, so each AddItem call receives its own
        ' instance rather than one that is later reconfigured.
        intItemDef = New IDataItemDef
        With intItemDef
            .ItemName = "top"
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            .DefaultVal = Nothing
            .Units = "m"
            .EnumerationList = Nothing
        End With
        ' The key "top" is the one sb_ConnectSpecialRefs in HorizontalBSPlate looks up; the same
        ' pairing holds for every key added below.
        m_intGrp.AddItem(intItemDef, "top")
        intItemDef = New IDataItemDef
        With intItemDef
            .ItemName = "bottom"
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            .DefaultVal = Nothing
            .Units = "m"
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(intItemDef, "bottom")
        ' Each entry pairs a member name with the CInt code of the matching BaffleCut value, and
        ' the second argument is left empty. Because the codes come straight from the enum, a
        ' stored value converts back to BaffleCut in CutValue.
        intEnumList = New IEnumerationList
        intEnumList.Path = "BaffleCut"
        intEnumList.Add("bcNone", "", CInt(ExchangerPackage.BaffleCut.bcNone))
        intEnumList.Add("bcHorizontal", "", CInt(ExchangerPackage.BaffleCut.bcHorizontal))
        intEnumList.Add("bcVertical", "", CInt(ExchangerPackage.BaffleCut.bcVertical))
        intEnumList.Add("bcVerticalTop", "", CInt(ExchangerPackage.BaffleCut.bcVerticalTop))
        intEnumList.Add("bcVerticalBottom", "", CInt(ExchangerPackage.BaffleCut.bcVerticalBottom))
        intItemDef = New IDataItemDef
        With intItemDef
            .ItemName = "Cut"
            .DataType = IDataItemDef.eDataObjectType.dotEnumeration
            .DefaultVal = Nothing
            .Units = " "
            .EnumerationList = intEnumList
        End With
        m_intGrp.AddItem(intItemDef, "Cut")
        intItemDef = New IDataItemDef
        With intItemDef
            .ItemName = "OuterDiameter"
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            .DefaultVal = Nothing
            .Units = "m"
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(intItemDef, "OuterDiameter")
        ' A new list instance is created for BaffleType, so the list already attached to the Cut
        ' definition is not modified.
        intEnumList = New IEnumerationList
        intEnumList.Path = "BaffleType"
        intEnumList.Add("btSingleSeg", "", CInt(ExchangerPackage.BaffleType.btSingleSeg))
        intEnumList.Add("btDoubleSegInner", "", CInt(ExchangerPackage.BaffleType.btDoubleSegInner))
        intEnumList.Add("btDoubleSegOuter", "", CInt(ExchangerPackage.BaffleType.btDoubleSegOuter))
        intEnumList.Add("btTripleSegInner", "", CInt(ExchangerPackage.BaffleType.btTripleSegInner))
        intEnumList.Add("btTripleSegOuter", "", CInt(ExchangerPackage.BaffleType.btTripleSegOuter))
        intEnumList.Add("btTripleSegMiddle", "", CInt(ExchangerPackage.BaffleType.btTripleSegMiddle))
        intItemDef = New IDataItemDef
        With intItemDef
            .ItemName = "BaffleType"
            .DataType = IDataItemDef.eDataObjectType.dotEnumeration
            .DefaultVal = Nothing
            .Units = " "
            .EnumerationList = intEnumList
        End With
        m_intGrp.AddItem(intItemDef, "BaffleType")
        intItemDef = New IDataItemDef
        With intItemDef
            .ItemName = "TopRHDistance"
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            .DefaultVal = Nothing
            .Units = "m"
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(intItemDef, "TopRHDistance")
        intItemDef = New IDataItemDef
        With intItemDef
            .ItemName = "BottomLHDistance"
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            .DefaultVal = Nothing
            .Units = "m"
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(intItemDef, "BottomLHDistance")
    End Sub

    ''' <summary>
    ''' The template is fully populated as soon as it is constructed, so callers never see it
    ''' without its seven items.
    ''' </summary>
    Public Sub New()
        Class_Initialize_Renamed()
    End Sub
    Public Function AddGroupRef(intRef As IGroupRef, Optional sKey As String = "") As IGroupRef Implements _IDataGroupTemplate.AddGroupRef
        Return m_intGrp.AddGroupRef(intRef, sKey)
    End Function

    ''' <summary>
    ''' Items added after construction go into the same inner template, but HorizontalBSPlate's
    ''' typed accessors resolve only the seven keys defined above.
    ''' </summary>
    Public Function AddItem(intItem As IDataItemDef, Optional sKey As String = "") As IDataItemDef Implements _IDataGroupTemplate.AddItem
        Return m_intGrp.AddItem(intItem, sKey)
    End Function

    Public Property GroupName() As String Implements _IDataGroupTemplate.GroupName
        Get
            Return m_intGrp.GroupName
        End Get
        Set(value As String)
            m_intGrp.GroupName = value
        End Set
    End Property

    Public ReadOnly Property GroupRefCount() As Integer Implements _IDataGroupTemplate.GroupRefCount
        Get
            Return m_intGrp.GroupRefCount
        End Get
    End Property

    Public ReadOnly Property GroupRefs(Index) As IGroupRef Implements _IDataGroupTemplate.GroupRefs
        Get
            Return m_intGrp.GroupRefs(Index)
        End Get
    End Property

    Public ReadOnly Property ItemCount() As Integer Implements _IDataGroupTemplate.ItemCount
        Get
            Return m_intGrp.ItemCount
        End Get
    End Property

    Public ReadOnly Property Item(Index) As IDataItemDef Implements _IDataGroupTemplate.Item
        Get
            Return m_intGrp.Item(Index)
        End Get
    End Property

    Public Property ParentPackage() As _ITemplatePackage Implements _IDataGroupTemplate.ParentPackage
        Get
            Return m_intGrp.ParentPackage
        End Get
        Set(value As _ITemplatePackage)
            m_intGrp.ParentPackage = value
        End Set
    End Property

    ''' <summary>
    ''' Being Private, Free is reachable only through the _IDataGroupTemplate interface, and it
    ''' releases the inner template.
    ''' </summary>
    Private Sub Free() Implements _IDataGroupTemplate.Free
        m_intGrp.Free()
    End Sub
End Class
