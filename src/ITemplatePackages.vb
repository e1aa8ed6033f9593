''' <summary>
''' Keeps template packages in a VB Collection, keyed by name when a key is given, and reads them
''' back by 1-based position or by key through the default Item property. Add and Remove are Friend,
''' so only code in the same assembly changes the set, while Exists and Count are public.
''' </summary>
Public Class ITemplatePackages
    Private ReadOnly _Collection As Collection

    Public Sub New()
        MyBase.New()
        _Collection = New Collection
    End Sub

    Public ReadOnly Property Items() As Collection
        Get
            Items = _Collection
        End Get
    End Property

    Friend Function Add(ByVal objNewMember As _ITemplatePackage, Optional ByVal sKey As String = "") As _ITemplatePackage
        If Len(sKey) = 0 Then
            _Collection.Add(objNewMember)
        Else
            _Collection.Add(objNewMember, sKey)
        End If
        Add = objNewMember
    End Function

    Default Public ReadOnly Property Item(ByVal vntIndexKey) As _ITemplatePackage
        Get
            Item = CType(_Collection.Item(vntIndexKey), _ITemplatePackage)
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Count = _Collection.Count()
        End Get
    End Property

    Public Function Exists(ByVal sPackageName As String) As Boolean
        ' Contains matches keys only, so a package added without a key is never reported as
        ' existing.
        Exists = _Collection.Contains(sPackageName)
    End Function

    Friend Sub Remove(ByVal vntIndexKey As Object)
        _Collection.Remove(vntIndexKey)
    End Sub

End Class
