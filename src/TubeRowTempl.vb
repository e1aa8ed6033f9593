
''' <summary>
''' Defines the template for groups named "TubeRow" by wrapping an IDataGroupTemplate created in the
''' constructor and passing each template member through to it. Construction names the inner
''' template and registers one group reference keyed "TubeLine", with AutoMakeCount 1, LowCountLimit
''' 1 and HighCountLimit 9999. TubeRow reads that same key to fill its cached TubeLine set, so
''' renaming it here would break that lookup. AddItem and AddGroupRef can extend the template after
''' construction. Free is Private, so it can only be called through the _IDataGroupTemplate
''' interface.
''' </summary>
Public Class TubeRowTempl
    Implements _IDataGroupTemplate

    Private Const sName As String = "TubeRow"
    Private m_intGrp As IDataGroupTemplate

    Private Sub Class_Initialize_Renamed()
        Dim intRef As IGroupRef

        m_intGrp = New IDataGroupTemplate
        m_intGrp.GroupName = sName

        intRef = New IGroupRef
        intRef.GroupName = "TubeLine"
        intRef.AutoMakeCount = 1
        intRef.LowCountLimit = 1
        intRef.HighCountLimit = 9999
        m_intGrp.AddGroupRef(intRef, "TubeLine")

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
