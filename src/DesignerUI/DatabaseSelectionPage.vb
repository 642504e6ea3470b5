' Wizard step that turns the selected data sources into table entries and keeps lists of pending
' changes, added, existing and designer items. BuildTableEntries gets a connection per source from
' the owning AppWizard. The reset delegates clear change lists and then signal an AutoResetEvent,
' so a waiting caller resumes only after the clearing is done. The Get methods return copies of
' the lists.
Imports System.Threading
Imports GalvaVik.Designer
Imports GalvaVik.Designer.Schema

Namespace DesignerUI

Partial Friend Class DatabaseSelectionPage
    Inherits WizardStep

    Friend Components As System.ComponentModel.IContainer

    Friend WithEvents BulbPictureBoxField As System.Windows.Forms.PictureBox

    Friend WithEvents InfoTip1 As InfoIconControl

    Friend WithEvents UserDatabaseTableSelectorField As TableSelectionPanel2

    Friend DatabaseConnections As BaseClasses.Configuration.DatabaseConnection()
    Friend PendingTables As ArrayList
    Friend PendingChanges As New ArrayList()
    Friend AddedItems As New ArrayList()
    Friend ExistingItems As New ArrayList()
    Friend DesignerItems As New List(Of ButtonActionCatalog)()

    'CONSTRUCTOR
    Friend Sub New(ByVal isEditMode As Boolean)
        ' InitAllObj must run before IsEditMode is set and before InitLocals.
        MyBase.New()

        InitAllObj()

        Me.IsEditMode = isEditMode

        InitLocals()

    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not Me.Components Is Nothing Then
                Me.Components.Dispose()
            End If
        End If

        MyBase.Dispose(disposing)

    End Sub

    Protected Overrides Sub OnActivated()
    End Sub

    ''' <summary>
    ''' Builds one TableEntry per selected source, in GetDatabaseEntries order; no selection gives
    ''' an empty list.
    ''' </summary>
    Friend Function BuildTableEntries() As ArrayList

        Dim db As AppWizard

        Dim rst As New ArrayList(25)

        ' CType throws InvalidCastException if the owning wizard is not an AppWizard.
        db = CType(Me.Wizard, AppWizard)

        Dim dbTableStruct As BaseClasses.Configuration.DatabaseConnection
        For Each selectedDatabase As Designer.ColumnInfo In GetDatabaseEntries()
            dbTableStruct = Nothing
            ' The wizard's DefaultConnection must return a connection. If it returns Nothing, the
            ' next line throws NullReferenceException.
            dbTableStruct = db.DefaultConnection(selectedDatabase.DisplayName, selectedDatabase.Caption)
            ' The connection's DatabaseName is overwritten with the source's Caption after the
            ' connection is built.
            dbTableStruct.DatabaseName = selectedDatabase.Caption
            ' The entry is keyed by the source's Alias; the third argument is always False here.
            Dim table_Structure As New TableEntry(selectedDatabase.[Alias], dbTableStruct, False)
            rst.Add(table_Structure)
        Next

        Return rst

    End Function  'BuildTableEntries

    Friend Function GetDatabaseEntries() As Designer.ColumnInfo()
        Return GetSelectedDatasources(True)
    End Function

    ''' <summary>
    ''' Only Enter is consumed; for other keys Handled is left unchanged.
    ''' </summary>
    Friend Sub HandleEnterKey(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            OnNext()
            e.Handled = True
        End If
    End Sub

    Friend ReadOnly Property ResetAllCallback() As ResetAllHandler
        Get
            Return New ResetAllHandler(AddressOf ResetAll)
        End Get
    End Property

    ''' <summary>
    ''' Clears both PendingChanges and AddedItems, while ExistingItems and DesignerItems are kept;
    ''' done is signalled last, after the lists are empty.
    ''' </summary>
    Private Sub ResetAll(ByRef done As AutoResetEvent)
        PendingChanges.Clear()
        AddedItems.Clear()
        done.Set()
    End Sub

    Friend ReadOnly Property ResetListCallback() As ResetListHandler
        Get
            Return New ResetListHandler(AddressOf ResetList)
        End Get
    End Property

    ''' <summary>
    ''' Unlike ResetAll, leaves AddedItems untouched.
    ''' </summary>
    Private Sub ResetList(ByRef done As AutoResetEvent)
        PendingChanges.Clear()
        done.Set()
    End Sub

    ''' <summary>
    ''' New ArrayList(collection) copies the element references, so the list is separate but the
    ''' items are shared.
    ''' </summary>
    Friend Function GetAddedItems() As ArrayList
        Dim items As New ArrayList(AddedItems)
        Return items
    End Function

    Friend Function GetExistingItems() As ArrayList
        Dim items As New ArrayList(ExistingItems)
        Return items
    End Function

    Friend Function GetExistingItemsCopy() As ArrayList
        Dim items As New ArrayList(ExistingItems)
        Return items
    End Function

    ''' <summary>
    ''' ToArray takes a snapshot; later changes to DesignerItems do not show in the returned array.
    ''' </summary>
    Friend Function GetDesignerItems() As ButtonActionCatalog()
        Dim items As ButtonActionCatalog() = DesignerItems.ToArray()
        Return items
    End Function

    Public Delegate Sub ResetAllHandler(ByRef done As AutoResetEvent)
    Public Delegate Sub ResetListHandler(ByRef done As AutoResetEvent)

End Class
End Namespace
