''' <summary>
''' Rule for one named sub-group: the allowed count range, and how many to create automatically with
''' the parent.
''' </summary>
Public Class IGroupRef
	' String constants that can be used to specify unlimited counts.
	Public Enum eGroupLim
	    ''' <summary>
	    ''' A limit of -1 means the count is unlimited.
	    ''' </summary>
	    glNoLim = -1
	End Enum

	' Properties
	Private m_sName As String
	Private m_lLoLim As Integer
	Private m_lHiLim As Integer
	Private m_lAutoMake As Integer

	' #################################################################

	' Get/set the name of the sub-group
	Public Property GroupName () As String
		Get
			GroupName = m_sName
		End Get
		Set(Value As String)
			m_sName = Value
		End Set
	End Property

	' #################################################################

	' Get/set the low limit on the number of sub-groups to be created
	Public Property LowCountLimit () As Integer
		Get
			LowCountLimit = m_lLoLim
		End Get
		Set(Value As Integer)
			m_lLoLim = Value
		End Set
	End Property
	' #################################################################

	' Get/set the High limit on the number of sub-groups to be created
	Public Property HighCountLimit () As Integer
		Get
			HighCountLimit = m_lHiLim
		End Get
		Set(Value As Integer)
			m_lHiLim = Value
		End Set
	End Property

	' #################################################################

	' Get/set the number of sub-groups to be created automatically when
	' the parent group is created.
	Public Property AutoMakeCount () As Integer
		Get
			AutoMakeCount = m_lAutoMake
		End Get
		Set(Value As Integer)
			m_lAutoMake = Value
		End Set
	End Property

	' #################################################################

	' Is this group a "solo" group (i.e. can only exist once)
	Public ReadOnly Property IsSoloGroup() As Boolean
		Get
			' True only when both limits are exactly 1. For example, low 1 and high glNoLim (-1)
			' gives False.
			IsSoloGroup = m_lLoLim = 1 And m_lHiLim = 1
		End Get
	End Property

End Class
