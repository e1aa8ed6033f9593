''' <summary>
''' Describes tube region groups as one inner IDataGroupTemplate named "TubeRegion" with five
''' single-precision items in metres: OTL, xMin, xMax, yMin and yMax. Each item is registered under
''' a key equal to its name. Every _IDataGroupTemplate member forwards to that inner template, so
''' items or group references added later sit beside the five built here.
''' </summary>
Public Class TubeRegionTempl
    Implements _IDataGroupTemplate
    ''' <summary>
    ''' Applied only once, as the group name at construction; setting GroupName later changes the
    ''' inner template, while this constant stays as it is.
    ''' </summary>
    Private Const sName As String = "TubeRegion"

    ''' <summary>
    ''' Created in the constructor and never replaced, so every later member, Free included, works
    ''' on this same inner template.
    ''' </summary>
    Private m_intGrp As IDataGroupTemplate

    ''' <summary>
    ''' Builds the five definitions identically except for name. The keys passed to AddItem are the
    ''' ones that TubeRegion's sb_ConnectSpecialRefs looks up, so renaming one here requires the
    ''' same change there.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        m_intGrp = New IDataGroupTemplate
        m_intGrp.GroupName = sName
        Dim intItem As IDataItemDef

        intItem = New IDataItemDef
        With intItem
            .ItemName = "OTL"
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            ' No default value and no enumeration list is supplied for any of the five items.
            .DefaultVal = Nothing
            .Units = "m"
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(intItem, "OTL")

        intItem = New IDataItemDef
        With intItem
            .ItemName = "xMin"
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            .DefaultVal = Nothing
            .Units = "m"
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(intItem, "xMin")

        intItem = New IDataItemDef
        With intItem
            .ItemName = "xMax"
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            .DefaultVal = Nothing
            .Units = "m"
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(intItem, "xMax")

        intItem = New IDataItemDef
        With intItem
            .ItemName = "yMin"
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            .DefaultVal = Nothing
            .Units = "m"
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(intItem, "yMin")

        intItem = New IDataItemDef
        With intItem
            .ItemName = "yMax"
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            .DefaultVal = Nothing
            .Units = "m"
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(intItem, "yMax")
    End Sub

    ''' <summary>
    ''' The inner template is complete with all five items as soon as New returns.
    ''' </summary>
    Public Sub New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Group references and items added here go straight into the inner template, so the template
    ''' can be extended after construction.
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
        Set(ByVal value As String)
            m_intGrp.GroupName = value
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
        Set(ByVal value As _ITemplatePackage)
            m_intGrp.ParentPackage = value
        End Set
    End Property

    ''' <summary>
    ''' Private, so it is callable only through _IDataGroupTemplate; it frees the inner template but
    ''' keeps the reference in m_intGrp.
    ''' </summary>
    Private Sub Free() Implements _IDataGroupTemplate.Free
        m_intGrp.Free()
    End Sub

End Class
