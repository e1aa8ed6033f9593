' Builds, at construction, the template for a Shell group: a Nozzle subgroup reference and five
' data items. One of those items is an enumeration of shell types drawn from
' ExchangerPackage.shellType. The definition lives in an inner IDataGroupTemplate, and each
' interface member passes straight through to it. As a result, items or references added later
' land in the same definition.
Option Strict Off
Option Explicit On

Public Class ShellTempl
    Implements _IDataGroupTemplate
    Private Const sName As String = "Shell"
    Private m_intGrp As IDataGroupTemplate

    ''' <summary>
    ''' Called only from New, once per instance.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        m_intGrp = New IDataGroupTemplate

        m_intGrp.GroupName = sName

        Dim var_NozzleRef As IGroupRef = New IGroupRef
        var_NozzleRef.GroupName = "Nozzle"
        ' AutoMakeCount equals LowCountLimit at 2 while HighCountLimit is 3. The automatic count
        ' therefore already sits on the lower bound, with room for one more Nozzle.
        var_NozzleRef.AutoMakeCount = 2
        var_NozzleRef.LowCountLimit = 2
        var_NozzleRef.HighCountLimit = 3
        m_intGrp.AddGroupRef(var_NozzleRef, "Nozzle")

        ' var_Item gets a new IDataItemDef before each With block, so no two AddItem calls share
        ' an object.
        Dim var_Item As IDataItemDef
        Dim var_EnumList As IEnumerationList

        var_Item = New IDataItemDef
        With var_Item
            .ItemName = "internalDiameter"
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            .DefaultVal = Nothing
            .Units = "m"
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(var_Item, "internalDiameter")

        var_Item = New IDataItemDef
        With var_Item
            .ItemName = "wallThickness"
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            .DefaultVal = Nothing
            .Units = "m"
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(var_Item, "wallThickness")

        ' The list is built before the shellType item so it can be attached through
        ' EnumerationList. Each entry pairs the member name as text with an empty second argument
        ' and the member's Integer value from CInt.
        var_EnumList = New IEnumerationList
        With var_EnumList
            .Path = "ShellType"
            ' There are ten entries. A member added to ExchangerPackage.shellType appears in this
            ' list only after a matching Add here.
            .Add("shltE", "", CInt(ExchangerPackage.shellType.shltE))
            .Add("shltF", "", CInt(ExchangerPackage.shellType.shltF))
            .Add("shltG", "", CInt(ExchangerPackage.shellType.shltG))
            .Add("shltH", "", CInt(ExchangerPackage.shellType.shltH))
            .Add("shltJ", "", CInt(ExchangerPackage.shellType.shltJ))
            .Add("shltK", "", CInt(ExchangerPackage.shellType.shltK))
            .Add("shltX", "", CInt(ExchangerPackage.shellType.shltX))
            .Add("shltI", "", CInt(ExchangerPackage.shellType.shltI))
            .Add("shltD", "", CInt(ExchangerPackage.shellType.shltD))
            .Add("shltM", "", CInt(ExchangerPackage.shellType.shltM))
        End With

        ' shellType is the only dotEnumeration item and the only one given a non-Nothing
        ' EnumerationList. The other four are dotSingle in m.
        var_Item = New IDataItemDef
        With var_Item
            .ItemName = "shellType"
            .DataType = IDataItemDef.eDataObjectType.dotEnumeration
            .DefaultVal = Nothing
            .Units = " "
            .EnumerationList = var_EnumList
        End With
        m_intGrp.AddItem(var_Item, "shellType")

        ' As with every item here, the key given to AddItem is the same string as ItemName.
        var_Item = New IDataItemDef
        With var_Item
            .ItemName = "kettleLargeShellDiameter"
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            .DefaultVal = Nothing
            .Units = "m"
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(var_Item, "kettleLargeShellDiameter")

        var_Item = New IDataItemDef
        With var_Item
            .ItemName = "kettleLargeShellThickness"
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            .DefaultVal = Nothing
            .Units = "m"
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(var_Item, "kettleLargeShellThickness")

    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' These members forward to the inner template. GroupName can still be changed through its
    ''' setter after the constructor has set it to "Shell".
    ''' </summary>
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
    ''' <summary>
    ''' Being Private, Free is reachable only through an _IDataGroupTemplate reference; it releases
    ''' the inner template.
    ''' </summary>
    Private Sub Free() Implements _IDataGroupTemplate.Free
        m_intGrp.Free()
    End Sub
    Public Property ParentPackage() As _ITemplatePackage Implements _IDataGroupTemplate.ParentPackage
        Get
            Return m_intGrp.ParentPackage
        End Get
        Set(ByVal Value As _ITemplatePackage)
            m_intGrp.ParentPackage = Value
        End Set
    End Property
End Class
