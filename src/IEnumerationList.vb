' Keeps an ordered list of enumeration members and finds them by text, by abbreviation, by
' collection key or by a stored index. Add keys each item by its abbreviation, or by its text when
' no abbreviation is given, so a repeated key makes the underlying Collection.Add throw.
' IndexOfAbbrev and IndexOfText scan the list in order and return the stored Index of the first
' match. The default Item treats a numeric argument as a stored Index value, while List uses the
' Collection's own position or key.
Option Strict Off
Option Explicit On

''' <summary>
''' One enumeration member; Text and Abbrev are read-only and change only by calling SetContents
''' again, while Index can be reassigned at any time.
''' </summary>
Public Class IEnumerationItem
	Private m_sText As String
	Private m_sAbbrev As String
	''' <summary>
	''' Stays Nothing unless Add receives an index or the Index property is set.
	''' </summary>
	Private m_vIndex As Object

    Public Sub SetContents(sText As String, sAbbrev As String)
        m_sText = sText
        m_sAbbrev = sAbbrev
    End Sub

    Public ReadOnly Property Text() As String
        Get
            Text = m_sText
        End Get
    End Property

    Public ReadOnly Property Abbrev() As String
        Get
            Abbrev = m_sAbbrev
        End Get
    End Property

    Public Property Index() As Object
        Get
            Index = m_vIndex
        End Get
        Set(Value As Object)
            m_vIndex = Value
        End Set
    End Property

End Class

Public Class IEnumerationList
    Private ReadOnly _Collection As New Collection     'local copy
	Private m_sPath As String

    '##ModelId=3C0B044001D6
    Public Function Add(sText As String, Optional sAbbrev As String = "", Optional iIndex As Object = Nothing) As IEnumerationItem
        Dim objNewMember As IEnumerationItem
        'create a new object
        objNewMember = New IEnumerationItem
        'set the properties passed into the method
        If Len(sAbbrev) = 0 Then
            objNewMember.SetContents(sText, sText)
            _Collection.Add(objNewMember, sText)
        Else
            objNewMember.SetContents(sText, sAbbrev)
            _Collection.Add(objNewMember, sAbbrev)
        End If

        ' The index is set after the item is stored, so an omitted index leaves Index as Nothing.
        If Not IsNothing(iIndex) Then
            objNewMember.Index = iIndex
        End If
        Add = objNewMember
    End Function

	Public Function IndexOfAbbrev(sAbbrev As String) As Short
		Dim i As Short
		IndexOfAbbrev = -1
		' Collection positions start at 1, and the counter is a Short like the result.
		For i = 1 To _Collection.Count
			If _Collection.Item(i).Abbrev = sAbbrev Then
                ' The stored Index is converted to Short, so a matching item that was added
                ' without an index returns 0 rather than -1.
                IndexOfAbbrev = _Collection.Item(i).Index
                Exit For
            End If
        Next
	End Function

	Public Function IndexOfText(sText As String) As Short
		Dim i As Short
		IndexOfText = -1
		For i = 1 To _Collection.Count
			If _Collection.Item(i).Text = sText Then
                IndexOfText = _Collection.Item(i).Index
                Exit For
            End If
        Next
	End Function

	'##ModelId=3C0B04440060
    Public ReadOnly Property Items() As Collection
        Get
            Items = _Collection
        End Get
    End Property

	''' <summary>
	''' A numeric argument, including a numeric string, is matched against stored Index values, not
	''' positions, and returns Nothing when none matches; for example, with indexes 0 and 1, Item(0)
	''' is the first member while List(1) is also the first. Any other argument is used as a
	''' Collection key.
	''' </summary>
	Default Public ReadOnly Property Item(vntIndexKey As Object) As IEnumerationItem
		'used when referencing an element in the collection
		'vntIndexKey contains either the Index or Key to the collection,
		'this is why it is declared as a Variant
		'Syntax: Set foo = x.Item(xyz) or Set foo = x.Item(5)
		Get
			If IsNumeric(vntIndexKey) Then
				Dim i As Short
				For i = 1 To _Collection.Count
					' AndAlso skips the comparison for items that have no stored index.
					If Not IsNothing(_Collection.Item(i).Index) AndAlso _Collection.Item(i).Index = vntIndexKey Then
                        Item = _Collection.Item(i)
                        Exit Property
                    End If
                Next
			Else
                Item = _Collection.Item(vntIndexKey)
            End If

        End Get
    End Property

	''' <summary>
	''' The argument goes straight to the Collection: a number is a 1-based position and a string is
	''' the key (the abbreviation, or the text).
	''' </summary>
	Public ReadOnly Property [List](vntIndexKey As Object) As IEnumerationItem
		Get
			[List] = _Collection.Item(vntIndexKey)
		End Get
	End Property

	Public ReadOnly Property Count() As Integer
		Get
			Count = _Collection.Count
		End Get
	End Property

	'##ModelId=3C0B04440079
    Public Sub Remove(vntIndexKey As Object)
        ' Removing an item leaves the stored Index values of the remaining items unchanged; only
        ' Collection positions shift.
        _Collection.Remove(vntIndexKey)
    End Sub

	''' <summary>
	''' ImpingementPlateTempl sets this to the name of the enumeration type the list mirrors.
	''' </summary>
	Public Property Path() As String
		Get
			Path = m_sPath
		End Get
		Set(Value As String)
			m_sPath = Value
		End Set
	End Property
End Class
