' Provides three placeholder implementations, of the data object, group specialisation and
' group-set specialisation interfaces, that hold no state. Their getters return empty strings,
' Nothing or dotSingle, their setters discard the value, and the XML methods produce nothing.
Imports System.Xml
''' <summary>
''' Every string property returns an empty string and every group or data set property returns
''' Nothing, so a caller gets no object to navigate.
''' </summary>
Public Class IDataObject
    Implements _IDataObject

    Public Property ID() As String Implements _IDataObject.ID
        Get
            Return ""
        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    Public ReadOnly Property ObjectName() As String Implements _IDataObject.ObjectName
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property DisplayName() As String Implements _IDataObject.DisplayName
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property ObjectType() As IDataItemDef.eDataObjectType Implements _IDataObject.ObjectType
        Get
            ' Reports dotSingle, the enum's zero member, although no value is held.
            Return IDataItemDef.eDataObjectType.dotSingle
        End Get
    End Property

    Public Property ParentGroup() As _IDataGroup Implements _IDataObject.ParentGroup
        Get
            Return Nothing
        End Get
        Set(ByVal Value As _IDataGroup)

        End Set
    End Property

    Public Property RootGroup() As _IDataGroup Implements _IDataObject.RootGroup
        Get
            Return Nothing
        End Get
        Set(ByVal Value As _IDataGroup)

        End Set
    End Property

    Public ReadOnly Property ContainerDataSet() As DataSet Implements _IDataObject.ContainerDataSet
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing rather than an empty fragment.
    ''' </summary>
    Public Function MakeXMLContent(ByRef XMLDoc As XmlDocument) As XmlDocumentFragment Implements _IDataObject.MakeXMLContent
        Return Nothing
    End Function

    Public Sub LoadXML(ByRef intElement As XmlElement) Implements _IDataObject.LoadXML

    End Sub

End Class

Public Class IDGSpecialisation
    Implements _IDGSpecialisation

    ''' <summary>
    ''' The setter discards the value, so a later Get still returns Nothing.
    ''' </summary>
    Public Property SourceGroup() As _IDataGroup Implements _IDGSpecialisation.SourceGroup
        Get
            Return Nothing
        End Get
        Set(ByVal Value As _IDataGroup)

        End Set
    End Property
End Class

Public Class IDGSSpecialisation
    Implements _IDGSSpecialisation

    ''' <summary>
    ''' Write-only, and its setter discards the value, so assigning a group set has no effect.
    ''' </summary>
    Public WriteOnly Property SourceGroupSet() As IDataGroups Implements _IDGSSpecialisation.SourceGroupSet
        Set(ByVal Value As IDataGroups)

        End Set
    End Property
End Class
