''' <summary>
''' Defines the template for an ImpingementRodLine group by wrapping a generic IDataGroupTemplate
''' and forwarding every interface member to it. The constructor names the group and declares one
''' sub-group reference, CentrePosition. ImpingementRodLine later looks up that sub-group by the
''' same name, so renaming it here without changing the lookup there would break that lookup.
''' </summary>
Public Class ImpingementRodLineTempl
    Implements _IDataGroupTemplate
    Const sName As String = "ImpingementRodLine"
    Private m_intGrp As IDataGroupTemplate

    Private Sub Class_Initialize_Renamed()
        Dim grpRef As IGroupRef

        m_intGrp = New IDataGroupTemplate
        m_intGrp.GroupName = sName

        grpRef = New IGroupRef
        grpRef.GroupName = "CentrePosition"
        ' All three counts are set to 2, so the number made automatically equals both the low and
        ' the high limit.
        grpRef.AutoMakeCount = 2
        grpRef.LowCountLimit = 2
        grpRef.HighCountLimit = 2
        ' The reference is keyed by the same string it names, matching the name ImpingementRodLine
        ' passes to its source group lookup.
        m_intGrp.AddGroupRef(grpRef, "CentrePosition")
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
    ''' Being private, Free is reachable only through _IDataGroupTemplate, and it frees the wrapped
    ''' template.
    ''' </summary>
    Private Sub _IDataGroupTemplate_Free() Implements _IDataGroupTemplate.Free
        m_intGrp.Free()
    End Sub
End Class
