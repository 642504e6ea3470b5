Imports GalvaVik.Designer
Imports GalvaVik.Designer.ComponentDefinitions

Namespace DesignerUI

    ''' <summary>
    ''' Helpers of the page properties page and its layout editor: the state of the page shown in the
    ''' preview, the component definition (bindings) of a layout, tag previews and error reports.
    ''' </summary>
    Public NotInheritable Class PagePropertiesPageUtils

        Private Sub New()
        End Sub

        ''' <summary>The HTML of the page shown in the editor.</summary>
        Public Shared _HTMLContent As String = ""
        Public Shared _currentHTMLPath As String = ""
        Public Shared _currentURL As String = ""
        Public Shared _isPreviewMode As Boolean
        Public Shared _isVertical As Boolean
        Public Shared _highlightMenu As Boolean

        ''' <summary>The component definition (bindings file beside the layout) of a layout file.</summary>
        Public Shared Function GetComponentDefinition(ByVal layoutPath As String) As ComponentDefinition
            Return New ComponentDefinition(FileManager.GetCBFFilePath(layoutPath))
        End Function

        ''' <summary>The compositor of that name in the component definition; Nothing when there is no definition.</summary>
        Public Shared Function GetCompositor(ByVal definition As ComponentDefinition, ByVal name As String) As ComponentAttributeGroup
            If IsNothing(definition) Then Return Nothing
            Return definition.GetCompositor(name)
        End Function

        ''' <summary>
        ''' Removes from the buffer every block that runs from startTag through endTag, ignoring case;
        ''' a block without its end tag runs to the end of the buffer.
        ''' </summary>
        Public Shared Sub RemoveAllBlocks(ByRef buffer As String, ByVal startTag As String, ByVal endTag As String)
            If String.IsNullOrEmpty(buffer) Then Return
            Dim start As Integer = buffer.IndexOf(startTag, StringComparison.OrdinalIgnoreCase)
            While start >= 0
                Dim finish As Integer = buffer.IndexOf(endTag, start + startTag.Length, StringComparison.OrdinalIgnoreCase)
                If finish < 0 Then
                    buffer = buffer.Substring(0, start)
                Else
                    buffer = buffer.Remove(start, finish + endTag.Length - start)
                End If
                start = buffer.IndexOf(startTag, start, StringComparison.OrdinalIgnoreCase)
            End While
        End Sub

        ''' <summary>
        ''' The preview of a control's tag: its name in a span that carries the runtime id and, outside
        ''' preview mode, the hover style.
        ''' </summary>
        Public Shared Function PreviewTag(ByVal compositor As ComponentAttributeGroup, ByVal rawName As String, ByVal hoverStyle As String, _
                ByVal htmlContent As String, ByVal tagHTML As String, ByVal prefix As String, ByVal path As String, _
                ByVal isInsideRepeater As Boolean, ByVal isInsideTable As Boolean, ByVal suffix As String, ByVal runtimeId As String, _
                ByVal definition As ComponentDefinition) As String
            Dim style As String = ""
            If Not _isPreviewMode AndAlso Not String.IsNullOrEmpty(hoverStyle) Then style = " style=""" & hoverStyle & """"
            Return "<span id=""" & runtimeId & """" & style & ">" & prefix & System.Net.WebUtility.HtmlEncode(rawName) & suffix & "</span>"
        End Function

        ''' <summary>Logs the error and tells the user of it.</summary>
        Public Shared Sub HandleException(ByVal ex As Exception)
            BaseClasses.Utils.MiscUtils.LogApplicationEvent(ex.ToString(), EventLogEntryType.Error)
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Sub

    End Class

End Namespace
