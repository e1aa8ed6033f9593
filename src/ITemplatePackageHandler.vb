''' <summary>
''' Maps a file name to a template package; MakeTemplatePackage returns Nothing for every name.
''' </summary>
Public Class ITemplatePackageHandler
    Function MakeTemplatePackage(ByVal sFileName As String) As _ITemplatePackage
        MakeTemplatePackage = Nothing
    End Function
End Class
