''' <summary>
''' Template for the BaffDrainNotch group. It holds no items and no sub groups; TubeBundleTempl
''' allows at most one notch.
''' </summary>
Public Class BaffDrainNotchTempl
    Implements _IDataGroupTemplate

    ''' <summary>
    ''' Inner template that does all the work; this class only forwards to it and gives it a fixed
    ''' group name.
    ''' </summary>
    Private m_intGrp As IDataGroupTemplate

    'Class member constants
    Private Const sName As String = "BaffDrainNotch"

    Public Function AddGroupRef(ByVal intRef As IGroupRef, Optional ByVal sKey As String = _
      "") As IGroupRef Implements _IDataGroupTemplate.AddGroupRef
        ' Returns whatever the inner template returns for this reference and key, with the key
        ' defaulting to an empty string.
        AddGroupRef = m_intGrp.AddGroupRef(intRef, sKey)
    End Function

    Public Function AddItem(ByVal intItem As IDataItemDef, Optional ByVal sKey As String = _
      "") As IDataItemDef Implements _IDataGroupTemplate.AddItem
        AddItem = m_intGrp.AddItem(intItem, sKey)
    End Function

    Public Property GroupName() As String Implements _IDataGroupTemplate.GroupName
        Get
            GroupName = m_intGrp.GroupName
        End Get
        Set(ByVal Value As String)
            ' Setting GroupName replaces the "BaffDrainNotch" name given in the constructor.
            m_intGrp.GroupName = Value
        End Set
    End Property

    Public ReadOnly Property GroupRefCount() As Integer Implements _IDataGroupTemplate.GroupRefCount
        Get
            GroupRefCount = m_intGrp.GroupRefCount
        End Get
    End Property

    Public ReadOnly Property GroupRefs(ByVal Index As Object) As IGroupRef Implements _IDataGroupTemplate.GroupRefs
        Get
            GroupRefs = m_intGrp.GroupRefs(Index)
        End Get
    End Property

    Public ReadOnly Property ItemCount() As Integer Implements _IDataGroupTemplate.ItemCount
        Get
            ItemCount = m_intGrp.ItemCount
        End Get
    End Property

    Public ReadOnly Property Item(ByVal Index As Object) As IDataItemDef Implements _IDataGroupTemplate.Item
        Get
            Item = m_intGrp.Item(Index)
        End Get
    End Property

    Public Property ParentPackage() As _ITemplatePackage Implements _IDataGroupTemplate.ParentPackage
        Get
            ParentPackage = m_intGrp.ParentPackage
        End Get
        Set(ByVal Value As _ITemplatePackage)
            m_intGrp.ParentPackage = Value
        End Set
    End Property

    ''' <summary>
    ''' Private but implementing Free, so Free can be called only through an _IDataGroupTemplate
    ''' reference.
    ''' </summary>
    Private Sub _IDataGroupTemplate_Free() Implements _IDataGroupTemplate.Free
        m_intGrp.Free()
    End Sub

    'Constructor
    Public Sub New()
        MyBase.New()
        ' The inner template is created and named here, so it is never Nothing and already carries
        ' "BaffDrainNotch" before any caller sees it.
        m_intGrp = New IDataGroupTemplate
        m_intGrp.GroupName = sName
    End Sub

End Class
