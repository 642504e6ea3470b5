' Hands out IML components by passing the layout element and component definition to
' ImlComponentFactory; the write-mode flag leaves the result unchanged.
Imports GalvaVik.Designer.ComponentDefinitions
Imports System.Xml

Namespace Designer.CodeGenerator


    Public Class ImlComponentCache

		Public Shared Function GetImlComponent(ByVal layoutElement As XmlElement, ByVal compDefinition As ComponentDefinition, ByVal inWriteMode As Boolean) As ImlComponent
			If Not inWriteMode Then
			End If

			Return ImlComponentFactory.GetImlComponent(layoutElement, compDefinition)
		End Function


    End Class

End Namespace
