
''' <summary>
''' Defines the shape of a pass region for the template system. The constructor fills a wrapped
''' IDataGroupTemplate with one TubeLine group reference and six item definitions, and each
''' interface member then forwards to that wrapped template. Two items are integer counts with a
''' single-space unit, and four are single-precision coordinates in metres. The item keys and the
''' TubeLine name are the strings PassRegion looks up when it connects its typed references, so they
''' must change together.
''' </summary>
Public Class PassRegionTempl
    Implements _IDataGroupTemplate

    ''' <summary>
    ''' Used only to name the wrapped template at construction. The GroupName setter can replace the
    ''' name later.
    ''' </summary>
    Const sName As String = "PassRegion"

    ''' <summary>
    ''' Holds all of this template's state. It is created in Class_Initialize_Renamed, which New
    ''' always runs, so every member can use it once construction has finished.
    ''' </summary>
    Private m_intGrp As IDataGroupTemplate

    ''' <summary>
    ''' Each definition is filled completely in its With block before AddGroupRef or AddItem
    ''' receives it. objItemDef is given a New object before each item, so no definition object is
    ''' shared between two items.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        Dim objItemDef As IDataItemDef

        m_intGrp = New IDataGroupTemplate
        m_intGrp.GroupName = sName


        '/// Add item refs for Pass Region
        Dim objGRef As IGroupRef
        objGRef = New IGroupRef
        With objGRef

            ''/// Add item refs for TubeLines
            .GroupName = "TubeLine"
            .AutoMakeCount = 1
            .LowCountLimit = 1
            .HighCountLimit = 9999

        End With
        ' The key equals GroupName, and PassRegion fetches the set by that same name.
        m_intGrp.AddGroupRef(objGRef, "TubeLine")


        '************************************************************************************

        objItemDef = New IDataItemDef
        With objItemDef
            ' ItemName and the AddItem key are identical for all six items, and PassRegion looks
            ' each item up by this string.
            .ItemName = "nBlankedTubes"
            .DataType = IDataItemDef.eDataObjectType.dotInteger
            .DefaultVal = Nothing
            ' The two counts carry a single-space unit string, while the coordinates below carry
            ' "m".
            .Units = " "
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(objItemDef, "nBlankedTubes")

        '************************************************************************************

        objItemDef = New IDataItemDef
        With objItemDef
            .ItemName = "passNumber"
            .DataType = IDataItemDef.eDataObjectType.dotInteger
            .DefaultVal = Nothing
            .Units = " "
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(objItemDef, "passNumber")

        '************************************************************************************

        objItemDef = New IDataItemDef
        With objItemDef
            .ItemName = "xMin"
            ' Declared single precision, although PassRegion reads and writes it through Double
            ' properties.
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            .DefaultVal = Nothing
            .Units = "m"
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(objItemDef, "xMin")

        '************************************************************************************

        objItemDef = New IDataItemDef
        With objItemDef
            .ItemName = "xMax"
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            .DefaultVal = Nothing
            .Units = "m"
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(objItemDef, "xMax")

        '************************************************************************************

        objItemDef = New IDataItemDef
        With objItemDef
            .ItemName = "yMin"
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            .DefaultVal = Nothing
            .Units = "m"
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(objItemDef, "yMin")

        '************************************************************************************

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

    ''' <summary>
    ''' Runs the initializer right after the base constructor, so the definition is complete before
    ''' any caller can reach the instance.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        Class_Initialize_Renamed()

    End Sub

    ''' <summary>
    ''' Lets callers add further references after the built-in TubeLine one. The key goes to the
    ''' wrapped template unchanged.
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
    ''' Private, so it can be reached only through the _IDataGroupTemplate interface.
    ''' </summary>
    Private Sub _IDataGroupTemplate_Free() Implements _IDataGroupTemplate.Free

        m_intGrp.Free()

    End Sub
End Class
