Imports System.IO
Imports System.Xml
Imports System.Xml.Xsl

Namespace Designer.CodeGenerator

    Partial Friend Class XslCodeGenerator

        ''' <summary>
        ''' Runs a code template over the component definition and returns the text it writes. The
        ''' template gets the mode (gMode), the class and base class names and the application
        ''' namespace, and the code functions under XSLTCodeGenFunctions.NamespaceUri.
        ''' </summary>
        Friend Function TransformComponent(ByVal transform As XslCompiledTransform, ByVal mode As String, ByVal component As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition) As String
            If TransformArguments Is Nothing Then TransformArguments = New XsltArgumentList
            SetTransformParam("gMode", mode)
            If PageClassNameValue IsNot Nothing Then SetTransformParam("gClassName", PageClassNameValue)
            If BaseClassNameValue IsNot Nothing Then SetTransformParam("gBaseClass", BaseClassNameValue)
            If ApplicationNamespace IsNot Nothing Then SetTransformParam("gNamespace", ApplicationNamespace)
            If TransformArguments.GetExtensionObject(XSLTCodeGenFunctions.NamespaceUri) Is Nothing Then
                If CodeFunctionsValue Is Nothing Then CodeFunctionsValue = New XSLTCodeGenFunctions
                TransformArguments.AddExtensionObject(XSLTCodeGenFunctions.NamespaceUri, CodeFunctionsValue)
            End If
            Using input As New XmlNodeReader(component.ToXmlDocument())
                Using output As New StringWriter
                    transform.Transform(input, TransformArguments, output)
                    Return output.ToString()
                End Using
            End Using
        End Function

        Private Sub SetTransformParam(ByVal name As String, ByVal value As String)
            TransformArguments.RemoveParam(name, "")
            TransformArguments.AddParam(name, "", value)
        End Sub

    End Class

End Namespace
