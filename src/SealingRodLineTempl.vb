' Defines the fixed layout of a "SealingRodLine" data group by building an inner group template in
' the constructor and forwarding every interface member to it. The layout holds exactly two
' "CentrePosition" group references and one "diameter" item of Single type in metres. The
' constructor must finish before any member is used, because each member dereferences the inner
' template field.
Option Strict On
Option Explicit On
'
'
Public Class SealingRodLineTempl
    Implements _IDataGroupTemplate
    '
    Const sName As String = "SealingRodLine"
    '
    Private m_intGrp As IDataGroupTemplate
    '
    Private Sub Class_Initialize_Renamed()
        Dim intItem As IDataItemDef
        Dim intRef As IGroupRef
        '
        m_intGrp = New IDataGroupTemplate
        ' The group name comes from the class constant, but the GroupName setter can replace it
        ' later on the same inner template.
        m_intGrp.GroupName = sName
        '
        'Add group refs...
        intRef = New IGroupRef
        intRef.GroupName = "CentrePosition"
        ' With the auto-make count and both limits all set to 2, the reference count is fixed at
        ' exactly two centre positions, with none optional and none extra.
        intRef.AutoMakeCount = 2
        intRef.LowCountLimit = 2
        intRef.HighCountLimit = 2
        ' The key matches the group name, so this reference can be fetched from GroupRefs with the
        ' string "CentrePosition".
        Call m_intGrp.AddGroupRef(intRef, "CentrePosition")
        '
        'Add data items...
        intItem = New IDataItemDef
        With intItem
            .ItemName = "diameter"
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            .DefaultVal = Nothing
            .Units = "m"
            .EnumerationList = Nothing
        End With
        ' Keyed as "diameter" so the item can be looked up by that name through Item.
        Call m_intGrp.AddItem(intItem, "diameter")
        '
    End Sub
    '
    Public Sub New()

        MyBase.New()
        ' The initialiser assigns m_intGrp, so it has to run here; every property and method below
        ' would otherwise dereference Nothing.
        Class_Initialize_Renamed()
        '
    End Sub
    '
    Function AddGroupRef(ByVal intRef As IGroupRef, Optional ByVal sKey As String = "") As IGroupRef Implements _IDataGroupTemplate.AddGroupRef
        Return (Me.m_intGrp.AddGroupRef(intRef, sKey))
    End Function
    '
    Function AddItem(ByVal intItem As IDataItemDef, Optional ByVal sKey As String = "") As IDataItemDef Implements _IDataGroupTemplate.AddItem
        Return (Me.m_intGrp.AddItem(intItem, sKey))
    End Function
    '
    Public Property GroupName() As String Implements _IDataGroupTemplate.GroupName
        Get
            Return (Me.m_intGrp.GroupName)
        End Get
        Set(ByVal Value As String)
            Me.m_intGrp.GroupName = Value
        End Set
    End Property
    '
    Public ReadOnly Property GroupRefCount() As Integer Implements _IDataGroupTemplate.GroupRefCount
        Get
            GroupRefCount = Me.m_intGrp.GroupRefCount
        End Get
    End Property
    '
    Public ReadOnly Property GroupRefs(ByVal Index As Object) As IGroupRef Implements _IDataGroupTemplate.GroupRefs
        Get
            ' Index is handed to the inner template unchanged, whether the caller passes a
            ' position or a key.
            Return (Me.m_intGrp.GroupRefs(Index))
        End Get
    End Property
    '
    Public ReadOnly Property ItemCount() As Integer Implements _IDataGroupTemplate.ItemCount
        Get
            ItemCount = Me.m_intGrp.ItemCount
        End Get
    End Property
    '
    Public ReadOnly Property Item(ByVal Index As Object) As IDataItemDef Implements _IDataGroupTemplate.Item
        Get
            Return (Me.m_intGrp.Item(Index))
        End Get
    End Property
    '
    Public Property ParentPackage() As _ITemplatePackage Implements _IDataGroupTemplate.ParentPackage
        Get
            Return (Me.m_intGrp.ParentPackage)
        End Get
        Set(ByVal value As _ITemplatePackage)
            Me.m_intGrp.ParentPackage = value
        End Set
    End Property
    '
    Private Sub Free() Implements _IDataGroupTemplate.Free
        ' Free is Private, so callers can reach it only through a _IDataGroupTemplate reference,
        ' and it releases the inner template.
        Me.m_intGrp.Free()
    End Sub
    '
End Class
'
