''' <summary> Template Package Handler, implemeting creator functions for
''' templates and packages. </summary>
Public Class TemplatePackageHandler
    Implements _ITemplatePackageHandler
    Private ReadOnly m_objPackages As New Dictionary(Of String, _ITemplatePackage)
    Private ReadOnly m_objTemplates As New Dictionary(Of String, _ITemplatePackage)

    Private Function MakeTemplatePackage(ByVal sPackageName As String) As _ITemplatePackage Implements _ITemplatePackageHandler.MakeTemplatePackage

        Dim intPack As _ITemplatePackage
        Dim intTempl As _IDataGroupTemplate
        intPack = New ExchangerPackage()
        intPack.TemplatePackageName = sPackageName
        ' A later call for a name already made replaces the earlier package in both lists.
        m_objPackages(intPack.TemplatePackageName) = intPack
        For Each intTempl In intPack.Items
            m_objTemplates(intTempl.GroupName) = intPack
        Next
        Return intPack
    End Function
End Class
