''' <summary>
''' Defines the layout of a TubeLine data group. The constructor fills a private IDataGroupTemplate
''' with three sub-group references and two data items. Every interface member then reads from or
''' writes to that inner template. AddGroupRef and AddItem extend the same inner object after
''' construction. Key handling, count checks and Free behaviour are left entirely to the inner
''' template.
''' </summary>
Public Class TubeLineTempl
	Implements ATVInterfacesVB._IDataGroupTemplate
	
	Private Const sName As String = "TubeLine"
	''' <summary>
	''' Holds all of the template's state. It is created during construction, so it is always set
	''' before any public member can run.
	''' </summary>
	Private m_intGrp As ATVInterfacesVB.IDataGroupTemplate
	
	''' <summary>
	''' Builds the whole definition in one pass. Each IGroupRef and IDataItemDef is a new object,
	''' and each is registered under a key that equals its name.
	''' </summary>
	Private Sub Class_Initialize_Renamed()
		m_intGrp = New ATVInterfacesVB.IDataGroupTemplate
		With m_intGrp
			.GroupName = sName
		End With
		
		Dim intRef As ATVInterfacesVB.IGroupRef
		
		intRef = New ATVInterfacesVB.IGroupRef
		With intRef
			.GroupName = "TubeVibration"
			' An auto-make count of 0 and a range of 0 to 9999, the same as TubePlugged below.
			' This contrasts with CentrePosition, where all three values are 2.
			.AutoMakeCount = 0
			.LowCountLimit = 0
			.HighCountLimit = 9999
		End With
		
		m_intGrp.AddGroupRef(intRef, "TubeVibration")
		
		intRef = New ATVInterfacesVB.IGroupRef
		With intRef
			.GroupName = "TubePlugged"
			.AutoMakeCount = 0
            .LowCountLimit = 0
            .HighCountLimit = 9999
        End With
		
		m_intGrp.AddGroupRef(intRef, "TubePlugged")
		
		intRef = New ATVInterfacesVB.IGroupRef
		With intRef
			.GroupName = "CentrePosition"
			' All three values are 2. Two groups are auto-made and the low and high limits are
			' equal, which fixes the CentrePosition count at exactly two.
			.AutoMakeCount = 2
			.LowCountLimit = 2
			.HighCountLimit = 2
		End With
		
		m_intGrp.AddGroupRef(intRef, "CentrePosition")
		
		Dim intItem As ATVInterfacesVB.IDataItemDef
		Dim intList As ATVInterfacesVB.IEnumerationList
		
		intItem = New ATVInterfacesVB.IDataItemDef
		With intItem
			.ItemName = "tubeLineIdentifier"
			.DataType = ATVInterfacesVB.IDataItemDef.eDataObjectType.dotInteger
			' No default and a single-space unit string. The enumeration list is Nothing because
			' this item is a plain integer.
			.DefaultVal = Nothing
			.Units = " "
			.EnumerationList = Nothing
		End With
		
		m_intGrp.AddItem(intItem, "tubeLineIdentifier")
		
		' Enumeration for tubeType. Each Add pairs a name and an empty second argument with CInt
		' of the matching ExchangerPackage.TubeLineType member, so stored values follow that
		' enum's numbering.
		intList = New ATVInterfacesVB.IEnumerationList
		With intList
			.Path = "TubeLineType"
			.Add("tlNormal", "", CInt(ExchangerPackage.TubeLineType.tlNormal))
			.Add("tlDummy", "", CInt(ExchangerPackage.TubeLineType.tlDummy))
			.Add("tlNormalDummyDummyNormal", "", CInt(ExchangerPackage.TubeLineType.tlNormalDummyDummyNormal))
			.Add("tlImpingementRod", "", CInt(ExchangerPackage.TubeLineType.tlImpingementRod))
		End With
		
		intItem = New ATVInterfacesVB.IDataItemDef
		With intItem
			.ItemName = "tubeType"
			.DataType = ATVInterfacesVB.IDataItemDef.eDataObjectType.dotEnumeration
			.DefaultVal = Nothing
			.Units = " "
			.EnumerationList = intList
		End With
		
		m_intGrp.AddItem(intItem, "tubeType")
		
	End Sub
	
	Public Sub New()
		MyBase.New()
		' Runs the build inside the constructor, so the template is complete before the instance
		' is returned.
		Class_Initialize_Renamed()
	End Sub
	
	Public Function AddGroupRef(ByVal intRef As ATVInterfacesVB.IGroupRef, Optional ByVal sKey As String = "") As ATVInterfacesVB.IGroupRef Implements ATVInterfacesVB._IDataGroupTemplate.AddGroupRef
        AddGroupRef = m_intGrp.AddGroupRef(intRef, sKey)
    End Function

    Public Function AddItem(ByVal intItem As ATVInterfacesVB.IDataItemDef, Optional ByVal sKey As String = "") As ATVInterfacesVB.IDataItemDef Implements ATVInterfacesVB._IDataGroupTemplate.AddItem
        AddItem = m_intGrp.AddItem(intItem, sKey)
    End Function

    Public Property GroupName() As String Implements ATVInterfacesVB._IDataGroupTemplate.GroupName
        Get
            GroupName = m_intGrp.GroupName
        End Get
        Set(ByVal vData As String)
            m_intGrp.GroupName = vData
        End Set
    End Property

    Public ReadOnly Property GroupRefCount() As Integer Implements ATVInterfacesVB._IDataGroupTemplate.GroupRefCount
        Get
            GroupRefCount = m_intGrp.GroupRefCount
        End Get
    End Property

    Public ReadOnly Property GroupRefs(ByVal Index As Object) As ATVInterfacesVB.IGroupRef Implements ATVInterfacesVB._IDataGroupTemplate.GroupRefs
        Get
            GroupRefs = m_intGrp.GroupRefs(Index)
        End Get
    End Property

    Public ReadOnly Property ItemCount() As Integer Implements ATVInterfacesVB._IDataGroupTemplate.ItemCount
        Get
            ItemCount = m_intGrp.ItemCount
        End Get
    End Property

    Public ReadOnly Property Item(ByVal Index As Object) As ATVInterfacesVB.IDataItemDef Implements ATVInterfacesVB._IDataGroupTemplate.Item
        Get
            Item = m_intGrp.Item(Index)
        End Get
    End Property

    Public Property ParentPackage() As ATVInterfacesVB._ITemplatePackage Implements ATVInterfacesVB._IDataGroupTemplate.ParentPackage
        Get
            ParentPackage = m_intGrp.ParentPackage
        End Get
        Set(ByVal vData As ATVInterfacesVB._ITemplatePackage)
            m_intGrp.ParentPackage = vData
        End Set
    End Property

    Private Sub Free() Implements ATVInterfacesVB._IDataGroupTemplate.Free
        m_intGrp.Free()
    End Sub
End Class
