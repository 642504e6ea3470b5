' A generated base for Application records, with typed getters and setters that map each column of
' the shared ApplicationAccess instance to GetValue and SetValue on PhysicalRecord. It also holds
' an adapter class that only passes a connection name to its base. The setters go through the
' overridable SetValue, so subclasses can react to every change. The two date columns have getters
' but no setters here.
Imports GalvaVik.Base.Data

Namespace Designer
	<Serializable()> _
	Public Class ApplicationRecordGen
		Inherits PhysicalRecord

		''' <summary>
		''' Captured once when the type is initialised. Both constructors pass it to the base class,
		''' so every record of this type shares the same column definitions.
		''' </summary>
		Public Shared ReadOnly TableAccess As ApplicationAccess = ApplicationAccess.Instance

		Protected Sub New()
			MyBase.New(TableAccess)
		End Sub

		Protected Sub New(ByVal record As PhysicalRecord)
			MyBase.New(record, TableAccess)
		End Sub

		''' <summary>
		''' When the column holds null, defVal is returned instead. If the caller omits defVal it is
		''' the Date default, so a null column cannot be told apart from a stored value equal to
		''' that default.
		''' </summary>
		Public Function getcreate_dateFieldValue(Optional ByVal defVal As Date = Nothing) As Date
			Dim cval As ColumnValue = GetValue(TableAccess.Create_dateColumn)
			Return IIf(cval.IsNull, defVal, cval.ToDateTime())
		End Function

		Public Function getupdate_dateFieldValue(Optional ByVal defVal As Date = Nothing) As Date
			Dim cval As ColumnValue = GetValue(TableAccess.Update_dateColumn)
			Return IIf(cval.IsNull, defVal, cval.ToDateTime())
		End Function

		''' <summary>
		''' Returns the column value's ToString result. Unlike the date getters, it takes no default
		''' parameter.
		''' </summary>
		Public Function getnameFieldValue() As String
			Return GetValue(TableAccess.NameColumn).ToString()
		End Function

		Public Sub setnameFieldValue(ByVal val As String)
			Dim val_ As New ColumnValue(val)
			SetValue(val_, TableAccess.NameColumn)
		End Sub

		Public Function getshort_nameFieldValue() As String
			Return GetValue(TableAccess.Short_nameColumn).ToString()
		End Function

		Public Sub setshort_nameFieldValue(ByVal val As String)
			Dim val_ As New ColumnValue(val)
			SetValue(val_, TableAccess.Short_nameColumn)
		End Sub

		Public Function getdirectoryFieldValue() As String
			Return GetValue(TableAccess.DirectoryColumn).ToString()
		End Function

		Public Sub setdirectoryFieldValue(ByVal val As String)
			Dim val_ As New ColumnValue(val)
			SetValue(val_, TableAccess.DirectoryColumn)
		End Sub

		Public Function getdescriptionFieldValue() As String
			Return GetValue(TableAccess.DescriptionColumn).ToString()
		End Function

		Public Sub setdescriptionFieldValue(ByVal val As String)
			Dim val_ As New ColumnValue(val)
			SetValue(val_, TableAccess.DescriptionColumn)
		End Sub

		Public Function getthemeFieldValue() As String
			Return GetValue(TableAccess.ThemeColumn).ToString()
		End Function

		Public Sub setthemeFieldValue(ByVal val As String)
			Dim val_ As New ColumnValue(val)
			SetValue(val_, TableAccess.ThemeColumn)
		End Sub

	End Class

	Public Class ApplicationSqlAccessGen
		Inherits SqlProvider.DynamicAccessAdapter

		Public Sub New(ByVal connectionName As String)
			MyBase.New(connectionName)
		End Sub

	End Class
End Namespace
