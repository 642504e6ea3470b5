' Keeps a markup element's metadata as plain strings and flags on a tree view node, builds the
' opening-tag text for an element, and switches the node between bold and regular display. The two
' font helpers share _nodeFont: each call builds a new font from the owning TreeView's font,
' installs it, then disposes the font this node made before, so each node keeps at most one font
' of its own alive.
Option Explicit On 

Imports GalvaVik.Designer

Namespace DesignerUI

Friend Class MarkupTreeNode
    Inherits TreeNode

    Private _key As String
    Private _caption As String
    Private value_ As String
    Private _category As String
    Private _owner As String
    Private _summary As String
    Private _isModified As Boolean
    Private _nodeFont As Font

    Friend Property FieldName() As String
        Get
            Return _key
        End Get
        Set(ByVal Value As String)
            _key = Value
        End Set
    End Property
    Friend Property SecondFieldName() As String
        Get
            Return _caption
        End Get
        Set(ByVal Value As String)
            _caption = Value
        End Set
    End Property

    ''' <summary>
    ''' Any object assigned here is converted with CStr and kept as text, so reading it back gives a
    ''' String, not the object that was set.
    ''' </summary>
    Friend Property Value() As Object
        Get
            Return value_
        End Get
        Set(ByVal Value As Object)
            value_ = CStr(Value)
        End Set
    End Property

    Friend Property Category() As String
        Get
            Return _category
        End Get
        Set(ByVal Value As String)
            _category = Value
        End Set
    End Property

    Friend Property Owner() As String
        Get
            Return _owner
        End Get
        Set(ByVal Value As String)
            _owner = Value
        End Set
    End Property

    Friend Property Summary() As String
        Get
            Return _summary
        End Get
        Set(ByVal Value As String)
            _summary = Value
        End Set
    End Property


    Friend Property IsDataField() As Boolean
        Get
            Return _isModified
        End Get
        Set(ByVal Value As Boolean)
            _isModified = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds only the opening tag: the prefixed name, then each attribute as key="value" with
    ''' every backslash doubled, each followed by a space. For example, prefixed name p:img with
    ''' attribute src=C:\a and no children gives &lt;p:img src="C:\\a" /&gt;; with any immediate
    ''' child it ends in &gt; instead, and no closing tag is added.
    ''' </summary>
    Friend Function IsModified(ByVal node As ImlParser.IsdMarkupElement) As String
        Dim de As DictionaryEntry
        Dim markup As String
        markup = "<"
        markup &= node.GetPrefixedName() & " "

        Dim enumer As IDictionaryEnumerator = node.GetAttributes().GetEnumerator
        While enumer.MoveNext
            de = enumer.Current

            '  Adds a second backslash to each backslash.
            markup &= de.Key & "=""" & CStr(de.Value).Replace("\", "\\") & """" & " "
        End While

        '  add close bracket
        If node.GetImmediateChildren().Count > 0 Then
            markup &= ">"
        Else
            markup &= "/>"
        End If

        Return markup
    End Function


    '**********************************************************************************************
    Friend Sub ApplyBoldFont()
        '  makes the node bold in the tree view
        SetOwnedNodeFont(New Font(TreeView.Font, FontStyle.Bold))
    End Sub
    '**********************************************************************************************
    Friend Sub ApplyRegularFont()
        '  makes the node regular in the tree view
        SetOwnedNodeFont(New Font(TreeView.Font, FontStyle.Regular))
    End Sub

    ''' <summary>
    ''' The node must already belong to a TreeView, because both callers build the new font from
    ''' TreeView.Font.
    ''' </summary>
    Private Sub SetOwnedNodeFont(ByVal newFont As Font)
        '  assigns a font created by this node and disposes the one it created before
        Dim oldFont As Font = _nodeFont
        _nodeFont = newFont
        NodeFont = newFont
        ' The old font is disposed only after NodeFont points at the new one, so the tree never
        ' draws with a disposed font; a font set through NodeFont directly is not tracked in
        ' _nodeFont and is not disposed here.
        If oldFont IsNot Nothing Then oldFont.Dispose()
    End Sub

End Class

End Namespace
