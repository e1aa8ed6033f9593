''' <summary>
''' Wraps a Collection of data items. Add appends an item with an optional string key, Item and
''' Remove take either a position or a key, and Exists tests for a key.
''' </summary>
Public Class IDataItems

    Private ReadOnly _Collection As Collection

    Public Sub New()
        _Collection = New Collection
    End Sub

    ''' <summary>
    ''' Returns the live inner collection, so changes made through it do not go through Add or
    ''' Remove.
    ''' </summary>
    Public ReadOnly Property Items() As Collection
        Get
            Return _Collection
        End Get
    End Property

    Default ReadOnly Property Item(ByVal vntIndexKey As Object) As _IDataItem
        Get
            Return _Collection.Item(vntIndexKey)
        End Get
    End Property

    ReadOnly Property Count() As Integer
        Get
            Return _Collection.Count
        End Get
    End Property

    ''' <summary>
    ''' Whether an item is held under the key.
    ''' </summary>
    Public Function Exists(ByVal sKey As String) As Boolean
        Return _Collection.Contains(sKey)
    End Function

    Friend Sub Remove(ByVal vntIndexKey As Object)
        _Collection.Remove(vntIndexKey)
    End Sub

    ''' <summary>
    ''' An empty key adds the item without a key, so it can be reached only by position. A key
    ''' already in use makes Collection.Add throw.
    ''' </summary>
    Friend Function Add(ByVal objNewMember As IDataItem, Optional ByVal sKey As String = "") As IDataItem

        If Len(sKey) = 0 Then
            _Collection.Add(objNewMember)
        Else
            _Collection.Add(objNewMember, sKey)
        End If

        Return objNewMember
    End Function


End Class
