' Provides the base for panel wizard pages: navigation flags behind protected properties, title
' and description text, and a shortcut to the shared dialog instance. Its shared helpers pack
' names into one string joined by a fixed separator and unpack them by position. The pieces must
' therefore be read in the order they were joined: column caption first, then table, then instance
' name.
Option Strict On
Option Explicit On

Imports GalvaVik.Designer
Imports System.ComponentModel
Imports TSWizards

Namespace DesignerUI

    Partial Friend Class PanelWizardStep

        ''' <summary>
        ''' CanFinish starts True while the other navigation flags start False, so a page allows
        ''' Finish but not Back or Next until it says otherwise.
        ''' </summary>
        Friend CanGoBackFlag As Boolean = False
        Friend CanGoNextFlag As Boolean = False
        Friend CanFinishFlag As Boolean = True
        Friend IsLastStepFlag As Boolean = False
        Friend IsFirstStepFlag As Boolean = False

        Friend Sub New()
            MyBase.New()
            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call

        End Sub

#Region "Convenience Accessors"

        ''' <summary>
        ''' Every page reads the same shared dialog instance rather than holding its own reference.
        ''' </summary>
        Friend ReadOnly Property WizardDialog() As PanelWizardDialog
            Get
                Return PanelWizardDialog.Instance
            End Get
        End Property

        Protected Friend Property CanGoBack() As Boolean
            Get
                Return CanGoBackFlag
            End Get
            Set(ByVal Value As Boolean)
                CanGoBackFlag = Value
            End Set
        End Property

        Protected Friend Property CanGoNext() As Boolean
            Get
                Return CanGoNextFlag
            End Get
            Set(ByVal Value As Boolean)
                CanGoNextFlag = Value
            End Set
        End Property

        Protected Friend Property CanFinish() As Boolean
            Get
                Return CanFinishFlag
            End Get
            Set(ByVal Value As Boolean)
                CanFinishFlag = Value
            End Set
        End Property

        Protected Friend Property IsLastStep() As Boolean
            Get
                Return IsLastStepFlag
            End Get
            Set(ByVal Value As Boolean)
                IsLastStepFlag = Value
            End Set
        End Property

        Protected Friend Property IsFirstStep() As Boolean
            Get
                Return IsFirstStepFlag
            End Get
            Set(ByVal Value As Boolean)
                IsFirstStepFlag = Value
            End Set
        End Property

        Friend Property Title() As String
            Get
                Return TitleText
            End Get
            Set(ByVal Value As String)
                TitleText = Value
            End Set
        End Property
        Friend TitleText As String

        Friend Property Description() As String
            Get
                Return DescriptionText
            End Get
            Set(ByVal Value As String)
                DescriptionText = Value
            End Set
        End Property
        Friend DescriptionText As String

#End Region

        ''' <summary>
        ''' The join and split helpers below repeat this text as a literal, so the two have to stay
        ''' equal.
        ''' </summary>
        Friend Const FieldSeparator As String = "<ISD_FIELD_SEP>"

        ''' <summary>
        ''' Returns the second piece, which for a JoinTwoParts result is the table name: "Name"
        ''' joined with "Customers" gives "Customers". A name without the separator makes
        ''' SplitTwoParts throw on its second index, and the catch returns the name unchanged.
        ''' </summary>
        Friend Shared Function ReadSecondPart(ByVal name As String) As String
            Try
                Dim tableName, fieldName As String
                PanelWizardStep.SplitTwoParts(name, tableName, fieldName)
                Return fieldName
            Catch ex As Exception
                Return name
            End Try
        End Function
        ''' <summary>
        ''' Passes the ByRef arguments in the opposite order but still returns the second piece,
        ''' with the same fallback.
        ''' </summary>
        Friend Shared Function ReadSecondPartSwapped(ByVal name As String) As String
            Try
                Dim tableName, fieldName As String
                PanelWizardStep.SplitTwoParts(name, fieldName, tableName)
                Return tableName
            Catch ex As Exception
                Return name
            End Try
        End Function
        ''' <summary>
        ''' Returns the first piece, which is the column caption for a JoinTwoParts result. Without
        ''' a separator, the whole name comes back through the catch.
        ''' </summary>
        Friend Shared Function ReadFirstPart(ByVal name As String) As String
            Try
                Dim tableName, fieldName As String
                PanelWizardStep.SplitTwoParts(name, fieldName, tableName)
                Return fieldName
            Catch ex As Exception
                Return name
            End Try
        End Function

        Friend Shared Function JoinThreeParts(ByVal columnName As String, ByVal tableName As String, ByVal instanceName As String) As String
            Return String.Join("<ISD_FIELD_SEP>", New String() {columnName, tableName, instanceName})
        End Function

        ''' <summary>
        ''' Uses the column's Description as the table part when it is non-empty, otherwise its
        ''' Alias.
        ''' </summary>
        Friend Shared Function JoinEntryWithSuffix(ByVal field As ColumnInfo, ByVal instanceName As String) As String
            Dim tableName As String = field.[Alias]
            If Not field.Description Is Nothing AndAlso field.Description <> "" Then
                tableName = field.Description
            End If
            Return JoinThreeParts(field.Caption, tableName, instanceName)
        End Function

        ''' <summary>
        ''' Assigns pieces by position, so the first ByRef parameter receives the first piece, which
        ''' JoinThreeParts fills with the column caption. Fewer than three pieces throws, and
        ''' nothing here catches it.
        ''' </summary>
        Friend Shared Sub SplitThreeParts(ByVal name As String, ByRef tableName As String, ByRef columnName As String, ByRef instanceName As String)
            Dim fields() As String
            fields = Split(name, "<ISD_FIELD_SEP>")
            tableName = fields(0)
            columnName = fields(1)
            instanceName = fields(2)
        End Sub

        Friend Shared Function JoinTwoParts(ByVal columnName As String, ByVal tableName As String) As String
            Return String.Join("<ISD_FIELD_SEP>", New String() {columnName, tableName})
        End Function

        ''' <summary>
        ''' Makes the same Description-over-Alias choice as JoinEntryWithSuffix, without the
        ''' instance name.
        ''' </summary>
        Friend Shared Function JoinEntry(ByVal field As ColumnInfo) As String
            Dim tableName As String = field.[Alias]
            If Not field.Description Is Nothing AndAlso field.Description <> "" Then
                tableName = field.Description
            End If
            Return PanelWizardStep.JoinTwoParts(field.Caption, tableName)
        End Function

        ''' <summary>
        ''' Fewer than two pieces throws. Extra pieces are ignored, so a three-part string yields
        ''' its first two.
        ''' </summary>
        Friend Shared Sub SplitTwoParts(ByVal name As String, ByRef tableName As String, ByRef columnName As String)
            Dim fields() As String
            fields = Split(name, "<ISD_FIELD_SEP>")
            tableName = fields(0)
            columnName = fields(1)
        End Sub

    End Class
End Namespace
