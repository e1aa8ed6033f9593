' Builds a template package for a heat-exchanger data model by wrapping a generic ITemplatePackage
' and forwarding every interface member to it. On construction it creates the inner package and
' registers one template object per group kind. Each template is keyed by its GroupName and has
' this wrapper set as its parent. When a data group or group set is requested by name, the inner
' package builds the generic object first. For recognised names a specialised object is created
' around it through SourceGroup or SourceGroupSet, and unrecognised names get the generic object
' back unchanged. The nested enums define numbered option sets that this class itself does not
' refer to.
Option Explicit On


Public Class ExchangerPackage
  Implements _ITemplatePackage

#Region "Class Method Enums"

  ''' <summary>
  ''' Every enum in this region numbers its members from 1, so a field of one of these types left at
  ''' its default of 0 matches no named member.
  ''' </summary>
  Public Enum BaffleCut
    bcNone = 1
    bcHorizontal = 2
    bcVertical = 3
    bcVerticalTop = 4
    bcVerticalBottom = 5
  End Enum

  Public Enum baffleConfiguration
    bcSingleSegmented = 1
    bcDoubleSegmented = 2
    bcTripleSegmented = 3
    bcUnbaffled = 4
    bcRodBaffled = 5
    bcStripBaffled = 6
  End Enum

  Public Enum BaffleType
    btSingleSeg = 1
    btDoubleSegInner = 2
    btDoubleSegOuter = 3
    btTripleSegInner = 4
    btTripleSegOuter = 5
    btTripleSegMiddle = 6
  End Enum


  Public Enum BundleRunnerType
    brtRectangular = 1
    brtCircular = 2
  End Enum

  Public Enum Editable
    edYes = 1
    edNo = 2
  End Enum

  Public Enum FrontHeadType
    hedtA = 1
    hedtB = 2
    hedtC = 3
    hedtN = 4
    hedtD = 5
  End Enum

  Public Enum ImpingementPlateType
    eitRectangular = 1
    eitCircular = 2
  End Enum

  Public Enum layoutSymmetry
    lsCase1 = 1
    lsCase2 = 2
    lsNotEnforced = 3
  End Enum

  Public Enum NozzleUseType
    Inlet = 1
    Outlet = 2
    Intermediate = 3
    LiquidOutlet = 4
    VapourOutlet = 5
  End Enum

  Public Enum Orientation
    Horizontal = 1
    Vertical = 2
  End Enum

  Public Enum PassLayoutType
    pltSingle = 1		 'Single pass - baffled in TEMA_E type.
    pltDouble = 2		 'Double pass - baffled in TEMA_E type.
    pltHBanded = 3		 'Horizontal banded
  End Enum

  Public Enum RearHeadType
    hedtL = 1
    hedtM = 2
    hedtN = 3
    hedtP = 4
    hedtS = 5
    hedtT = 6
    hedtU = 7
    hedtW = 8
  End Enum

  Public Enum shellType
    shltE = 1
    shltF = 2
    shltG = 3
    shltH = 4
    shltJ = 5
    shltK = 6
    shltX = 7
    shltI = 8
    shltD = 9
    shltM = 10
  End Enum

  Public Enum ShroudType
    estCircular = 1
    estPolygon = 2
  End Enum

  Public Enum tubeAlignment
    taFull = 1
    taNo = 2
    taPartial = 3
  End Enum

  Public Enum tubeLayoutAngle
    tla30 = 1
    tla45 = 2
    tla60 = 3
    tla90 = 4
  End Enum

  Public Enum tubeType
    ttPlain = 1
    ttLowFin = 2
    ttLongFin = 3
    ttTwisted = 4
  End Enum

  Public Enum TubeLineType
    tlNormal = 1
    tlDummy = 2
    tlNormalDummyDummyNormal = 3
    tlImpingementRod = 4
  End Enum


  Public Enum UTubeType
    uttNotUTube = 1
    uttHorizontal = 2
    uttVertical = 3
  End Enum

#End Region ' Class Method Enums

  ' Local variables to hold property values
  Private m_intPackage As ITemplatePackage

  ''' <summary>
  ''' Returns whatever collection the inner package exposes; the wrapper keeps no list of its own.
  ''' </summary>
  Public ReadOnly Property Items() As Collection Implements _ITemplatePackage.Items
    Get
      Items = m_intPackage.Items
    End Get
  End Property

  ''' <summary>
  ''' Runs once from New. The inner package has to exist before the first sb_AddTemplate call,
  ''' because that helper adds straight into it. Each template is registered under its own
  ''' GroupName, which is also the string CreateDataGroup matches; for example, ExchangerTempl
  ''' registers as "Exchanger".
  ''' </summary>
  Private Sub Class_Initialize_Renamed()
    m_intPackage = New ITemplatePackage
    ' One variable typed to the template interface is reused for each new object; sb_AddTemplate
    ' takes it ByRef but never reassigns it.
    Dim NewTemplate As _IDataGroupTemplate

    NewTemplate = New ShellTempl
    sb_AddTemplate( NewTemplate)

    NewTemplate = New RegionTempl
    sb_AddTemplate( NewTemplate)

    NewTemplate = New TubeRegionTempl
    sb_AddTemplate( NewTemplate)

    NewTemplate = New PassRegionTempl
    sb_AddTemplate( NewTemplate)

    NewTemplate = New NozzleTempl
    sb_AddTemplate( NewTemplate)

    NewTemplate = New NozzleUseTempl
    sb_AddTemplate( NewTemplate)

    NewTemplate = New BaffleSupportPlateTempl
    sb_AddTemplate( NewTemplate)

    NewTemplate = New HorizontalBSPlateTempl
    sb_AddTemplate( NewTemplate)

    NewTemplate = New VerticalBSPlateTempl
    sb_AddTemplate( NewTemplate)

    NewTemplate = New TubeRowTempl
    sb_AddTemplate( NewTemplate)

    NewTemplate = New TubeLineTempl
    sb_AddTemplate( NewTemplate)

    NewTemplate = New UTubeTempl
    sb_AddTemplate( NewTemplate)

    NewTemplate = New TieRodTempl
    sb_AddTemplate( NewTemplate)

    NewTemplate = New SealingStripTempl
    sb_AddTemplate( NewTemplate)

    NewTemplate = New SStripCentralTempl
    sb_AddTemplate( NewTemplate)

    NewTemplate = New SStripPeripheralTempl
    sb_AddTemplate( NewTemplate)

    NewTemplate = New TubeBundleTempl
    sb_AddTemplate( NewTemplate)

    NewTemplate = New ImpingementPlateTempl
    sb_AddTemplate( NewTemplate)

    NewTemplate = New CentrePositionTempl
    sb_AddTemplate( NewTemplate)

    NewTemplate = New LongitudinalBaffleTempl
    sb_AddTemplate( NewTemplate)

    NewTemplate = New BaffDrainNotchTempl
    sb_AddTemplate( NewTemplate)

    NewTemplate = New ShroudTempl
    sb_AddTemplate( NewTemplate)

    NewTemplate = New DetunningBaffleTempl
    sb_AddTemplate( NewTemplate)

    NewTemplate = New RodLineTempl
    sb_AddTemplate( NewTemplate)

    NewTemplate = New ImpingementRodLineTempl
    sb_AddTemplate( NewTemplate)

    NewTemplate = New SealingRodLineTempl
    sb_AddTemplate( NewTemplate)

    NewTemplate = New DummyTubeLineTempl
    sb_AddTemplate( NewTemplate)

    NewTemplate = New BundleRunnerTempl
    sb_AddTemplate( NewTemplate)

    ' ExchangerTempl refers to Shell, TubeBundle, FrontHead and RearHead groups, and all four
    ' names are registered in this list.
    NewTemplate = New ExchangerTempl
    sb_AddTemplate( NewTemplate)

    NewTemplate = New RectangularSectionTempl
    sb_AddTemplate( NewTemplate)

    NewTemplate = New FrontHeadTempl
    sb_AddTemplate( NewTemplate)

    NewTemplate = New RearHeadTempl
    sb_AddTemplate( NewTemplate)

    NewTemplate = New TubePluggedTempl
    sb_AddTemplate( NewTemplate)

    NewTemplate = New TubeVibrationTempl
    sb_AddTemplate( NewTemplate)

  End Sub

  ''' <summary>
  ''' Delegates to Class_Initialize_Renamed, so the package holds its full set of templates as soon
  ''' as it is constructed.
  ''' </summary>
  Public Sub New()
    MyBase.New()
    Class_Initialize_Renamed
  End Sub

  ''' <summary>
  ''' Points the template's ParentPackage at this wrapper rather than the inner package, so calls
  ''' made through that reference reach the specialising CreateDataGroup. It then adds the template
  ''' keyed by GroupName, which the template's own constructor must already have set.
  ''' </summary>
  Private Sub sb_AddTemplate(ByRef intTempl As _IDataGroupTemplate)
    intTempl.ParentPackage=Me
    m_intPackage.Add(intTempl,intTempl.GroupName)
  End Sub

  ''' <summary>
  ''' Passes the key through unchanged. Unlike sb_AddTemplate, this neither sets ParentPackage nor
  ''' derives the key from GroupName, so the template's parent stays as the caller left it, and an
  ''' omitted key goes on as the empty default.
  ''' </summary>
  Public Function Add(objNewMember As _IDataGroupTemplate, Optional sKey As String = "") As _IDataGroupTemplate Implements _ITemplatePackage.Add
    Add = m_intPackage.Add(objNewMember, sKey)
  End Function

  Public ReadOnly Property Count() As Integer Implements _ITemplatePackage.Count
    Get
      Count = m_intPackage.Count
    End Get
  End Property

  ''' <summary>
  ''' Looks up by whatever index or key the inner package accepts; templates registered by the
  ''' constructor can be found by their GroupName.
  ''' </summary>
  Public ReadOnly Property Item(vntIndexKey As Object) As _IDataGroupTemplate Implements _ITemplatePackage.Item
    Get
      Item = m_intPackage.Item(vntIndexKey)
    End Get
  End Property

  Public Property TemplatePackageName() As String Implements _ITemplatePackage.TemplatePackageName
    Get
      TemplatePackageName = m_intPackage.TemplatePackageName
    End Get
    Set(Value As String)
      m_intPackage.TemplatePackageName = value
    End Set
  End Property

  Public Property HandlerName() As String Implements _ITemplatePackage.HandlerName
    Get
      HandlerName = m_intPackage.HandlerName
    End Get
    Set(Value As String)
      m_intPackage.HandlerName = value
    End Set
  End Property

  ''' <summary>
  ''' The inner package always builds the generic group first, whatever the name. A matching Case
  ''' then wraps it: for "Nozzle", a new Nozzle gets SourceGroup set to the generic group, and the
  ''' Nozzle is returned. A name with no Case, such as one added later through Add, falls to the
  ''' empty Case Else, and the generic group itself is returned. Names are matched against the
  ''' literal strings below.
  ''' </summary>
  Public Function CreateDataGroup(sGroupName As String) As _IDataGroup Implements _ITemplatePackage.CreateDataGroup
    ' Starts as Nothing so the test after the Select can tell whether any case matched.
    Dim specGroup As _IDGSpecialisation : specGroup=Nothing
    Dim tmpGrp As _IDataGroup
    tmpGrp = m_intPackage.CreateDataGroup(sGroupName)

    Select Case sGroupName
      Case "Shell"
        specGroup = New HXShell
      Case "Region"
        specGroup = New Region
      Case "TubeRegion"
        specGroup = New TubeRegion
      Case "PassRegion"
        specGroup = New PassRegion
      Case "Nozzle"
        specGroup = New Nozzle
      Case "NozzleUse"
        specGroup = New NozzleUse
      Case "BaffleSupportPlate"
        specGroup = New BaffleSupportPlate
      Case "HorizontalBSPlate"
        specGroup = New HorizontalBSPlate
      Case "VerticalBSPlate"
        specGroup = New VerticalBSPlate
      Case "TubeRow"
        specGroup = New TubeRow
      Case "TubeLine"
        specGroup = New TubeLine
      Case "UTube"
        specGroup = New UTube
      Case "TieRod"
        specGroup = New TieRod
      Case "SealingStrip"
        specGroup = New SealingStrip
      Case "SStripCentral"
        specGroup = New SStripCentral
      Case "SStripPeripheral"
        specGroup = New SStripPeripheral
      Case "TubeBundle"
        specGroup = New TubeBundle
      Case "ImpingementPlate"
        specGroup = New ImpingementPlate
      Case "CentrePosition"
        specGroup = New CentrePosition
      Case "LongitudinalBaffle"
        specGroup = New LongitudinalBaffle
      Case "BaffDrainNotch"
        specGroup = New BaffDrainNotch
      Case "Shroud"
        specGroup = New Shroud
      Case "DetunningBaffle"
        specGroup = New DetunningBaffle
      Case "RodLine"
        specGroup = New RodLine
      Case "ImpingementRodLine"
        specGroup = New ImpingementRodLine
      Case "SealingRodLine"
        specGroup = New SealingRodLine
      Case "DummyTubeLine"
        specGroup = New DummyTubeLine
      Case "BundleRunner"
        specGroup = New BundleRunner
      Case "Exchanger"
        specGroup = New Exchanger
      Case "RectangularSection"
        specGroup = New RectangularSection
      Case "FrontHead"
        specGroup = New FrontHead
      Case "RearHead"
        specGroup = New RearHead
      Case "TubePlugged"
        specGroup = New TubePlugged
      Case "TubeVibration"
        specGroup = New TubeVibration
      Case Else
    End Select

    ' SourceGroup is set before returning, so the specialised object is linked to the inner group
    ' from its first use.
    If Not specGroup Is Nothing Then
      specGroup.SourceGroup = tmpGrp
      CreateDataGroup = specGroup
    Else
      CreateDataGroup = tmpGrp
    End If
  End Function

  ''' <summary>
  ''' Follows the same pattern as CreateDataGroup, but only the names listed here have a specialised
  ''' set. Other group names, including "Shell", "Region" and "Exchanger", return the inner
  ''' package's generic set.
  ''' </summary>
  Public Function CreateDataGroupSet(sGroupSetName As String) As _IDataGroups Implements _ITemplatePackage.CreateDataGroupSet
    Dim specGroups As _IDGSSpecialisation : specGroups=Nothing
    Dim tmpGrps As _IDataGroups
    tmpGrps = m_intPackage.CreateDataGroupSet(sGroupSetName)

    Select Case sGroupSetName
      Case "Nozzle"
        specGroups = New Nozzles
      Case "TubeLine"
        specGroups = New TubeLines
      Case "ImpingementPlate"
        specGroups = New ImpingementPlates
      Case "ImpingementRodLine"
        specGroups = New ImpingementRodLines
      Case "CentrePosition"
        specGroups = New CentrePositions
      Case "PassRegion"
        specGroups = New PassRegions
      Case "BaffleSupportPlate"
        specGroups = New BaffleSupportPlates
      Case "TieRod"
        specGroups = New TieRods
      Case "SStripPeripheral"
        specGroups = New SStripPeripherals
      Case "SStripCentral"
        specGroups = New SStripCentrals
      Case "SealingRodLine"
        specGroups = New SealingRodLines
      Case "LongitudinalBaffle"
        specGroups = New LongitudinalBaffles
      Case "BaffDrainNotch"
        specGroups = New BaffDrainNotchs
      Case "DummyTubeLine"
        specGroups = New DummyTubeLines
      Case "Shroud"
        specGroups = New Shrouds
      Case "DetunningBaffle"
        specGroups = New DetunningBaffles
      Case "BundleRunner"
        specGroups = New BundleRunners
      Case "TubeVibration"
        specGroups = New TubeVibrations
      Case "TubePlugged"
        specGroups = New TubePluggeds
      Case Else
    End Select

    If Not IsNothing(specGroups) Then
      specGroups.SourceGroupSet = tmpGrps
      CreateDataGroupSet = specGroups
    Else
      CreateDataGroupSet = tmpGrps
    End If
  End Function

  ''' <summary>
  ''' Private but bound to the interface member, so it is reachable only through an
  ''' _ITemplatePackage reference. It adds no specialisation and returns the inner package's item
  ''' directly.
  ''' </summary>
  Private Function CreateDataItem(itemDef As IDataItemDef) As _IDataItem Implements _ITemplatePackage.CreateDataItem
    Return m_intPackage.CreateDataItem(itemDef)
  End Function

  ''' <summary>
  ''' Also reachable only through the interface; it passes the call to the inner package, which
  ''' holds every registered template.
  ''' </summary>
  Private Sub Free() Implements _ITemplatePackage.Free
    m_intPackage.Free()
  End Sub
End Class
