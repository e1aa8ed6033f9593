''' <summary>
''' Tests the XML helpers in clsGlobal: selecting child elements by tag name, and deep-copying an
''' element into another document. Parse loads a string into a new XmlDocument for each case.
''' </summary>
Public Class XmlHelperTests

    Private Shared Function Parse(ByVal sXml As String) As System.Xml.XmlDocument
        Dim doc As New System.Xml.XmlDocument
        doc.LoadXml(sXml)
        Return doc
    End Function

    <Fact>
    Public Sub ChildElementsAreMatchedByExactNameOrStar()
        Dim doc = Parse("<r><a/>text<b/><a><a/></a><!--c--></r>")
        Dim helper As New clsGlobal
        ' Only direct children count: the a nested inside the second a is skipped, which gives 2.
        ' "*" matches the three direct elements and ignores the text and comment nodes.
        Assert.Equal(2, helper.getChildElementsByTagName(doc.DocumentElement, "a").Length)
        Assert.Equal(3, helper.getChildElementsByTagName(doc.DocumentElement, "*").Length)
        Assert.Equal(0, helper.getChildElementsByTagName(doc.DocumentElement, "z").Length)
        ' A pattern that mixes a name with "*" is rejected with ArgumentException in csmChildNodes
        ' mode.
        Assert.Throws(Of ArgumentException)(Function() helper.getChildElementsByTagName(doc.DocumentElement, "a*", clsGlobal.eChildElementSearchMode.csmChildNodes))
    End Sub

    <Fact>
    Public Sub TransferCopiesElementDeepIntoOtherDocument()
        Dim src = Parse("<r k=""v""><c x=""1"">t<![CDATA[<d>]]><!--n--><g/></c></r>")
        Dim tgt = Parse("<root/>")
        Dim copy = (New clsGlobal).TransferElementToDoc(tgt, src.DocumentElement)
        ' The copy belongs to the target document, and its markup equals the source's, including
        ' attributes, text, CDATA, the comment and the nested element.
        Assert.Same(tgt, copy.OwnerDocument)
        Assert.Equal(src.DocumentElement.OuterXml, copy.OuterXml)
    End Sub

End Class
