''' <summary>
''' Defines the LongitudinalBaffle group layout: one required CentrePosition subgroup and three
''' single-precision items, thickness, width and degreesFromVertical. The constructor creates an
''' inner IDataGroupTemplate and fills it, and every interface member then forwards to that inner
''' template. LongitudinalBaffle looks up these same keys, so names changed here must also change
''' there.
''' </summary>
Public Class LongitudinalBaffleTempl
    Implements _IDataGroupTemplate

    ''' <summary>
    ''' Becomes the inner template's GroupName.
    ''' </summary>
    Private Const sName As String = "LongitudinalBaffle"

    Private m_intGrp As IDataGroupTemplate

    Private Sub Class_Initialize_Renamed()
        Dim intItem As IDataItemDef
        Dim intGrpRef As IGroupRef

        ' The inner template must exist before any group reference or item is added to it.
        m_intGrp = New IDataGroupTemplate
        m_intGrp.GroupName = sName


        intGrpRef = New IGroupRef
        intGrpRef.GroupName = "CentrePosition"
        ' AutoMakeCount creates one CentrePosition automatically, and the low and high limits set
        ' the allowed count range to one to one.
        intGrpRef.AutoMakeCount = 1
        intGrpRef.LowCountLimit = 1
        intGrpRef.HighCountLimit = 1

        m_intGrp.AddGroupRef(intGrpRef, "CentrePosition")
        ' A fresh definition is created for each item, because the previous object has already
        ' been added under its own key.
        intItem = New IDataItemDef

        With intItem
            .ItemName = "thickness"
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            .DefaultVal = Nothing
            .Units = "m"
            .EnumerationList = Nothing
        End With
        ' The key matches ItemName and is the name LongitudinalBaffle uses in its lookup.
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
            ' The unit string is a single space, unlike the metres used by the other two items.
            .Units = " "
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(intItem, "degreesFromVertical")
    End Sub
    Public Sub New()
        MyBase.New()
        ' Runs the setup inside the constructor, so every instance is fully populated as soon as
        ' it is created.
        Class_Initialize_Renamed()
    End Sub
    Public Function AddGroupRef(ByVal intRef As IGroupRef, Optional ByVal sKey As String = "") As IGroupRef Implements _IDataGroupTemplate.AddGroupRef
        AddGroupRef = m_intGrp.AddGroupRef(intRef, sKey)
    End Function

    Public Function AddItem(ByVal intItem As IDataItemDef, Optional ByVal sKey As String = "") As IDataItemDef Implements _IDataGroupTemplate.AddItem
        AddItem = m_intGrp.AddItem(intItem, sKey)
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

    Public ReadOnly Property GroupRefs(ByVal Index) As IGroupRef Implements _IDataGroupTemplate.GroupRefs
        Get
            Return m_intGrp.GroupRefs(Index)
        End Get
    End Property

    Public ReadOnly Property ItemCount() As Integer Implements _IDataGroupTemplate.ItemCount
        Get
            Return m_intGrp.ItemCount
        End Get
    End Property

    Public ReadOnly Property Item(ByVal Index) As IDataItemDef Implements _IDataGroupTemplate.Item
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
    ''' Private, so it can be reached only through the _IDataGroupTemplate interface.
    ''' </summary>
    Private Sub Free() Implements _IDataGroupTemplate.Free
        m_intGrp.Free()
    End Sub

End Class
