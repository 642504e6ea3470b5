' Declares the callback signature that carries every wizard choice to the application-processing
' step, plus two holder classes that keep column lists in separate ArrayLists, each with an enum
' naming its kinds.
Option Strict On
Option Explicit On

Imports System.Management
Imports System.Threading

Namespace Designer
Partial Friend Class WizardHelpers

    ''' <summary>
    ''' Matches ExecuteAndSignal parameter for parameter, so ApplyDelegate can bind it. done is
    ''' ByRef, and aiSettings is required here although it is optional on the target method.
    ''' </summary>
    Public Delegate Sub WizardRunCallback(ByVal isEditMode As Boolean, ByVal appShortName As String, ByVal appNameSpace As String, ByVal appDir As String, ByVal appVirtualDir As String, ByVal appCodeLang As CodeLanguage, ByVal appTheme As String, ByVal formatting As String, ByVal messages As String, ByVal isRightToLeftLanguage As Boolean, ByVal frameworkVersion As DesignerSettings.WhichFrameworkVersion, ByVal compiler As DesignerSettings.WhichCompilerValue, ByVal generateStoredProcedures As Boolean, ByVal multiLingual As Boolean, ByVal selectedLanguages As ArrayList, ByRef done As AutoResetEvent, ByVal aiSettings As AppInfoSettings)

    ''' <summary>
    ''' Each list starts with capacity 2. Each property returns the field's own ArrayList, so
    ''' callers add to and clear the shared instance in place; the fields are also Friend.
    ''' </summary>
    Public Class ColumnInfoCollection
        Friend _primaryColumns As New ArrayList(2)
        Friend _regularColumns As New ArrayList(2)
        Friend _foreignKeyColumns As New ArrayList(2)

        Friend ReadOnly Property PrimaryColumnList() As ArrayList
            Get
                Return _primaryColumns
            End Get
        End Property

        Friend ReadOnly Property RegularColumnList() As ArrayList
            Get
                Return _regularColumns
            End Get
        End Property

        Friend ReadOnly Property ForeignKeyColumnList() As ArrayList
            Get
                Return _foreignKeyColumns
            End Get
        End Property

        ''' <summary>
        ''' Values are fixed explicitly from 0 to 5, so reordering the members does not change their
        ''' numbers.
        ''' </summary>
        Public Enum FilterColumnInfoType As Integer
            None = 0
            Primary = 1
            Regular = 2
            IndexNonPrimary = 3
            FK = 4
            IndexedFK = 5
        End Enum
    End Class

    ''' <summary>
    ''' Same pattern as ColumnInfoCollection, with two lists and an enum numbered 0 to 2.
    ''' </summary>
    Public Class SearchColumnCollection
        Friend _indexColumns As New ArrayList(2)
        Friend _normalColumns As New ArrayList(2)

        Friend ReadOnly Property IndexColumnList() As ArrayList
            Get
                Return _indexColumns
            End Get
        End Property

        Friend ReadOnly Property NormalColumnList() As ArrayList
            Get
                Return _normalColumns
            End Get
        End Property

        Public Enum SearchColumnInfoType As Integer
            None = 0
            Index = 1
            Normal = 2
        End Enum
    End Class

End Class
End Namespace
