' Generates the markup for a text box bound to a date field. The constructor makes the emitted
' control a TextBox. AddCalendar then writes an optional asp:ImageButton trigger followed by a
' calendar extender, and all of their ids derive from the current control context. The
' CalendarControl option under GeneralAppOptions/PageControls decides what gets added, and both
' AddCalendar and IsCalendarEnabled read it. ColIsDateTime works through a chain of lookups: the
' table named on the control definition, then the column named by its Field property, then that
' column's value and database types.
Namespace Designer.CodeGenerator

    Friend Class CalendarTextBoxRenderer
        Inherits ControlGenerator


        Friend Sub New()
            Me.mHtmlControl = "TextBox"
        End Sub

        ''' <summary>
        ''' Writes nothing for Framework 1.0 and 1.1 targets. On other targets, an option of Nothing
        ''' or any unrecognised value still produces the extender, just without a trigger button.
        ''' </summary>
        Private Sub AddCalendar()
            If AppInfoSettings.Current.GetFrameworkFromString() = DesignerSettings.WhichFrameworkVersion.Framework10 OrElse AppInfoSettings.Current.GetFrameworkFromString() = DesignerSettings.WhichFrameworkVersion.Framework11 Then
                Exit Sub
            End If

            Dim calExtenderId As String = Me.GetCalendarExtenderId
            Dim calTrigId As String = Me.GetCalendarTriggerId

            ' Records whether the trigger button was written, so PopupButtonID is only emitted
            ' when a button with that id exists in the same markup.
            Dim tagSentinel As Boolean = False
            Dim calControl As String
            calControl = CType(AppInfoSettings.Current.GetOptionValue("CalendarControl", "GeneralAppOptions/PageControls"), String)
            If Not IsNothing(calControl) Then
                ' The option is lower-cased invariantly, so "None" or "NONE" also match the "none"
                ' case and suppress all output.
                Select Case Global.BaseClasses.Utils.StringUtils.InvariantLCase(calControl)
                    Case "none"
                        Exit Sub
                    Case "calendar with button"
                        ' write the img button
                        Me.mWriter.WriteBeginTag("asp:ImageButton")
                        Me.mWriter.WriteAttribute("runat", "server")
                        Me.mWriter.WriteAttribute("ID", calTrigId)
                        Me.mWriter.WriteAttribute("ImageUrl", "~/Images/DateSelector.gif")
                        Me.mWriter.WriteAttribute("CausesValidation", "false")
                        Me.mWriter.WriteLine(">")
                        Me.mWriter.WriteEndTag("asp:ImageButton")
                        tagSentinel = True
                End Select
            End If

            ' write the calendar popup
            Me.mWriter.WriteBeginTag("Selectors:CalendarExtendarClass")
            Me.mWriter.WriteAttribute("runat", "server")
            Me.mWriter.WriteAttribute("ID", calExtenderId)
            ' The target id and the two generated ids share one base. For a context "OrderDate",
            ' the extender id is "OrderDate" & GRID_COLUMN_EXTENSION & "CalenderExtender" and the
            ' button id ends in "PopupButton".
            Me.mWriter.WriteAttribute("TargetControlID", Me.GetCurrentControlContext & GRID_COLUMN_EXTENSION)
            Me.mWriter.WriteAttribute("CssClass", "MyCalendar")
            If tagSentinel Then
                Me.mWriter.WriteAttribute("PopupButtonID", calTrigId)
            End If
            Me.mWriter.WriteLine(">")
            Me.mWriter.WriteEndTag("Selectors:CalendarExtendarClass")

        End Sub

        ''' <summary>
        ''' Returns False only for a "None" match. A missing option (Nothing) never equals "None",
        ''' so it reports the calendar as enabled.
        ''' </summary>
        Friend Overridable Function IsCalendarEnabled() As Boolean
            ' This comparison ignores case, so any casing of "None" reports the calendar as
            ' disabled.
            If String.Equals(CType(AppInfoSettings.Current.GetOptionValue("CalendarControl", "GeneralAppOptions/PageControls"), String), "None", StringComparison.OrdinalIgnoreCase) Then
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Unlike the extender and trigger ids, this id has no control-context prefix, so it is the
        ''' same for every control.
        ''' </summary>
        Private Function GetHyperLinkId() As String
            Return GRID_COLUMN_EXTENSION & "FvDsHyperLink"
        End Function

        Private Function GetCalendarExtenderId() As String
            Return Me.GetCurrentControlContext & GRID_COLUMN_EXTENSION & "CalenderExtender"
        End Function

        Private Function GetCalendarTriggerId() As String
            Return Me.GetCurrentControlContext & GRID_COLUMN_EXTENSION & "PopupButton"
        End Function

        ''' <summary>
        ''' Takes the table name from "Table", falling back to "InternalUse:Table". If neither
        ''' exists, tableName stays Nothing, Len gives 0, and the result is Nothing. Any exception
        ''' from the property reads or the provider is swallowed and also yields Nothing.
        ''' </summary>
        Private Function GetColumnControlleeTableDefinition() As BaseClasses.Data.TableDefinition
            Dim tableName As String
            Try
                If MyBase.mControlDefinition.IsPropertyExists("Table", False) Then
                    tableName = MyBase.mControlDefinition.GetPropertyString("Table", True)
                ElseIf MyBase.mControlDefinition.IsPropertyExists("InternalUse:Table", False) Then
                    tableName = MyBase.mControlDefinition.GetPropertyString("InternalUse:Table", True)
                End If
                If Len(tableName) > 0 Then
                    Dim provider As TableDefinitionLoader = Me.GetTableProvider()
                    Return provider.GetTableDefinition(tableName)
                End If
            Catch
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' For ordinary tables, the Field name is matched by internal name first and then by any
        ''' name. IIS view tables are matched by any name only. A missing table, a missing column or
        ''' any exception returns Nothing.
        ''' </summary>
        Private Function GetDatecontrolColumn() As BaseClasses.Data.BaseColumn
            Dim columnName As String
            Try
                Dim tableDefinition As BaseClasses.Data.TableDefinition = Me.GetColumnControlleeTableDefinition
                If Not (IsNothing(tableDefinition)) Then
                    If MyBase.mControlDefinition.IsPropertyExists("Field", False) Then
                        columnName = MyBase.mControlDefinition.GetPropertyString("Field", True)
                    End If

                    Dim column As BaseClasses.Data.BaseColumn = Nothing
                    If tableDefinition.TableType <> BaseClasses.Data.TableDefinition.TableTypes.IISViewTable Then
                        column = tableDefinition.ColumnList.GetByInternalName(columnName)
                        If IsNothing(column) Then
                            column = tableDefinition.ColumnList.GetByAnyName(columnName)
                        End If
                    Else
                        column = tableDefinition.ColumnList.GetByAnyName(columnName)
                    End If

                    Return column
                End If
            Catch
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' True only when the column resolves, its value type is DateTime, and its DbDataType is
        ''' not a time type. A time-only column therefore gives False even though its value type is
        ''' date-time.
        ''' </summary>
        Private Function ColIsDateTime() As Boolean
            Dim bCol As BaseClasses.Data.BaseColumn = Me.GetDatecontrolColumn
            If Not (IsNothing(bCol)) Then
                If bCol.IsColumnValueTypeDateTime = True Then
                    If Global.BaseClasses.Data.DataTypes.IsDbTypeTime(bCol.DbDataType) Then
                        Return False
                    Else
                        Return True
                    End If
                End If
            End If
            Return False
        End Function

    End Class


End Namespace
