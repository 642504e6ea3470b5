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
            Dim cchNormalClose As String
            Dim fxHead As Integer
            Dim oSelfClosedDoc As Integer
            Dim oNormalCloseDoc As Integer
            Dim hasFoundProperStart As Boolean
            fxHead = iHead
            cchNormalClose = "</head>"
            oSelfClosedDoc = -1
            oNormalCloseDoc = -1
            hasFoundProperStart = False

            If iHead >= 0 Then
                Dim iHeadOpenTagEnd As Integer = cchHead.IndexOf(">"c, iHead)
                If iHeadOpenTagEnd > 0 AndAlso cchHead(iHeadOpenTagEnd - 1) = "/"c Then
                    oSelfClosedDoc = iHeadOpenTagEnd - 1
                End If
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

        'Required by the Windows Form Designer: creates the controls the class uses.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.PageTitleToolTipControl = New InfoIconControl()
            Me.PageTitleTextBoxControl = New System.Windows.Forms.TextBox()
            Me.PageTitleLabelControl = New System.Windows.Forms.Label()
            Me.CompDefGroupBoxControl = New LineEditorControl()
            Me.NoPageTitleLabelControl = New System.Windows.Forms.Label()
            Me.ExplanationLabelControl = New System.Windows.Forms.Label()
            Me.SuspendLayout()
            '
            'PageTitleToolTipControl
            '
            Me.PageTitleToolTipControl.Name = "PageTitleToolTipControl"
            Me.PageTitleToolTipControl.Location = New System.Drawing.Point(8, 8)
            Me.PageTitleToolTipControl.Size = New System.Drawing.Size(16, 16)
            Me.PageTitleToolTipControl.TabIndex = 0
            Me.Controls.Add(Me.PageTitleToolTipControl)
            '
            'PageTitleTextBoxControl
            '
            Me.PageTitleTextBoxControl.Name = "PageTitleTextBoxControl"
            Me.PageTitleTextBoxControl.Location = New System.Drawing.Point(8, 30)
            Me.PageTitleTextBoxControl.Size = New System.Drawing.Size(320, 20)
            Me.PageTitleTextBoxControl.TabIndex = 1
            Me.Controls.Add(Me.PageTitleTextBoxControl)
            '
            'PageTitleLabelControl
            '
            Me.PageTitleLabelControl.Name = "PageTitleLabelControl"
            Me.PageTitleLabelControl.Location = New System.Drawing.Point(8, 56)
            Me.PageTitleLabelControl.Size = New System.Drawing.Size(320, 20)
            Me.PageTitleLabelControl.TabIndex = 2
            Me.Controls.Add(Me.PageTitleLabelControl)
            '
            'CompDefGroupBoxControl
            '
            Me.CompDefGroupBoxControl.Name = "CompDefGroupBoxControl"
            Me.CompDefGroupBoxControl.Location = New System.Drawing.Point(8, 82)
            Me.CompDefGroupBoxControl.Size = New System.Drawing.Size(320, 14)
            Me.CompDefGroupBoxControl.TabIndex = 3
            Me.Controls.Add(Me.CompDefGroupBoxControl)
            '
            'NoPageTitleLabelControl
            '
            Me.NoPageTitleLabelControl.Name = "NoPageTitleLabelControl"
            Me.NoPageTitleLabelControl.Location = New System.Drawing.Point(8, 102)
            Me.NoPageTitleLabelControl.Size = New System.Drawing.Size(320, 20)
            Me.NoPageTitleLabelControl.TabIndex = 4
            Me.Controls.Add(Me.NoPageTitleLabelControl)
            '
            'ExplanationLabelControl
            '
            Me.ExplanationLabelControl.Name = "ExplanationLabelControl"
            Me.ExplanationLabelControl.Location = New System.Drawing.Point(8, 128)
            Me.ExplanationLabelControl.Size = New System.Drawing.Size(320, 20)
            Me.ExplanationLabelControl.TabIndex = 5
            Me.Controls.Add(Me.ExplanationLabelControl)
            '
            'PageTitleForm
            '
            Me.Name = "PageTitleForm"
            Me.ResumeLayout(False)
        End Sub
    End Class
End Namespace
