''' <summary>
''' Template for a DetunningBaffle group. The constructor builds a generic group template named
''' DetunningBaffle that contains one automatically made CentrePosition subgroup and three
''' single-precision items: thickness, width and degreesFromVertical. Every interface member then
''' forwards to that inner template, so refs or items added later extend the same definition.
''' </summary>
Public Class DetunningBaffleTempl
    'Local Class Member Variables
    Implements _IDataGroupTemplate

    ''' <summary>
    ''' Inner template that holds all of this class's state.
    ''' </summary>
    Private m_intGrp As IDataGroupTemplate

    'Class member constants
    Private Const sName As String = "DetunningBaffle"

    'Event Functions Initialisation
    Private Sub Class_Initialize_Renamed()

        'Local Declarations

        Dim intGrpRef As IGroupRef
        Dim intItem As IDataItemDef

        'Setup the Group Template
        m_intGrp = New IDataGroupTemplate
        m_intGrp.GroupName = sName

        'Add Elements
        'GroupRefs

        intGrpRef = New IGroupRef
        With intGrpRef
            .GroupName = "CentrePosition"
            ' One CentrePosition is made with each new group, and the low and high limits of 1
            ' bound the count to exactly one.
            .AutoMakeCount = 1
            .LowCountLimit = 1
            .HighCountLimit = 1
        End With
        ' The key equals the group name, and DetunningBaffle looks this subgroup up with
        ' SubGroupList("CentrePosition").
        m_intGrp.AddGroupRef(intGrpRef, "CentrePosition")

        'DataItems

        intItem = New IDataItemDef
        With intItem
            .ItemName = "thickness"
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            ' No default value is set for these items.
            .DefaultVal = Nothing
            .Units = "m"
            .EnumerationList = Nothing
        End With
        ' Item keys equal the item names, and DetunningBaffle fetches items by these exact
        ' strings, so a rename must be made in both places.
        m_intGrp.AddItem(intItem, "thickness")

        intItem = New IDataItemDef
        With intItem
            .ItemName = "width"
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            .DefaultVal = Nothing
            .Units = "m"
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(intItem, "width")

        intItem = New IDataItemDef
        With intItem
            .ItemName = "degreesFromVertical"
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            .DefaultVal = Nothing
            ' Unlike the two length items, this item's Units is a single space rather than "m".
            .Units = " "
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(intItem, "degreesFromVertical")

    End Sub

    Public Function AddGroupRef(ByVal intRef As IGroupRef, Optional ByVal sKey As String = _
      "") As IGroupRef Implements _IDataGroupTemplate.AddGroupRef

        AddGroupRef = m_intGrp.AddGroupRef(intRef, sKey)

    End Function

    Public Function AddItem(ByVal intItem As IDataItemDef, Optional ByVal sKey As String = _
      "") As IDataItemDef Implements _IDataGroupTemplate.AddItem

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

    Public ReadOnly Property Item(ByVal Index As Object) As IDataItemDef Implements _
      _IDataGroupTemplate.Item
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

    ''' <summary>
    ''' This member is private, so it can be called only through the _IDataGroupTemplate interface.
    ''' </summary>
    Private Sub _IDataGroupTemplate_Free() Implements _IDataGroupTemplate.Free
        m_intGrp.Free()
    End Sub

    'Constructor
    Public Sub New()
        MyBase.New()
        ' The template is fully populated during construction, so a new instance needs no further
        ' setup.
        Class_Initialize_Renamed()
    End Sub

End Class
