' Holds the top-level data groups of a document together with the template packages used to build
' them, and moves that tree to and from an XML file. CreateDataGroup reuses a cached template
' package or loads one through LoadTemplate, builds the group from it and then registers it.
' FindObject resolves backslash paths by treating the first segment as a top-level group and
' passing the rest down to that group. SaveXML wraps MakeXMLContent in a DataGroups root element,
' and LoadXML reads such a file back, recreating each Group element through CreateDataGroup before
' the group loads its own content. The DataSet also acts as the root of the tree for the shared
' data object interface, with fixed names and no parent.
Option Strict Off
Option Explicit On
Imports System.Xml
Public Class DataSet
    Implements _IDataObject

    ''' <summary>
    ''' Top-level groups, looked up by IDs that begin with a backslash, because CreateDataGroup
    ''' builds each ID as "\" &amp; sGroupID.
    ''' </summary>
    Private ReadOnly m_objGroups As New IDataGroups
    ''' <summary>
    ''' Cache of loaded template packages, keyed by TemplatePackageName; CreateDataGroup checks it
    ''' before loading a package again.
    ''' </summary>
    Private ReadOnly m_objTemplatePacks As New ITemplatePackages

    ''' <summary>
    ''' Each call creates a fresh handler. A package it returns is tagged with sHandlerName and
    ''' cached under its own TemplatePackageName. A Nothing result is passed back uncached.
    ''' </summary>
    Public Function LoadTemplate(ByVal sHandlerName As String, ByVal sTemplateName As String) As _ITemplatePackage
        Dim intTempl As _ITemplatePackage
        Dim intPHandler As _ITemplatePackageHandler

        intPHandler = New TemplatePackageHandler
        intTempl = intPHandler.MakeTemplatePackage(sTemplateName)
        If Not intTempl Is Nothing Then intTempl.HandlerName = sHandlerName

        If Not intTempl Is Nothing Then m_objTemplatePacks.Add(intTempl, intTempl.TemplatePackageName)

        LoadTemplate = intTempl

    End Function

    Public Function CreateDataGroup(ByVal sGroupName As String, ByVal sGroupID As String, _
      ByVal sTemplatePackageName As String, Optional ByVal sTemplateHandler As String = Nothing) As _
      _IDataGroup

        Dim intSrcGrp As _IDataGroup
        Dim intTempl As _ITemplatePackage

        ' The lookup uses the requested name, but LoadTemplate caches under the package's own
        ' TemplatePackageName, so a cached package is reused only when the two names match.
        If m_objTemplatePacks.Exists(sTemplatePackageName) Then
            intTempl = m_objTemplatePacks.Item(sTemplatePackageName)
        Else
            intTempl = LoadTemplate(sTemplateHandler, sTemplatePackageName)
        End If

        'Create new data group
        intSrcGrp = intTempl.CreateDataGroup(sGroupName)

        'Set Group Links
        intSrcGrp.ParentDataSet = Me

        'Make Content from template
        intSrcGrp.MakeFromTemplate(intTempl, sGroupName, "\" & sGroupID, True)

        'Add to DataSet
        CreateDataGroup = intSrcGrp
        ' The group is registered only after MakeFromTemplate has returned, so an exception while
        ' building leaves the collection unchanged.
        m_objGroups.Add(intSrcGrp)

    End Function

    ''' <summary>
    ''' sID must be the stored ID, including its leading backslash. The group is fetched first so it
    ''' can still be freed after the collection has dropped it.
    ''' </summary>
    Public Sub DeleteDataGroup(ByVal sID As String)
        'Delete Data Group from Current DataSet

        Dim intSrcGrp As _IDataGroup

        'First of all get the group
        intSrcGrp = m_objGroups.Item(sID)

        'Then remove it's reference
        m_objGroups.Remove(sID)

        'Free the group body
        intSrcGrp.Free()

    End Sub

    Public Function FindObject(ByVal sID As String) As _IDataObject
        'Find a Data Object (usually a sub group)
        'NB. Relative reference used (ie no reference to actual DataSet)

        Dim strParts() As String
        Dim strGrpID As String
        Dim intGrp As _IDataGroup

        ' Leading backslash is optional. For example, "\A\B" and "A\B" both split into "A" and
        ' "B", group "\A" is looked up, and "B" is handed to that group's FindObject.
        If Left(sID, 1) = "\" Then sID = Mid(sID, 2)
        strParts = Split(sID, "\")

        If m_objGroups.Exists("\" & strParts(0)) Then

            ' Text after the first backslash. For a one-segment ID, InStr gives 0 and this yields
            ' the whole ID, but that value goes unused because the group itself is returned.
            strGrpID = Mid(sID, InStr(1, sID, "\") + 1)

            intGrp = m_objGroups.Item("\" & strParts(0))
            If UBound(strParts) = 0 Then
                FindObject = intGrp
            Else
                FindObject = intGrp.FindObject(strGrpID)
            End If

        Else
            ' An unknown top-level ID gives Nothing rather than an error, and LoadXML uses this to
            ' decide whether to create the group.
            FindObject = Nothing
        End If

    End Function

    '------------------------------------------------------------------------------------
    'Loading Data and templates (from native ascii file or XML)

    Public ReadOnly Property Templates() As ITemplatePackages
        Get
            ' Returns the internal collection itself, so changes made through it act on this
            ' DataSet.
            Templates = m_objTemplatePacks
        End Get
    End Property

    Public ReadOnly Property DataGroups() As IDataGroups
        Get
            DataGroups = m_objGroups
        End Get
    End Property

    '------------------------------------------------------------------------------------
    'Implementation of _IDataObject Interface

    Public ReadOnly Property ContainerDataSet() As DataSet Implements _IDataObject.ContainerDataSet
        Get
            ' The DataSet is its own container, ending the ContainerDataSet chain.
            ContainerDataSet = Me
        End Get
    End Property

    Public ReadOnly Property DisplayName() As String Implements _IDataObject.DisplayName
        Get
            DisplayName = "DataSet"
        End Get
    End Property

    ''' <summary>
    ''' ID is fixed as "DataSet", and assigned values are ignored.
    ''' </summary>
    Public Property ID() As String Implements _IDataObject.ID
        Get
            ID = "DataSet"
        End Get
        Set(ByVal Value As String)
            '- set Name not implemented
        End Set
    End Property

    Public ReadOnly Property ObjectName() As String Implements _IDataObject.ObjectName
        Get
            ObjectName = "DataSet"
        End Get
    End Property

    Public ReadOnly Property ObjectType() As IDataItemDef.eDataObjectType _
       Implements _IDataObject.ObjectType
        Get
            ObjectType = IDataItemDef.eDataObjectType.dotDataSet
        End Get
    End Property

    Public Property ParentGroup() As _IDataGroup Implements _IDataObject.ParentGroup
        Get
            ParentGroup = Nothing
        End Get
        Set(ByVal Value As _IDataGroup)
            '-no parent group in dataset context
        End Set
    End Property

    Public Property RootGroup() As _IDataGroup Implements _IDataObject.RootGroup
        Get
            RootGroup = Nothing
        End Get
        Set(ByVal Value As _IDataGroup)
            '-no root group in dataset context
        End Set
    End Property

    Public Sub SaveXML(ByVal FileName As String)

        Dim XMLDoc As XmlDocument
        Dim FragDataGroups As XmlElement

        XMLDoc = New XmlDocument

        FragDataGroups = XMLDoc.CreateElement("DataGroups")
        ' The processing instruction is appended before the root element, so it is the first node
        ' written to the file.
        XMLDoc.AppendChild(XMLDoc.CreateProcessingInstruction("xml", "version='1.0'"))
        XMLDoc.AppendChild(FragDataGroups)
        ' Appending the fragment moves its Group elements directly under DataGroups.
        FragDataGroups.AppendChild(MakeXMLContent(XMLDoc))

        XMLDoc.Save(FileName)

    End Sub

    ''' <summary>
    ''' Unless bMerge is set, every existing group is deleted before the file is read, so a file
    ''' that fails to load leaves an empty DataSet and returns False.
    ''' </summary>
    Public Function LoadXML(ByVal FileName As String, Optional ByVal bMerge As Boolean = False) As Boolean

        Dim XMLDoc As XmlDocument
        Dim DataGroup As _IDataObject

        XMLDoc = New XmlDocument

        If Not bMerge Then
            'Delete all existing groups in dataset
            For Each DataGroup In m_objGroups.Items
                DeleteDataGroup(DataGroup.ID)
            Next
        End If

        'Read in XML data file
        LoadXML = True
        ' Any load or parse error is swallowed and reported only through the False return value.
        Try
            XMLDoc.Load(FileName)
        Catch ex As Exception
            LoadXML = False
        End Try
        If Not LoadXML Then Exit Function

        'Process XML into groups
        LoadXML(XMLDoc.DocumentElement)


    End Function

    ''' <summary>
    ''' Reads each direct Group child's ID, TemplatePackage, Name and PackageHandler attributes. A
    ''' group whose ID already exists is reused and reloaded in place, and any other ID gets a new
    ''' group. In both cases the group then reads its own element.
    ''' </summary>
    Public Sub LoadXML(ByRef intElement As System.Xml.XmlElement) Implements _IDataObject.LoadXML
        'Load from current XML node - (ie Datagroups) ... recursive

        Dim XMLNode As XmlElement
        Dim XMLChildNodes As DBS2NodeList
        Dim DataObject As _IDataObject
        Dim sTemplPack As String, sGrpName As String, sID As String, sPHand As String

        XMLChildNodes = gobGlobals.getChildElementsByTagName(intElement, "Group", clsGlobal.eChildElementSearchMode.csmChildNodes)
        For Each XMLNode In XMLChildNodes.NodeList
            sID = XMLNode.GetAttribute("ID")
            sTemplPack = XMLNode.GetAttribute("TemplatePackage")
            sGrpName = XMLNode.GetAttribute("Name")
            sPHand = XMLNode.GetAttribute("PackageHandler")

            'Either merge (not yet supported) or add
            DataObject = FindObject(sID)
            If DataObject Is Nothing Then
                ' The ID read from the file has no leading backslash, and CreateDataGroup adds it,
                ' so "A" is stored as "\A".
                DataObject = TryCast(CreateDataGroup(sGrpName, sID, sTemplPack, sPHand), _IDataObject)
            End If
            DataObject.LoadXML(XMLNode)

        Next

    End Sub

    ''' <summary>
    ''' Writes one Group element per top-level group. It carries the template package name and
    ''' handler so LoadXML can rebuild the group with the same template, and the group's own content
    ''' goes underneath.
    ''' </summary>
    Public Function MakeXMLContent(ByRef XMLDoc As XmlDocument) As XmlDocumentFragment Implements _IDataObject.MakeXMLContent

        'Make XML from group content down
        'NB this implementation isn't part of dataset really - more of a temporary routine

        Dim FragOutput As XmlDocumentFragment
        Dim FragDataGroup As XmlElement
        Dim DataGroup As _IDataObject
        Dim intSrcGrp As _IDataGroup

        FragOutput = XMLDoc.CreateDocumentFragment
        For Each DataGroup In m_objGroups.Items
            ' Throws InvalidCastException if a stored group is not an _IDataGroup.
            intSrcGrp = CType(DataGroup, _IDataGroup)
            FragDataGroup = XMLDoc.CreateElement("Group")
            FragDataGroup.SetAttribute("Name", DataGroup.ObjectName)
            ' Mid from position 2 drops the first character, so "\A" is written as "A", and
            ' reloading restores the backslash.
            FragDataGroup.SetAttribute("ID", Mid(DataGroup.ID, 2)) 'Remove \ in 1st pos
            FragDataGroup.SetAttribute("TemplatePackage", intSrcGrp.Template.ParentPackage.TemplatePackageName)
            FragDataGroup.SetAttribute("PackageHandler", intSrcGrp.Template.ParentPackage.HandlerName)
            ' LoadXML in this class does not read the Root attribute.
            FragDataGroup.SetAttribute("Root", "Yes")
            FragDataGroup.AppendChild(DataGroup.MakeXMLContent(XMLDoc))
            FragOutput.AppendChild(FragDataGroup)
        Next

        MakeXMLContent = FragOutput

    End Function

End Class
