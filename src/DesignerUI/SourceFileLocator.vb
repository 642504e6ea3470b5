' Maps a designer file path to a related file: the record class in the template directory, the
' data-access class in the base directory, or the code-behind, page or controls source of an .aspx
' or .ascx page. Each Find function has two branches. For SQL-object and record-style files it
' strips known suffixes, builds a class name with NameFormatter and checks that the file exists.
' For other existing code files it works on the page extensions. A branch that finds nothing
' returns either an empty string or Nothing, so callers must test for both.
Imports System.IO

Imports BaseClasses.Utils
Imports GalvaVik.Designer

Namespace DesignerUI
	Partial Friend Class SourceFileLocator

		''' <summary>
		''' This flag is shared, so one Suspend blocks CanReloadOrSave for every caller until
		''' Resume. Calls do not nest: a single Resume clears any number of Suspends.
		''' </summary>
		Friend Shared SuspendedFlag As Boolean = False
		''' <summary>
		''' This is the backing field of Verbose. Because it is Friend, it can also be set without
		''' the property.
		''' </summary>
		Friend Shared VerboseFlag As Boolean = False

		''' <summary>
		''' Reads the node's Tag as a path and passes it to the string overload. A missing node or
		''' Tag returns False, and so does any exception, including a Tag that CStr cannot convert.
		''' </summary>
		Friend Shared Function HasTaggedSource(ByVal node As TypedTreeNode, Optional ByVal flag As Boolean = False) As Boolean
			Try
				If (IsNothing(node) OrElse IsNothing(node.Tag)) Then
					Return False
				End If
				Dim path As String = CStr(node.Tag)
				If (IsNothing(path)) Then
					Return False
				End If
				Return HasTaggedSource(path, flag)
			Catch ex As Exception
				Return False
			End Try
		End Function

		Friend Shared Sub Suspend()
			SuspendedFlag = True
		End Sub

		Friend Shared Function FindRecordSource(ByVal filePath As String) As String
			' A path that is not a SQL object and does not end in Record.vb or Record.cs, compared
			' case-insensitively, is already the answer and is returned unchanged.
			If DesignWorkspace.IsNotSqlObject(filePath) AndAlso Not StringUtils.InvariantUCase(filePath).EndsWith(StringUtils.InvariantUCase("Record.vb")) AndAlso Not StringUtils.InvariantUCase(filePath).EndsWith(StringUtils.InvariantUCase("Record.cs")) Then
				Return filePath
			End If
			' This branch is reached by SQL-object files and by record files. The extension always
			' follows the project's code language, not the extension of the input file.
			If DesignWorkspace.IsSqlObjectFile(filePath) OrElse DesignWorkspace.IsNotSqlObject(filePath) Then
				Dim baseName, templateDir, candidate As String
				Dim fileName As String = Path.GetFileName(filePath)
				baseName = ""
				templateDir = DesignerContext.GetTemplateDirectory() & "\"
				Dim extension As String = ""
				If DesignerContext.GetCodeLanguage() = System.Management.CodeLanguage.VB Then
					extension = ".vb"
				Else
					extension = ".cs"
				End If
				' The "sqltable", "sqlquery" and "sqlview" suffixes are stripped before "record".
				' Example: "orderssqltable.vb" becomes "orders". The candidate is then the
				' template directory plus NameFormatter.GetTableClassName of that plus ".vb".
				baseName = StringUtils.InvariantReplace(StringUtils.InvariantReplace(StringUtils.InvariantReplace(StringUtils.InvariantReplace(fileName, "sqltable" & extension, ""), "sqlquery" & extension, ""), "sqlview" & extension, ""), "record" & extension, "")
				candidate = templateDir & NameFormatter.GetTableClassName(baseName) & extension
				' When the candidate does not exist, the function falls through to the final empty
				' string.
				If File.Exists(candidate) Then
					Return candidate
				End If
			Else
				' A file of neither kind that exists as a code file is returned with its code
				' extension stripped by StripCodeExtension.
				If DesignWorkspace.CodeFileExists(filePath) Then
					filePath = DesignWorkspace.StripCodeExtension(filePath)
					Return filePath
				End If
				Return ""
			End If
			Return ""
		End Function

		''' <summary>
		''' Resolves the opposite way from FindRecordSource. From a table, view or query file it
		''' finds the record class in the template directory. From a code file it resolves the
		''' matching page or code-behind path.
		''' </summary>
		Friend Shared Function FindCodeBehindFile(ByVal filePath As String) As String
			If DesignWorkspace.IsNotSqlObject(filePath) Then
				If StringUtils.InvariantUCase(filePath).EndsWith(StringUtils.InvariantUCase("record.vb")) OrElse StringUtils.InvariantUCase(filePath).EndsWith(StringUtils.InvariantUCase("record.cs")) Then
					Return filePath
				End If
			End If
			If DesignWorkspace.IsSqlObjectFile(filePath) OrElse DesignWorkspace.IsNotSqlObject(filePath) Then
				Dim baseName, templateDir As String
				Dim fileName As String = Path.GetFileName(filePath)
				baseName = ""
				templateDir = DesignerContext.GetTemplateDirectory() & "\"
				Dim extension As String = ""
				If DesignerContext.GetCodeLanguage() = System.Management.CodeLanguage.VB Then
					extension = ".vb"
				Else
					extension = ".cs"
				End If
				' Longer suffixes go first: stripping "table.vb" before "sqltable.vb" would turn
				' "orderssqltable.vb" into "orderssql". With "orderstable.vb" the base is
				' "orders", and the result is the template directory plus
				' GetRecordClassName("orders") plus ".vb", if that file exists.
				baseName = StringUtils.InvariantReplace(StringUtils.InvariantReplace(StringUtils.InvariantReplace(StringUtils.InvariantReplace(StringUtils.InvariantReplace(StringUtils.InvariantReplace(fileName, "sqltable" & extension, ""), "sqlquery" & extension, ""), "sqlview" & extension, ""), "view" & extension, ""), "query" & extension, ""), "table" & extension, "")
				Dim recordName As String = NameFormatter.GetRecordClassName(baseName)
				' A missing record file falls through to Return Nothing, unlike the code-file
				' branch, which returns an empty string.
				If File.Exists(templateDir & recordName & extension) Then
					Return templateDir & recordName & extension
				End If
			Else
				If DesignWorkspace.CodeFileExists(filePath) Then
					' The match is made anywhere in the upper-cased path. A .controls file maps to
					' its page through GetAspxFromControlPath.
					If StringUtils.InvariantUCase(filePath).IndexOf(StringUtils.InvariantUCase(".controls.vb")) >= 0 OrElse StringUtils.InvariantUCase(filePath).IndexOf(StringUtils.InvariantUCase(".controls.cs")) >= 0 Then
						Return DesignerContext.GetAspxFromControlPath(filePath)
					End If
					' A path that already names a code-behind file is returned as it is.
					If StringUtils.InvariantUCase(filePath).IndexOf(StringUtils.InvariantUCase(".aspx.vb")) >= 0 OrElse StringUtils.InvariantUCase(filePath).IndexOf(StringUtils.InvariantUCase(".aspx.cs")) >= 0 OrElse StringUtils.InvariantUCase(filePath).IndexOf(StringUtils.InvariantUCase(".ascx.vb")) >= 0 OrElse StringUtils.InvariantUCase(filePath).IndexOf(StringUtils.InvariantUCase(".ascx.cs")) >= 0 Then
						Return filePath
					End If
					Dim codeExt As String = If(DesignerContext.GetCodeLanguage() = System.Management.CodeLanguage.VB, ".vb", ".cs")
					' Tries "page.aspx" to "page.vb" (or "page.cs") first. If that file is absent,
					' "page.aspx.vb" (or "page.aspx.cs") is returned without checking that it exists.
					Dim replacedPath As String = StringUtils.InvariantReplace(StringUtils.InvariantReplace(filePath, ".aspx", codeExt), ".ascx", codeExt)
					Dim appendedPath As String = filePath & codeExt
					If File.Exists(replacedPath) Then
						Return replacedPath
					End If
					Return appendedPath
				End If
				Return ""
			End If
			Return Nothing
		End Function

		''' <summary>
		''' Returns a SQL-object file as it is. From a table, view, query or record file it finds
		''' the data-access class in the base directory, not the template directory. For page and
		''' code files it ends at GetTargetControlsPath.
		''' </summary>
		Friend Shared Function FindSourceFile(ByVal filePath As String) As String
			If DesignWorkspace.IsSqlObjectFile(filePath) Then
				Return filePath
			End If
			If DesignWorkspace.IsNotSqlObject(filePath) Then
				Dim fileName As String = Path.GetFileName(filePath)
				Dim baseName As String = ""
				Dim className As String
				Dim baseDir As String = DesignerContext.GetBaseDirectory() & "\"
				Dim extension As String = ""
				If DesignerContext.GetCodeLanguage() = System.Management.CodeLanguage.VB Then
					extension = ".vb"
				Else
					extension = ".cs"
				End If
				' Example: "ordersrecord.vb" becomes "orders", and the candidate is the base
				' directory plus GetTableSqlAccessClassName("orders", Nothing, False) plus the
				' extension.
				baseName = StringUtils.InvariantReplace(StringUtils.InvariantReplace(StringUtils.InvariantReplace(StringUtils.InvariantReplace(fileName, "record" & extension, ""), "view" & extension, ""), "query" & extension, ""), "table" & extension, "")
				className = NameFormatter.GetTableSqlAccessClassName(baseName, Nothing, False)
				If File.Exists(baseDir & className & extension) Then
					Return baseDir & className & extension
				End If
			Else
				If DesignWorkspace.CodeFileExists(filePath) Then
					' A .controls file is itself the source. A code-behind path is turned into its
					' controls path instead.
					If StringUtils.InvariantUCase(filePath).IndexOf(StringUtils.InvariantUCase(".controls.vb")) >= 0 OrElse StringUtils.InvariantUCase(filePath).IndexOf(StringUtils.InvariantUCase(".controls.cs")) >= 0 Then
						Return filePath
					End If
					If StringUtils.InvariantUCase(filePath).IndexOf(StringUtils.InvariantUCase(".aspx.vb")) >= 0 OrElse StringUtils.InvariantUCase(filePath).IndexOf(StringUtils.InvariantUCase(".aspx.cs")) >= 0 OrElse StringUtils.InvariantUCase(filePath).IndexOf(StringUtils.InvariantUCase(".ascx.vb")) >= 0 OrElse StringUtils.InvariantUCase(filePath).IndexOf(StringUtils.InvariantUCase(".ascx.cs")) >= 0 Then
						Return DesignerContext.GetTargetControlsPath(filePath)
					End If
					' Uses the same code-behind lookup as FindCodeBehindFile. Here the chosen path
					' goes on to GetTargetControlsPath instead of being returned.
					Dim codeExt As String = If(DesignerContext.GetCodeLanguage() = System.Management.CodeLanguage.VB, ".vb", ".cs")
					Dim replacedPath As String = StringUtils.InvariantReplace(StringUtils.InvariantReplace(filePath, ".aspx", codeExt), ".ascx", codeExt)
					Dim appendedPath As String = filePath & codeExt
					If File.Exists(replacedPath) Then
						filePath = replacedPath
					Else
						filePath = appendedPath
					End If
					Return DesignerContext.GetTargetControlsPath(filePath)
				End If
				Return ""
			End If
			Return Nothing
		End Function

		''' <summary>
		''' The brackets are needed because Resume is a VB keyword.
		''' </summary>
		Friend Shared Sub [Resume]()
			SuspendedFlag = False
		End Sub

		Friend Shared Function IsSuspended() As Boolean
			Return SuspendedFlag
		End Function

		''' <summary>
		''' Whether page files may be reloaded or saved now: not while the locator is suspended,
		''' unless ignoreSuspension is set.
		''' </summary>
		Friend Shared Function CanReloadOrSave(ByVal ignoreSuspension As Boolean) As Boolean
			Return ignoreSuspension OrElse Not SuspendedFlag
		End Function

		Friend Shared Property Verbose() As Boolean
			Get
				Return VerboseFlag
			End Get
			Set(ByVal value As Boolean)
				VerboseFlag = value
			End Set
		End Property

		Friend Shared Function IsAvailable() As Boolean
			Return False
		End Function

		Friend Enum PrimaryTabs
			Start = 0
			Design = 1
			Layout = 2
			PageClass = 3
			ControlClass = 4
			CodeTelescope = 5
		End Enum
	End Class
End Namespace
