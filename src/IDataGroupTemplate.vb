''' <summary>
''' Holds a named group template with a link to its parent package and two ordered collections, one
''' of group references and one of item definitions, which AddGroupRef and AddItem fill. Both
''' collections can be read by position or by the string key given when the entry was added. The
''' counts set the range of valid positions. Free clears the parent link and puts empty collections
''' in place, after which both counts read zero.
''' </summary>
Public Class IDataGroupTemplate
    Implements _IDataGroupTemplate
    Private m_sPath As String
    Private m_sName As String
    Private m_intParentPackage As _ITemplatePackage
    Private m_colSubGroups As Collection 'of _IGroupRef
    Private m_colItems As Collection 'of _IDataItemRef

    ''' <summary>
    ''' Both collections are created here so that the counts and positional reads work before
    ''' anything is added.
    ''' </summary>
    Sub New()
        m_colSubGroups = New Collection
        m_colItems = New Collection
    End Sub

    Public Property ParentPackage() As _ITemplatePackage Implements _IDataGroupTemplate.ParentPackage
        Get
            Return m_intParentPackage
        End Get
        Set(ByVal Value As _ITemplatePackage)
            m_intParentPackage = Value
        End Set
    End Property

    Public Property GroupName() As String Implements _IDataGroupTemplate.GroupName
        Get
            Return m_sName
        End Get
        Set(ByVal Value As String)
            m_sName = Value
        End Set
    End Property

    Public ReadOnly Property GroupRefCount() As Integer Implements _IDataGroupTemplate.GroupRefCount
        Get
            Return m_colSubGroups.Count
        End Get
    End Property

    Public ReadOnly Property ItemCount() As Integer Implements _IDataGroupTemplate.ItemCount
        Get
            Return m_colItems.Count
        End Get
    End Property

    Public ReadOnly Property GroupRefs(ByVal Index) As IGroupRef Implements _IDataGroupTemplate.GroupRefs
        Get
            Dim intItem As Object
            ' Integer or Short indexes are positions counted from one, as in Item, found by walking
            ' the collection. Any other type goes to Collection.Item as a key, which throws if the key
            ' is absent.
            If TypeOf Index Is Integer Or TypeOf Index Is Short Then
                'Indexing...
                If Index < 1 Or Index > m_colSubGroups.Count Then
                    ' With three group refs, any Index below 1 or above 3 ends here, and the
                    ' message reports both the index and the count.
                    Throw New ArgumentException("Invalid index; cannot be below one or above the group ref count." & vbNewLine & _
                                                "Index was: " & Index & vbNewLine & _
                                                "Group ref count was: " & m_colSubGroups.Count)
                Else
                    intItem = Nothing
                    ' Index is counted down as the walk proceeds, and intItem holds the entry
                    ' reached when it hits one. Index 1 therefore gives the first entry.
                    For Each intItem In m_colSubGroups
                        If Index = 1 Then
                            Exit For
                        Else
                            Index = Index - 1
                        End If
                    Next
                    Return intItem

                End If
            Else
                'Keyed...
                Return m_colSubGroups.Item(Index)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Uses the same dispatch as GroupRefs: an Integer or Short selects by position through an
    ''' enumerator, and any other type goes to Collection.Item as a key.
    ''' </summary>
    Public ReadOnly Property Item(ByVal Index) As IDataItemDef Implements _IDataGroupTemplate.Item
        Get
            If TypeOf Index Is Integer Or TypeOf Index Is Short Then
                'Indexing...
                If Index < 0 Or Index > m_colItems.Count Then
                    Throw New ArgumentException("Invalid index; cannot be below zero or above the Item count." & vbNewLine & _
                                                "Index was: " & Index & vbNewLine & _
                                                "Item count was: " & m_colItems.Count)
                Else
                    Dim enumItems As IEnumerator = m_colItems.GetEnumerator()
                    ' iPos counts MoveNext calls. For Index 3 it starts at 0 and the loop moves
                    ' three times, which leaves Current on the third item. For Index 0 it starts
                    ' at -1, so the loop still moves once and returns the first item.
                    Dim iPos As Integer = If(Index = 0, -1, 0)
                    ' The iPos < Count test stops the walk at the last item.
                    Do While iPos < Index And iPos < m_colItems.Count
                        enumItems.MoveNext()
                        iPos += 1
                    Loop
                    Return enumItems.Current

                End If
            Else
                'Keyed...
                Return m_colItems.Item(Index)
            End If
        End Get
    End Property

    ''' <summary>
    ''' An empty key adds the ref without a key, so it can be reached only by position. A key
    ''' already in use makes Collection.Add throw. The ref passed in is returned unchanged.
    ''' </summary>
    Public Function AddGroupRef(ByVal intRef As IGroupRef, Optional ByVal sKey As String = "") As IGroupRef Implements _IDataGroupTemplate.AddGroupRef
        If Len(sKey) = 0 Then
            m_colSubGroups.Add(intRef)
        Else
            m_colSubGroups.Add(intRef, sKey)
        End If
        Return intRef
    End Function

    ''' <summary>
    ''' The old collections are replaced rather than emptied, and nothing is done to their members.
    ''' </summary>
    Public Sub Free() Implements _IDataGroupTemplate.Free
        m_intParentPackage = Nothing
        m_colItems = New Collection
        m_colSubGroups = New Collection
    End Sub

    ''' <summary>
    ''' Follows the same keying rules as AddGroupRef, applied to the item collection that Item and
    ''' ItemCount read.
    ''' </summary>
    Public Function AddItem(ByVal intItem As IDataItemDef, Optional ByVal sKey As String = "") As IDataItemDef Implements _IDataGroupTemplate.AddItem
        If Len(sKey) = 0 Then
            m_colItems.Add(intItem)
        Else
            m_colItems.Add(intItem, sKey)
        End If
        Return intItem

    End Function

End Class
