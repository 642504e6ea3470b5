' An Application record that stamps update_date with the current time whenever any other column is
' set. It does this by overriding SetValue, which the generated setters call.
Imports GalvaVik.Base.Data

Namespace Designer
	<Serializable()> _
	Public Class ApplicationRecord
		Inherits ApplicationRecordGen

		Public Sub New()
			MyBase.New()
		End Sub

		Public Sub New(ByVal record As BaseRecord)
			MyBase.New(CType(record, PhysicalRecord))
		End Sub

        Public Sub setUpdate_Date()
            Dim val As New ColumnValue(DateTime.Now)
            SetValue(val, ApplicationAccess.Instance.Update_dateColumn)
        End Sub

        Public Overrides Overloads Sub SetValue(ByVal val As ColumnValue, ByVal col As BaseColumn)
            MyBase.SetValue(val, col)
            ' Skipping update_date itself stops endless recursion, because setUpdate_Date calls
            ' this same SetValue with that column.
            If Not (TableAccess.Update_dateColumn.Equals(col)) Then
                setUpdate_Date()
            End If
        End Sub

	End Class
End Namespace
