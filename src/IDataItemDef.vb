''' <summary>
''' Describes one data item by its name, units, data type and default value, plus an enumeration
''' list for enumerated types. Each property only stores and returns its own field.
''' </summary>
Public Class IDataItemDef
    ''' <summary>
    ''' Members count up from dotSingle = 0, so dotInteger is 1, dotString 2, dotEnumeration 3,
    ''' dotGroup 4 and dotDataSet 5.
    ''' </summary>
    Enum eDataObjectType
        dotSingle = 0
        dotInteger
        dotString
        dotEnumeration
        dotGroup
        dotDataSet
    End Enum
    Private m_eType As IDataItemDef.eDataObjectType

    Private mvarItemName As String
    Private mvarUnits As String

    ''' <summary>
    ''' Held as Object so that a default of any data type fits. It stays Nothing until it is set.
    ''' </summary>
    Private mvarDefaultVal As Object
    ''' <summary>
    ''' Stays Nothing unless assigned, and nothing here ties it to DataType.
    ''' </summary>
    Private m_intEnumList As IEnumerationList

    Public Property EnumerationList() As IEnumerationList
        Get
            EnumerationList = m_intEnumList
        End Get

        Set(ByVal Value As IEnumerationList)
            m_intEnumList = Value
        End Set
    End Property

    Public Property DefaultVal() As Object
        Get
            DefaultVal = mvarDefaultVal
        End Get

        Set(ByVal vntDefaultVal As Object)
            mvarDefaultVal = vntDefaultVal
        End Set
    End Property

    Public Property Units() As String
        Get
            Units = mvarUnits
        End Get

        Set(ByVal vstrUnits As String)
            mvarUnits = vstrUnits
        End Set
    End Property

    Public Property ItemName() As String
        Get
            ItemName = mvarItemName
        End Get

        Set(ByVal vstrItemName As String)
            mvarItemName = vstrItemName
        End Set
    End Property

    Public Property DataType() As eDataObjectType
        Get
            DataType = m_eType
        End Get
        Set(ByVal eVal As eDataObjectType)
            m_eType = eVal
        End Set
    End Property
End Class
