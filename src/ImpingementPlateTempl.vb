''' <summary>
''' Defines the template for an impingement plate group. The constructor builds an inner
''' IDataGroupTemplate named "ImpingementPlate" that holds one CentrePosition sub-group reference,
''' made automatically once with low and high limits of 1, so IsSoloGroup is true. It also holds
''' four item definitions: PlateType, an enumeration over eitRectangular and eitCircular keyed by
''' their text and indexed by their enum values; thickness and width in metres; and
''' degreesFromVertical, each single precision. Every interface member delegates to the inner
''' template. ImpingementPlate looks these items and the sub-group up by the same names, so a name
''' changed here must also change there.
''' </summary>
Public Class ImpingementPlateTempl
    Implements _IDataGroupTemplate

	Private m_intGrp As IDataGroupTemplate

	Const sName As String = "ImpingementPlate"

    Private Sub Class_Initialize_Renamed()

        m_intGrp = New IDataGroupTemplate
        m_intGrp.GroupName = sName

        Dim intRef As New IGroupRef : Dim intItem As IDataItemDef

        intRef.GroupName = "CentrePosition"
        intRef.AutoMakeCount = 1 : intRef.LowCountLimit = 1 : intRef.HighCountLimit = 1
        m_intGrp.AddGroupRef(intRef, "CentrePosition")

        Dim intENum As New IEnumerationList : intENum.Path = "ImpingementPlateType"
        intENum.Add("eitRectangular",, CInt(ExchangerPackage.ImpingementPlateType.eitRectangular))
        intENum.Add("eitCircular",, CInt(ExchangerPackage.ImpingementPlateType.eitCircular))


        intItem = New IDataItemDef
        With intItem
                .ItemName = "PlateType"
                .DataType = IDataItemDef.eDataObjectType.dotEnumeration
                .DefaultVal = Nothing
                .Units	=" "
                .EnumerationList = intENum
        End With
        m_intGrp.AddItem(intItem, "PlateType")


        intItem = New IDataItemDef
        With intItem
                .ItemName = "thickness"
                .DataType = IDataItemDef.eDataObjectType.dotSingle
                .DefaultVal = Nothing
                .Units	="m"
                .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(intItem, "thickness")


        intItem = New IDataItemDef
        With intItem
                .ItemName = "width"
                .DataType = IDataItemDef.eDataObjectType.dotSingle
                .DefaultVal = Nothing
                .Units	="m"
                .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(intItem, "width")


        intItem = New IDataItemDef
        With intItem
                .ItemName = "degreesFromVertical"
                .DataType = IDataItemDef.eDataObjectType.dotSingle
                .DefaultVal = Nothing
                .Units	=" "
                .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(intItem, "degreesFromVertical")


    End Sub

	' #################################################################
	' #################################################################

	Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()

    End Sub


	' #################################################################
	' #################################################################

	' Add an item definition to the collection.
    Public Function AddItem(intItem As IDataItemDef, Optional sKey As String = "") As IDataItemDef Implements _IDataGroupTemplate.AddItem
        AddItem = m_intGrp.AddItem(intItem, sKey)

    End Function

	' #################################################################

	Public Property GroupName () As String Implements _IDataGroupTemplate.GroupName
		Get
			GroupName = m_intGrp.GroupName
		End Get
		Set(Value As String)
			m_intGrp.GroupName = value
		End Set
	End Property

	' #################################################################

	Public ReadOnly Property GroupRefCount() As Integer Implements _IDataGroupTemplate.GroupRefCount
		Get
			GroupRefCount = m_intGrp.GroupRefCount
		End Get
	End Property

	' #################################################################

	' *****************************************************************
	' Add a group reference to the collection.
    Public Function AddGroupRef(intRef  As IGroupRef, Optional sKey As String = "") As IGroupRef Implements _IDataGroupTemplate.AddGroupRef
        AddGroupRef = m_intGrp.AddGroupRef(intRef, sKey)

    End Function

	' *****************************************************************
	' Get a group ref object from the collection.
    Public ReadOnly Property GroupRefs(Index As Object) As IGroupRef Implements _IDataGroupTemplate.GroupRefs
		Get
			GroupRefs = m_intGrp.GroupRefs(Index)
		End Get
	End Property

	' #################################################################

	Public ReadOnly Property ItemCount() As Integer Implements _IDataGroupTemplate.ItemCount
		Get
			ItemCount = m_intGrp.ItemCount
		End Get
	End Property

	' #################################################################

	Public ReadOnly Property Item(Index As Object) As IDataItemDef Implements _IDataGroupTemplate.Item
		Get
			Item = m_intGrp.Item(Index)
		End Get
	End Property

	' #################################################################

	Public Property ParentPackage() As _ITemplatePackage Implements _IDataGroupTemplate.ParentPackage
		Get
			ParentPackage = m_intGrp.ParentPackage
		End Get
		Set(Value As _ITemplatePackage)
			m_intGrp.ParentPackage = Value
		End Set
	End Property

	' #################################################################

	' *****************************************************************
	Private Sub _IDataGroupTemplate_Free() Implements _IDataGroupTemplate.Free
   		m_intGrp.Free
	End Sub

End Class
