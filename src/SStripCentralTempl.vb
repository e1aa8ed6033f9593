' Defines the layout of the SStripCentral group. The constructor builds an inner template with one
' CentrePosition subgroup reference fixed at a count of one and four item definitions. Every
' _IDataGroupTemplate member is then forwarded to that inner template. The item names and the
' subgroup name are the strings that SStripCentral later looks up, so renaming one here breaks
' that lookup.
Option Strict On
Option Explicit On


Public Class SStripCentralTempl
    Implements _IDataGroupTemplate

#Region "Definitions"
    ''' <summary>
    ''' Used as the GroupName of the inner template.
    ''' </summary>
    Private Const sName As String = "SStripCentral"

    Private m_intGrp As IDataGroupTemplate
#End Region

    ''' <summary>
    ''' Runs once from New, so every instance starts fully defined before any forwarded member is
    ''' used.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()

        Dim intRef As IGroupRef
        Dim intItem As IDataItemDef

        m_intGrp = New IDataGroupTemplate

        m_intGrp.GroupName = sName

        '---------- SubGroups: ----------
        intRef = New IGroupRef
        ' AutoMakeCount, LowCountLimit and HighCountLimit are all 1, which pins the CentrePosition
        ' count at one; SStripCentral reads element 1 of that list.
        intRef.GroupName = "CentrePosition" : intRef.AutoMakeCount = 1 : intRef.LowCountLimit = 1 : intRef.HighCountLimit = 1
        m_intGrp.AddGroupRef(intRef, "CentrePosition")

        '---------- Items: ----------
        intItem = New IDataItemDef
        ' Every item is keyed by its own ItemName, has no default value and no enumeration list;
        ' only the type and units differ.
        With intItem
            .ItemName = "setNumber"
            .DataType = IDataItemDef.eDataObjectType.dotInteger
            .DefaultVal = Nothing
            .Units = " "
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(intItem, "setNumber")

        intItem = New IDataItemDef
        With intItem
            .ItemName = "thickness"
            ' thickness and width use metre units and dotSingle; degreesFromVertical shares the
            ' same type but has blank units like setNumber.
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            .DefaultVal = Nothing
            .Units = "m"
            .EnumerationList = Nothing
        End With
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
            .Units = " "
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(intItem, "degreesFromVertical")

    End Sub

    Public Sub New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Extra refs and items added through these two methods go into the same inner template as the
    ''' built-in ones.
    ''' </summary>
    Public Function AddGroupRef(ByVal intRef As IGroupRef, Optional ByVal sKey As String = "") As IGroupRef Implements _IDataGroupTemplate.AddGroupRef
        Return m_intGrp.AddGroupRef(intRef, sKey)
    End Function

    Public Function AddItem(ByVal intItem As IDataItemDef, Optional ByVal sKey As String = "") As IDataItemDef Implements _IDataGroupTemplate.AddItem
        Return m_intGrp.AddItem(intItem, sKey)
    End Function

    Public Property GroupName As String Implements _IDataGroupTemplate.GroupName
        Get
            Return m_intGrp.GroupName
        End Get
        Set(ByVal Value As String)
            m_intGrp.GroupName = Value
        End Set
    End Property

    Public ReadOnly Property GroupRefCount As Integer Implements _IDataGroupTemplate.GroupRefCount
        Get
            Return m_intGrp.GroupRefCount
        End Get
    End Property

    Public ReadOnly Property GroupRefs(ByVal Index As Object) As IGroupRef Implements _IDataGroupTemplate.GroupRefs
        Get
            Return m_intGrp.GroupRefs(Index)
        End Get
    End Property

    Public ReadOnly Property ItemCount As Integer Implements _IDataGroupTemplate.ItemCount
        Get
            Return m_intGrp.ItemCount
        End Get
    End Property

    Public ReadOnly Property Item(ByVal Index As Object) As IDataItemDef Implements _IDataGroupTemplate.Item
        Get
            Return m_intGrp.Item(Index)
        End Get
    End Property

    Public Property ParentPackage As _ITemplatePackage Implements _IDataGroupTemplate.ParentPackage
        Get
            Return m_intGrp.ParentPackage
        End Get
        Set(ByVal Value As _ITemplatePackage)
            m_intGrp.ParentPackage = Value
        End Set
    End Property

    ''' <summary>
    ''' Private, so Free is reachable only through the _IDataGroupTemplate interface.
    ''' </summary>
    Private Sub Free() Implements _IDataGroupTemplate.Free
        m_intGrp.Free()
    End Sub
End Class
