' Base record for Application_Data rows. Every instance is bound to the shared
' Application_DataAccess singleton, whose typed column properties are used by the paired get/set
' methods for each field. Getters read a ColumnValue and convert it. Most setters wrap the value
' in a ColumnValue and pass it to SetValue, which Application_DataRecord overrides to stamp
' Update_Date.
Option Strict Off
option explicit on 
Imports GalvaVik.Base
Imports GalvaVik.Base.Data

Namespace Designer


    ''' <summary>
    ''' Record Class for the Application_Data table; handles interface with core
    ''' </summary>
<System.Serializable()> _
public class Application_DataRecordGen
    Inherits PhysicalRecord


    ''' <summary>
    ''' This field is set once per type from Instance. That read runs the Instance getter, which
    ''' also resets the current directory.
    ''' </summary>
    Public Shared ReadOnly TableAccess As Application_DataAccess = Application_DataAccess.Instance

#Region " Constructors "
    protected Sub New()
        MyBase.New(TableAccess)
    End Sub

    ''' <summary>
    ''' The copied record is bound to the same shared TableAccess.
    ''' </summary>
    protected Sub New(ByVal record As PhysicalRecord)
        MyBase.New(record, TableAccess)
    End Sub
#End Region

    Public Function getCreate_Date(Optional defVal As DateTime = Nothing) As DateTime
        Dim val As ColumnValue
        val = GetValue(TableAccess.Create_DateColumn)
        ' When the column is null, defVal is returned. Omitted, defVal is DateTime's default of
        ' 00:00 on 1 January 0001.
        getCreate_Date = CDate(IIf(val.IsNull, defVal, val.ToDateTime()))
    End Function

    Public Function getUpdate_Date(Optional defVal As DateTime = Nothing) As DateTime
        Dim val As ColumnValue
        val = GetValue(TableAccess.Update_DateColumn)
        getUpdate_Date = CDate(IIf(val.IsNull, defVal, val.ToDateTime()))
    End Function


    Public Function getTable_NameFieldValue() As String
		Return GetValue(TableAccess.Table_NameColumn).ToString()
    End Function


    ''' <summary>
    ''' Because SetValue is overridable, this call reaches Application_DataRecord's override on
    ''' those instances. A change to a created record therefore also stamps Update_Date.
    ''' </summary>
    Public Sub setTable_NameFieldValue(val As String)
		Dim colVal As ColumnValue
		colVal = New ColumnValue(val)
        SetValue(colVal, TableAccess.Table_NameColumn)
    End Sub

    Public Function getTable_TypeFieldValue() As String
		Return GetValue(TableAccess.Table_TypeColumn).ToString()
    End Function


    Public Sub setTable_TypeFieldValue(val As String)
		Dim colVal As ColumnValue
		colVal = New ColumnValue(val)
        SetValue(colVal, TableAccess.Table_TypeColumn)
    End Sub

    ''' <summary>
    ''' The column value is converted with ToInt64. Application_DataRecord.setUpdate_Date relies on
    ''' this value being greater than zero to find the parent.
    ''' </summary>
    Public Function getApplication_IdFieldValue() As Long
		Return GetValue(TableAccess.Application_IdColumn).ToInt64()
    End Function


    Public Sub setApplication_IdFieldValue(val As String)
		' This overload uses SetString rather than building a ColumnValue and calling SetValue.
		SetString(val, TableAccess.Application_IdColumn)
    End Sub

    Public Sub setApplication_IdFieldValue(val As Long)
		' The Long is passed on as its text form, so 15 becomes "15".
		setApplication_IdFieldValue(val.ToString())

    End Sub

    Public Function getSource_XMLFieldValue() As String
		Return GetValue(TableAccess.Source_XMLColumn).ToString()
    End Function


    Public Sub setSource_XMLFieldValue(val As String)
		Dim colVal As ColumnValue
		colVal = New ColumnValue(val)
        SetValue(colVal, TableAccess.Source_XMLColumn)
    End Sub

    Public Function getSource_VersionFieldValue() As String
		Return GetValue(TableAccess.Source_VersionColumn).ToString()
    End Function


    Public Sub setSource_VersionFieldValue(val As String)
		Dim colVal As ColumnValue
		colVal = New ColumnValue(val)
        SetValue(colVal, TableAccess.Source_VersionColumn)
    End Sub

    Public Function getDeployed_XMLFieldValue() As String
		Return GetValue(TableAccess.Deployed_XMLColumn).ToString()
    End Function


    Public Sub setDeployed_XMLFieldValue(val As String)
		Dim colVal As ColumnValue
		colVal = New ColumnValue(val)
        SetValue(colVal, TableAccess.Deployed_XMLColumn)
    End Sub

    Public Function getDeployed_VersionFieldValue() As String
		Return GetValue(TableAccess.Deployed_VersionColumn).ToString()
    End Function


    Public Sub setDeployed_VersionFieldValue(val As String)
		Dim colVal As ColumnValue
		colVal = New ColumnValue(val)
        SetValue(colVal, TableAccess.Deployed_VersionColumn)
    End Sub

    Public Function getDB_Connection_NameFieldValue() As String
		Return GetValue(TableAccess.DB_Connection_NameColumn).ToString()
    End Function


    Public Sub setDB_Connection_NameFieldValue(val As String)
		Dim colVal As ColumnValue
		colVal = New ColumnValue(val)
        SetValue(colVal, TableAccess.DB_Connection_NameColumn)
    End Sub

    Public Function getTable_StatusColumnFieldValue() As String
		Return GetValue(TableAccess.Table_StatusColumn).ToString()
    End Function


    Public Sub setTable_StatusColumnFieldValue(val As String)
		Dim colVal As ColumnValue
		colVal = New ColumnValue(val)
        SetValue(colVal, TableAccess.Table_StatusColumn)
    End Sub

End class

End Namespace
