
''' <summary>
''' Builds and holds the template for the "RearHead" group: its constructor creates an inner
''' template with one enumeration item, "RearHeadType", offering eight choices. All interface
''' members then pass straight through to that inner template.
''' </summary>
Public Class RearHeadTempl
Implements _IDataGroupTemplate

  Const sName As String = "RearHead"

  Private m_intGrp As IDataGroupTemplate

  ''' <summary>
  ''' Each enumeration entry pairs a name with the integer value of the matching
  ''' ExchangerPackage.RearHeadType member, so values stored in the item convert directly to that
  ''' enum in RearHead.RearHeadTypeValue.
  ''' </summary>
  Private Sub Class_Initialize_Renamed()
    Dim intItem As IDataItemDef
    Dim intEnumList As IEnumerationList
    m_intGrp = New IDataGroupTemplate
    m_intGrp.GroupName = sName

    intEnumList = New IEnumerationList
    ' The list path is set to the same name as the item it belongs to.
    intEnumList.Path = "RearHeadType"
    intEnumList.Add("hedtL", , CInt(ExchangerPackage.RearHeadType.hedtL))
    intEnumList.Add("hedtM", , CInt(ExchangerPackage.RearHeadType.hedtM))
    intEnumList.Add("hedtN", , CInt(ExchangerPackage.RearHeadType.hedtN))
    intEnumList.Add("hedtP", , CInt(ExchangerPackage.RearHeadType.hedtP))
    intEnumList.Add("hedtS", , CInt(ExchangerPackage.RearHeadType.hedtS))
    intEnumList.Add("hedtT", , CInt(ExchangerPackage.RearHeadType.hedtT))
    intEnumList.Add("hedtU", , CInt(ExchangerPackage.RearHeadType.hedtU))
    intEnumList.Add("hedtW", , CInt(ExchangerPackage.RearHeadType.hedtW))
    intItem = New IDataItemDef
    With intItem
      .ItemName = "RearHeadType"
      .DataType = IDataItemDef.eDataObjectType.dotEnumeration
      ' No default is given, so a new item starts without a value.
      .DefaultVal = Nothing
      .Units = " "
      .EnumerationList = intEnumList
    End With
    ' The key "RearHeadType" is the one RearHead's sb_ConnectSpecialRefs looks up; changing either
    ' breaks the wrapper's direct reference.
    m_intGrp.AddItem(intItem, "RearHeadType")
  End Sub

  Public Sub New()
    MyBase.New()
    ' Runs from the constructor so the inner template and its item exist before any pass-through
    ' member is called.
    Class_Initialize_Renamed()
  End Sub



  'pass through to inner class object
  Public Function AddGroupRef(ByVal intRef As IGroupRef, Optional ByVal sKey As String = "") As IGroupRef Implements _IDataGroupTemplate.AddGroupRef
    AddGroupRef = m_intGrp.AddGroupRef(intRef, sKey)
  End Function
  Public Function AddItem(ByVal intItem As IDataItemDef, Optional ByVal sKey As String = "") As IDataItemDef Implements _IDataGroupTemplate.AddItem
    AddItem = m_intGrp.AddItem(intItem, sKey)
  End Function
  Public Property GroupName() As String Implements _IDataGroupTemplate.GroupName
    Set(ByVal sString As String)
      m_intGrp.GroupName = sString
    End Set
    Get
      GroupName = m_intGrp.GroupName
    End Get
  End Property
  Public ReadOnly Property GroupRefCount() As Integer Implements _IDataGroupTemplate.GroupRefCount
    Get
      GroupRefCount = m_intGrp.GroupRefCount
    End Get
  End Property
  Public ReadOnly Property GroupRefs(ByVal Index) As IGroupRef Implements _IDataGroupTemplate.GroupRefs
    Get
      GroupRefs = m_intGrp.GroupRefs(Index)
    End Get
  End Property
  Public ReadOnly Property ItemCount() As Integer Implements _IDataGroupTemplate.ItemCount
    Get
      ItemCount = m_intGrp.ItemCount
    End Get
  End Property
  Public ReadOnly Property Item(ByVal Index) As IDataItemDef Implements _IDataGroupTemplate.Item
    Get
      Item = m_intGrp.Item(Index)
    End Get
  End Property
  Public Property ParentPackage() As DORLAZAInterfacesVB._ITemplatePackage Implements _IDataGroupTemplate.ParentPackage
        Set(ByVal Value As _ITemplatePackage)
            m_intGrp.ParentPackage = Value
        End Set
        Get
            ParentPackage = m_intGrp.ParentPackage
    End Get
  End Property
  ''' <summary>
  ''' Private, yet it implements the interface, so it can only be called through an
  ''' _IDataGroupTemplate reference.
  ''' </summary>
  Private Sub Free() Implements _IDataGroupTemplate.Free
    m_intGrp.Free()
  End Sub

End Class
