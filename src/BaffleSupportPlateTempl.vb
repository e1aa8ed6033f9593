
''' <summary>
''' Builds and exposes the schema for a baffle support plate data group. The constructor fills an
''' inner IDataGroupTemplate named "BaffleSupportPlate" with five item definitions: two enumerations
''' (cut and baffle type) and three single-precision lengths in metres. Every _IDataGroupTemplate
''' member then forwards to that inner template, so callers see the prebuilt items and can still add
''' more items or group references afterwards.
''' </summary>
Public Class BaffleSupportPlateTempl

   Implements _IDataGroupTemplate

   ''' <summary>
   ''' Group name given to the inner template during initialisation; the GroupName setter can later
   ''' replace it.
   ''' </summary>
   Const sName As String = "BaffleSupportPlate"

   ''' <summary>
   ''' Inner template that holds all items and group references. Every public member goes through
   ''' it, and it is only assigned in Class_Initialize_Renamed, so New must have run before any
   ''' member is used.
   ''' </summary>
   Dim m_intGrp As IDataGroupTemplate


   ''' <summary>
   ''' Runs once from New. Each item definition is added with a key equal to its ItemName, for
   ''' example "Cut" or "OuterDiameter".
   ''' </summary>
   Private Sub Class_Initialize_Renamed()

      Dim intDef As IDataItemDef
      Dim intEnumList As IEnumerationList

      m_intGrp = New IDataGroupTemplate
      m_intGrp.GroupName = sName

      ' Cut
      intEnumList = New IEnumerationList
      ' Path names the enumeration. Each Add gives the member name, omits the optional second
      ' argument, and stores the member's integer value from ExchangerPackage.BaffleCut, so stored
      ' values match that enum.
      intEnumList.Path = "BaffleCut"
      intEnumList.Add("bcNone", , CInt(ExchangerPackage.BaffleCut.bcNone))
      intEnumList.Add("bcHorizontal", , CInt(ExchangerPackage.BaffleCut.bcHorizontal))
      intEnumList.Add("bcVertical", , CInt(ExchangerPackage.BaffleCut.bcVertical))
      intEnumList.Add("bcVerticalTop", , CInt(ExchangerPackage.BaffleCut.bcVerticalTop))
      intEnumList.Add("bcVerticalBottom", , CInt(ExchangerPackage.BaffleCut.bcVerticalBottom))

      intDef = New IDataItemDef
      With intDef
         .ItemName = "Cut"
         .DataType = IDataItemDef.eDataObjectType.dotEnumeration
         ' No default is set, and the units are a single space for this dimensionless enumeration
         ' item.
         .DefaultVal = Nothing
         .Units = " "
         .EnumerationList = intEnumList
      End With
      m_intGrp.AddItem(intDef, "Cut")

      'OuterDiameter
      intDef = New IDataItemDef
      With intDef
         .ItemName = "OuterDiameter"
         .DataType = IDataItemDef.eDataObjectType.dotSingle
         .DefaultVal = Nothing
         ' Lengths are in metres; items that are not enumerations carry no enumeration list.
         .Units = "m"
         .EnumerationList = Nothing
      End With
      m_intGrp.AddItem(intDef, "OuterDiameter")

      ' Baffle type
      intEnumList = New IEnumerationList
      intEnumList.Path = "BaffleType"
      ' Same pattern as the cut list, with values taken from ExchangerPackage.BaffleType and
      ' covering the single-, double- and triple-segment variants.
      intEnumList.Add("btSingleSeg", , CInt(ExchangerPackage.BaffleType.btSingleSeg))
      intEnumList.Add("btDoubleSegInner", , CInt(ExchangerPackage.BaffleType.btDoubleSegInner))
      intEnumList.Add("btDoubleSegOuter", , CInt(ExchangerPackage.BaffleType.btDoubleSegOuter))
      intEnumList.Add("btTripleSegInner", , CInt(ExchangerPackage.BaffleType.btTripleSegInner))
      intEnumList.Add("btTripleSegOuter", , CInt(ExchangerPackage.BaffleType.btTripleSegOuter))
      intEnumList.Add("btTripleSegMiddle", , CInt(ExchangerPackage.BaffleType.btTripleSegMiddle))

      intDef = New IDataItemDef
      With intDef
         .ItemName = "BaffleType"
         .DataType = IDataItemDef.eDataObjectType.dotEnumeration
         .DefaultVal = Nothing
         .Units = " "
         .EnumerationList = intEnumList
      End With
      m_intGrp.AddItem(intDef, "BaffleType")

      ' Distances TopRHDistance
      intDef = New IDataItemDef
      With intDef
         ' Both distance items share the OuterDiameter layout: single precision, metres and no
         ' default.
         .ItemName = "TopRHDistance"
         .DataType = IDataItemDef.eDataObjectType.dotSingle
         .DefaultVal = Nothing
         .Units = "m"
         .EnumerationList = Nothing
      End With
      m_intGrp.AddItem(intDef, "TopRHDistance")

      intDef = New IDataItemDef
      With intDef
         .ItemName = "BottomLHDistance"
         .DataType = IDataItemDef.eDataObjectType.dotSingle
         .DefaultVal = Nothing
         .Units = "m"
         .EnumerationList = Nothing
      End With
      m_intGrp.AddItem(intDef, "BottomLHDistance")

   End Sub

   ''' <summary>
   ''' Forwards to the inner template and returns whatever it returns; sKey is an empty string when
   ''' omitted.
   ''' </summary>
   Public Function AddGroupRef(ByVal intRef As IGroupRef, Optional ByVal sKey As String = "") As IGroupRef Implements _IDataGroupTemplate.AddGroupRef
      AddGroupRef = m_intGrp.AddGroupRef(intRef, sKey)

   End Function

   ''' <summary>
   ''' Lets callers append items after the five built at construction; key handling is left to the
   ''' inner template.
   ''' </summary>
   Public Function AddItem(ByVal intItem As IDataItemDef, Optional ByVal sKey As String = "") As IDataItemDef Implements _IDataGroupTemplate.AddItem
      AddItem = m_intGrp.AddItem(intItem, sKey)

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
         GroupRefCount = m_intGrp.GroupRefCount

      End Get
   End Property

   Public ReadOnly Property GroupRefs(ByVal Index As Object) As IGroupRef Implements _IDataGroupTemplate.GroupRefs
      Get
         GroupRefs = m_intGrp.GroupRefs(Index)

      End Get
   End Property

   Public ReadOnly Property ItemCount() As Integer Implements _IDataGroupTemplate.ItemCount
      Get
         ItemCount = m_intGrp.ItemCount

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

   Public Sub Free() Implements _IDataGroupTemplate.Free
      m_intGrp.Free()

   End Sub


   ''' <summary>
   ''' Calls the initialiser so the schema exists as soon as the object is constructed.
   ''' </summary>
   Public Sub New()
      MyBase.New()

      Class_Initialize_Renamed()

   End Sub
End Class
