Option Strict On
Option Explicit On
Imports BaseClasses
Imports BaseClasses.Utils
Imports BaseClasses.Web.UI
Imports BaseClasses.Web.UI.WebControls


Namespace Designer.CodeGenerator
    Friend Class TabContainerRenderer
        Inherits ControlGenerator
        ''' <summary>
        ''' Renders the panel, wrapping it in a tab container when the panel layout is tabbed.
        ''' </summary>
        ''' <param name="writer"></param>
        Friend Overrides Sub Render(ByVal writer As BaseClasses.Web.AspxTextWriter)
            ' The writer is stored before PrepareOutput because the render helpers write through
            ' this field.
            AspxTextWriter = writer
            PrepareOutput()

            If Not IsContainedInPanel() Then
                RenderSeparatorAndLabel()
            Else
                RenderSeparatorAndLabel()
                ' This is an exact, case-sensitive match on the component name.
                If Me.ComponentName = "SEARCHFILTER" Then
                    RenderCategoryDisplay()
                End If
            End If

            RenderAccessPermissions()

        End Sub

        Friend Sub New()
            Me.OutputPath = "TabContainer"
        End Sub

        Protected Overrides Sub RenderSeparatorAndLabel()

            ' if tab container feature is not enabled, then generated aspx code same as Panel
            If (Not EditionManager.IsFeatureAvailable(EditionManager.Features.TabContainers) _
                        OrElse IsNothing(Me.ControlBean)) Then

                RenderPanelContents()

            Else
                Dim currentLayout As String = "Stacked" ' default value is stacked because all non-tabbed panels in old app were Stacked.
                If ControlBean.IsPropertyExists("PanelLayout", True) Then
                    currentLayout = ControlBean.GetPropertyString("PanelLayout", True)
                End If
                ' The layout is upper-cased first, so any casing of "Tabbed" selects the tab
                ' container.
                If StringUtils.InvariantUCase(currentLayout).Equals("TABBED") Then
                    ' for a TABBED panel, we need to generate on aspx file a tag like :
                    ' "<asp:TabContainer ID="xyz" ></asp:TabContainer>"
                    RenderID(ComponentId)
                    ' The tag name comes from OutputPath, which the constructor sets, so this
                    ' emits asp:TabContainer; changing OutputPath changes the emitted tag.
                    AspxTextWriter.RenderBeginTag("asp:" + Me.OutputPath, True)

                End If

                RenderPanelContents()

                Me.AspxTextWriter.Indent -= 1

                ' This test must match the one above so that an end tag is written only when a
                ' begin tag was.
                If StringUtils.InvariantUCase(currentLayout).Equals("TABBED") Then
                    AspxTextWriter.RenderEndTag(True)
                End If
            End If

        End Sub


    End Class
End Namespace ' END Namespace
