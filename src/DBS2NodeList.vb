''' <summary>
''' Holds XML nodes, in the order they were added, for callers that iterate NodeList.
''' </summary>
Public Class DBS2NodeList

    'local member variables holding the node list
    Dim m_colItems As List(Of System.Xml.XmlNode)
    Dim m_lColIndex As Integer

    'local property returning internal list object
    Public ReadOnly Property NodeList() As List(Of System.Xml.XmlNode)
        Get
            ' Returns the live list, so changes made by callers change this object.
            NodeList = m_colItems

        End Get
    End Property

    Friend Sub ClearContents()
        ' Swaps in a new list. A list obtained earlier from NodeList keeps its old contents.
        m_colItems = New List(Of System.Xml.XmlNode)
        m_lColIndex = 0
    End Sub

    Friend Sub AddNode(ByRef intItem As System.Xml.XmlNode)
        m_colItems.Add(intItem)
    End Sub

    Friend Sub RemoveNode(ByRef vKey As Object)
        ' Removes only the first matching node and ignores a node that is not present. CType
        ' throws if vKey is not an XmlNode.
        m_colItems.Remove(CType(vKey, System.Xml.XmlNode))
    End Sub

    'Class Initialisation Code
    Private Sub Class_Initialize_Renamed()
        m_colItems = New List(Of System.Xml.XmlNode)
        m_lColIndex = 0
    End Sub

    'Constructor
    Public Sub New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' An index outside 0 to Length - 1 throws ArgumentOutOfRangeException.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Integer) As System.Xml.XmlNode
        Get
            'The list is zero based, so the index maps directly onto it.
            Item = m_colItems.Item(Index)
        End Get
    End Property

    Public ReadOnly Property Length() As Integer
        Get
            Length = m_colItems.Count
        End Get
    End Property

End Class
