Imports GalvaVik.DesignerUI.Editing
Imports GalvaVik.Designer.ComponentDefinitions

Namespace Designer

Partial Public Class PageDefinition

    ''' <summary>
    ''' inputStr when no other name of the page's unique name list has it (compared upper-cased),
    ''' else baseStr followed by the first free number from index on: with ORDERS and ORDERS1
    ''' listed, ("Orders", "Orders", 1) gives Orders2. With reserveName the result is added to the
    ''' list. A page without a list, and a blank inputStr, give inputStr unchanged.
    ''' </summary>
    Public Function ResolveText(inputStr As String, baseStr As String, index As Integer, reserveName As Boolean) As String
        If uniqueNameList Is Nothing OrElse inputStr Is Nothing OrElse inputStr.Trim() = "" Then
            Return inputStr
        End If
        Dim candidate As String = inputStr
        While uniqueNameList.Contains(BaseClasses.Utils.StringUtils.InvariantUCase(candidate))
            candidate = baseStr & index.ToString()
            index += 1
        End While
        If reserveName Then
            uniqueNameList(BaseClasses.Utils.StringUtils.InvariantUCase(candidate)) = 1
        End If
        Return candidate
    End Function

    ''' <summary>
    ''' Fills the page from its component definition: Self takes the definition's own attributes,
    ''' its name reserved in the unique name list, and the version of the application; the page
    ''' has a header, footer or menu when the definition has that compositor, and a record panel
    ''' when pageInfo holds records.
    ''' </summary>
    Friend Sub CopyFrom(pageInfo As RecordSet, compDefinition As ComponentDefinition)
        If IsNothing(compDefinition) Then Exit Sub
        Self = New SelfControl()
        If compDefinition.IsSelfAttributeExisting("Description") Then Self.Description = compDefinition.GetSelfAttribute("Description")
        If compDefinition.IsSelfAttributeExisting("DisplayName") Then Self.DisplayName = compDefinition.GetSelfAttribute("DisplayName")
        If compDefinition.IsSelfAttributeExisting("GenerateDirectory") Then Self.GenerateDirectory = compDefinition.GetSelfAttribute("GenerateDirectory")
        If compDefinition.IsSelfAttributeExisting("Layout") Then Self.Layout = compDefinition.GetSelfAttribute("Layout")
        If compDefinition.IsSelfAttributeExisting("Name") Then Self.Name = ResolveText(compDefinition.GetSelfAttribute("Name"))
        If compDefinition.IsSelfAttributeExisting("Type") Then Self.Type = compDefinition.GetSelfAttribute("Type")
        Self.Version = AppInfoSettings.Current.GetOptionString("Version", Nothing, "")
        HasHeader = compDefinition.IsCompositorExisting("Header")
        HasFooter = compDefinition.IsCompositorExisting("Footer")
        HasMenu = compDefinition.IsCompositorExisting("Menu") OrElse compDefinition.IsCompositorExisting("MenuV")
        HasRecordPanel = pageInfo IsNot Nothing AndAlso pageInfo.TableCount > 0
    End Sub

End Class

''' <summary>
''' The page's own settings as its definition states them (Self): name, display name,
''' description, type, layout file, the folder it is generated into and the application version
''' it was built with. Strings start empty rather than Nothing.
''' </summary>
<Serializable(), System.Diagnostics.DebuggerStepThrough(), System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class SelfControl

    Private nameField As String = ""
    Private displayNameField As String = ""
    Private descriptionField As String = ""
    Private typeField As String = ""
    Private layoutField As String = ""
    Private generateDirectoryField As String = ""
    Private versionField As String = ""

    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set(ByVal value As String)
            Me.nameField = value
        End Set
    End Property

    Public Property DisplayName() As String
        Get
            Return Me.displayNameField
        End Get
        Set(ByVal value As String)
            Me.displayNameField = value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return Me.descriptionField
        End Get
        Set(ByVal value As String)
            Me.descriptionField = value
        End Set
    End Property

    Public Property [Type]() As String
        Get
            Return Me.typeField
        End Get
        Set(ByVal value As String)
            Me.typeField = value
        End Set
    End Property

    Public Property Layout() As String
        Get
            Return Me.layoutField
        End Get
        Set(ByVal value As String)
            Me.layoutField = value
        End Set
    End Property

    Public Property GenerateDirectory() As String
        Get
            Return Me.generateDirectoryField
        End Get
        Set(ByVal value As String)
            Me.generateDirectoryField = value
        End Set
    End Property

    Public Property Version() As String
        Get
            Return Me.versionField
        End Get
        Set(ByVal value As String)
            Me.versionField = value
        End Set
    End Property

    ''' <summary>Each value is copied only when not Nothing.</summary>
    Friend Sub CopyFrom(ByVal src As SelfControl)
        If IsNothing(src) Then Return
        If Not IsNothing(src.Name) Then Me.Name = src.Name
        If Not IsNothing(src.DisplayName) Then Me.DisplayName = src.DisplayName
        If Not IsNothing(src.Description) Then Me.Description = src.Description
        If Not IsNothing(src.Type) Then Me.Type = src.Type
        If Not IsNothing(src.Layout) Then Me.Layout = src.Layout
        If Not IsNothing(src.GenerateDirectory) Then Me.GenerateDirectory = src.GenerateDirectory
        If Not IsNothing(src.Version) Then Me.Version = src.Version
    End Sub

End Class

End Namespace
