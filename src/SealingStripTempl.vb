' Builds, at construction, the template that describes a SealingStrip group: one CentrePosition
' subgroup reference and four data items. All of it is held in an inner IDataGroupTemplate, and
' each interface member passes straight through to that template. SealingStrip looks up these
' items and the subgroup by the same strings used here, so the two files must change together.
Option Strict Off
Option Explicit On

Public Class SealingStripTempl
    Implements _IDataGroupTemplate
    Private Const sName As String = "SealingStrip"
    Private m_intGrp As IDataGroupTemplate

    ''' <summary>
    ''' Runs once per instance from New, so each SealingStripTempl holds its own freshly built
    ''' definition.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        m_intGrp = New IDataGroupTemplate

        m_intGrp.GroupName = sName

        Dim var_CentrePositionRef As IGroupRef = New IGroupRef
        var_CentrePositionRef.GroupName = "CentrePosition"
        ' All three counts are 1, which is why SealingStrip can take element 1 of the
        ' CentrePosition list as the only one.
        var_CentrePositionRef.AutoMakeCount = 1
        var_CentrePositionRef.LowCountLimit = 1
        var_CentrePositionRef.HighCountLimit = 1
        m_intGrp.AddGroupRef(var_CentrePositionRef, "CentrePosition")

        Dim var_Item As IDataItemDef

        ' A new IDataItemDef is assigned before each With block, so no two AddItem calls share a
        ' definition object.
        var_Item = New IDataItemDef
        With var_Item
            .ItemName = "setNumber"
            ' setNumber is dotInteger, which matches the CInt read in SealingStrip.setNumberValue.
            ' Its Units is a single space rather than a unit symbol.
            .DataType = IDataItemDef.eDataObjectType.dotInteger
            .DefaultVal = Nothing
            .Units = " "
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(var_Item, "setNumber")

        var_Item = New IDataItemDef
        With var_Item
            .ItemName = "thickness"
            ' This item and the two after it are dotSingle, while SealingStrip reads them through
            ' CDbl as Double.
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            .DefaultVal = Nothing
            .Units = "m"
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(var_Item, "thickness")

        var_Item = New IDataItemDef
        With var_Item
            .ItemName = "width"
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            .DefaultVal = Nothing
            .Units = "m"
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(var_Item, "width")

        var_Item = New IDataItemDef
        With var_Item
            .ItemName = "degreesFromVertical"
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            .DefaultVal = Nothing
            ' Like setNumber, this item gets a single-space unit instead of m.
            .Units = " "
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(var_Item, "degreesFromVertical")

    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Lets callers extend the definition after construction; additions go into the same inner
    ''' template the constructor filled.
    ''' </summary>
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
    ''' <summary>
    ''' Being Private, Free is reachable only through an _IDataGroupTemplate reference; it releases
    ''' the inner template.
    ''' </summary>
    Private Sub Free() Implements _IDataGroupTemplate.Free
        m_intGrp.Free()
    End Sub
    Public Property ParentPackage() As _ITemplatePackage Implements _IDataGroupTemplate.ParentPackage
        Get
            Return m_intGrp.ParentPackage
        End Get
        Set(ByVal Value As _ITemplatePackage)
            m_intGrp.ParentPackage = Value
        End Set
    End Property
End Class
