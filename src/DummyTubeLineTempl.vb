''' <summary>
''' The definition is built once in the constructor, and every member then forwards to the inner
''' IDataGroupTemplate.
''' </summary>
Public Class DummyTubeLineTempl
    Implements _IDataGroupTemplate

    'declare the string to be used as the group name...
    'the constant SHOULD always have the same name as the class
    'however its value should be obtainable from some other source
    Private Const sName As String = "DummyTubeLine"

    Private m_intGrp As IDataGroupTemplate

    ''' <summary>
    ''' Create a group definition template that defines this
    ''' group type sufficiently for it to be recognised in the database...
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub Class_Initialize_Renamed()

        'Declare data objects...
        'the group-level object
        m_intGrp = New IDataGroupTemplate
        With m_intGrp

            'the object name = the template name
            .GroupName = sName
            '---------------------------------------------------
            'the contents of this function will be mostly
            'auto-generated...
            'First we populate mandatory properties of the
            'template
            'Then we create group References...
            'and item defs...
            '----------------------------------------------------

            Dim grpref As IGroupRef = New IGroupRef
            ' "CentrePosition" and "outsideDiameter" are the keys
            ' DummyTubeLine.sb_ConnectSpecialRefs looks up. Renaming one side alone breaks
            ' that connection.
            With grpref
                'group name and key
                .GroupName = "CentrePosition"
                '.Key specifies the array index to use when
                'accessing the group in a group set
                '(subgroups of this type are created by name.
                'the string used is built from the
                'subgroup key as declared in the DB.
                'For predefined keys that are
                'specified in the DB, the user is
                'prompted to enter a value from a list.
                'For non-predefined keys, the user
                'must enter a unique value.
                .AutoMakeCount = 2
                ' With the low and high limits both at 2, the list holds exactly two centre
                ' positions. AutoMakeCount 2 creates that many, so a new group already meets
                ' the limits.
                .LowCountLimit = 2
                .HighCountLimit = 2
            End With '/grpref specifics
            'Add the group Ref...
            m_intGrp.AddGroupRef(grpref, "CentrePosition")
        End With 'intGrp


        'Declare and add item structure for eDataItem...
        Dim var_outsideDiameter As IDataItemDef
        var_outsideDiameter = New IDataItemDef()

        With var_outsideDiameter

            'name of data item
            .ItemName = "outsideDiameter"
            ' The item is declared single, while DummyTubeLine reads and writes it as Double.
            .DataType = IDataItemDef.eDataObjectType.dotSingle
            .DefaultVal = Nothing
            ' The unit is metres, and outsideDiameterValue performs no conversion.
            .Units = "m"
            .EnumerationList = Nothing

        End With 'var_outsideDiameter

        'add the completed template item to the group
        m_intGrp.AddItem(var_outsideDiameter, "outsideDiameter")

    End Sub 'Class_Initialize


    Public Sub New()
        MyBase.New()
        ' This runs the build step so the template is complete when New returns.
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Refs and items added later go into the same inner template as the ones built in the
    ''' constructor.
    ''' </summary>
    Public Function AddGroupRef(ByVal intRef As IGroupRef, Optional ByVal sKey As String = "") As IGroupRef Implements _IDataGroupTemplate.AddGroupRef
        'pass to actual template...
        AddGroupRef = m_intGrp.AddGroupRef(intRef, sKey)
    End Function

    Public Function AddItem(ByVal intItem As IDataItemDef, Optional ByVal sKey As String = "") As IDataItemDef Implements _IDataGroupTemplate.AddItem
        'pass to actual template...
        AddItem = m_intGrp.AddItem(intItem, sKey)
    End Function

    Public Property GroupName() As String Implements _IDataGroupTemplate.GroupName
        Get
            GroupName = m_intGrp.GroupName
        End Get
        Set(ByVal Value As String)
            m_intGrp.GroupName = Value
        End Set
    End Property

    Public ReadOnly Property GroupRefCount() As Integer Implements _IDataGroupTemplate.GroupRefCount
        Get
            GroupRefCount = m_intGrp.GroupRefCount
        End Get
    End Property

    Public ReadOnly Property GroupRefs(ByVal Index As Object) As IGroupRef Implements _IDataGroupTemplate.GroupRefs
        Get
            GroupRefs = m_intGrp.GroupRefs(Index)
        End Get
    End Property

    Public ReadOnly Property ItemCount() As Integer Implements _IDataGroupTemplate.ItemCount
        Get
            ItemCount = m_intGrp.ItemCount
        End Get
    End Property

    Public ReadOnly Property Item(ByVal Index As Object) As IDataItemDef Implements _IDataGroupTemplate.Item
        Get
            Item = m_intGrp.Item(Index)
        End Get
    End Property

    Public Property ParentPackage() As _ITemplatePackage Implements _IDataGroupTemplate.ParentPackage
        Get
            ParentPackage = m_intGrp.ParentPackage
        End Get
        Set(ByVal Value As _ITemplatePackage)
            m_intGrp.ParentPackage = Value
        End Set
    End Property

    ''' <summary>
    ''' Free is Private, but it can still be called through _IDataGroupTemplate.Free.
    ''' </summary>
    Private Sub Free() Implements _IDataGroupTemplate.Free
        m_intGrp.Free()
    End Sub

End Class
