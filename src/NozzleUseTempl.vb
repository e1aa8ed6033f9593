' Builds, on construction, the template that describes a NozzleUse group. The template is named
' "NozzleUse" and holds an enumeration item "useType" with five use values and a single item
' "location" in metres. Every interface member passes through to the inner IDataGroupTemplate, so
' callers can add more items or group refs after construction.
Option Strict On

Public Class NozzleUseTempl
  Implements _IDataGroupTemplate

  ''' <summary>
  ''' Becomes the template's GroupName, which the group built from this template takes on.
  ''' </summary>
  Private Const sName As String = "NozzleUse"

  Private m_intGrp As IDataGroupTemplate

  ''' <summary>
  ''' Runs only from New, so every instance starts with both item definitions already added.
  ''' </summary>
  Private Sub Class_Initialize_Renamed()
      'called when class is instanced
      Dim intNew As IDataItemDef
      Dim intEnum As IEnumerationList

      m_intGrp = New IDataGroupTemplate
      m_intGrp.GroupName = sName

      'set up our enumerations
      intEnum = New IEnumerationList
      ' Names the enumeration list. In each Add call the display text comes first, the optional
      ' middle argument is omitted, and the enum member's integer value comes last.
      intEnum.Path = "NozzleUseType"
      intEnum.Add("Inlet", , CInt(ExchangerPackage.NozzleUseType.Inlet))
      intEnum.Add("Outlet", , CInt(ExchangerPackage.NozzleUseType.Outlet))
      intEnum.Add("Intermediate", , CInt(ExchangerPackage.NozzleUseType.Intermediate))
      intEnum.Add("LiquidOutlet", , CInt(ExchangerPackage.NozzleUseType.LiquidOutlet))
      intEnum.Add("VapourOutlet", , CInt(ExchangerPackage.NozzleUseType.VapourOutlet))

      'define each of our item specs. We can repeat the same ID, since
      'we will always define as a new alloc
      intNew = New IDataItemDef
      With intNew
          .ItemName = "useType"
          .DataType = IDataItemDef.eDataObjectType.dotEnumeration
          .DefaultVal = Nothing
          ' Enumeration items carry a placeholder unit, while location uses metres.
          .Units = " "
          .EnumerationList = intEnum
      End With
      ' The key "useType" is the one NozzleUse.sb_ConnectSpecialRefs looks up by.
      m_intGrp.AddItem(intNew, "useType")

      intNew = New IDataItemDef
      With intNew
          .ItemName = "location"
          ' Stored as a single, and NozzleUse converts it to Double when reading it.
          .DataType = IDataItemDef.eDataObjectType.dotSingle
          .DefaultVal = Nothing
          .Units = "m"
          .EnumerationList = Nothing
      End With
      m_intGrp.AddItem(intNew, "location")

  End Sub

  Public Sub New()
      Class_Initialize_Renamed()
  End Sub

  Public Function AddGroupRef(ByVal intRef As IGroupRef, Optional ByVal sKey As String = "") As IGroupRef Implements _IDataGroupTemplate.AddGroupRef
      Return m_intGrp.AddGroupRef(intRef, sKey)
  End Function
  Public Function AddItem(ByVal intItem As IDataItemDef, Optional ByVal sKey As String = "") As IDataItemDef Implements _IDataGroupTemplate.AddItem
      Return m_intGrp.AddItem(intItem, sKey)
  End Function
  Public Property GroupName() As String Implements _IDataGroupTemplate.GroupName
      Get
          Return m_intGrp.GroupName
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
          Return m_intGrp.GroupRefs(Index)
      End Get
  End Property
  Public ReadOnly Property ItemCount() As Integer Implements _IDataGroupTemplate.ItemCount
      Get
          Return m_intGrp.ItemCount
      End Get
  End Property
  Public ReadOnly Property Item(ByVal Index As Object) As IDataItemDef Implements _IDataGroupTemplate.Item
      Get
          Return m_intGrp.Item(Index)
      End Get
  End Property
  Public Property ParentPackage() As _ITemplatePackage Implements _IDataGroupTemplate.ParentPackage
      Get
          Return m_intGrp.ParentPackage
      End Get
      Set(ByVal Value As _ITemplatePackage)
          m_intGrp.ParentPackage = Value
      End Set
  End Property
  ''' <summary>
  ''' Private in the class but still reachable through _IDataGroupTemplate.Free, and it frees the
  ''' inner template.
  ''' </summary>
  Private Sub Free() Implements _IDataGroupTemplate.Free
      m_intGrp.Free()
  End Sub
End Class
