' Handles a layout tag of unknown type by writing an explanatory server-side comment instead of a
' control, and it reports its binding as existing.
Namespace Designer.CodeGenerator

Public Class ImlUnrecognized
    Inherits ImlComponent

    Public Sub New()
        MyBase.New()
        BaseClassType = Nothing
    End Sub


    Protected Overrides Sub RenderPrimaryTag()
        ' The message names the tag prefix and type, the Name attribute and the layout path, with
        ' line breaks inside the "<%-- --%>" markers.
        Dim strText As String = String.Format("<%--{0}Layout error: Invalid tag type: The {1}:{2} Name=""{3}"" tag is invalid.{0}Please check layout file ""{4}"".{0}--%>", vbCrLf, Me.ImlTagPrefix, Me.ImlTagType, Me.ComponentName, InstanceDefinition.GetLayoutPath())

        uiWriter.Write(strText)
    End Sub

    Public Overrides Function IsBindingExisting() As Boolean
        Return True
    End Function


End Class

End Namespace
