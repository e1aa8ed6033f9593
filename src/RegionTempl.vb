' RegionTempl defines the "Region" group template with four single-precision items, xMin, xMax,
' yMin and yMax, each in metres. Each item is keyed by its own name, which matches the keys Region
' uses to look up its bounds. The constructor builds the item list once. After that, every
' _IDataGroupTemplate member delegates to an inner IDataGroupTemplate.
Option Explicit On
Option Strict On

Public Class RegionTempl
    Implements _IDataGroupTemplate

    ''' <summary>
    ''' This becomes the initial GroupName, though the GroupName setter can later replace it.
    ''' </summary>
    Private Const sName As String = "Region"
    Private m_intGrp As IDataGroupTemplate

    ''' <summary>
    ''' Creates the inner template first, because the name assignment and the AddItem calls below
    ''' all go through it.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()

        'create the interface instance for delegation of work
        m_intGrp = New IDataGroupTemplate

        'initialise this group template
        m_intGrp.GroupName = sName

        'add items
        Dim objItemDef As IDataItemDef

        ' Each bound gets a new IDataItemDef instead of a reused one, so the template holds four
        ' separate definitions. Each has no default value and no enumeration list.
        objItemDef = New IDataItemDef
        With objItemDef
            .ItemName = "xMin"
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            .DefaultVal = Nothing
            .Units = "m"
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(objItemDef, "xMin")

        objItemDef = New IDataItemDef
        With objItemDef
            .ItemName = "xMax"
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            .DefaultVal = Nothing
            .Units = "m"
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(objItemDef, "xMax")

        objItemDef = New IDataItemDef
        With objItemDef
            .ItemName = "yMin"
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            .DefaultVal = Nothing
            .Units = "m"
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(objItemDef, "yMin")

        objItemDef = New IDataItemDef
        With objItemDef
            .ItemName = "yMax"
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            .DefaultVal = Nothing
            .Units = "m"
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(objItemDef, "yMax")

    End Sub

    Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' AddGroupRef and AddItem pass through to the inner template, so callers can extend the
    ''' template beyond the four bounds.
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

    ReadOnly Property GroupRefCount() As Integer Implements _IDataGroupTemplate.GroupRefCount
        Get
            Return m_intGrp.GroupRefCount
        End Get
    End Property

    Public ReadOnly Property GroupRefs(ByVal Index As Object) As IGroupRef Implements _IDataGroupTemplate.GroupRefs
        Get
            Return m_intGrp.GroupRefs(Index)
        End Get
    End Property

    ReadOnly Property ItemCount() As Integer Implements _IDataGroupTemplate.ItemCount
        Get
            Return m_intGrp.ItemCount
        End Get
    End Property

    ReadOnly Property Item(ByVal Index As Object) As IDataItemDef Implements _IDataGroupTemplate.Item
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
    ''' Free is private, so it can be called only through the _IDataGroupTemplate interface. It
    ''' releases the inner template.
    ''' </summary>
    Private Sub Free() Implements _IDataGroupTemplate.Free
        m_intGrp.Free()
    End Sub

End Class
