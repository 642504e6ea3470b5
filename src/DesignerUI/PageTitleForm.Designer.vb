#Region "Imports statements"

Imports BaseClasses.Utils
Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlProvider

#End Region

Namespace DesignerUI

    Partial Class PageTitleForm
        Inherits TagBinderBase

        Friend PageTitleValue As String
        Friend Components As System.ComponentModel.IContainer
        Friend WithEvents PageTitleToolTipControl As InfoIconControl
        Friend WithEvents PageTitleTextBoxControl As System.Windows.Forms.TextBox
        Friend WithEvents PageTitleLabelControl As System.Windows.Forms.Label

#Region " Windows Form Designer generated code "
        Friend WithEvents CompDefGroupBoxControl As LineEditorControl
        Friend WithEvents NoPageTitleLabelControl As System.Windows.Forms.Label
        Friend WithEvents ExplanationLabelControl As System.Windows.Forms.Label

#End Region

        Friend Sub New()
            InitializeComponent()
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso Components IsNot Nothing Then
                Components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Makes certain that there is a Title tag
        Private Function IsProperTitleTag(ByVal cchHeadTag As String) As Boolean
            If IsNothing(cchHeadTag) Then Return False
            If StringUtils.InvariantUCase(cchHeadTag).IndexOf(StringUtils.InvariantUCase("<Title")) >= 0 Then
                Return True
            Else
                Return False
            End If

        End Function

        Private Function FindProperStartEndOfHeadTag(ByVal cchHead As String) As Integer
            Dim iHeadTagFirstEndTag As Integer = -1

            If IsNothing(cchHead) Then Return iHeadTagFirstEndTag

            Dim iHead As Integer = -1

            iHead = StringUtils.InvariantUCase(cchHead).IndexOf(StringUtils.InvariantUCase("<head"))
            Dim cchSelfClosed, cchNormalClose As String
            Dim fxHead As Integer
            Dim oSelfClosedDoc As Integer
            Dim oNormalCloseDoc As Integer
            Dim hasFoundProperStart As Boolean
            fxHead = iHead
            cchSelfClosed = "/>"
            cchNormalClose = "</head>"
            oSelfClosedDoc = -1
            oNormalCloseDoc = -1
            hasFoundProperStart = False

            If iHead >= 0 Then
                oSelfClosedDoc = StringUtils.InvariantUCase(cchHead).IndexOf(StringUtils.InvariantUCase(cchSelfClosed), iHead)
                oNormalCloseDoc = StringUtils.InvariantUCase(cchHead).IndexOf(StringUtils.InvariantUCase(cchNormalClose), iHead)
            End If

            iHeadTagFirstEndTag = -1
            If oSelfClosedDoc < 0 Then
                If oNormalCloseDoc > 0 Then
                    iHeadTagFirstEndTag = oNormalCloseDoc
                End If
            ElseIf oNormalCloseDoc < 0 Then
                If oSelfClosedDoc > 0 Then
                    iHeadTagFirstEndTag = oSelfClosedDoc
                End If
            Else
                If oSelfClosedDoc < oNormalCloseDoc Then
                    iHeadTagFirstEndTag = oSelfClosedDoc
                ElseIf oNormalCloseDoc < oSelfClosedDoc Then
                    iHeadTagFirstEndTag = oNormalCloseDoc
                Else
                    iHeadTagFirstEndTag = -1
                End If
            End If

            Return iHeadTagFirstEndTag
        End Function



    End Class
End Namespace
