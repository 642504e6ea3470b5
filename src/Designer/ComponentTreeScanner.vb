' Walks the application directory tree and runs code generation for the component definitions
' found along the way, ending the run with an exception as soon as a generator returns error text.
' ScanRoot lists the top level and hands each entry to one of two TraverseDirectories overloads.
' The folder overload filters folders and recurses into them. The file overload reads a definition
' and calls GenerateCDF, then GenerateSubComponents follows nested definitions back into the file
' overload. DesignerCache and the shared LastMessage carry state between calls, and ScanRoot
' resets both, so a run is started through it. The generator, timestamp and callbacks pass
' unchanged down every level.
Option Explicit On 

Imports System.IO
Imports BaseClasses
Imports BaseClasses.Utils
Imports BaseClasses.Data


Namespace Designer


    Partial Friend Class ComponentTreeScanner

        ''' <summary>
        ''' Attribute names looked up in component definitions; the scan itself reads Type, Name and
        ''' Description.
        ''' </summary>
        Friend Const IdKey As String = "ID"
        Friend Const TypeKey As String = "Type"
        Friend Const ParentKey As String = "Parent"
        Friend Const TemplatePathKey As String = "TemplatePath"
        Friend Const CdfPathKey As String = "CDFPath"
        Friend Const DescriptionKey As String = "Description"
        Friend Const NameKey As String = "Name"


        ''' <summary>
        ''' Only the top level of the application directory is listed here, and each entry at that
        ''' level gets "root" as its parent; deeper levels are reached through TraverseDirectories.
        ''' An exception raised by code generation is not caught here, so the caller receives the
        ''' first failing component's messages.
        ''' </summary>
        Friend Shared Sub ScanRoot(ByRef TopLevelTemplateCDF As CodeGenerator.XslCodeGenerator, _
                                 ByRef Timestamp As DateTime, ByRef ReportStatus As SectionHandler, _
                               ByRef MessageOnly As BuildProgressForm.IncrementHandler)

            ' Cleared first so every definition is read fresh from disk for this run, and no
            ' message of an earlier run is dropped as a repeat.
            DesignerCache.ClearAll()
            LastMessage = Nothing

            Dim root As New IO.DirectoryInfo(SharedUtils.GetApplicationDirectory)
            Dim f As FileSystemInfo
            Dim dirs() As FileSystemInfo = root.GetFileSystemInfos()
            ' Each entry is sent to the overload that matches its runtime type, directory or file.
            For Each f In dirs
                If TypeOf f Is DirectoryInfo Then
                    TraverseDirectories(CType(f, DirectoryInfo), "root", TopLevelTemplateCDF, Timestamp, ReportStatus, MessageOnly)
                Else
                    TraverseDirectories(CType(f, FileInfo), "root", TopLevelTemplateCDF, Timestamp, ReportStatus, MessageOnly)
                End If
            Next f
        End Sub

        ''' <summary>
        ''' Handles a folder, which is skipped if it is marked hidden, system, temporary or offline,
        ''' or is named _vti_cnf. Only folders accepted by DesignerUtilities.IsReservedFolderName
        ''' are examined further, so any other folder ends the walk for its branch.
        ''' </summary>
        Private Shared Sub TraverseDirectories(ByVal root As DirectoryInfo, ByVal parentDirName As String, _
                                        ByRef TopLevelTemplateCDF As CodeGenerator.XslCodeGenerator, _
                                        ByRef Timestamp As DateTime, ByRef ReportStatus As SectionHandler, _
                                        ByRef MessageOnly As BuildProgressForm.IncrementHandler)

            If Not IsNothing(root) Then
                ' The four flags are combined into one mask, so a single one is enough; a folder
                ' with only Hidden set returns here.
                If CBool(root.Attributes And (FileAttributes.Hidden Or FileAttributes.System Or FileAttributes.Temporary Or FileAttributes.Offline)) Then
                    Return
                End If

                ' Both sides are lower-cased with the invariant culture, so _VTI_CNF and _vti_cnf
                ' are skipped alike.
                If StringUtils.InvariantLCase(root.Name) = StringUtils.InvariantLCase("_vti_cnf") Then
                    Return
                End If
            End If

            ' The folder is reported with type "(folder)" and an empty definition path, which
            ' GenerateCDF ignores. Each of its children receives this folder's full path as its
            ' parent.
            If DesignerUtilities.IsReservedFolderName(root.Name) Then

                ' INVOKE CALLBACK TO GENERATE COMPONENTS IN THE CURRENT FOLDER.
                GenerateCDF(parentDirName, "(folder)", root.Name, "", "", "", _
                                TopLevelTemplateCDF, Timestamp, ReportStatus, MessageOnly)

                ' RECURSIVELY SCAN ALL SUBDIRECTORIES
                Dim f As FileSystemInfo
                ' The children are listed from disk on each visit, so the depth of recursion
                ' follows the depth of folders.
                Dim dirs() As FileSystemInfo = root.GetFileSystemInfos()
                For Each f In dirs
                    If TypeOf f Is DirectoryInfo Then
                        TraverseDirectories(CType(f, DirectoryInfo), root.FullName, _
                                            TopLevelTemplateCDF, Timestamp, ReportStatus, MessageOnly)
                    Else
                        TraverseDirectories(CType(f, FileInfo), root.FullName, _
                                            TopLevelTemplateCDF, Timestamp, ReportStatus, MessageOnly)
                    End If
                Next f
            End If


        End Sub
        ''' <summary>
        ''' Handles one component: parent is its definition file and FileEntry is its template.
        ''' Type, Name and Description come from the definition held in DesignerCache under parent's
        ''' path. Only Description is guarded: a failure while reading Type or Name leaves this
        ''' method.
        ''' </summary>
        Private Shared Sub TraverseDirectories(ByVal FileEntry As FileInfo, ByVal parent As FileInfo, _
                                         ByRef TopLevelTemplateCDF As CodeGenerator.XslCodeGenerator, _
                                        ByRef Timestamp As DateTime, ByRef ReportStatus As SectionHandler, _
                                        ByRef MessageOnly As BuildProgressForm.IncrementHandler)

            Dim ComponentType As String
            Dim CompDefinition As ComponentDefinitions.ComponentDefinition = DesignerCache.GetOrCreateComponentDefinition(parent.FullName)
            ComponentType = CompDefinition.GetSelfAttribute(TypeKey)

            Dim ComponentName As String = CompDefinition.GetSelfAttribute(NameKey)
            Dim description As String
            Try
                description = CompDefinition.GetSelfAttribute(DescriptionKey)
            Catch
                description = ""
            End Try


            ' The template's own folder becomes the folder path of the generated component.
            Dim ParentFolder As String = FileEntry.Directory.FullName

            ' INVOKE CALLBACK TO GENERATE COMPONENTS IN THE CURRENT FOLDER.
            If FileEntry.Name <> "" Then
                ' Runs only for a non-empty file name. The component is generated before its
                ' subcomponents, so a thrown generation error stops the walk into them.
                GenerateCDF(ParentFolder, ComponentType, FileEntry.FullName, parent.FullName, description, _
                             ComponentName, TopLevelTemplateCDF, Timestamp, ReportStatus, MessageOnly)

                GenerateSubComponents(FileEntry, parent, CompDefinition, TopLevelTemplateCDF, _
                              Timestamp, ReportStatus, MessageOnly)
            End If

        End Sub
        ''' <summary>
        ''' Treats each attribute group of the definition as a subcomponent. The group's Name
        ''' selects a compositor entry whose Type names a definition file &lt;type&gt;.xml in the
        ''' template's folder. For example, a group whose compositor Type is Grid, under a template
        ''' in folder Pages, resolves to Pages\Grid.xml; if that file does not exist, the group is
        ''' passed over silently. Each definition that is found is generated and then walked through
        ''' the file overload, so nesting continues to any depth.
        ''' </summary>
        Private Shared Sub GenerateSubComponents(ByVal FileEntry As FileInfo, ByVal parent As FileInfo, ByVal cdf As ComponentDefinitions.ComponentDefinition, _
                                        ByRef TopLevelTemplateCDF As CodeGenerator.XslCodeGenerator, _
                                       ByRef Timestamp As DateTime, ByRef ReportStatus As SectionHandler, _
                                       ByRef MessageOnly As BuildProgressForm.IncrementHandler)

            Dim ComponentAttributes As IDictionary = cdf.GetAttributeGroups()
            Dim ComponentAttributesEntry As DictionaryEntry
            Dim Component As ComponentDefinitions.ComponentAttributeGroup
            Dim ComponentName As String
            Dim ComponentType As String
            Dim file As FileInfo
            Dim ParentFolder As String

            For Each ComponentAttributesEntry In ComponentAttributes

                Component = CType(ComponentAttributesEntry.Value, ComponentDefinitions.ComponentAttributeGroup)

                ComponentName = Component.GetAttribute(NameKey)
                ' The Type comes from the parent definition's compositor entry for this name, not
                ' from the group itself.
                ComponentType = cdf.GetCompositorAttribute(ComponentName, TypeKey)
                ComponentName = Component.GetAttribute(NameKey)

                ' The path is joined with a backslash, in Windows path form.
                file = New FileInfo(FileEntry.Directory.FullName & "\" & ComponentType & ".xml")

                If file.Exists Then

                    Dim newCdf As ComponentDefinitions.ComponentDefinition = New ComponentDefinitions.ComponentDefinition(file.FullName)
                    ' The Layout attribute is taken relative to the same folder and becomes the
                    ' subcomponent's template path. Layoutf is typed Object, so its FullName is
                    ' read late-bound.
                    Dim Layoutf As Object = _
                    New FileInfo(FileEntry.Directory.FullName & "\" & Component.GetAttribute("Layout"))


                    ' The parent template's full path, not its folder, is given as the
                    ' subcomponent's folder path.
                    ParentFolder = FileEntry.FullName

                    GenerateCDF(ParentFolder, ComponentType, CStr(Layoutf.fullname), file.FullName, "subCompDesc", _
                ComponentName, TopLevelTemplateCDF, Timestamp, ReportStatus, MessageOnly)
                    ' The layout is walked with the .xml file as its definition, which reads that
                    ' definition through the cache and repeats this step for its own groups.
                    TraverseDirectories(CType(Layoutf, FileInfo), file, TopLevelTemplateCDF, _
                                 Timestamp, ReportStatus, MessageOnly)
                End If
            Next


        End Sub
        ''' <summary>
        ''' Runs the generator on one definition file and sorts the messages it returns. Plain
        ''' strings count as errors: they are joined one per line and thrown together as a single
        ''' exception. Two-element arrays of level and text go to ReportProgress as they arrive. The
        ''' definition is dropped from DesignerCache only after a run with no string messages; a run
        ''' that throws leaves it cached until the next ScanRoot.
        ''' </summary>
        Private Shared Sub GenerateCDF(ByVal Cdfpath As String, ByVal Type As String, _
                             ByVal Templatepath As String, ByVal CDFFile As String, _
                             ByVal Description As String, ByVal Name As String, _
                             ByRef TopLevelTemplateCDF As CodeGenerator.XslCodeGenerator, _
                              ByRef Timestamp As DateTime, ByRef ReportStatus As SectionHandler, _
                               ByRef MessageOnly As BuildProgressForm.IncrementHandler)

            ' Folders and entries without a definition file generate nothing.
            If Type <> "(folder)" AndAlso CDFFile.Length <> 0 Then
                ' The returned list may mix both message forms in any order.
                Dim messages As IList = CodeGenerator.ComponentGenerator2.GenerateCodeForComponentAndCDF(CDFFile, _
                        Timestamp, TopLevelTemplateCDF, ReportStatus, MessageOnly)

                Dim totalMessage As String = ""
                Dim messageText As String = ""
                For Each m As Object In messages
                    If TypeOf m Is String Then
                        messageText = CType(m, String)
                        ' LastMessage is shared and outlives this call, so a message equal to the
                        ' last one seen in this run, even from an earlier component, is dropped.
                        If LastMessage <> messageText Then
                            totalMessage = totalMessage + messageText + ControlChars.NewLine
                        End If
                    ElseIf TypeOf m Is Object() Then
                        ' The array holds the level at index 0 and the text at index 1, and it is
                        ' reported with normal priority.
                        Dim a As Object() = CType(m, Object())
                        Dim mType As MessageHub.MessageLevel = CType(a(0), MessageHub.MessageLevel)
                        messageText = CType(a(1), String)
                        If LastMessage <> messageText Then
                            ReportProgress(ReportStatus, messageText, mType, MessageHub.MessagePriority.Normal)
                        End If

                    End If
                    ' Updated for every item. An item of neither form keeps the previous text, so
                    ' the same text is still treated as a repeat. Example: the strings "A", "A",
                    ' "B" build "A", a new line, "B", a new line.
                    LastMessage = messageText
                Next

                ' Reported array messages never cause this throw; only collected strings do.
                If totalMessage.Length > 0 Then
                    Throw New Exception(totalMessage)
                End If

                DesignerCache.RemoveComponentDefinition(CDFFile)
            End If
        End Sub


        ''' <summary>
        ''' Used only for message compressing purposes.
        ''' </summary>
        Friend Shared LastMessage As String

        ''' <summary>
        ''' Sends the message to the section handler with no sender; when the handler is Nothing,
        ''' nothing is reported.
        ''' </summary>
        Private Shared Sub ReportProgress(ByRef callback As SectionHandler, ByVal message As String, _
                ByVal mesType As MessageHub.MessageLevel, ByVal priority As MessageHub.MessagePriority)
            If Not callback Is Nothing Then

                Dim e As New StatusMessageEventArgs(message, mesType, priority)
                callback.Invoke(Nothing, e)
            End If
        End Sub


    End Class


End Namespace
