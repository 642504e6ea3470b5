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
    ''' This is a newline and a dash with no space after it, unlike the header built by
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
    ''' For example, "bad tag" becomes a CRLF followed by "- bad tag".
    ''' </summary>
    Private Function GetDefaultXMLErrorHeader(ByVal errorMsg As String) As String
        Return vbCrLf & "- " & errorMsg
    End Function

#End Region

#Region "Local Subs"


    ''' <summary>
    ''' Searches the tree recursively for a markup element whose tag matches elemType, ignoring
    ''' case, and whose NAME attribute equals attributeValue exactly.
    ''' </summary>
    Friend Shared Function ContainsNamedElement(ByVal rootElem As GalvaVik.Designer.ImlParser.IsdElement, _
                                                ByVal elemType As String, ByVal attributeValue As String) As Boolean

        ' The dispatch uses the exact runtime type name, so subclasses of these element types fall
        ' to Case Else and return False.
        Select Case rootElem.[GetType]().ToString()
            Case GetType(GalvaVik.Designer.ImlParser.IsdRootElement).ToString()
                Dim r As GalvaVik.Designer.ImlParser.IsdRootElement = CType(rootElem, GalvaVik.Designer.ImlParser.IsdRootElement)
                Dim rootElems As IList = r.GetTopLevelElements()
                Dim top As IEnumerator = rootElems.GetEnumerator()
                While top.MoveNext()
                    Dim elem As GalvaVik.Designer.ImlParser.IsdElement = CType(top.Current, GalvaVik.Designer.ImlParser.IsdElement)
                    ' Only top-level elements that are exactly IsdMarkupElement are checked. Other
                    ' kinds are skipped together with their children.
                    If elem.[GetType]() Is GetType(GalvaVik.Designer.ImlParser.IsdMarkupElement) Then
                        If StringUtils.InvariantUCase(CType(elem, GalvaVik.Designer.ImlParser.IsdMarkupElement).GetTag()) = StringUtils.InvariantUCase(elemType) AndAlso CType(elem, GalvaVik.Designer.ImlParser.IsdMarkupElement).GetAttributes()("NAME") = attributeValue Then
                            Return True
                        End If
                        ' The child list must really be an ArrayList, or CType throws
                        ' InvalidCastException.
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
                ' ToUpper here uses the current culture, while the root case uses InvariantUCase.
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

            Case Else
                Return False

        End Select

        ' This is reached when a markup element and none of its children match.
        Return False

    End Function

#End Region

End Class
End Namespace
