' A StreamWriter opened on a path, either overwriting or appending, plus helpers that write a
' whole string through CommonUtils.WriteTextFile without appending.
Imports GalvaVik.Designer

Public Class FileWriter
	Inherits System.IO.StreamWriter
	Sub New(ByVal filepath As String)
		MyBase.New(filepath, False)
		m_fileToWrite = filepath
	End Sub

	Sub New(ByVal filepath As String, ByVal append As Boolean)
		MyBase.New(filepath, append)
	End Sub

	Private m_fileToWrite As String

	Public Shared Sub write1(ByVal strPath As String, ByVal strData As String)
		CommonUtils.WriteTextFile(strPath, strData, False)
	End Sub

	''' <summary>
	''' Returns True when the write succeeds and False when it throws any exception.
	''' </summary>
	Public Function SaveTextToFile(ByVal strData As String, ByVal FullPath As String, Optional ByVal ErrInfo As String = "") As Boolean
		Try
			CommonUtils.WriteTextFile(FullPath, strData, False)
			Return True
		Catch ex As Exception
			ErrInfo = ex.Message
		End Try
		Return False
	End Function
End Class
