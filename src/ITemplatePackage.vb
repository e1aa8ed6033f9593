''' <summary>
''' Collection of group templates. Each construction also reads the current culture's decimal and
''' thousands separators into the globals.
''' </summary>
Public Class ITemplatePackage
    Implements _ITemplatePackage

    ''' <summary>
    ''' Holds the group templates in insertion order. New creates it and Free sets it to Nothing, so
    ''' Add, Item and Count cannot be used on a freed package.
    ''' </summary>
    Private _Collection As Collection
    Private m_sTemplateName As String
    Private m_sHandlerName As String

    Public ReadOnly Property Items() As Collection Implements _ITemplatePackage.Items
        Get
            Items = _Collection
        End Get
    End Property

    ''' <summary>
    ''' Each of these three factories ignores its argument and returns a new, unconfigured object of
    ''' the matching concrete class.
    ''' </summary>
    Public Function CreateDataGroup(ByVal sGroupName As String) As _IDataGroup Implements _ITemplatePackage.CreateDataGroup
        CreateDataGroup = New IDataGroup
    End Function
    Public Function CreateDataGroupSet(ByVal sGroupName As String) As _IDataGroups Implements _ITemplatePackage.CreateDataGroupSet
        CreateDataGroupSet = New IDataGroups
    End Function
    Public Function CreateDataItem(ByVal intItemDef As IDataItemDef) As _IDataItem Implements _ITemplatePackage.CreateDataItem
        CreateDataItem = New IDataItem
    End Function

    ''' <summary>
    ''' An empty sKey adds the template without a key, so it can be reached only by its 1-based
    ''' position. A key already in the collection makes Collection.Add throw an ArgumentException.
    ''' </summary>
    Public Function Add(ByVal objNewMember As _IDataGroupTemplate, Optional ByVal sKey As String = "") As _IDataGroupTemplate Implements _ITemplatePackage.Add
        If Len(sKey) = 0 Then
            _Collection.Add(objNewMember)
        Else
            _Collection.Add(objNewMember, sKey)
        End If
        Add = objNewMember
    End Function


    Public Property TemplatePackageName() As String Implements _ITemplatePackage.TemplatePackageName
        Get
            TemplatePackageName = m_sTemplateName
        End Get
        Set(ByVal Value As String)
            m_sTemplateName = Value
        End Set
    End Property

    Public Property HandlerName() As String Implements _ITemplatePackage.HandlerName
        Get
            HandlerName = m_sHandlerName
        End Get
        Set(ByVal Value As String)
            m_sHandlerName = Value
        End Set
    End Property

    ''' <summary>
    ''' vntIndexKey may be a 1-based position or a string key. The stored object is cast back to
    ''' _IDataGroupTemplate.
    ''' </summary>
    Public ReadOnly Property Item(ByVal vntIndexKey) As _IDataGroupTemplate Implements _ITemplatePackage.Item
        Get
            Item = CType(_Collection.Item(vntIndexKey), _IDataGroupTemplate)
        End Get
    End Property


    Public ReadOnly Property Count() As Integer Implements _ITemplatePackage.Count
        Get
            Count = _Collection.Count()
        End Get
    End Property
    Public Sub Free() Implements _ITemplatePackage.Free
        ' The loop variable is the concrete IDataGroupTemplate, so each member must be of that
        ' class for the loop to run.
        For Each grpTemp As IDataGroupTemplate In _Collection
            grpTemp.Free()
        Next grpTemp
        ' Dropping the collection leaves the package empty for good, because only New creates one.
        _Collection = Nothing
    End Sub

    Private Sub Class_Initialize_Renamed()
        ' The user's number format is the current culture's. These are global values, so the last
        ' package constructed decides them.
        With Globalization.CultureInfo.CurrentCulture.NumberFormat
            gobGlobals.gsDecimalPoint = .NumberDecimalSeparator
            gobGlobals.gsThousandSep = .NumberGroupSeparator
        End With
    End Sub

    Public Sub New()
        MyBase.New()
        _Collection = New Collection
        Class_Initialize_Renamed()
    End Sub

End Class
