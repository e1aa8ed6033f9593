' Defines the template for a group named FrontHead that holds a single enumeration item,
' FrontHeadType, whose choices are five ExchangerPackage.FrontHeadType members. The constructor
' builds the enumeration list, the item definition and the wrapped IDataGroupTemplate. After that,
' every _IDataGroupTemplate member forwards to the wrapped template.
Option Explicit

Public Class FrontHeadTempl
    Implements _IDataGroupTemplate

    Private Const sName = "FrontHead"
    Private m_intGrp As IDataGroupTemplate

    ''' <summary>
    ''' Called only from New, so the wrapped template already exists and holds FrontHeadType before
    ''' any interface member can run.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        m_intGrp = New IDataGroupTemplate
        m_intGrp.GroupName = sName
        Dim intItm As IDataItemDef
        Dim intList As IEnumerationList


        intList = New IEnumerationList
        intList.Path = "FrontHeadType"
        ' Each entry pairs a member's name with its integer value, which
        ' FrontHead.FrontHeadTypeValue later converts back to the enum with CType.
        intList.Add("hedtA", "", CInt(ExchangerPackage.FrontHeadType.hedtA))
        intList.Add("hedtB", "", CInt(ExchangerPackage.FrontHeadType.hedtB))
        intList.Add("hedtC", "", CInt(ExchangerPackage.FrontHeadType.hedtC))
        intList.Add("hedtN", "", CInt(ExchangerPackage.FrontHeadType.hedtN))
        intList.Add("hedtD", "", CInt(ExchangerPackage.FrontHeadType.hedtD))

        intItm = New IDataItemDef
        With intItm
            .ItemName = "FrontHeadType"
            .DataType = IDataItemDef.eDataObjectType.dotEnumeration
            .DefaultVal = Nothing
            .Units = " "
            .EnumerationList = intList
        End With

        ' The key equals ItemName, and it is also the name FrontHead.sb_ConnectSpecialRefs looks
        ' up in built groups.
        m_intGrp.AddItem(intItm, "FrontHeadType")
    End Sub

    Public Sub New()
        Call Class_Initialize_Renamed()
    End Sub
    ''' <summary>
    ''' Private, so it is reachable only through the _IDataGroupTemplate interface.
    ''' </summary>
    Private Sub Free() Implements _IDataGroupTemplate.Free
        m_intGrp.Free()
    End Sub
    Function AddGroupRef(intRef As IGroupRef, Optional sKey As String = "") As IGroupRef Implements _IDataGroupTemplate.AddGroupRef
        Return m_intGrp.AddGroupRef(intRef, sKey)
    End Function

    Function AddItem(intItem As IDataItemDef, Optional sKey As String = "") As IDataItemDef Implements _IDataGroupTemplate.AddItem
        Return m_intGrp.AddItem(intItem, sKey)
    End Function

    ''' <summary>
    ''' Setting this replaces the sName assigned in the constructor.
    ''' </summary>
    Property GroupName() As String Implements _IDataGroupTemplate.GroupName
        Get
            Return m_intGrp.GroupName
        End Get
        Set(sValue As String)
            m_intGrp.GroupName = sValue
        End Set
    End Property

    Readonly Property GroupRefCount() As Integer Implements _IDataGroupTemplate.GroupRefCount
        Get
            Return m_intGrp.GroupRefCount
        End Get
    End Property

    Readonly Property GroupRefs(Index As Object) As IGroupRef Implements _IDataGroupTemplate.GroupRefs
        Get
            Return m_intGrp.GroupRefs(Index)
        End Get
    End Property

    Readonly Property ItemCount() As Integer Implements _IDataGroupTemplate.ItemCount
        Get
            Return m_intGrp.ItemCount
        End Get
    End Property

    Readonly Property Item(Index As Object) As IDataItemDef Implements _IDataGroupTemplate.Item
        Get
            Return m_intGrp.Item(Index)
        End Get
    End Property

    Property ParentPackage() As _ITemplatePackage Implements _IDataGroupTemplate.ParentPackage
        Get
            Return m_intGrp.ParentPackage
        End Get
        Set(intTemplate As _ITemplatePackage)
            m_intGrp.ParentPackage = intTemplate
        End Set
    End Property
End Class
