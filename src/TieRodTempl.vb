
''' <summary>
''' Tie rod group template: the constructor builds an inner template named "TieRod" with one
''' CentrePosition sub-group reference and one "diameter" item, and every _IDataGroupTemplate member
''' forwards to that inner template.
''' </summary>
Public Class TieRodTempl
    Implements Templates._IDataGroupTemplate

    Private Const sName As String = "TieRod"

    Private m_intGrp As Templates.IDataGroupTemplate
    ''' <summary>
    ''' Called only from New, so each instance holds a populated inner template before any forwarded
    ''' member runs.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()

        m_intGrp = New Templates.IDataGroupTemplate
        m_intGrp.GroupName = sName

        Dim intGrpRef As Templates.IGroupRef
        Dim intItem As Templates.IDataItemDef
        '// Add any Group Refs here
        '// groupname
        intGrpRef = New Templates.IGroupRef
        ' The reference and its key use the same name that TieRod.sb_ConnectSpecialRefs passes to
        ' SubGroupList.
        intGrpRef.GroupName = "CentrePosition"

        ' The auto-make count and both limits are all 1, which fits TieRod reading the single
        ' CentrePosition as element (1).
        intGrpRef.AutoMakeCount = 1
        intGrpRef.LowCountLimit = 1
        intGrpRef.HighCountLimit = 1
        m_intGrp.AddGroupRef(intGrpRef, "CentrePosition")
        '// Add any items here
        '// itemName
        intItem = New Templates.IDataItemDef
        With intItem
            .ItemName = "diameter"
            ' The item is stored as single precision, while TieRod.diameterValue reads and writes
            ' it as Double.
            .DataType = Templates.IDataItemDef.eDataObjectType.dotSingle
            .DefaultVal = Nothing
            ' Units are metres, so a stored 0.05 is a 50 mm rod.
            .Units = "m"
            .EnumerationList = Nothing
        End With
        ' Keyed as "diameter", the name TieRod looks up in the built group's Items.
        m_intGrp.AddItem(intItem, "diameter")
    End Sub
    Public Sub New()
        Class_Initialize_Renamed()
    End Sub
    '// Expose the internal Groups methods/props etc
    Public Overloads Function AddGroupRef(ByVal intRef As Templates.IGroupRef, Optional ByVal sKey As String = "") As Templates.IGroupRef Implements Templates._IDataGroupTemplate.AddGroupRef
        ' Refs and items added through these forwarders join the ones the constructor already
        ' created in the same inner template.
        Return m_intGrp.AddGroupRef(intRef, sKey)
    End Function
    Public Overloads Function AddItem(ByVal intItem As Templates.IDataItemDef, Optional ByVal sKey As String = "") As Templates.IDataItemDef Implements Templates._IDataGroupTemplate.AddItem
        Return m_intGrp.AddItem(intItem, sKey)
    End Function
    Public Property GroupName() As String Implements Templates._IDataGroupTemplate.GroupName
        Get
            Return m_intGrp.GroupName
        End Get
        Set(ByVal value As String)
            m_intGrp.GroupName = value
        End Set
    End Property
    Public ReadOnly Property GroupRefCount() As Integer Implements Templates._IDataGroupTemplate.GroupRefCount
        Get
            Return m_intGrp.GroupRefCount
        End Get
    End Property
    Public ReadOnly Property GroupRefs(ByVal Index As Object) As Templates.IGroupRef Implements Templates._IDataGroupTemplate.GroupRefs
        Get
            Return m_intGrp.GroupRefs(Index)
        End Get
    End Property
    Public ReadOnly Property ItemCount() As Integer Implements Templates._IDataGroupTemplate.ItemCount
        Get
            Return m_intGrp.ItemCount
        End Get
    End Property
    Public ReadOnly Property Item(ByVal Index As Object) As Templates.IDataItemDef Implements Templates._IDataGroupTemplate.Item
        Get
            Return m_intGrp.Item(Index)
        End Get
    End Property
    Public Property ParentPackage() As Templates._ITemplatePackage Implements Templates._IDataGroupTemplate.ParentPackage
        Get
            Return m_intGrp.ParentPackage
        End Get
        Set(ByVal value As Templates._ITemplatePackage)
            m_intGrp.ParentPackage = value
        End Set
    End Property
    ''' <summary>
    ''' Private, so it can be reached only through the _IDataGroupTemplate interface.
    ''' </summary>
    Private Sub Free() Implements Templates._IDataGroupTemplate.Free
        m_intGrp.Free()
    End Sub
End Class
