Imports System.IO
Imports GalvaVik.Designer

Public Class CustomconfigTests

    ' The wizards list a customization's variables from its file: each Substitution with a name
    ' becomes a CodeSubstitution (its description in the culture given, else the default one, its
    ' list items one a line); one without a name is dropped, and a variable that names no framework
    ' keeps Framework Nothing, so every framework lists it.
    <Fact>
    Public Sub CustomizationFileGivesTheVariablesTheWizardLists()
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "CustomconfigTests_" & Guid.NewGuid().ToString("N") & ".xml")
        File.WriteAllText(path,
            "<CodeCustomization><ControlName>OrdersTable</ControlName><Substitutions>" &
            "<Substitution><Name>Tbl</Name><Type>TableName</Type><Description><Item><Value>Pick a table</Value></Item></Description></Substitution>" &
            "<!-- note --><Substitution><Type>Text</Type></Substitution>" &
            "<Substitution><Name>Color</Name><Type>ListItem</Type><Framework>Net20</Framework><Items>Red" & vbCrLf & " Blue " & vbCrLf & "</Items></Substitution>" &
            "</Substitutions></CodeCustomization>")
        Try
            Dim customization As New CodeCustomization(New FileInfo(path))
            Assert.Equal(2, customization.Substitutions.Count)
            Assert.Equal("TableName", customization.GetSubstitutionType("Tbl"))
            Assert.Equal("", customization.GetSubstitutionType("Missing"))
            Dim table As CodeSubstitution = customization.GetCodeSubstitution("Tbl")
            Assert.Equal("Pick a table", table.DescriptionParam)
            Assert.Null(table.Framework)
            Assert.Equal(New String() {"Red", "Blue"}, customization.GetCodeSubstitution("Color").SpecifiedItems)
            Assert.Equal("OrdersTable", customization.GroupName)
        Finally
            File.Delete(path)
        End Try
    End Sub

End Class
