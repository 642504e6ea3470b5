' Record class for Application_Data rows. It overrides SetValue so that any change to an
' already-created record stamps Update_Date, and setUpdate_Date passes that stamp on to the parent
' Application record. It also reports whether a user-type table's deployed definition marks it as
' a user or role table.
Option Strict Off
option explicit on 
Imports GalvaVik.Base
Imports GalvaVik.Base.Data
Imports System.Web

Namespace Designer


    ''' <summary>
    ''' The DataRecord Class for the Application_Data table.
    ''' </summary>
<Serializable()> _
Public class Application_DataRecord
    Inherits Application_DataRecordGen
    Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' With Option Strict Off, a BaseRecord can be passed to the PhysicalRecord base constructor.
    ''' Anything that is not a PhysicalRecord fails at run time.
    ''' </summary>
    Sub New(ByVal record As BaseRecord)
        MyBase.New(record)
    End Sub

    Public Sub setUpdate_Date()
		Dim appId As Long
   		Dim update_DateColumnValue As New ColumnValue(DateTime.Now)
   		' This SetValue hits the Update_Date guard in the override, so it does not call back into
   		' setUpdate_Date.
   		SetValue(update_DateColumnValue, TableAccess.Update_DateColumn)
		appId = getApplication_IdFieldValue()
		' An Application_Id of 0 or less skips the parent lookup.
		If appId > 0 Then
   			Dim oApp As ApplicationRecord
			oApp = ApplicationAccess.Instance.GetRecord(appId, True)
			If Not IsNothing(oApp) Then
				oApp.setUpdate_Date()
			End If
   		End If
	End Sub

    Public Overrides Sub SetValue(val As ColumnValue, col As BaseColumn)
		MyBase.SetValue(val,Col)
		' This guard keeps setUpdate_Date from recursing without end, because that method itself
		' sets Update_Date.
		if (TableAccess.Update_DateColumn.Equals(col)) OrElse (TableAccess.Create_DateColumn.Equals(col)) then
			' don't update update_Date on a change to create_Date/update_Date
		else
			if IsCreated Then
				Call setUpdate_Date()
			End if
		End If

	End Sub


    Public Function isUserNameTable() As Boolean
        Dim xmlDef As XmlTableDefinition
        ' Only user-type tables are checked, and the check uses the deployed XML, not the source
        ' XML.
        if XmlTableDefinition.IsUserType(getTable_TypeFieldValue()) then
            Dim xmlStr As String = getDeployed_XMLFieldValue()
            xmlDef = New XmlTableDefinition(xmlStr)
            return xmlDef.GetIsUserTable()
        else
            return false
        End if
    End Function

    Public Function isUserRolesTable() As Boolean
        Dim xmlDef As XmlTableDefinition
        if XmlTableDefinition.IsUserType(getTable_TypeFieldValue()) then
            Dim xmlStr As String = getDeployed_XMLFieldValue()
            xmlDef = New XmlTableDefinition(xmlStr)
            return xmlDef.GetIsRoleTable()
        else
            return false
        End if
    End Function

End class

End Namespace
