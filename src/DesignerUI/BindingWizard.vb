Imports System.IO
Imports System.Text.RegularExpressions
Imports GalvaVik.Designer
Imports GalvaVik.Designer.ComponentDefinitions
Imports GalvaVik.Designer.ComponentDefinitions.ComponentDefinitionTypes

Namespace DesignerUI

    ''' <summary>
    ''' The dialog that binds the components of one layout file (Tools > Page Properties): its tree
    ''' lists the layout's tags (BinderTreeNode), the binder panes beside it show the bindings, OK
    ''' writes them and Cancel drops them; the open dialog is reachable as BindingWizard.Instance.
    ''' </summary>
    Public Class BindingWizard
        Inherits System.Windows.Forms.Form

        ''' <summary>The tab the dialog opens on.</summary>
        Public Enum StartingTab
            Styles
        End Enum

        Public Enum BindingMode
            DefaultMode
        End Enum

        Private Shared _instance As BindingWizard

        ''' <summary>Raised when the dialog is about to close, so that the panes save what they show.</summary>
        Public Event BinderExiting(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        ''' <summary>Raised when a pane changed the component's bindings (sender is that pane).</summary>
        Public Event EventsChanged(ByVal sender As Object, ByVal e As BinderTreeNodeArgs)
        Public Event NodeBound(ByVal sender As Object, ByVal e As BinderTreeNodeArgs)
        Public Event NodeUnBound(ByVal sender As Object, ByVal e As BinderTreeNodeArgs)

        ''' <summary>Whether the bindings (the component definition file) have unsaved changes.</summary>
        Public CbfIsDirty As Boolean

        Private _componentBinding As ComponentDefinition

        Friend WithEvents treeBinderMain As System.Windows.Forms.TreeView
        Friend WithEvents cmdOK As System.Windows.Forms.Button
        Friend WithEvents cmdCancel As System.Windows.Forms.Button
        Private ReadOnly _panes As New ArrayList
        Private ReadOnly _fullLayoutPath As String
        Private _filling As Boolean

        ''' <summary>
        ''' The properties dialog of a layout: its tree lists the page and the GEN tags of the layout
        ''' (layoutHtml, else the layout file), the panes beside it show the bindings (a copy of
        ''' binding, else the layout's component definition file), and OK writes them.
        ''' </summary>
        Public Sub New(ByVal fullLayoutPath As String, Optional ByVal binding As ComponentDefinition = Nothing, Optional ByVal layoutHtml As String = Nothing)
            MyBase.New()
            _fullLayoutPath = fullLayoutPath
            If Not IsNothing(binding) Then _componentBinding = binding.Clone()
            _instance = Me

            Dim pageName As String = ComponentBinding.GetSelfAttribute("Name")
            If pageName = "" Then pageName = Path.GetFileNameWithoutExtension(fullLayoutPath)
            Me.Text = "Page Properties - " & pageName
            Me.StartPosition = FormStartPosition.CenterParent
            Me.ShowInTaskbar = False
            Me.MinimizeBox = False
            Me.ClientSize = New System.Drawing.Size(880, 470)

            Dim treePanel As New Panel With {.Dock = DockStyle.Left, .Width = 260}
            Me.treeBinderMain = New System.Windows.Forms.TreeView
            Me.treeBinderMain.Dock = DockStyle.Fill
            Me.treeBinderMain.HideSelection = False
            Me.treeBinderMain.CheckBoxes = True
            treePanel.Controls.Add(Me.treeBinderMain)
            treePanel.Controls.Add(New Label With {.Dock = DockStyle.Top, .Height = 36, .Text = "Components of the page (check a component to bind it):"})

            Dim buttonPanel As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 40, .FlowDirection = FlowDirection.RightToLeft, .Padding = New Padding(6)}
            Me.cmdOK = New Button With {.Text = "OK", .Size = New System.Drawing.Size(88, 26)}
            Me.cmdCancel = New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Size = New System.Drawing.Size(88, 26)}
            buttonPanel.Controls.Add(Me.cmdCancel)
            buttonPanel.Controls.Add(Me.cmdOK)
            Me.CancelButton = Me.cmdCancel

            ' The panes read the open binder (Instance) when they are made.
            Dim events As New EventBinder With {.Dock = DockStyle.Fill}
            _panes.Add(events)

            Me.Controls.Add(events)
            Me.Controls.Add(New Splitter With {.Dock = DockStyle.Left})
            Me.Controls.Add(treePanel)
            Me.Controls.Add(buttonPanel)

            If IsNothing(layoutHtml) AndAlso File.Exists(fullLayoutPath) Then layoutHtml = File.ReadAllText(fullLayoutPath)
            FillTree(pageName, layoutHtml)
        End Sub

        ' The page is the root; each GEN tag with a NAME is a node under the tag that holds it,
        ' checked when the bindings have a compositor of its name.
        Private Sub FillTree(ByVal pageName As String, ByVal layoutHtml As String)
            _filling = True
            Dim root As New BinderTreeNode(pageName, "PAGE")
            root.Checked = True
            treeBinderMain.Nodes.Add(root)
            Dim open As New Stack
            open.Push(root)
            For Each tag As Match In Regex.Matches(If(layoutHtml, ""), "<(/?)GEN:(\w+)([^>]*)>", RegexOptions.IgnoreCase)
                Dim tagType As String = tag.Groups(2).Value.ToUpperInvariant()
                If tag.Groups(1).Value = "/" Then
                    ' An end tag closes its start tag and what was left open inside it.
                    For Each node As BinderTreeNode In open.ToArray()
                        If node.TagType = tagType AndAlso Not node Is root Then
                            Do Until open.Pop() Is node
                            Loop
                            Exit For
                        End If
                    Next
                    Continue For
                End If
                Dim name As Match = Regex.Match(tag.Groups(3).Value, "NAME\s*=\s*[""']?([^""'\s/>]+)", RegexOptions.IgnoreCase)
                If Not name.Success Then Continue For
                Dim child As New BinderTreeNode(name.Groups(1).Value, tagType)
                child.Checked = ComponentBinding.IsCompositorExisting(child.Text)
                CType(open.Peek(), TreeNode).Nodes.Add(child)
                If Not tag.Groups(3).Value.TrimEnd().EndsWith("/") Then open.Push(child)
            Next
            root.ExpandAll()
            treeBinderMain.SelectedNode = root
            _filling = False
        End Sub

        ''' <summary>
        ''' Checking a tag binds it (the bindings get a compositor of its name; the PageHeader and
        ''' PageFooter places get the application's header and footer), unchecking unbinds it; the
        ''' page itself stays bound.
        ''' </summary>
        Private Sub treeBinderMain_AfterCheck(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles treeBinderMain.AfterCheck
            If _filling Then Return
            If IsNothing(e.Node.Parent) Then
                If Not e.Node.Checked Then e.Node.Checked = True
                Return
            End If
            Dim args As New BinderTreeNodeArgs(e.Node)
            If e.Node.Checked Then
                If ComponentBinding.IsCompositorExisting(e.Node.Text) Then Return
                Select Case e.Node.Text
                    Case "PageHeader"
                        CompositorHelper.CreateHeaderCompositor(e.Node.Text, PageDesignerHelpers.HeaderHtmlPath, Nothing, False, ComponentBinding)
                    Case "PageFooter"
                        CompositorHelper.CreateFooterCompositor(e.Node.Text, PageDesignerHelpers.FooterHtmlPath, Nothing, False, ComponentBinding)
                    Case Else
                        ComponentBinding.AddCompositor(e.Node.Text, New ComponentAttributeGroup(e.Node.Text, Nothing))
                End Select
                CbfIsDirty = True
                RaiseEvent NodeBound(Me, args)
            Else
                If Not ComponentBinding.IsCompositorExisting(e.Node.Text) Then Return
                ComponentBinding.RemoveCompositor(e.Node.Text)
                CbfIsDirty = True
                RaiseEvent NodeUnBound(Me, args)
            End If
        End Sub

        ''' <summary>Choosing another component shows the panes again: they save, then load for it.</summary>
        Private Sub treeBinderMain_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles treeBinderMain.AfterSelect
            If _filling OrElse Not Me.Visible Then Return
            For Each pane As BaseBinderPane In _panes
                pane.Visible = False
                pane.Visible = True
            Next
        End Sub

        ''' <summary>OK: the panes save what they show, and changed bindings are written to the layout's component definition file.</summary>
        Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
            For Each pane As BaseBinderPane In _panes
                pane.SaveBindings()
            Next
            If CbfIsDirty Then
                Dim cbfPath As String = FileManager.GetCBFFilePath(_fullLayoutPath)
                ComponentBinding.PrintToFile(cbfPath)
                CacheUtils.RemoveComponentDefinition(cbfPath)
            End If
            Me.DialogResult = DialogResult.OK
        End Sub

        ''' <summary>The dialog now open, or Nothing once it is closed.</summary>
        Public Shared ReadOnly Property Instance() As BindingWizard
            Get
                Return _instance
            End Get
        End Property

        ''' <summary>The full path of the layout file being bound.</summary>
        Public ReadOnly Property FullLayoutPath() As String
            Get
                Return _fullLayoutPath
            End Get
        End Property

        ''' <summary>The component definition (bindings) of the layout, read once and shared by the panes.</summary>
        Public ReadOnly Property ComponentBinding() As ComponentDefinition
            Get
                If IsNothing(_componentBinding) Then _componentBinding = PagePropertiesPageUtils.GetComponentDefinition(_fullLayoutPath)
                Return _componentBinding
            End Get
        End Property

        ''' <summary>Tells the panes that the component's bindings changed.</summary>
        Public Sub OnComponentPassthroughAttributesChanged(ByVal sender As Object, ByVal e As BinderTreeNodeArgs)
            RaiseEvent EventsChanged(sender, e)
        End Sub

        ''' <summary>The panes are shown (and so load their bindings) as the dialog opens.</summary>
        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            For Each pane As BaseBinderPane In _panes
                pane.Visible = True
            Next
        End Sub

        Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
            RaiseEvent BinderExiting(Me, e)
            MyBase.OnFormClosing(e)
        End Sub

        Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
            If _instance Is Me Then _instance = Nothing
            MyBase.OnFormClosed(e)
        End Sub

        ''' <summary>
        ''' A layout file name (without folder and extension) must be a name the generated code can use:
        ''' a letter or underscore first, then only letters, digits and underscores, and no reserved word.
        ''' </summary>
        Public Shared Function LayoutNameIsValid(ByVal layoutPath As String) As Boolean
            If String.IsNullOrEmpty(layoutPath) Then Return False
            Dim name As String = Path.GetFileNameWithoutExtension(layoutPath.Replace("/", "\").Substring(layoutPath.Replace("/", "\").LastIndexOf("\") + 1))
            If name.Length = 0 OrElse Not (Char.IsLetter(name(0)) OrElse name(0) = "_"c) Then Return False
            For Each c As Char In name
                If Not (Char.IsLetterOrDigit(c) OrElse c = "_"c) Then Return False
            Next
            Return Not Designer.ReservedWords.Instance.IsReserved(name)
        End Function

    End Class

    ''' <summary>
    ''' A node of the binding wizard's tree: one tag of the layout, with its tag type (TABLE, ITEMTEMPLATE …).
    ''' </summary>
    Public Class BinderTreeNode
        Inherits System.Windows.Forms.TreeNode

        Private ReadOnly _tagType As String

        Public Sub New(ByVal text As String, ByVal tagType As String)
            MyBase.New(text)
            _tagType = tagType
        End Sub

        Public ReadOnly Property TagType() As String
            Get
                Return _tagType
            End Get
        End Property

    End Class

End Namespace
