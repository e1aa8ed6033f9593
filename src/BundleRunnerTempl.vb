''' <summary>
''' Builds the BundleRunner group template in its constructor and otherwise forwards every
''' _IDataGroupTemplate member to an inner IDataGroupTemplate. The constructor registers one
''' CentrePosition subgroup ref, made automatically and held to exactly one by both count limits,
''' and four items with no default. RunnerType is an enumeration whose list maps brtRectangular and
''' brtCircular to the integer values of BundleRunnerType. Thickness and width are single-precision
''' in m, and degreesFromVertical is single-precision with a blank unit. The item and subgroup keys
''' are the strings BundleRunner looks up when binding its typed fields, so both must change
''' together. Free is private and reachable only through the interface.
''' </summary>
Public Class BundleRunnerTempl
    Implements _IDataGroupTemplate

    Private m_intGrp As IDataGroupTemplate

    Private Const sName As String = "BundleRunner"

    Private Sub Class_Initialize_Renamed()

        Dim intNew As IDataItemDef
        Dim intEnum As IEnumerationList
        Dim intRef As IGroupRef

        m_intGrp = New IDataGroupTemplate
        m_intGrp.GroupName = sName

        intRef = New IGroupRef
        intRef.GroupName = "CentrePosition"
        intRef.AutoMakeCount = 1
        intRef.LowCountLimit = 1
        intRef.HighCountLimit = 1
        m_intGrp.AddGroupRef(intRef, "CentrePosition")

        intEnum = New IEnumerationList()
        intEnum.Path = "BundleRunnerType"
        intEnum.Add("brtRectangular", "", CInt(ExchangerPackage.BundleRunnerType.brtRectangular))
        intEnum.Add("brtCircular", "", CInt(ExchangerPackage.BundleRunnerType.brtCircular))

        intNew = New IDataItemDef
        With intNew
            .ItemName = "RunnerType"
            .DataType = IDataItemDef.eDataObjectType.dotEnumeration
            .DefaultVal = Nothing
            .Units = " "
            .EnumerationList = intEnum
        End With
        m_intGrp.AddItem(intNew, "RunnerType")

        intNew = New IDataItemDef
        With intNew
            .ItemName = "thickness"
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            .DefaultVal = Nothing
            .Units = "m"
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(intNew, "thickness")

        intNew = New IDataItemDef
        With intNew
            .ItemName = "width"
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            .DefaultVal = Nothing
            .Units = "m"
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(intNew, "width")

        intNew = New IDataItemDef
        With intNew
            .ItemName = "degreesFromVertical"
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            .DefaultVal = Nothing
            .Units = " "
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(intNew, "degreesFromVertical")

    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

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
        Set(ByVal RHS As String)
            m_intGrp.GroupName = RHS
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

    Private Sub Free() Implements _IDataGroupTemplate.Free
        m_intGrp.Free()
    End Sub
End Class
