' Runs generated SQL statements against configured databases, reporting progress and replaying
' recorded statements if one fails. AddScript fills two lists that pair up by position: Scripts
' holds statements to execute and PreparedScripts holds a companion for each. InstallProcedures
' walks Scripts in order, may skip entries by ScriptFlags, and sends each through ApplyScript to
' ExecuteSql. ExecuteSql opens a new Oracle or OLE DB connection for every statement and commits
' it in its own transaction. On any failure, companions gathered in AppliedScripts are executed in
' order before the error is raised. WebMarkupConstants holds the names and templates used when
' generating ASP.NET markup.
Imports System.Data.OleDb
Imports System.Data.OracleClient

Namespace Designer.CodeGenerator

    Friend Class StoredProcedureInstaller
        Friend Const NewLine As String = vbCrLf

        Friend ProcessedCount As Integer = 0

        ''' <summary>
        ''' Statements that InstallProcedures runs in index order; each item must be a
        ''' GalvaVik.ConnectionInfo.
        ''' </summary>
        Friend Scripts As New ArrayList()
        ''' <summary>
        ''' Per-statement flags read by index; they are used only when the list is exactly as long
        ''' as Scripts, and only a boxed Integer 1 lets a statement run.
        ''' </summary>
        Friend ScriptFlags As New ArrayList()
        ''' <summary>
        ''' Companions matched to Scripts by position, so item i belongs to Scripts item i; this
        ''' holds only if statements are added to both lists in the same order.
        ''' </summary>
        Friend PreparedScripts As New ArrayList()
        ''' <summary>
        ''' Companions recorded during InstallProcedures; they are the statements executed again
        ''' when a later statement fails.
        ''' </summary>
        Friend AppliedScripts As New ArrayList()

        Friend MessageCallback As MessageHandler
        Friend ProgressCallback As GenerationUtilities.ProgressIncrementHandler

        Friend Tables As ArrayList

        Friend Sub New(ByVal tableList As ArrayList, ByVal messageDelegate As MessageHandler, ByVal incrementDelegate As GenerationUtilities.ProgressIncrementHandler)
            Me.Tables = tableList
            Me.MessageCallback = messageDelegate
            Me.ProgressCallback = incrementDelegate
        End Sub

        ''' <summary>
        ''' Prepared statements are enabled before storing, which makes InstallProcedures record
        ''' them before their paired statement runs.
        ''' </summary>
        Private Sub AddScript(ByRef statement As GalvaVik.ConnectionInfo, ByVal prepared As Boolean)

            If Not prepared Then
                Scripts.Add(statement)
            Else
                statement.SetEnabled(True)
                PreparedScripts.Add(statement)
            End If

        End Sub

        ''' <summary>
        ''' Returns the percentage step between progress messages, coarser for small jobs: 6
        ''' statements give 50 (messages at 50% and 100%), 300 give 10, 3000 give 4.
        ''' </summary>
        Private Shared Function GetIncrementInterval(ByVal numStatements As Integer) As Integer
            If numStatements < 50 Then
                Return 50
            ElseIf numStatements < 100 Then
                Return 25
            ElseIf numStatements < 200 Then
                Return 20
            ElseIf numStatements < 500 Then
                Return 10
            ElseIf numStatements < 2500 Then
                Return 5
            ElseIf numStatements < 5000 Then
                Return 4
            Else
                Return 2
            End If
        End Function

        ''' <summary>
        ''' With applyAll True every statement runs and ScriptFlags is ignored; the first failure
        ''' stops the loop, replays AppliedScripts and raises an exception.
        ''' </summary>
        Friend Sub InstallProcedures(Optional ByVal applyAll As Boolean = False)
            Dim errMessage As String = ""

            ' Dividing with / yields a Double that VB rounds into the Integer, halves to even: 10
            ' scripts give 5.5, stored as 6, and 0 scripts give 0.5, stored as 0, so no start
            ' message appears for an empty list; this value only chooses the progress step.
            Dim numTableStatements As Integer = (Scripts.Count + 1) / 2
            ' Last valid index, so an empty list makes the loop run zero times.
            Dim numStatements As Integer = Scripts.Count - 1
            Dim increment As Integer = GetIncrementInterval(numTableStatements)

            If numTableStatements > 0 Then
                ReportMessage("Installing stored procedures in database", MessageHub.MessageLevel.Information, MessageHub.MessagePriority.Normal)
            End If

            Dim statement As GalvaVik.ConnectionInfo
            Dim stmtIndex As Integer
            Try
                For stmtIndex = 0 To numStatements
                    statement = CType(Scripts.Item(stmtIndex), GalvaVik.ConnectionInfo)
                    Try
                        Dim skipStatement As Boolean = False
                        If Not applyAll Then
                            If ScriptFlags IsNot Nothing Then
                                ' When the flag count differs from the statement count, the flags
                                ' are ignored and the statement runs.
                                If ScriptFlags.Count = Scripts.Count AndAlso DirectCast(ScriptFlags.Item(stmtIndex), Integer) <> 1 Then
                                    skipStatement = True
                                End If
                            End If
                        End If

                        If Not skipStatement Then
                            Dim preparedStatement As GalvaVik.ConnectionInfo = Nothing
                            ' A statement without a companion at the same index is simply
                            ' executed.
                            If Not IsNothing(PreparedScripts) AndAlso PreparedScripts.Count > stmtIndex Then
                                preparedStatement = CType(PreparedScripts.Item(stmtIndex), GalvaVik.ConnectionInfo)
                            End If

                            ' An enabled companion is recorded before the statement runs, so it is
                            ' replayed even if this statement is the one that fails; a disabled
                            ' one is recorded only after success.
                            If Not IsNothing(preparedStatement) AndAlso preparedStatement.GetCode().Length > 0 Then
                                If preparedStatement.IsEnabled() Then
                                    AppliedScripts.Add(preparedStatement)
                                    ApplyScript(statement)
                                Else
                                    ApplyScript(statement)
                                    AppliedScripts.Add(preparedStatement)
                                End If
                            Else
                                ApplyScript(statement)
                            End If
                        End If
                    Catch ex As Exception
                        ' The statement text has bare line feeds widened to CR/LF so the message
                        ' reads on separate lines; the new exception sends control to the outer
                        ' handler that replays recorded statements.
                        errMessage = "Failed to apply Transact-SQL code:" & vbCrLf & _
                            TextUtils.ReplaceCharWith(statement.GetCode(), ControlChars.Lf, vbCrLf) & _
                            vbCrLf & ex.Message & vbCrLf & vbCrLf

                        Throw New Exception(errMessage)
                    End Try
                    ' Skipped for a single statement, which also avoids Mod by zero. Example with
                    ' 10 scripts: increment 50, numStatements 9, interval 2; index 5 gives 10 Mod
                    ' 9 = 1, below 2, so 10/9 rounds to 1, times 50 reports 50%; index 9 gives 18
                    ' Mod 9 = 0, 18/9 = 2, times 50 = 100 and the final message.
                    If numStatements > 0 Then
                        Dim interval As Integer = 100 / increment  ' each table is an increment step
                        Dim numCompleted As Integer = stmtIndex * interval
                        Dim remainder As Integer = numCompleted Mod numStatements

                        If remainder < interval Then
                            remainder = numCompleted / numStatements
                            remainder = remainder * increment

                            ' A computed 0, such as at index 0, sends no message.
                            If remainder > 0 Then
                                If remainder = 100 Then
                                    ReportMessage("Finished installing all stored procedures in database", _
                                                    MessageHub.MessageLevel.Information, MessageHub.MessagePriority.Normal)
                                Else
                                    ReportMessage("Finished installing " & remainder & "% of stored procedures in database", _
                                                        MessageHub.MessageLevel.Information, MessageHub.MessagePriority.Normal)
                                End If
                            End If
                        End If
                    End If
                Next
            Catch exp As System.Exception
                ' Every recorded companion is executed in the order it was recorded; a failure
                ' here raises a message combining the replay error and that statement's text, and
                ' the original failure is lost.
                Dim inputStmt As GalvaVik.ConnectionInfo
                Dim failStmtIndex As Integer
                For failStmtIndex = 0 To AppliedScripts.Count - 1
                    inputStmt = CType(AppliedScripts.Item(failStmtIndex), GalvaVik.ConnectionInfo)
                    Try
                        ApplyScript(inputStmt)
                    Catch ex As System.Exception
                        Dim rollbackMessage As String = "Failed to rollback stored procedure code:" & vbCrLf & _
                                    TextUtils.ReplaceCharWith(inputStmt.GetCode(), ControlChars.Lf, vbCrLf) & _
                                    vbCrLf & ex.Message & vbCrLf & vbCrLf
                        Throw New Exception(ex.Message & rollbackMessage)
                    End Try
                Next
                ' After a complete replay, the exception from the failed statement is raised
                ' again.
                Throw exp
            End Try
        End Sub

        ''' <summary>
        ''' Does nothing for a Nothing object or for code that is Nothing or empty; otherwise the
        ''' code runs on the connection named by the object itself.
        ''' </summary>
        Friend Shared Sub ApplyScript(ByRef sqlObject As GalvaVik.ConnectionInfo)

            If IsNothing(sqlObject) Then
                Return
            End If
            If sqlObject.GetCode() Is Nothing Then
                Return
            End If
            If sqlObject.GetCode().ToString() = "" Then
                Return
            End If

            ExecuteSql(sqlObject.GetCode(), sqlObject.GetConnectionName())
        End Sub

        ''' <summary>
        ''' Each call creates its own connection, runs the whole text as one command inside a
        ''' transaction, commits, and closes the connection; empty or Nothing text returns before
        ''' any lookup.
        ''' </summary>
        Friend Shared Sub ExecuteSql(ByVal sqlText As String, ByVal connectionName As String)
            Dim connectionManager As DatabaseConnectionManager
            Dim connection As BaseClasses.Configuration.DatabaseConnection
            Dim oracleConn As OracleConnection = Nothing
            Dim oracleCmd As OracleCommand
            Dim connString As String
            Dim oracleTrans As OracleTransaction
            Dim oleDbConn As OleDbConnection = Nothing

            If IsNothing(sqlText) Then
                Return
            End If
            If sqlText = "" Then
                Return
            End If

            connectionManager = New DatabaseConnectionManager()
            connection = connectionManager.GetConnection(connectionName)
            ' Oracle connections go through OracleClient and return from inside the Try, so the
            ' OLE DB path below runs only for other server types.
            If connection.TypeOfServer = BaseClasses.Configuration.DatabaseConnection.ServerType.Oracle Then
                ' CR/LF pairs are reduced to line feeds before the text is sent to Oracle.
                sqlText = sqlText.Replace(vbCrLf, vbLf)
                Try
                    connString = connection.ToConnectionString()
                    oracleConn = New OracleConnection(connString)
                    oracleConn.Open()
                    oracleTrans = oracleConn.BeginTransaction()
                    oracleCmd = New OracleCommand(sqlText, oracleConn, oracleTrans)
                    oracleCmd.ExecuteNonQuery()
                    oracleTrans.Commit()
                    Return
                Catch ex As Exception
                    ' Errors are rewrapped with only the inner message, and the transaction is not
                    ' committed.
                    Throw New Exception("ApplyDataBaseSQLCode: Failed to apply SQL code: " & ex.Message)
                Finally
                    ' Closing happens on success and on failure, but only when the connection
                    ' reached the Open state.
                    If oracleConn IsNot Nothing AndAlso oracleConn.State = ConnectionState.Open Then
                        oracleConn.Close()
                    End If
                End Try
            End If

            Try
                Dim oleDbCmd As OleDbCommand
                ' Every non-Oracle server type uses the connection's OLE DB string, with the same
                ' single-command transaction as above.
                Dim oleDbConnString As String = connection.ToOleDBConnectionString()
                oleDbConn = New OleDbConnection(oleDbConnString)
                oleDbConn.Open()
                Dim oleDbTrans As OleDbTransaction = oleDbConn.BeginTransaction()
                oleDbCmd = New OleDbCommand(sqlText, oleDbConn, oleDbTrans)
                oleDbCmd.ExecuteNonQuery()
                oleDbTrans.Commit()
                Return
            Catch ex As Exception
                Throw New Exception("ApplyDataBaseSQLCode: Failed to apply SQL code: " & ex.Message)
            Finally
                If oleDbConn IsNot Nothing AndAlso oleDbConn.State = ConnectionState.Open Then
                    oleDbConn.Close()
                End If
            End Try
        End Sub


        ''' <summary>
        ''' Messages are raised with a Nothing sender; without a callback they are dropped.
        ''' </summary>
        Private Sub ReportMessage(ByVal message As String, ByVal level As MessageHub.MessageLevel, ByVal priority As MessageHub.MessagePriority)
            If Not Me.MessageCallback Is Nothing Then
                Me.MessageCallback.Invoke(Nothing, New StatusMessageEventArgs(message, level, priority))
            End If
        End Sub

    End Class

#Region "WebMarkupConstants"

    ''' <summary>
    ''' String constants for ASP.NET markup generation, grouped into nested classes; text inside
    ''' ${...} is a placeholder name left in the template.
    ''' </summary>
    Friend Class WebMarkupConstants
        Friend Const AspPrefix As String = "asp:"
        Friend Const SelectorsPrefix As String = "Selectors:"
        Friend Const RepeaterName As String = "Repeater"
        Friend Const QuoteChar As String = """"

        ' Sub-Classes
        Friend Class RegisterDirectiveTemplates
            ''' <summary>
            ''' Each register template ends with CR/LF, so several can be concatenated one per line.
            ''' </summary>
            Friend Const RegisterWithAssembly As String = "<%@ Register Tagprefix=""${TagPrefix}"" Namespace=""${NameSpace}"" Assembly=""${Assembly}"" %>" _
                        & vbCrLf
            Friend Const RegisterWithNamespace As String = "<%@ Register Tagprefix=""${TagPrefix}"" Namespace=""${NameSpace}"" %>" _
                        & vbCrLf
            Friend Const RegisterUserControl As String = "<%@ Register Tagprefix=""${TagPrefix}"" TagName=""${TagName}"" Src=""${Src}"" %>" _
                        & vbCrLf
        End Class

        Friend Class PageDirectiveTemplates
            Friend Const RunatServer As String = "server"
            Friend Const FieldInputClass As String = "field_input"
            Friend Const FieldValueClass As String = "field_value"
            Friend Const ImagePathFormat As String = "../Images/{0}"
            Friend Const BaseClassesRegister As String = "<%@ Register Tagprefix=""BaseClasses"" Namespace=""BaseClasses.Web.UI.WebControls"" Assembly=""BaseClasses"" %>"
            Friend Const BaseClassesAspRegister As String = "<%@ Register Tagprefix=""asp"" Namespace=""BaseClasses.Web.UI.WebControls"" Assembly=""BaseClasses"" %>"
            ''' <summary>
            ''' The two page forms differ: the CodeFile form also fills ${CultureName} and sets
            ''' EnableEventValidation to false.
            ''' </summary>
            Friend Const PageDirectiveCodebehind As String = "<%@ Page Language=""${CodeLanguage}"" AutoEventWireup=""false"" Codebehind=""${CodeBehindFile}"" Inherits=""${AppNameSpace}.${SafeClassName}"" %>"
            Friend Const PageDirectiveCodeFile As String = "<%@ Page Language=""${CodeLanguage}"" EnableEventValidation=""false"" AutoEventWireup=""false"" CodeFile=""${CodeBehindFile}"" Culture=""${CultureName}"" Inherits=""${AppNameSpace}.${SafeClassName}"" %>"
            Friend Const AjaxToolkitRegister As String = "<%@ Register Assembly=""AjaxControlToolkit"" Namespace=""AjaxControlToolkit"" TagPrefix=""asp"" %>"
            Friend Const ControlDirectiveCodebehind As String = "<%@ Control Language=""${CodeLanguage}"" TargetSchema='http://schemas.microsoft.com/intellisense/ie5' AutoEventWireup=""false"" CodeBehind=""${CodeBehindFile}"" Inherits=""${AppNameSpace}.${SafeClassName}"" %>"
            Friend Const ControlDirectiveCodeFile As String = "<%@ Control Language=""${CodeLanguage}"" AutoEventWireup=""false"" CodeFile=""${CodeBehindFile}"" Inherits=""${AppNameSpace}.${SafeClassName}"" %>"
            Friend Const ReservedEmptyOne As String = ""
            Friend Const ReservedEmptyTwo As String = ""
        End Class

        ''' <summary>
        ''' Keywords are upper case; the template entries hold the same values as the matching
        ''' TemplateNames constants.
        ''' </summary>
        Friend Class ControlKeywords
            Friend Const TemplateKeyword As String = "TEMPLATE"
            Friend Const InsertKeyword As String = "INSERT"
            Friend Const GroupKeyword As String = "GROUP"
            Friend Const ControlKeyword As String = "CONTROL"
            Friend Const ImageButtonKeyword As String = "IMAGEBUTTON"
            Friend Const PushButtonKeyword As String = "PUSHBUTTON"
            Friend Const LinkButtonKeyword As String = "LINKBUTTON"
            Friend Const UseKeyword As String = "USE"
            Friend Const FieldValueKeyword As String = "FIELDVALUE"
            Friend Const CategoryFilterKeyword As String = "CATEGORYFILTER"
            Friend Const FieldFilterKeyword As String = "FIELDFILTER"
            Friend Const FieldLabelKeyword As String = "FIELDLABEL"
            Friend Const SearchFilterKeyword As String = "SEARCHFILTER"
            Friend Const RangeFilterKeyword As String = "RANGEFILTER"
            ' Elementary Controls
            Friend Const HtmlKeyword As String = "HTML"
            Friend Const HyperlinkKeyword As String = "HYPERLINK"
            Friend Const ImageKeyword As String = "IMAGE"
            Friend Const LabelKeyword As String = "LABEL"
            Friend Const LiteralKeyword As String = "LITERAL"
            Friend Const TextKeyword As String = "TEXT"
            Friend Const TextBoxKeyword As String = "TEXTBOX"
            ' Composite Controls
            Friend Const RecordKeyword As String = "RECORD"
            Friend Const TableKeyword As String = "TABLE"
            Friend Const FieldStatisticKeyword As String = "FIELDSTATISTIC"
            Friend Const PaginationKeyword As String = "PAGINATION"
            Friend Const PagingControlKeyword As String = "PAGINGCONTROL"
            Friend Const SelectionKeyword As String = "SELECTION"
            Friend Const TableStatisticKeyword As String = "TABLESTATISTIC"
            ' Repeater Item Templates
            Friend Const ItemTemplateKeyword As String = "ITEMTEMPLATE"
            Friend Const AlternatingItemTemplateKeyword As String = "ALTERNATINGITEMTEMPLATE"
            Friend Const SeparatorTemplateKeyword As String = "SEPARATORTEMPLATE"
            Friend Const HeaderTemplateKeyword As String = "HEADERTEMPLATE"
            Friend Const FooterTemplateKeyword As String = "FOOTERTEMPLATE"
            ' Fixed Group Tabnames
            Friend Const TabContainerKeyword As String = "TABCONTAINER"
            Friend Const TabPanelKeyword As String = "TABPANEL"
            Friend Const MenuKeyword As String = "MENU"
            Friend Const FooterKeyword As String = "FOOTER"
            Friend Const HeaderKeyword As String = "HEADER"
            Friend Const ButtonKeyword As String = "BUTTON"
            Friend Const SearchKeyword As String = "SEARCH"
            Friend Const UpdatePanelKeyword As String = "UPDATEPANEL"
        End Class

        ' Sub-class ControlTemplate - for supported Repeater Item Template items
        Friend Class TemplateNames
            ''' <summary>
            ''' Same values as the template keywords in ControlKeywords, so either set can be
            ''' compared against the other.
            ''' </summary>
            Friend Const ItemTemplateName As String = "ITEMTEMPLATE"
            Friend Const AlternatingItemTemplateName As String = "ALTERNATINGITEMTEMPLATE"
            Friend Const SeparatorTemplateName As String = "SEPARATORTEMPLATE"
            Friend Const HeaderTemplateName As String = "HEADERTEMPLATE"
            Friend Const FooterTemplateName As String = "FOOTERTEMPLATE"
        End Class

        ' Supported elementary Webcontrol WebServer that can be referenced standalone ( without another webserver ).
        Friend Class ControlTypeNames
            Friend Const CustomValidatorTag As String = "CustomValidator"
            Friend Const FieldValueValidatorTag As String = "FieldValueValidator"
            Friend Const NumberValidatorTag As String = "NumberValidator"
            Friend Const RecordControlCustomValidatorTag As String = "RecordControlCustomValidator"
            Friend Const RequiredFieldValidatorTag As String = "RequiredFieldValidator"
            Friend Const TextBoxMaxLengthValidatorTag As String = "TextBoxMaxLengthValidator"
            Friend Const DropDownListTag As String = "DropDownList"
            Friend Const HyperLinkTag As String = "HyperLink"
            Friend Const ImageTag As String = "Image"
            Friend Const ImageButtonTag As String = "ImageButton"
            Friend Const LabelTag As String = "Label"
            Friend Const LinkButtonTag As String = "LinkButton"
            Friend Const LiteralTag As String = "Literal"
            Friend Const ButtonTag As String = "Button"
            Friend Const ListBoxTag As String = "ListBox"
            Friend Const TextBoxTag As String = "TextBox"
            Friend Const RadioButtonListTag As String = "RadioButtonList"
            Friend Const CheckBoxTag As String = "CheckBox"
            ' Tablecontrol
            Friend Const TableControlTag As String = "TableControl"
            Friend Const RowTag As String = "Row"
            ''' <summary>
            ''' Unlike the other tag names, this one already includes the "asp:" text held in
            ''' AspPrefix.
            ''' </summary>
            Friend Const ListItemTag As String = "asp:ListItem"
            Friend Const RepeaterTag As String = "Repeater"
            Friend Const FileUploadTag As String = "FileUpload"
            Friend Const TabContainerTag As String = "TabContainer"
            Friend Const TabPanelTag As String = "TabPanel"
            Friend Const UpdatePanelTag As String = "UpdatePanel"
        End Class

        Friend Class AttributeNames
            ' common attributes
            Friend Const RunatAttribute As String = "runat"
            ' Validator Attributes
            Friend Const ControlToValidateAttribute As String = "ControlToValidate"
            Friend Const ErrorMessageAttribute As String = "ErrorMessage"
            Friend Const MaxLengthAttribute As String = "MaxLength"
            Friend Const ColumnsAttribute As String = "Columns"
            Friend Const CssClassAttribute As String = "CssClass"
            ' Image Attributes
            Friend Const ImageUrlAttribute As String = "ImageUrl"
            ' DropDownList Attributes
            Friend Const AutoGenerateItemsAttribute As String = "AutoGenerateItems"
            Friend Const TextAttribute As String = "Text"
        End Class

        Friend Class BindingFieldNames
            Friend Const FieldParameter As String = "Field"
            Friend Const TableNameParameter As String = "TableName"
            Friend Const UrlParamParameter As String = "UrlParam"
            Friend Const PageSizeParameter As String = "PageSize"
            Friend Const DataSourceParameter As String = "DataSource"
            Friend Const ParentIdFieldParameter As String = "ParentIdField"
            Friend Const ParentControlNameParameter As String = "ParentControlName"
            Friend Const ParentIdFieldOfContainerParameter As String = "ParentIdFieldOfContainer"
        End Class

        Friend Class BindingCommentTemplates
            ''' <summary>
            ''' Begin and end comments share the same two placeholders, so one pair of values fills
            ''' both.
            ''' </summary>
            Friend Const BeginBindingCommentTemplate As String = "<!-- Begin binding for ${GenTagName} name=""${ComponentName}"" -->"
            Friend Const EndBindingCommentTemplate As String = "<!-- End binding for ${GenTagName} name=""${ComponentName}"" -->"
        End Class

        Friend Class BindingErrorTemplates
            ''' <summary>
            ''' The template starts and ends with CR/LF so the comment sits on its own lines;
            ''' ${ComponentXml} and ${CdfPath} are the placeholders.
            ''' </summary>
            Friend Const BindingErrorTemplate As String = vbCrLf & "<!-- *************** BEGIN BINDING ERROR ********************** " & vbCrLf & "     The tag " & vbCrLf & "     ${ComponentXml}" _
                        & vbCrLf & "     was not bound in ${CdfPath}" _
                        & vbCrLf & "     *************** END BINDING ERROR ************************ -->" & vbCrLf
            ''' <summary>
            ''' The list placeholder is spelled ${MiisingAttributeList}, and the list is followed by
            ''' " ]" inside the comment text.
            ''' </summary>
            Friend Const RequiredBindingsErrorTemplate As String = vbCrLf & "<!-- *************** BEGIN BINDING ERROR ********************** " & vbCrLf & "     Required bindings [${MiisingAttributeList}" & " ] not found for component ${ComponentName} in ${CdfPath}" _
                        & vbCrLf & "     *************** END BINDING ERROR ************************ -->" & vbCrLf
        End Class
    End Class


#End Region

End Namespace
