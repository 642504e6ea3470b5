Imports System.Xml
Imports GalvaVik.Designer

Public Class CodeCustomizationTests

    ' A Code entry of a customization file becomes the wizard's CodeFragment: Class, Type and Content
    ' fill ClassParam, TypeParam and ContentParam; a Framework attribute is taken when no Framework
    ' child is given.
    <Fact>
    Public Sub CodeNodeFillsTheFragmentTheWizardInserts()
        Dim dom As New XmlDocument()
        dom.LoadXml("<Code Framework=""Net20""><Class>Page</Class><Type>Method</Type><Content>Dim x = 1</Content></Code>")
        Dim fragment As New CodeFragment(dom.DocumentElement)
        Assert.Equal("Page", fragment.ClassParam)
        Assert.Equal("Method", fragment.TypeParam)
        Assert.Equal("Dim x = 1", fragment.ContentParam)
        Assert.Equal("Net20", fragment.Framework)
        Assert.Null(fragment.UpdatedCode)
    End Sub

End Class
