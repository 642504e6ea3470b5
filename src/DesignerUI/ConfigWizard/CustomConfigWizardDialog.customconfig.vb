Imports GalvaVik.Designer
Imports GalvaVik.Designer.ComponentDefinitions

Namespace DesignerUI.ConfigWizard

Partial Friend Class CustomConfigWizardDialog

    ''' <summary>The code file the customization's code goes into (the steps set it on leaving).</summary>
    Friend SafeClassPathText As String = ""
    ''' <summary>The record or table control the wizard was opened on, "" when none.</summary>
    Friend RecordControlNameText As String = ""
    ''' <summary>The page file whose controls the steps offer; Nothing when none is set.</summary>
    Friend HtmlFilePathText As String
    ''' <summary>The explorer node of the code file FindPagePropertiesSourcePageText found last.</summary>
    Friend TreeNodeToSelectValue As TypedTreeNode

    Friend ReadOnly Property CurrentWizard() As CustomConfigWizard
        Get
            Return WizardInstance
        End Get
    End Property

    ''' <summary>The customization the wizard configures (the one AppInfo holds).</summary>
    Friend Property CustomConfig() As CodeCustomization
        Get
            Return AppInfoValue
        End Get
        Set(ByVal value As CodeCustomization)
            AppInfoValue = value
        End Set
    End Property

    ''' <summary>The page definition the configured control lives in (the one Definition holds).</summary>
    Friend Property ComponentDefinition() As ComponentDefinition
        Get
            Return DefinitionValue
        End Get
        Set(ByVal value As ComponentDefinition)
            DefinitionValue = value
        End Set
    End Property

    ''' <summary>The control the wizard configures (the name ConfigName holds).</summary>
    Friend Property ControlName() As String
        Get
            Return ConfigNameValue
        End Get
        Set(ByVal value As String)
            ConfigNameValue = value
        End Set
    End Property

    Friend Property RecordControlName() As String
        Get
            Return RecordControlNameText
        End Get
        Set(ByVal value As String)
            RecordControlNameText = value
        End Set
    End Property

    Friend Property SafeClassPath() As String
        Get
            Return SafeClassPathText
        End Get
        Set(ByVal value As String)
            SafeClassPathText = value
        End Set
    End Property

    ''' <summary>The page file set here, else the file of the page editor the wizard works on.</summary>
    Friend Property HtmlFilePath() As String
        Get
            If HtmlFilePathText Is Nothing AndAlso Not CurrentWizard Is Nothing AndAlso Not CurrentWizard.HTMLEditor Is Nothing Then
                Return CurrentWizard.HTMLEditor.FullFilePath
            End If
            Return HtmlFilePathText
        End Get
        Set(ByVal value As String)
            HtmlFilePathText = value
        End Set
    End Property

    Friend Property TreeNodeToSelect() As TypedTreeNode
        Get
            Return TreeNodeToSelectValue
        End Get
        Set(ByVal value As TypedTreeNode)
            TreeNodeToSelectValue = value
        End Set
    End Property

End Class

End Namespace
