Imports System.IO

Namespace Designer.CodeGenerator

    Partial Friend Class ComponentGenerator2

        ''' <summary>
        ''' Generates the files of the component that cdfPath defines, from the layout its Layout
        ''' attribute names, with the given code generator. Returns the messages of the run: each
        ''' status message as {level, text}, and the text of an error as a String.
        ''' </summary>
        Friend Shared Function GenerateCodeForComponentAndCDF(ByVal cdfPath As String, ByVal timestamp As DateTime, ByVal generator As XslCodeGenerator, ByVal reportStatus As SectionHandler, ByVal increment As BuildProgressForm.IncrementHandler) As IList
            Dim messages As New ArrayList()
            Try
                Dim definition As ComponentDefinitions.ComponentDefinition = DesignerCache.GetOrCreateComponentDefinition(cdfPath)
                Dim layoutPath As String = SharedUtils.GetApplicationPath(definition.GetSelfAttribute("Layout"), "")
                If Not File.Exists(layoutPath) Then
                    messages.Add("The layout " & layoutPath & " of " & cdfPath & " does not exist.")
                    Return messages
                End If
                ' The definition and layout the generated files are named after (InstanceDefinition).
                InstanceDefinition.CdfPath = cdfPath
                InstanceDefinition.LayoutPath = layoutPath
                ' The code-behind class: the page's name in the application's namespace.
                generator.PageClassNameValue = GeneratedFileHelper.NormalizeName(definition.GetSelfAttribute("Name"))
                XslCodeGenerator.ApplicationNamespace = DesignerContext.GetAppNamespace()
                Dim layoutElement As System.Xml.XmlElement = ComponentLoader.LoadLayoutXml(layoutPath, False)
                Dim component As ComponentCodeGenerator = CType(ComponentLoader.CreateComponent(layoutElement, definition, False), ComponentCodeGenerator)
                ' The code-behind of a user control derives from UserControl, that of a page from Page.
                generator.BaseClassNameValue = If(component.GetComponentFileType() = GeneratedFileHelper.GeneratedFileType.Page, "System.Web.UI.Page", "System.Web.UI.UserControl")
                Dim onMessage As MessageHandler = Sub(sender As Object, e As StatusMessageEventArgs) messages.Add(New Object() {e.Level, e.Message})
                Dim onIncrement As GenerationUtilities.ProgressIncrementHandler = _
                    Sub(steps As Integer)
                        If increment IsNot Nothing Then
                            For i As Integer = 1 To steps
                                increment.Invoke(BuildProgressForm.Increment.ASPX)
                            Next
                        End If
                    End Sub
                component.CreateGeneratedItems(timestamp, generator, onMessage, onIncrement)
            Catch ex As Exception
                messages.Add(ex.Message)
            End Try
            Return messages
        End Function

    End Class

End Namespace
