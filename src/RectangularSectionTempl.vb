
''' <summary>
''' Defines the RectangularSection group template: on construction it builds an IDataGroupTemplate
''' holding one required CentrePosition subgroup reference and three single-precision items,
''' thickness, width and degreesFromVertical, and then forwards every _IDataGroupTemplate member to
''' that inner template. The item and group keys used here are the names that RectangularSection
''' looks up in sb_ConnectSpecialRefs, so renaming one side breaks the other.
''' </summary>
Public Class RectangularSectionTempl
    Implements _IDataGroupTemplate
    'Non-xform items
    Private Const sName As String = "RectangularSection"
    ''' <summary>
    ''' Inner template that holds all the definitions; the constructor always creates it, so it is
    ''' set for every constructed instance.
    ''' </summary>
    Dim m_intGrp As IDataGroupTemplate

    ''' <summary>
    ''' Runs once from New; each definition is registered under a key equal to its name, which lets
    ''' the data group's Items and SubGroupList lookups find it by that name.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        'Build up a svrGroup object to hold the definitions as per template
        m_intGrp = New IDataGroupTemplate
        m_intGrp.GroupName = sName

        Dim intItem As IDataItemDef
        'create new item to add to collection...

        Dim NewGrpRef As IGroupRef
        'create new group ref to add to collection...
        NewGrpRef = New IGroupRef
        NewGrpRef.GroupName = "CentrePosition"
        ' An AutoMakeCount of 1 with both limits at 1 declares a single CentrePosition instance,
        ' which RectangularSection reads as entry 1 of its subgroup list.
        NewGrpRef.AutoMakeCount = 1
        NewGrpRef.LowCountLimit = 1
        NewGrpRef.HighCountLimit = 1
        m_intGrp.AddGroupRef(NewGrpRef, "CentrePosition")

        ' The three items share one shape: single precision, no default and no enumeration list,
        ' differing only in name and units.
        intItem = New IDataItemDef
        With intItem
            .ItemName = "thickness"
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
    ''' <summary>
    ''' Constructing the template is enough to fill it; no separate initialise call is needed.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'call initialise code in this control class
        Class_Initialize_Renamed()
    End Sub
#Region "Passthrough _IDataGroupTemplate methods"

    ''' <summary>
    ''' Group refs and items added after construction go into the same inner template as the
    ''' built-in ones.
    ''' </summary>
    Public Function AddGroupRef(ByVal intRef As IGroupRef, Optional ByVal sKey As String = "") As IGroupRef Implements _IDataGroupTemplate.AddGroupRef
        Return m_intGrp.AddGroupRef(intRef, sKey)
    End Function
    Public Function AddItem(ByVal intItem As IDataItemDef, Optional ByVal sKey As String = "") As IDataItemDef Implements _IDataGroupTemplate.AddItem
        Return m_intGrp.AddItem(intItem, sKey)
    End Function

#End Region


#Region "Passthrough _IDataGroupTemplate Properties"

    ''' <summary>
    ''' Setting GroupName renames the inner template away from the RectangularSection constant used
    ''' at construction.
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

#End Region

#Region "Passthrough _IDataGroupTemplate Subs"
    ''' <summary>
    ''' A private explicit implementation, so Free can be called only through the
    ''' _IDataGroupTemplate interface.
    ''' </summary>
    Private Sub _IDataGroupTemplate_Free() Implements _IDataGroupTemplate.Free
        m_intGrp.Free()
    End Sub
#End Region


End Class
