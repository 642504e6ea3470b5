' Shared helpers for the field editor UI. RelationLabel is a link label that names a related table
' field. SchemaHelpers holds state shared by all callers (a busy flag and a column list), the
' ColumnInfo and KeyPairInfo records, and lookups of controls and columns by name. It also
' supplies text and icons for table types and migration actions, and checks whether a table's
' definition file belongs to a connection. FindDatabaseFile builds on TableFileExists, and both
' locate the XML definition through DesignerUtilities and read its ConnectionName.
#Region " Imports "

Imports GalvaVik.Designer
Imports GalvaVik.Designer.Schema
Imports GalvaVik.DesignerUI.Main

#End Region

Namespace DesignerUI.FieldEditor

    Partial Friend Class RelationLabel
        Inherits LinkLabel
        ''' <summary>
        ''' Link is the label itself, so WithEvents handlers declared against Link receive this
        ''' label's own events.
        ''' </summary>
        Friend WithEvents Link As LinkLabel
        Friend ConnectionName As String
        Friend TableName As String
        Friend TargetTableName As String
        Friend TargetTableOwner As String
        Friend TargetFieldName As String

        Friend Sub New(ByVal connection As String, ByVal table As String, _
                        ByVal targetTable As String, ByVal targetOwner As String, _
                        ByVal targetField As String, ByVal suffix As String)
            Me.Link = Me
            Me.ConnectionName = connection
            Me.TableName = table
            Me.TargetTableName = targetTable
            Me.TargetTableOwner = targetOwner
            Me.TargetFieldName = targetField
            ' AutoSize is set after the height, so the label is then sized to fit its text.
            Me.Link.Height = 15
            Me.Link.AutoSize = True
            ' With owner "dbo", table "Orders", field "Id" and suffix " (FK)" the text is
            ' "dbo.Orders.Id (FK)"; an owner that is Nothing or empty gives "Orders.Id (FK)".
            If Not IsNothing(targetOwner) AndAlso targetOwner.Length > 0 Then
                Me.Link.Text = targetOwner & "." & targetTable & "." & targetField & suffix
            Else
                Me.Link.Text = targetTable & "." & targetField & suffix
            End If
            Me.Link.Font = New Font("Microsoft Sans Serif", CType(8.25, Single), FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
        End Sub 'New
    End Class 'RelationLabel


    '=======================================================================================
    ' Utility class that facilitates communication between this class and the ui classes.
    '=======================================================================================
    Partial Friend Class SchemaHelpers

        ''' <summary>
        ''' Shared and read through IsBusy, so one value holds for every caller in the process.
        ''' </summary>
        Friend Shared BusyFlag As Boolean
        ''' <summary>
        ''' Shared and reached only through the private ControlInfoArray property.
        ''' </summary>
        Private Shared ColumnList As ArrayList
        Friend Shared ShowHints As Boolean = True
        Friend Shared DefaultLabel As String = ""

        Friend Shared Property IsBusy() As Boolean
            Get
                Return BusyFlag
            End Get
            Set(ByVal Value As Boolean)
                BusyFlag = Value
            End Set
        End Property

        Friend Class ColumnInfo
            ''' <summary>
            ''' String fields start as "" rather than Nothing, so they can be concatenated and
            ''' compared without null checks.
            ''' </summary>
            Friend Name As String = ""
            Friend DisplayName As String = ""
            Friend DataType As String = ""
            Friend DefaultValue As String = ""
            ''' <summary>
            ''' Each ColumnInfo gets its own list, so keys added to one column never appear on
            ''' another.
            ''' </summary>
            Friend KeyList As New ArrayList
            Friend Format As String = ""
            Friend ColumnCaption As String = ""
            Friend IsIncluded As Boolean = True

            Friend Sub New()

            End Sub
        End Class

        'Data structure to store display name
        Public Class KeyPairInfo
            Implements IComparable
            Friend UniqueFieldName As String
            Friend TargetUniqueFieldName As String
            Friend IsPreexisting As Boolean
            Friend IsResolved As Boolean
            Friend Sub New(ByVal fieldName As String, ByVal targetFieldName As String, _
                                ByVal preexisting As Boolean)
                Me.UniqueFieldName = fieldName
                Me.TargetUniqueFieldName = targetFieldName
                Me.IsPreexisting = preexisting
                ' A new pair always starts unresolved, whatever preexisting says.
                Me.IsResolved = False
            End Sub 'New

            'IComparable Interface implementation
            ' should compare this instance with a object, and return
            ' less than zero if this is less than object
            ' zero if this is same as object
            ' greater than zero if this is greater than object
            Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
                ' The types must match exactly, so a subclass instance is not compared by name and
                ' falls through to 1. A null obj fails at GetType, so callers must not pass
                ' Nothing.
                If (obj.GetType() Is Me.GetType()) Then
                    Dim other As KeyPairInfo = CType(obj, KeyPairInfo)
                    Return UniqueFieldName.CompareTo(other.UniqueFieldName)
                End If
                ' Any object of another type sorts before this one, because this instance reports
                ' itself as greater.
                Return 1
            End Function

            Public Function CompareByUniqueFieldName(ByVal other As KeyPairInfo) As Integer
                ' Uses the same name comparison as CompareTo, but with no type check, so other
                ' must be a KeyPairInfo instance.
                Return UniqueFieldName.CompareTo(other.UniqueFieldName)
            End Function

        End Class

        'Some global functions used by the UI code
        Friend Shared Function FindControlByName(ByRef controls As Control.ControlCollection, ByVal cName As String) As Control
            Dim ctrlIndex As Integer = 0

            Dim ctrl As Control
            ' Only the direct members of the collection are searched, not their children. The
            ' first control with a matching name wins, and Nothing is returned when none matches.
            For Each ctrl In controls
                If ctrl.Name = cName Then
                    Return ctrl
                End If
                ctrlIndex += 1
            Next

            Return Nothing
        End Function

        Friend Shared Function DescribeChange(ByVal attribute As String, ByVal oldValue As String, _
                                                        ByVal newValue As String) As String
            ' VB string equality treats Nothing and "" as equal, so that pair yields "". For
            ' example, ("Width", "10", "20") gives "Width will change from '10' to '20'".
            If oldValue = newValue Then
                Return ""
            Else
                Return attribute & " will change from '" & oldValue & "' to '" & newValue & "'"
            End If
        End Function

        ''' <summary>
        ''' The three icon helpers load the same image and differ only in tooltip text. Each call
        ''' creates a new Container and ToolTip for the picture box.
        ''' </summary>
        Private Shared Sub DisplayDeleteRelinkIcon(ByRef pX As PictureBox)
            pX.BackgroundImage = MainForm.LoadImageResource("toolbar_relink_tables.gif")
            Dim components As New System.ComponentModel.Container
            Dim toolTip1 As New ToolTip(components)
            toolTip1.SetToolTip(pX, "Field was deleted in the database.  To remove this field to your application, select Databases, Accept Changes for Selected Table")
        End Sub


        Private Shared Sub DisplayInsertRelinkIcon(ByRef pX As PictureBox)
            pX.BackgroundImage = MainForm.LoadImageResource("toolbar_relink_tables.gif")
            Dim components As New System.ComponentModel.Container
            Dim toolTip1 As New ToolTip(components)
            toolTip1.SetToolTip(pX, "Field was inserted in the database.  To add this field to your application, select Databases, Accept Changes for Selected Table")
        End Sub

        Private Shared Sub DisplayRelinkToolTip(ByRef pX As PictureBox)
            pX.BackgroundImage = MainForm.LoadImageResource("toolbar_relink_tables.gif")
            Dim components As New System.ComponentModel.Container
            Dim toolTip1 As New ToolTip(components)
            toolTip1.SetToolTip(pX, "Field's schema was changed in the database.  To add this field to your application, select Databases, Accept Changes for Selected Table")
        End Sub

        Friend Shared Sub ShowMigrationTip(ByVal columnAction As Migration2.MigrationAction, ByRef pX As PictureBox)
            ' Add and Rename share the insert tooltip. Any action not listed here leaves pX
            ' unchanged.
            Select Case columnAction
                Case Migration2.MigrationAction.Delete
                    'Display delete action tooltip.
                    DisplayDeleteRelinkIcon(pX)
                Case Migration2.MigrationAction.Add, Migration2.MigrationAction.Rename
                    DisplayInsertRelinkIcon(pX)
                Case Migration2.MigrationAction.Change
                    DisplayRelinkToolTip(pX)
            End Select
        End Sub

        Friend Shared Sub ResetState()
        End Sub

        Private Shared Function FindDuplicateUniqueName(ByVal columns As ArrayList, _
                                                        ByVal uniqueId As String) As ColumnInfo
            ' Every element must be a ColumnInfo, or the cast fails. The first column whose Name
            ' equals uniqueId is returned, and Nothing when none does.
            Dim controlInfoEnum As IEnumerator = columns.GetEnumerator
            While controlInfoEnum.MoveNext
                If uniqueId = (CType(controlInfoEnum.Current, ColumnInfo).Name) Then
                    Return CType(controlInfoEnum.Current, ColumnInfo)
                End If
            End While
            Return Nothing
        End Function

        'This method will return a view string depending on the table type
        Friend Shared Function GetTableTypeName(ByVal tableType As GalvaVik.Designer.TableDefinition2.TABLETYPES) As String
            Dim viewString As String

            ' A table type not listed here leaves viewString unassigned, so the function returns
            ' Nothing.
            Select Case tableType
                Case GalvaVik.Designer.TableDefinition2.TABLETYPES.USER, GalvaVik.Designer.TableDefinition2.TABLETYPES.GENERIC
                    viewString = "Table"
                Case GalvaVik.Designer.TableDefinition2.TABLETYPES.VIEW, GalvaVik.Designer.TableDefinition2.TABLETYPES.USERVIEW
                    viewString = "View"
                Case GalvaVik.Designer.TableDefinition2.TABLETYPES.VIRTUAL
                    viewString = "Custom Query"
            End Select

            Return viewString
        End Function

        Friend Shared Function SetTableTypeIcon(ByVal tableTypeString As GalvaVik.Designer.TableDefinition2.TABLETYPES, _
                    ByRef pbxTableType As PictureBox) As String

            ' Unlisted types leave the existing image in place. The return value is Nothing in
            ' every case, so the picture box is the only output.
            Select Case tableTypeString
                Case GalvaVik.Designer.TableDefinition2.TABLETYPES.GENERIC, GalvaVik.Designer.TableDefinition2.TABLETYPES.USER
                    pbxTableType.Image = MainForm.LoadImageResource("table_normal.gif")
                Case GalvaVik.Designer.TableDefinition2.TABLETYPES.VIEW, GalvaVik.Designer.TableDefinition2.TABLETYPES.USERVIEW
                    pbxTableType.Image = MainForm.LoadImageResource("view_normal.gif")
                Case GalvaVik.Designer.TableDefinition2.TABLETYPES.VIRTUAL
                    pbxTableType.Image = MainForm.LoadImageResource("query.gif")
            End Select

            Return Nothing
        End Function

        ' This delegate holds the generic function which returns a Table UI.
        Friend Delegate Function PageFactory(ByVal scmgr As ApplicationDataCache, ByVal tableInfo As DesignerOptions, _
                    ByVal column As ColumnDefinition, ByVal columnInDatabase As ColumnDefinition, _
                    ByVal columnAction As Migration2.MigrationAction, _
                    ByRef keysInfo As ArrayList) As UserControl


        ''' <summary>
        ''' Private shared accessor for ColumnList, so the list is shared by all users of
        ''' SchemaHelpers.
        ''' </summary>
        Private Shared Property ControlInfoArray() As ArrayList
            Get
                Return ColumnList
            End Get
            Set(ByVal Value As ArrayList)
                ColumnList = Value
            End Set
        End Property

        ''' <summary>
        ''' Whether the open application has the definition file of the table, kept for that
        ''' connection (its ConnectionName; a definition naming no connection counts for any).
        ''' </summary>
        Friend Shared Function TableFileExists(ByVal tableName As String, ByVal connectionName As String) As Boolean
            ' The path is built from the table name alone, so one definition file serves a table
            ' name whatever the connection.
            Dim filePath As String = DesignerUtilities.GetDataAccessPath("", NameFormatter.GetTableFileName(tableName))
            If Not System.IO.File.Exists(filePath) Then Return False
            Dim definitionConnection As String = New SchemaManagement.XmlTableDefinition(filePath).ConnectionName
            ' A stored ConnectionName of "" matches any connection. Otherwise the names compare
            ' ignoring case, so "Main" and "main" count as the same connection.
            Return definitionConnection = "" OrElse String.Equals(definitionConnection, connectionName, StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>
        ''' Whether the definition file of the table is there for the connection. When the file is
        ''' there but kept for another connection, returnNonCompliantString names that connection.
        ''' </summary>
        Friend Shared Function FindDatabaseFile(ByVal tableName As String, ByVal connectionName As String, ByRef returnNonCompliantString As String) As Boolean
            ' The out value is cleared first, so it stays "" when the file is missing or matches.
            ' It is filled only when the file exists but names another connection.
            returnNonCompliantString = ""
            Dim filePath As String = DesignerUtilities.GetDataAccessPath("", NameFormatter.GetTableFileName(tableName))
            If Not System.IO.File.Exists(filePath) Then Return False
            If TableFileExists(tableName, connectionName) Then Return True
            ' Reached only when the file exists but its ConnectionName is non-empty and differs
            ' from connectionName. The definition is read again here to report that name.
            returnNonCompliantString = New SchemaManagement.XmlTableDefinition(filePath).ConnectionName
            Return False
        End Function

        Friend Shared Function FindDatabaseFile(ByVal tableName As String, ByVal dbConnection As BaseClasses.Configuration.DatabaseConnection, ByRef returnNonCompliantString As String) As Boolean
            ' Delegates to the string overload using the connection's ConnectionName.
            Return FindDatabaseFile(tableName, dbConnection.ConnectionName, returnNonCompliantString)
        End Function

    End Class

End Namespace
