' Writes an update panel's markup, optionally wrapped in AJAX UpdateProgress and UpdatePanel tags.
' WriteContent first calls GenerateAjaxTransition, which stores the on/off decision in the shared
' SmoothUpdateState read by SmoothUpdateEnabled. When that decision is on, the output of
' GenerateAspxTag is wrapped.
Imports GalvaVik.Designer
Imports GalvaVik.Designer.CodeGenerator
Imports BaseClasses.Utils
Imports BaseClasses.Utils.StringUtils
Namespace Designer.CodeGenerator
Class UpdatePanelWriter
    Inherits ControlGenerator

    Friend Shared RegisteredPanelIds As ArrayList
    ''' <summary>
    ''' Shared across instances, so after rendering it holds the decision for the last panel whose
    ''' WriteContent ran.
    ''' </summary>
    Friend Shared SmoothUpdateState As Boolean = False

    Friend Sub New()
        MyBase.New()
        ' Each new instance replaces the shared list, so ids registered before the most recent
        ' construction are lost.
        RegisteredPanelIds = New ArrayList
        m_Type = "UpdatePanel"
    End Sub

    Friend Shared Sub RegisterPanel(ByVal strFieldName As String)
        ' Before any instance exists the list is Nothing, and the id is dropped without error.
        If Not IsNothing(RegisteredPanelIds) Then
            RegisteredPanelIds.Add(strFieldName)
        End If
    End Sub

    Friend Shared ReadOnly Property SmoothUpdateEnabled() As Boolean
        Get
            Return SmoothUpdateState
        End Get
    End Property

    Private Sub GenerateAjaxTransition()
        ' Smooth update is on only when the Ajax feature is available, the control's
        ' SmoothPanelUpdate property is "true" in any letter case, and the SmoothPanelUpdate
        ' option under GeneralAppOptions/PageControls exists and reads true. An absent option
        ' leaves it off.
        If Not EditionManager.IsFeatureAvailable(EditionManager.Features.Ajax) Then
            SmoothUpdateState = False
            Return
        End If
        Dim propValue As Boolean = False
        Dim optionSetInSettings As Boolean = False
        If m_PropertyTable.IsPropertyExists("SmoothPanelUpdate", True) Then
            If m_PropertyTable.GetPropertyString("SmoothPanelUpdate", True).ToLower = "true" Then
                propValue = True
            End If
        End If

        If Not AppInfoSettings.Current.GetOptionValue("SmoothPanelUpdate", "GeneralAppOptions/PageControls") Is Nothing Then
            optionSetInSettings = AppInfoSettings.Current.GetOptionBoolean("SmoothPanelUpdate", "GeneralAppOptions/PageControls", True)
        End If

        Dim iTest As Integer
        If propValue AndAlso optionSetInSettings Then
            iTest = 1
        Else
            iTest = 0
        End If

        ' The Integer converts to Boolean: 1 gives True and 0 gives False.
        SmoothUpdateState = iTest
    End Sub

    Protected Overrides Sub WriteContent()
        GenerateAjaxTransition()
        If SmoothUpdateEnabled Then
            aspxWriter.WriteBeginTag("asp:UpdateProgress")
            aspxWriter.WriteAttribute("runat", "server")
            ' The ids come from the control id: control Panel1 gives progress id
            ' Panel1_UpdateProgress1, bound to panel Panel1.
            aspxWriter.WriteAttribute("id", m_CodeBehindWebControlID & "_UpdateProgress1")
            aspxWriter.WriteAttribute("AssociatedUpdatePanelID", m_CodeBehindWebControlID)
            aspxWriter.WriteLine(">"c)
            ' The indent changes are balanced: three increases and three decreases around the
            ' progress template, then one each around ContentTemplate, so the writer ends at its
            ' starting indent.
            aspxWriter.Indent = aspxWriter.Indent + 1
            aspxWriter.WriteBeginTag("ProgressTemplate")
            aspxWriter.WriteLine(">"c)
            aspxWriter.Indent = +aspxWriter.Indent + 1

            aspxWriter.WriteLine("<div class=""ajaxUpdatePanel"">")
            aspxWriter.WriteEndTag("div")
            aspxWriter.WriteLine()
            aspxWriter.WriteLine("<div style="" position:absolute; padding:30px;"">")
            aspxWriter.Indent = aspxWriter.Indent + 1
            aspxWriter.WriteBeginTag("img")
            aspxWriter.WriteAttribute("src", "../Images/updating.gif")
            aspxWriter.WriteAttribute("alt", "")
            aspxWriter.Write("/")
            aspxWriter.WriteLine(">"c)
            aspxWriter.Indent = aspxWriter.Indent - 1

            aspxWriter.WriteEndTag("div")
            aspxWriter.WriteLine()
            aspxWriter.Indent = +aspxWriter.Indent - 1
            aspxWriter.WriteEndTag("ProgressTemplate")
            aspxWriter.WriteLine()
            aspxWriter.Indent = +aspxWriter.Indent - 1
            aspxWriter.WriteEndTag("asp:UpdateProgress")
            aspxWriter.WriteLine()

            ' Uses Conditional update mode. GenerateAspxTag's output goes between this
            ' ContentTemplate and the closing tags written after it.
            aspxWriter.WriteLine("<asp:UpdatePanel runat=""server"" id=""" & m_CodeBehindWebControlID & """ UpdateMode=""Conditional"">")
            aspxWriter.Indent = aspxWriter.Indent + 1
            aspxWriter.WriteLine("<ContentTemplate>")
        End If
        GenerateAspxTag()
        If SmoothUpdateEnabled Then
            aspxWriter.WriteLine("</ContentTemplate>")
            aspxWriter.Indent = aspxWriter.Indent - 1
            aspxWriter.WriteLine("</asp:UpdatePanel>")
        End If
    End Sub


    ''' <summary>
    ''' Children are written through GenerateAspxTag as well.
    ''' </summary>
    Protected Overrides Sub WriteChildren()
        GenerateAspxTag()
    End Sub


End Class
End Namespace
