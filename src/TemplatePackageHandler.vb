''' <summary> Template Package Handler, implemeting creator functions for
''' templates and packages. </summary>
Public Class TemplatePackageHandler
    Implements _ITemplatePackageHandler
    Private ReadOnly m_objPackages As New Dictionary(Of String, _ITemplatePackage)
    Private ReadOnly m_objTemplates As New Dictionary(Of String, _ITemplatePackage)

    Private Function MakeTemplatePackage(ByVal sPackageName As String) As _ITemplatePackage Implements _ITemplatePackageHandler.MakeTemplatePackage

        Dim objContainer As New ExchangerPackage
        Dim intPack As _ITemplatePackage
        Dim intTempl As _IDataGroupTemplate
        intPack = New ExchangerPackage()
        intPack.TemplatePackageName = "Exchanger"
        ' The package name is always "Exchanger", so a second call on the same handler throws
        ' ArgumentException for the duplicate key.
        m_objPackages.Add(intPack.TemplatePackageName, intPack)
        For Each intTempl In intPack.Items
            ' Two templates with the same GroupName also throw ArgumentException here.
            m_objTemplates.Add(intTempl.GroupName, intPack)
        Next
        Return intPack
    End Function
End Class
