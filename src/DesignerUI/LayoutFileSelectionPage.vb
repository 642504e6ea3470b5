' Panel for choosing a layout file, built from a browse button, an open-file dialog, labels and a
' line control created in InitializeComponent. The shared ContainsNamedElement searches a parsed
' element tree, depth first, for a markup element with a given tag and NAME attribute. The string
' constants and GetDefaultXMLErrorHeader format layout error messages as dash-prefixed lines.
#Region "Imports directives"

Option Explicit On 

Imports BaseClasses.Utils

#End Region

Namespace DesignerUI
Partial Friend Class LayoutFileSelectionPage
    Inherits ComponentEditorPanel

    Private components As System.ComponentModel.IContainer

    Friend WithEvents InstructionsInfoTipField As InfoIconControl
    Friend WithEvents BrowseButtonField As System.Windows.Forms.Button
    Friend WithEvents LayoutFileDialogField As System.Windows.Forms.OpenFileDialog
    Friend WithEvents LayoutFileLabelField As System.Windows.Forms.Label
    Friend WithEvents LayoutGroupField As LineEditorControl
    Friend Const InvalidLayoutMessage As String = "The specified layout is not valid:"
    Friend SelectedLayoutFile As String

    Friend WithEvents LayoutFileNameLabelField As System.Windows.Forms.Label
    ''' <summary>
    ''' Each bullet starts on a new line with a dash and no following space, unlike
    ''' GetDefaultXMLErrorHeader.
    ''' </summary>
    Friend Const BulletSeparator As String = vbCrLf & "-"

    Friend Sub New()
        MyBase.New()
        Me.InitializeComponent()
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not Me.components Is Nothing Then
                Me.components.Dispose()
            End If
        End If

        MyBase.Dispose(disposing)

    End Sub

#Region "Error handling"

    ''' <summary>
    ''' Formats one error as a bullet on its own line: "Bad tag" becomes a CRLF followed by "- Bad
    ''' tag".
    ''' </summary>
    Private Function GetDefaultXMLErrorHeader(ByVal errorMsg As String) As String
        Return vbCrLf & "- " & errorMsg
    End Function

#End Region

#Region "Local Subs"


    ''' <summary>
    ''' Returns True as soon as any markup element in the tree has a tag equal to elemType, ignoring
    ''' case, and a NAME attribute equal to attributeValue; otherwise returns False.
    ''' </summary>
    Friend Shared Function ContainsNamedElement(ByVal rootElem As GalvaVik.Designer.ImlParser.IsdElement, _
                                                ByVal elemType As String, ByVal attributeValue As String) As Boolean

        ' Dispatch is on the exact runtime type name, so a subclass of either element type falls
        ' to Case Else.
        Select Case rootElem.[GetType]().ToString()
            Case GetType(GalvaVik.Designer.ImlParser.IsdRootElement).ToString()
                Dim r As GalvaVik.Designer.ImlParser.IsdRootElement = CType(rootElem, GalvaVik.Designer.ImlParser.IsdRootElement)
                Dim rootElems As IList = r.GetTopLevelElements()
                Dim top As IEnumerator = rootElems.GetEnumerator()
                While top.MoveNext()
                    Dim elem As GalvaVik.Designer.ImlParser.IsdElement = CType(top.Current, GalvaVik.Designer.ImlParser.IsdElement)
                    ' Top-level elements that are not exactly IsdMarkupElement are skipped along
                    ' with their children.
                    If elem.[GetType]() Is GetType(GalvaVik.Designer.ImlParser.IsdMarkupElement) Then
                        ' Example: elemType "field" and tag "Field" both become "FIELD", so the
                        ' element matches if its NAME attribute also equals attributeValue.
                        If StringUtils.InvariantUCase(CType(elem, GalvaVik.Designer.ImlParser.IsdMarkupElement).GetTag()) = StringUtils.InvariantUCase(elemType) AndAlso CType(elem, GalvaVik.Designer.ImlParser.IsdMarkupElement).GetAttributes()("NAME") = attributeValue Then
                            Return True
                        End If
                        ' Only immediate children are read here; deeper levels are reached by
                        ' recursion, which goes through the IsdMarkupElement case below.
                        Dim children As ArrayList = CType(CType(elem, GalvaVik.Designer.ImlParser.IsdMarkupElement).GetImmediateChildren(), ArrayList)
                        For Each childelem As GalvaVik.Designer.ImlParser.IsdElement In children
                            If childelem.[GetType]() Is GetType(GalvaVik.Designer.ImlParser.IsdMarkupElement) Then
                                Dim childresp As Boolean = ContainsNamedElement(childelem, elemType, attributeValue)
                                If childresp = True Then
                                    Return True
                                End If
                            End If
                        Next
                    End If
                End While
                Return False
            Case GetType(GalvaVik.Designer.ImlParser.IsdMarkupElement).ToString()
                Dim m As GalvaVik.Designer.ImlParser.IsdMarkupElement = CType(rootElem, GalvaVik.Designer.ImlParser.IsdMarkupElement)
                If m.GetTag().ToUpper() = elemType.ToUpper() AndAlso m.GetAttributes()("NAME") = attributeValue Then
                    Return True
                End If

                Dim children As ArrayList = CType(CType(rootElem, GalvaVik.Designer.ImlParser.IsdMarkupElement).GetImmediateChildren(), ArrayList)
                For Each childelem As GalvaVik.Designer.ImlParser.IsdElement In children
                    If childelem.[GetType]() Is GetType(GalvaVik.Designer.ImlParser.IsdMarkupElement) Then
                        Dim childresp As Boolean = ContainsNamedElement(childelem, elemType, attributeValue)
                        If childresp = True Then
                            Return True
                        End If
                    End If
                Next

            ' Any other element type yields False without searching.
            Case Else
                Return False

        End Select

        ' Reached when a markup element and all its descendants have no match.
        Return False

    End Function

#End Region

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.InstructionsInfoTipField = New InfoIconControl()
        Me.BrowseButtonField = New System.Windows.Forms.Button()
        Me.LayoutFileDialogField = New System.Windows.Forms.OpenFileDialog()
        Me.LayoutFileLabelField = New System.Windows.Forms.Label()
        Me.LayoutGroupField = New LineEditorControl()
        Me.LayoutFileNameLabelField = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'InstructionsInfoTipField
        '
        Me.InstructionsInfoTipField.Name = "InstructionsInfoTipField"
        Me.InstructionsInfoTipField.Location = New System.Drawing.Point(8, 8)
        Me.InstructionsInfoTipField.Size = New System.Drawing.Size(16, 16)
        Me.InstructionsInfoTipField.TabIndex = 0
        Me.Controls.Add(Me.InstructionsInfoTipField)
        '
        'BrowseButtonField
        '
        Me.BrowseButtonField.Name = "BrowseButtonField"
        Me.BrowseButtonField.Location = New System.Drawing.Point(8, 30)
        Me.BrowseButtonField.Size = New System.Drawing.Size(320, 24)
        Me.BrowseButtonField.TabIndex = 1
        Me.Controls.Add(Me.BrowseButtonField)
        '
        'LayoutFileLabelField
        '
        Me.LayoutFileLabelField.Name = "LayoutFileLabelField"
        Me.LayoutFileLabelField.Location = New System.Drawing.Point(8, 60)
        Me.LayoutFileLabelField.Size = New System.Drawing.Size(320, 20)
        Me.LayoutFileLabelField.TabIndex = 2
        Me.Controls.Add(Me.LayoutFileLabelField)
        '
        'LayoutGroupField
        '
        Me.LayoutGroupField.Name = "LayoutGroupField"
        Me.LayoutGroupField.Location = New System.Drawing.Point(8, 86)
        Me.LayoutGroupField.Size = New System.Drawing.Size(320, 14)
        Me.LayoutGroupField.TabIndex = 3
        Me.Controls.Add(Me.LayoutGroupField)
        '
        'LayoutFileNameLabelField
        '
        Me.LayoutFileNameLabelField.Name = "LayoutFileNameLabelField"
        Me.LayoutFileNameLabelField.Location = New System.Drawing.Point(8, 106)
        Me.LayoutFileNameLabelField.Size = New System.Drawing.Size(320, 20)
        Me.LayoutFileNameLabelField.TabIndex = 4
        Me.Controls.Add(Me.LayoutFileNameLabelField)
        '
        'LayoutFileSelectionPage
        '
        Me.Name = "LayoutFileSelectionPage"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
