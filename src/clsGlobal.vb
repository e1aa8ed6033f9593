Public Class clsGlobal
    ''' <summary>
    ''' Starts the message of an exception that need not stop the caller.
    ''' </summary>
    Public Const gsNON_FATAL_PREFIX As String = "NON-FATAL: "

    ''' <summary>
    ''' csmGetElements searches all descendants and keeps only direct children. csmChildNodes scans
    ''' only direct children by exact name.
    ''' </summary>
    Public Enum eChildElementSearchMode
        csmGetElements = 0
        csmChildNodes = 1
    End Enum
    'Can extend the function below to search just child elements, using a parent form 
    'start node.
    'No trailing modifier -> Add() function, otherwise Return() function - need to 
    '   check IIf() function.
    'Diagnostics: Intel - 2,390,232 sample time; 18,677,040,960 total instruction 
    'call row
    '3 InStr		1,049,616	8.201		0.098.	4.39
    '1 IsNumeric		98,304	0.768		1.060	47.19
    '2 vbaR8Str		81,408		0.636		0.801	5.31
    '4 IIf			68,640	0.536		1.474	26.13
    Public Function getChildElementsByTagName( _
                    ByRef intParent As System.Xml.XmlElement, _
                     ByRef sTagName As String, _
                     Optional ByRef eSearchMode As eChildElementSearchMode = eChildElementSearchMode.csmGetElements) _
                    As DBS2NodeList

        'Routine to replicate behaviour of the Dragon methods obj.________Elements
        'for use by classes working with Dragon objects.
        'Relies on use of sTagName property to identify a subtype of element by
        'means of the element name (multiple types of element from same group can
        'then have same name).
        'Element name checking not yet incorporated - this is purely for interchange
        'between Dragon and C classes.
        'Valid type for sTagName are:
        'a) "SupportObjects/emtwnGroup
        '   Identifies the element uniquely in Dragon, complete ID structure is 
        '   lost in C class.
        'b) "emtwnGroup
        '   Element list for equivalent element found via sIDList property - element 
        '   ID structure must match to return element.
        'Set eSearchMode = csmChildNodes for elements of type b) above.

        'Diagnostics: Intel1.7Ghz __Elements - 0.4 uSec 50 call row, uses 60 byte
        'stack space.
        'ByVal, incl One string				0.4		4.1		2.1		6

        Dim intElements As DBS2NodeList = New DBS2NodeList
        Dim intNodes As System.Xml.XmlNodeList
        Dim intNode As System.Xml.XmlNode
        getChildElementsByTagName = Nothing
        Select Case eSearchMode
            Case eChildElementSearchMode.csmGetElements
                ' GetElementsByTagName returns matches at any depth, so the parent check below
                ' keeps only direct children that are elements.
                intNodes = intParent.GetElementsByTagName(sTagName)
                intElements = New DBS2NodeList
                For Each intNode In intNodes
                    'THIS LOOP IS DEBUGGED. Ignore similar code elsewhere (all but the code 
                    'in DBS2GroupRefX_Interface.6.Added.frm.
                    If intNode.ParentNode Is intParent _
                            And intNode.NodeType = System.Xml.XmlNodeType.Element Then
                        intElements.AddNode(intNode)
                    End If
                Next intNode
            Case eChildElementSearchMode.csmChildNodes
                ' Only the bare "*" wildcard is accepted here. A pattern such as "ab*" throws
                ' ArgumentException. Other names are compared exactly, case included.
                If InStr(sTagName, "*") > 0 And sTagName <> "*" Then
                    Throw New System.ArgumentException("Restricted wildcard matching not allowed for Mode = csmChildNodes search")
                End If
                ' ChildNodes also holds text, comment and other node types, so the loop keeps
                ' elements only.
                intNodes = intParent.ChildNodes
                intElements = New DBS2NodeList
                For Each intNode In intNodes
                    'THIS LOOP IS DEBUGGED. Ignore similar code elsewhere (all but the code 
                    'in DBS2GroupRefX_Interface.6.Added.frm.
                    If ((intNode.Name = sTagName Or sTagName = "*") _
                            And intNode.NodeType = System.Xml.XmlNodeType.Element) Then
                        intElements.AddNode(intNode)
                    End If
                Next intNode
        End Select
        ' When nothing matches, the result is an empty list, not Nothing.
        getChildElementsByTagName = intElements
    End Function

    ''' <summary>
    ''' Builds a deep copy of intSrcElem using objTgtDoc's factory methods, because a node made by
    ''' one XmlDocument cannot be appended to another. The source element is left unchanged, and the
    ''' copy is not attached to the target tree.
    ''' </summary>
    Public Function TransferElementToDoc( _
                    ByRef objTgtDoc As System.Xml.XmlDocument, _
                    ByRef intSrcElem As System.Xml.XmlElement) _
                    As System.Xml.XmlElement
        TransferElementToDoc = Nothing
        ' A Nothing source gives a Nothing result.
        If intSrcElem Is Nothing Then
            Exit Function
        End If
        'Get here on unfamiliar ID. Create structure to ensure ID unique.
        TransferElementToDoc = objTgtDoc.CreateElement(intSrcElem.Name)
        Dim intNode As System.Xml.XmlNode
        For Each intNode In intSrcElem.ChildNodes
            ' Only element, text, CDATA and comment children are copied. Whitespace, processing
            ' instructions and entity references are dropped.
            Select Case intNode.NodeType
                Case System.Xml.XmlNodeType.Element
                    TransferElementToDoc.AppendChild(TransferElementToDoc(objTgtDoc, CType(intNode, System.Xml.XmlElement)))
                Case System.Xml.XmlNodeType.Text
                    TransferElementToDoc.AppendChild(objTgtDoc.CreateTextNode(intNode.Value))
                Case System.Xml.XmlNodeType.CDATA
                    TransferElementToDoc.AppendChild(objTgtDoc.CreateCDataSection(intNode.Value))
                Case System.Xml.XmlNodeType.Comment
                    TransferElementToDoc.AppendChild(objTgtDoc.CreateComment(intNode.Value))
                ' Attributes never appear in ChildNodes, so this case never matches. They are
                ' copied in the loop below.
                Case System.Xml.XmlNodeType.Attribute
            End Select
        Next intNode
        ' Each attribute is copied by name and value.
        For Each intNode In intSrcElem.Attributes
            TransferElementToDoc.SetAttribute(intNode.Name, intNode.Value)
        Next intNode
    End Function

    ''' <summary>
    ''' These separators hold Nothing until assigned. Nothing here fills them from the current
    ''' culture.
    ''' </summary>
    Private m_DecimalPoint As String
    Friend Property gsDecimalPoint() As String
        Get
            gsDecimalPoint = m_DecimalPoint
        End Get
        Set(ByVal Value As String)
            m_DecimalPoint = Value
        End Set
    End Property

    Private m_ThousandSep As String
    Friend Property gsThousandSep() As String
        Get
            gsThousandSep = m_ThousandSep
        End Get
        Set(ByVal Value As String)
            m_ThousandSep = Value
        End Set
    End Property

End Class
