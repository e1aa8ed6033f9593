''' <summary>
''' Describes the shape of a UTube data group: a template named UTube with one group reference,
''' keyed TubeLine, that requires exactly two TubeLine sub-groups. The constructor builds an inner
''' IDataGroupTemplate holding that reference. Every interface member then forwards to that inner
''' template, so items or references added later sit beside the TubeLine entry.
''' </summary>
Public Class UTubeTempl
    Implements _IDataGroupTemplate

    Private Const sName As String = "UTube"
    ''' <summary>
    ''' The inner template holds all state; it is created once in Class_Initialize_Renamed and never
    ''' replaced.
    ''' </summary>
    Private m_intGrp As IDataGroupTemplate

    Private Sub Class_Initialize_Renamed()
        Me.m_intGrp = New IDataGroupTemplate
        With Me.m_intGrp
            .GroupName = sName

            Dim intGrpRef As IGroupRef

            intGrpRef = New IGroupRef
            intGrpRef.GroupName = "TubeLine"
            ' Two instances are made automatically, and with both limits also set to 2 the count
            ' can neither grow nor shrink; for example, a count of 1 or 3 lies outside the allowed
            ' range.
            intGrpRef.AutoMakeCount = 2
            intGrpRef.LowCountLimit = 2
            intGrpRef.HighCountLimit = 2
            ' The key "TubeLine" is the name UTube.sb_ConnectSpecialRefs uses to fetch the built
            ' collection.
            .AddGroupRef(intGrpRef, "TubeLine")

        End With
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Public Function AddGroupRef(ByVal intRef As IGroupRef, Optional ByVal sKey As String = "") As IGroupRef Implements _IDataGroupTemplate.AddGroupRef
        Return Me.m_intGrp.AddGroupRef(intRef, sKey)
    End Function
    Public Function AddItem(ByVal intItem As IDataItemDef, Optional ByVal sKey As String = "") As IDataItemDef Implements _IDataGroupTemplate.AddItem
        Return Me.m_intGrp.AddItem(intItem, sKey)
    End Function
    Public Property GroupName() As String Implements _IDataGroupTemplate.GroupName
        Get
            Return Me.m_intGrp.GroupName
        End Get
        Set(ByVal Value As String)
            Me.m_intGrp.GroupName = Value
        End Set
    End Property
    Public ReadOnly Property GroupRefCount() As Integer Implements _IDataGroupTemplate.GroupRefCount
        Get
            Return Me.m_intGrp.GroupRefCount
        End Get
    End Property
    Public ReadOnly Property GroupRefs(ByVal Index) As IGroupRef Implements _IDataGroupTemplate.GroupRefs
        Get
            Return Me.m_intGrp.GroupRefs(Index)
        End Get
    End Property
    Public ReadOnly Property ItemCount() As Integer Implements _IDataGroupTemplate.ItemCount
        Get
            Return Me.m_intGrp.ItemCount
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal Index) As IDataItemDef Implements _IDataGroupTemplate.Item
        Get
            Return Me.m_intGrp.Item(Index)
        End Get
    End Property
    Public Property ParentPackage() As _ITemplatePackage Implements _IDataGroupTemplate.ParentPackage
        Get
            Return Me.m_intGrp.ParentPackage
        End Get
        Set(ByVal Value As _ITemplatePackage)
            Me.m_intGrp.ParentPackage = Value
        End Set
    End Property
    ''' <summary>
    ''' It is private but implements the interface member, so callers can free the inner template
    ''' only through an _IDataGroupTemplate reference.
    ''' </summary>
    Private Sub Free() Implements _IDataGroupTemplate.Free
        Me.m_intGrp.Free()
    End Sub


End Class
