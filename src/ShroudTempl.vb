' Defines the template for a group named "Shroud": one "CentrePosition" subgroup reference and
' three data items, all built once when the object is constructed. Every interface member forwards
' to a private IDataGroupTemplate that holds these definitions. The keys given to AddItem and
' AddGroupRef are the same strings that Shroud.sb_ConnectSpecialRefs uses to look up its items and
' subgroup set.
Option Strict Off
Option Explicit On


Public Class ShroudTempl
    Implements _IDataGroupTemplate

    ''' <summary>
    ''' Initial GroupName of the wrapped template; the public GroupName setter can later replace it.
    ''' </summary>
    Private Const sName As String = "Shroud"
    Private m_intGrp As IDataGroupTemplate


    ''' <summary>
    ''' Each definition is added under a key equal to its ItemName. Renaming one here also needs the
    ''' matching lookup string in Shroud changed, or that lookup no longer finds its item.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        m_intGrp = New IDataGroupTemplate
        m_intGrp.GroupName = sName

        Dim intItemDef As IDataItemDef
        Dim objRef As IGroupRef
        objRef = New IGroupRef
        ' This reference's values are AutoMakeCount 1, LowCountLimit 1 and HighCountLimit 9999.
        objRef.GroupName = "CentrePosition"
        objRef.AutoMakeCount = 1
        objRef.LowCountLimit = 1
        objRef.HighCountLimit = 9999
        m_intGrp.AddGroupRef(objRef, "CentrePosition")

        ' Each item gets a new definition object, so the With block below sets fields only on this
        ' item's definition.
        intItemDef = New IDataItemDef
        With intItemDef
            .ItemName = "internalDiameter"
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            .DefaultVal = Nothing
            .Units = "m"
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(intItemDef, "internalDiameter")
        intItemDef = New IDataItemDef
        With intItemDef
            .ItemName = "wallThickness"
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            .DefaultVal = Nothing
            .Units = "m"
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(intItemDef, "wallThickness")
        Dim objEL As IEnumerationList
        ' Values are the ExchangerPackage.ShroudType members cast to Integer. This lets
        ' Shroud.ShroudTypeValue cast a stored value straight back to that enum.
        objEL = New IEnumerationList
        objEL.Path = "ShroudType"
        objEL.Add("estCircular", "", CInt(ExchangerPackage.ShroudType.estCircular))
        objEL.Add("estPolygon", "", CInt(ExchangerPackage.ShroudType.estPolygon))
        intItemDef = New IDataItemDef
        With intItemDef
            .ItemName = "ShroudType"
            .DataType = IDataItemDef.eDataObjectType.dotEnumeration
            .DefaultVal = Nothing
            .Units = " "
            .EnumerationList = objEL
        End With
        m_intGrp.AddItem(intItemDef, "ShroudType")

    End Sub

    ''' <summary>
    ''' Building the definitions in the constructor means every instance is fully populated before
    ''' any interface member is called.
    ''' </summary>
    Public Sub New()
        Class_Initialize_Renamed()
    End Sub
#Region "Interface implementation"

    Public Function AddGroupRef(ByVal intRef As IGroupRef, Optional ByVal sKey As String = "") As IGroupRef Implements _IDataGroupTemplate.AddGroupRef
        Return m_intGrp.AddGroupRef(intRef, sKey)
    End Function

    Public Function AddItem(ByVal intItem As IDataItemDef, Optional ByVal sKey As String = "") As IDataItemDef Implements _IDataGroupTemplate.AddItem
        Return m_intGrp.AddItem(intItem, sKey)
    End Function

    ''<summary>Name of group template</summary>
    Public Property GroupName() As String Implements _IDataGroupTemplate.GroupName
        Get
            Return m_intGrp.GroupName
        End Get
        Set(ByVal Value As String)
            m_intGrp.GroupName = Value
        End Set
    End Property

    ''<summary>count of group objects in template</summary>
    Public ReadOnly Property GroupRefCount() As Integer Implements _IDataGroupTemplate.GroupRefCount
        Get
            Return m_intGrp.GroupRefCount
        End Get
    End Property

    ''<summary>Return GroupRef by ordinal or by reference name</summary>
    Public ReadOnly Property GroupRefs(ByVal Index) As IGroupRef Implements _IDataGroupTemplate.GroupRefs
        Get
            Return m_intGrp.GroupRefs(Index)
        End Get
    End Property

    ''<summary>count of num data objects in template</summary>
    Public ReadOnly Property ItemCount() As Integer Implements _IDataGroupTemplate.ItemCount
        Get
            Return m_intGrp.ItemCount
        End Get
    End Property

    ''<summary>Return GroupDef by ordinal or by reference name</summary>
    Public ReadOnly Property Item(ByVal Index) As IDataItemDef Implements _IDataGroupTemplate.Item
        Get
            Item = m_intGrp.Item(Index)
        End Get
    End Property

    ''<summary>Reference back to the parent package</summary>
    Public Property ParentPackage() As _ITemplatePackage Implements _IDataGroupTemplate.ParentPackage
        Get
            ParentPackage = m_intGrp.ParentPackage
        End Get
        Set(ByVal Value As _ITemplatePackage)
            m_intGrp.ParentPackage = Value
        End Set
    End Property

    ''' <summary>
    ''' Reachable only through _IDataGroupTemplate, since it is private; it frees the wrapped
    ''' template.
    ''' </summary>
    Private Sub _IDataGroupTemplate_Free() Implements _IDataGroupTemplate.Free
        m_intGrp.Free()
    End Sub

#End Region

End Class
