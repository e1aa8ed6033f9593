Option Strict Off
Option Explicit On

''' <summary>
''' Template for "TubePlugged" records. The constructor builds the whole definition.
''' </summary>
Public Class TubePluggedTempl
	Implements _IDataGroupTemplate
	
	Private Const sName As String = "TubePlugged"
	''' <summary>
	''' Inner template that does the real work; every public member below forwards to it, and the
	''' constructor fills it before any caller can reach it.
	''' </summary>
	Private m_intGrp As IDataGroupTemplate
	
	''' <summary>
	''' Sets the group name, then adds one group reference and two integer items, each under a key
	''' equal to its own name, so a lookup by key or by name finds the same entry.
	''' </summary>
	Private Sub Class_Initialize_Renamed()
		m_intGrp = New IDataGroupTemplate
		With m_intGrp
			.GroupName = sName
		End With
		
		Dim intRef As IGroupRef
		
		intRef = New IGroupRef
		With intRef
			' Exactly one CentrePosition, made automatically. TubePlugged reads item 1 of this
			' list right after MakeFromTemplate. An AutoMakeCount of 0 would leave nothing there
			' to read.
			.GroupName = "CentrePosition"
			.AutoMakeCount = 1
			' With the low and high limits both set to 1, the count of CentrePosition groups is
			' fixed at one, matching the single automatic one.
			.LowCountLimit = 1
            .HighCountLimit = 1
        End With

        ' The key repeats the group name, so a lookup by "CentrePosition" reaches this reference.
        m_intGrp.AddGroupRef(intRef, "CentrePosition")

        Dim intItem As IDataItemDef

        intItem = New IDataItemDef
        With intItem
            ' TubePlugged looks up this name and "TubeLineNumber" by key when connecting its
            ' references. A rename here must be matched there.
            .ItemName = "TubeLineIndex"
            .DataType = IDataItemDef.eDataObjectType.dotInteger
            ' With no default, the index starts unset until assigned.
            .DefaultVal = Nothing
            .Units = " "
            .EnumerationList = Nothing
        End With

        m_intGrp.AddItem(intItem, "TubeLineIndex")

        intItem = New IDataItemDef
        With intItem
            ' Built the same way as TubeLineIndex: an integer with no default, blank units and no
            ' enumeration list.
            .ItemName = "TubeLineNumber"
            .DataType = IDataItemDef.eDataObjectType.dotInteger
			.DefaultVal = Nothing
			.Units = " "
			.EnumerationList = Nothing
		End With

        m_intGrp.AddItem(intItem, "TubeLineNumber")
    End Sub
	
	Public Sub New()
		MyBase.New()
		' The constructor must run this before any member is used, because each member forwards to
		' m_intGrp, which stays Nothing until this sets it.
		Class_Initialize_Renamed()
	End Sub
	
	Public Function AddGroupRef(ByVal intRef As IGroupRef, Optional ByVal sKey As String = "") As IGroupRef Implements _IDataGroupTemplate.AddGroupRef
        AddGroupRef = m_intGrp.AddGroupRef(intRef, sKey)
    End Function

    Public Function AddItem(ByVal intItem As IDataItemDef, Optional ByVal sKey As String = "") As IDataItemDef Implements _IDataGroupTemplate.AddItem
        AddItem = m_intGrp.AddItem(intItem, sKey)
    End Function

    Public Property GroupName() As String Implements _IDataGroupTemplate.GroupName
        Get
            GroupName = m_intGrp.GroupName
        End Get
        Set(ByVal vData As String)
            ' A caller can set this to replace the "TubePlugged" name given at construction.
            m_intGrp.GroupName = vData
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
        Set(ByVal vData As _ITemplatePackage)
            m_intGrp.ParentPackage = vData
        End Set
	End Property
	
	''' <summary>
	''' Being Private, this can only be called through the _IDataGroupTemplate interface, and it
	''' passes the release on to the inner template.
	''' </summary>
	Private Sub Free() Implements _IDataGroupTemplate.Free
		m_intGrp.Free()
	End Sub
End Class
