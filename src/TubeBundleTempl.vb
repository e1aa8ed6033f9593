' Builds the fixed template for the tube-bundle data group and exposes it through
' _IDataGroupTemplate. The constructor fills one private IDataGroupTemplate with a name, thirteen
' sub-group references and eighteen item definitions. Every interface member then forwards to that
' inner object, so the class keeps no other state. Each enumerated item gets its own
' IEnumerationList. Each list entry pairs a label spelled like an ExchangerPackage enum member
' with that member's integer value.
Option Strict On
Option Explicit On

Public Class TubeBundleTempl
  Implements _IDataGroupTemplate
  
  ''' <summary>
  ''' Name given to the inner template at construction. After that the GroupName setter can
  ''' overwrite it, and this constant is not read again.
  ''' </summary>
  Private Const sName As String = "TubeBundle"
  
  ''' <summary>
  ''' Inner template that holds every definition. It is created once in the constructor and never
  ''' replaced, so each forwarding member below depends on the constructor having run.
  ''' </summary>
  Private m_intGrp As IDataGroupTemplate
  
  ''' <summary>
  ''' Runs once, from New. Each reference and item is created with New before its properties are
  ''' set, so configuring the next one never writes onto the object already passed to AddGroupRef or
  ''' AddItem. Each one is registered under a key equal to its own name.
  ''' </summary>
  Private Sub Class_Initialize_Renamed()
    
    m_intGrp = New IDataGroupTemplate
    
    m_intGrp.GroupName = sName
    
    Dim intRef As IGroupRef
    
    ' TubeRegion is pinned to exactly one: its auto-make count, low limit and high limit are all
    ' 1.
    intRef = New IGroupRef
    intRef.GroupName = "TubeRegion"
    intRef.AutoMakeCount = 1
    intRef.LowCountLimit = 1
    intRef.HighCountLimit = 1
    
    m_intGrp.AddGroupRef(intRef, "TubeRegion")
    
    ' PassRegion has one made automatically, and from 1 up to 16 are allowed.
    intRef = New IGroupRef
    intRef.GroupName = "PassRegion"
    intRef.AutoMakeCount = 1
    intRef.LowCountLimit = 1
    intRef.HighCountLimit = 16
    
    m_intGrp.AddGroupRef(intRef, "PassRegion")
    
    ' All the remaining references have an auto-make count and low limit of 0. Only their high
    ' limits differ, from 1 for LongitudinalBaffle, BaffDrainNotch, Shroud and DetunningBaffle up
    ' to 9999 for this one.
    intRef = New IGroupRef
    intRef.GroupName = "BaffleSupportPlate"
    intRef.AutoMakeCount = 0
    intRef.LowCountLimit = 0
    intRef.HighCountLimit = 9999
    
    m_intGrp.AddGroupRef(intRef, "BaffleSupportPlate")
    
    intRef = New IGroupRef
    intRef.GroupName = "TieRod"
    intRef.AutoMakeCount = 0
    intRef.LowCountLimit = 0
    intRef.HighCountLimit = 20
    
    m_intGrp.AddGroupRef(intRef, "TieRod")
    
    intRef = New IGroupRef
    intRef.GroupName = "SStripPeripheral"
    intRef.AutoMakeCount = 0
    intRef.LowCountLimit = 0
    intRef.HighCountLimit = 40
    
    m_intGrp.AddGroupRef(intRef, "SStripPeripheral")
    
    intRef = New IGroupRef
    intRef.GroupName = "SStripCentral"
    intRef.AutoMakeCount = 0
    intRef.LowCountLimit = 0
    intRef.HighCountLimit = 20
    
    m_intGrp.AddGroupRef(intRef, "SStripCentral")
    
    intRef = New IGroupRef
    intRef.GroupName = "SealingRodLine"
    intRef.AutoMakeCount = 0
    intRef.LowCountLimit = 0
    intRef.HighCountLimit = 20
    
    m_intGrp.AddGroupRef(intRef, "SealingRodLine")
    
    intRef = New IGroupRef
    intRef.GroupName = "LongitudinalBaffle"
    intRef.AutoMakeCount = 0
    intRef.LowCountLimit = 0
    intRef.HighCountLimit = 1
    
    m_intGrp.AddGroupRef(intRef, "LongitudinalBaffle")
    
    intRef = New IGroupRef
    intRef.GroupName = "BaffDrainNotch"
    intRef.AutoMakeCount = 0
    intRef.LowCountLimit = 0
    intRef.HighCountLimit = 1
    
    m_intGrp.AddGroupRef(intRef, "BaffDrainNotch")
    
    intRef = New IGroupRef
    intRef.GroupName = "DummyTubeLine"
    intRef.AutoMakeCount = 0
    intRef.LowCountLimit = 0
    intRef.HighCountLimit = 20
    
    m_intGrp.AddGroupRef(intRef, "DummyTubeLine")
    
    intRef = New IGroupRef
    intRef.GroupName = "Shroud"
    intRef.AutoMakeCount = 0
    intRef.LowCountLimit = 0
    intRef.HighCountLimit = 1
    
    m_intGrp.AddGroupRef(intRef, "Shroud")
    
    intRef = New IGroupRef
    intRef.GroupName = "DetunningBaffle"
    intRef.AutoMakeCount = 0
    intRef.LowCountLimit = 0
    intRef.HighCountLimit = 1
    
    m_intGrp.AddGroupRef(intRef, "DetunningBaffle")
    
    intRef = New IGroupRef
    intRef.GroupName = "BundleRunner"
    intRef.AutoMakeCount = 0
    intRef.LowCountLimit = 0
    intRef.HighCountLimit = 6
    
    m_intGrp.AddGroupRef(intRef, "BundleRunner")
    
    ' Item definitions follow. DefaultVal is Nothing for every one, and EnumerationList is Nothing
    ' except where DataType is dotEnumeration.
    Dim intItem As IDataItemDef
    
    intItem = New IDataItemDef
    
    With intItem
      
      ' Lengths are singles in metres. The sealing and impingement rod diameters below follow the
      ' same shape.
      .ItemName = "tubeOD"
      .DataType = IDataItemDef.eDataObjectType.dotSingle
      .DefaultVal = Nothing
      .Units = "m"
      .EnumerationList = Nothing
      
    End With
    
    m_intGrp.AddItem(intItem, "tubeOD")
    
    intItem = New IDataItemDef
    
    With intItem
      
      .ItemName = "sealingRodDiameter"
      .DataType = IDataItemDef.eDataObjectType.dotSingle
      .DefaultVal = Nothing
      .Units = "m"
      .EnumerationList = Nothing
      
    End With
    
    m_intGrp.AddItem(intItem, "sealingRodDiameter")
    
    intItem = New IDataItemDef
    
    With intItem
      
      .ItemName = "impingementRodDiameter"
      .DataType = IDataItemDef.eDataObjectType.dotSingle
      .DefaultVal = Nothing
      .Units = "m"
      .EnumerationList = Nothing
      
    End With
    
    m_intGrp.AddItem(intItem, "impingementRodDiameter")
    
    ' Like intItem, intEL is reassigned with New before each enumerated item, so no two items
    ' share a list object.
    Dim intEL As IEnumerationList
    
    intEL = New IEnumerationList
    intEL.Path = "Orientation"
    
    ' The second argument of Add is omitted and left to its default. The third stores the enum
    ' member converted to Integer, so the stored value follows ExchangerPackage.Orientation if
    ' that enum's numbering changes.
    intEL.Add("Horizontal", , CInt(ExchangerPackage.Orientation.Horizontal))
    intEL.Add("Vertical", , CInt(ExchangerPackage.Orientation.Vertical))
    
    intItem = New IDataItemDef
    
    With intItem
      
      .ItemName = "tubeLineOrient"
      .DataType = IDataItemDef.eDataObjectType.dotEnumeration
      .DefaultVal = Nothing
      ' Enumerated items and the count item use a single space as their unit string.
      .Units = " "
      .EnumerationList = intEL
      
    End With
    
    m_intGrp.AddItem(intItem, "tubeLineOrient")
    
    intItem = New IDataItemDef
    
    With intItem
      
      ' The pitch items, here and below, are singles with the unit string m-1.
      .ItemName = "tubePitchInLine"
      .DataType = IDataItemDef.eDataObjectType.dotSingle
      .DefaultVal = Nothing
      .Units = "m-1"
      .EnumerationList = Nothing
      
    End With
    
    m_intGrp.AddItem(intItem, "tubePitchInLine")
    
    intItem = New IDataItemDef
    
    With intItem
      
      .ItemName = "sealingRodPitch"
      .DataType = IDataItemDef.eDataObjectType.dotSingle
      .DefaultVal = Nothing
      .Units = "m-1"
      .EnumerationList = Nothing
      
    End With
    
    m_intGrp.AddItem(intItem, "sealingRodPitch")
    
    intItem = New IDataItemDef
    
    With intItem
      
      .ItemName = "impingementRodPitch"
      .DataType = IDataItemDef.eDataObjectType.dotSingle
      .DefaultVal = Nothing
      .Units = "m-1"
      .EnumerationList = Nothing
      
    End With
    
    m_intGrp.AddItem(intItem, "impingementRodPitch")
    
    intItem = New IDataItemDef
    
    With intItem
      
      .ItemName = "linePitch"
      .DataType = IDataItemDef.eDataObjectType.dotSingle
      .DefaultVal = Nothing
      .Units = "m-1"
      .EnumerationList = Nothing
      
    End With
    
    m_intGrp.AddItem(intItem, "linePitch")
    
    ' Same pattern as above: each list gets a Path, and each label matches the name of the enum
    ' member whose value it carries.
    intEL = New IEnumerationList
    intEL.Path = "UTubeType"
    
    intEL.Add("uttNotUTube", , CInt(ExchangerPackage.UTubeType.uttNotUTube))
    intEL.Add("uttHorizontal", , CInt(ExchangerPackage.UTubeType.uttHorizontal))
    intEL.Add("uttVertical", , CInt(ExchangerPackage.UTubeType.uttVertical))
    
    intItem = New IDataItemDef
    
    With intItem
      
      .ItemName = "UTubeType"
      .DataType = IDataItemDef.eDataObjectType.dotEnumeration
      .DefaultVal = Nothing
      .Units = " "
      .EnumerationList = intEL
      
    End With
    
    m_intGrp.AddItem(intItem, "UTubeType")
    
    intEL = New IEnumerationList
    intEL.Path = "PassLayoutType"
    
    intEL.Add("pltSingle", , CInt(ExchangerPackage.PassLayoutType.pltSingle))
    intEL.Add("pltDouble", , CInt(ExchangerPackage.PassLayoutType.pltDouble))
    intEL.Add("pltHBanded", , CInt(ExchangerPackage.PassLayoutType.pltHBanded))
    
    intItem = New IDataItemDef
    
    With intItem
      
      .ItemName = "PassLayoutType"
      .DataType = IDataItemDef.eDataObjectType.dotEnumeration
      .DefaultVal = Nothing
      .Units = " "
      .EnumerationList = intEL
      
    End With
    
    m_intGrp.AddItem(intItem, "PassLayoutType")
    
    intEL = New IEnumerationList
    intEL.Path = "BaffleConfiguration"
    
    ' baffleConfiguration has the longest list, six entries, each again holding the enum member's
    ' integer value.
    intEL.Add("bcSingleSegmented", , CInt(ExchangerPackage.baffleConfiguration.bcSingleSegmented))
    intEL.Add("bcDoubleSegmented", , CInt(ExchangerPackage.baffleConfiguration.bcDoubleSegmented))
    intEL.Add("bcTripleSegmented", , CInt(ExchangerPackage.baffleConfiguration.bcTripleSegmented))
    intEL.Add("bcUnbaffled", , CInt(ExchangerPackage.baffleConfiguration.bcUnbaffled))
    intEL.Add("bcRodBaffled", , CInt(ExchangerPackage.baffleConfiguration.bcRodBaffled))
    intEL.Add("bcStripBaffled", , CInt(ExchangerPackage.baffleConfiguration.bcStripBaffled))
    
    intItem = New IDataItemDef
    
    With intItem
      
      .ItemName = "baffleConfiguration"
      .DataType = IDataItemDef.eDataObjectType.dotEnumeration
      .DefaultVal = Nothing
      .Units = " "
      .EnumerationList = intEL
      
    End With
    
    m_intGrp.AddItem(intItem, "baffleConfiguration")
    
    intEL = New IEnumerationList
    intEL.Path = "TubeLayoutAngle"
    
    intEL.Add("tla30", , CInt(ExchangerPackage.tubeLayoutAngle.tla30))
    intEL.Add("tla45", , CInt(ExchangerPackage.tubeLayoutAngle.tla45))
    intEL.Add("tla60", , CInt(ExchangerPackage.tubeLayoutAngle.tla60))
    intEL.Add("tla90", , CInt(ExchangerPackage.tubeLayoutAngle.tla90))
    
    intItem = New IDataItemDef
    
    With intItem
      
      .ItemName = "tubeLayoutAngle"
      .DataType = IDataItemDef.eDataObjectType.dotEnumeration
      .DefaultVal = Nothing
      .Units = " "
      .EnumerationList = intEL
      
    End With
    
    m_intGrp.AddItem(intItem, "tubeLayoutAngle")
    
    intItem = New IDataItemDef
    
    With intItem
      
      .ItemName = "tubePitch"
      .DataType = IDataItemDef.eDataObjectType.dotSingle
      .DefaultVal = Nothing
      .Units = "m-1"
      .EnumerationList = Nothing
      
    End With
    
    m_intGrp.AddItem(intItem, "tubePitch")
    
    intEL = New IEnumerationList
    intEL.Path = "tubeAlignment"
    
    intEL.Add("taFull", , CInt(ExchangerPackage.tubeAlignment.taFull))
    intEL.Add("taNo", , CInt(ExchangerPackage.tubeAlignment.taNo))
    intEL.Add("taPartial", , CInt(ExchangerPackage.tubeAlignment.taPartial))
    
    intItem = New IDataItemDef
    
    With intItem
      
      .ItemName = "tubeAlignment"
      .DataType = IDataItemDef.eDataObjectType.dotEnumeration
      .DefaultVal = Nothing
      .Units = " "
      .EnumerationList = intEL
      
    End With
    
    m_intGrp.AddItem(intItem, "tubeAlignment")
    
    intEL = New IEnumerationList
    intEL.Path = "LayoutSymmetry"
    
    intEL.Add("lsCase1", , CInt(ExchangerPackage.layoutSymmetry.lsCase1))
    intEL.Add("lsCase2", , CInt(ExchangerPackage.layoutSymmetry.lsCase2))
    intEL.Add("lsNotEnforced", , CInt(ExchangerPackage.layoutSymmetry.lsNotEnforced))
    
    intItem = New IDataItemDef
    
    With intItem
      
      .ItemName = "layoutSymmetry"
      .DataType = IDataItemDef.eDataObjectType.dotEnumeration
      .DefaultVal = Nothing
      .Units = " "
      .EnumerationList = intEL
      
    End With
    
    m_intGrp.AddItem(intItem, "layoutSymmetry")
    
    intItem = New IDataItemDef
    
    With intItem
      
      .ItemName = "effectiveTubeCount"
      ' effectiveTubeCount is the only integer item; every other item that is not enumerated is a
      ' single.
      .DataType = IDataItemDef.eDataObjectType.dotInteger
      .DefaultVal = Nothing
      .Units = " "
      .EnumerationList = Nothing
      
    End With
    
    m_intGrp.AddItem(intItem, "effectiveTubeCount")
    
    intEL = New IEnumerationList
    ' Values come from ExchangerPackage.tubeType. This is a different enum from TubeLineType,
    ' which TubeLine uses for its own tubeType item.
    intEL.Path = "TubeType"
    
    intEL.Add("ttPlain", , CInt(ExchangerPackage.tubeType.ttPlain))
    intEL.Add("ttLowFin", , CInt(ExchangerPackage.tubeType.ttLowFin))
    intEL.Add("ttLongFin", , CInt(ExchangerPackage.tubeType.ttLongFin))
    intEL.Add("ttTwisted", , CInt(ExchangerPackage.tubeType.ttTwisted))
    
    intItem = New IDataItemDef
    
    With intItem
      
      .ItemName = "tubeType"
      .DataType = IDataItemDef.eDataObjectType.dotEnumeration
      .DefaultVal = Nothing
      .Units = " "
      .EnumerationList = intEL
      
    End With
    
    m_intGrp.AddItem(intItem, "tubeType")
    
    intEL = New IEnumerationList
    ' userEditable stores edYes or edNo values from ExchangerPackage.Editable rather than a
    ' Boolean.
    intEL.Path = "Editable"
    
    intEL.Add("edYes", , CInt(ExchangerPackage.Editable.edYes))
    intEL.Add("edNo", , CInt(ExchangerPackage.Editable.edNo))
    
    intItem = New IDataItemDef
    
    With intItem
      
      .ItemName = "userEditable"
      .DataType = IDataItemDef.eDataObjectType.dotEnumeration
      .DefaultVal = Nothing
      .Units = " "
      .EnumerationList = intEL
      
    End With
    
    m_intGrp.AddItem(intItem, "userEditable")
    
  End Sub
  
  ''' <summary>
  ''' All setup happens in the helper, so a new instance is fully populated before any caller can
  ''' reach it.
  ''' </summary>
  Public Sub New()
    
    Class_Initialize_Renamed()
    
  End Sub
  
  ''' <summary>
  ''' Forwards to the inner template, so anything added here joins the definitions made in the
  ''' constructor. An omitted key is passed on as the default empty string, and the inner call's
  ''' return value is handed back unchanged.
  ''' </summary>
  Public Function AddGroupRef(ByVal intRef As IGroupRef, Optional ByVal sKey As String = "") As IGroupRef Implements _IDataGroupTemplate.AddGroupRef
    Return m_intGrp.AddGroupRef(intRef, sKey)
  End Function
  
  Public Function AddItem(ByVal intItem As IDataItemDef, Optional ByVal sKey As String = "") As IDataItemDef Implements _IDataGroupTemplate.AddItem
    Return m_intGrp.AddItem(intItem, sKey)
  End Function
  
  ''' <summary>
  ''' Reads and writes the inner template's name, which starts as TubeBundle.
  ''' </summary>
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
  
  ''' <summary>
  ''' Implements _IDataGroupTemplate.GroupRefs, the interface's default member.
  ''' </summary>
  Public ReadOnly Property GroupRefs(ByVal Index As Object) As IGroupRef Implements _IDataGroupTemplate.GroupRefs
    Get
      ' Index is typed Object and passed straight through, so any index form the inner template
      ' accepts works here too.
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
  
  ''' <summary>
  ''' The parent package is stored only on the inner template; this class keeps no copy of it.
  ''' </summary>
  Public Property ParentPackage() As _ITemplatePackage Implements _IDataGroupTemplate.ParentPackage
    Get
      Return m_intGrp.ParentPackage
    End Get
    Set(ByVal Value As _ITemplatePackage)
      m_intGrp.ParentPackage = Value
    End Set
  End Property
  
  ''' <summary>
  ''' Private, so Free can be called only through the _IDataGroupTemplate interface. It frees the
  ''' inner template that every other member forwards to.
  ''' </summary>
  Private Sub _IDataGroupTemplate_Free() Implements _IDataGroupTemplate.Free
    
    m_intGrp.Free()
    
  End Sub
  
End Class
