' Helpers for a shared-lens tree page that look up files in the application directory, take a
' master page's bare name out of a file path, compare it with a current master page name, prune a
' list of catalog entries and test whether a tree already has a node with a given text. Each file
' lookup builds its own DatabaseConnectionManager over the application directory, so calls share
' no state beyond what the base constructor receives. MastedPageMatch relies on
' ExtractMasterpageName for the name it compares.
Imports System.IO
Imports BaseClasses.Utils
Imports GalvaVik.Designer

Namespace DesignerUI
    Friend Class ApplicationFileCollector
        Inherits SharedLensTreeBase

        Friend Sub New(ByVal settings As PageSettings, ByVal sharedLenses As SettingsWrapper)
            MyBase.New(settings, sharedLenses)
        End Sub

        Private Function GetMasterPageFileNames() As ArrayList
            ' A fresh manager scans the application directory by directory on every call, and its
            ' list is returned without a Nothing check, so callers must handle Nothing themselves.
            Dim projFiles As New DatabaseConnectionManager(SharedUtils.GetApplicationDirectory(), DatabaseConnectionManager.RetrievalType.ByDirectory)
            Return projFiles.GetFileNames()
        End Function

        Private Function GetMasterPageCount() As Integer
            Dim projFiles As New DatabaseConnectionManager(SharedUtils.GetApplicationDirectory(), DatabaseConnectionManager.RetrievalType.ByDirectory)

            Dim masterpageNames As ArrayList = projFiles.GetFileNames()

            ' A Nothing list counts as zero files instead of raising an error.
            If Not IsNothing(masterpageNames) Then
                Return masterpageNames.Count
            Else
                Return 0
            End If
        End Function

        Private Function ExtractMasterpageName(ByVal aMasterfileName As String) As String
            If Not IsNothing(aMasterfileName) Then
                If File.Exists(aMasterfileName) Then
                    Dim startIndex As Integer
                    Dim endIndex As Integer

                    Dim name As String = ""
                    name = StringUtils.InvariantUCase(aMasterfileName)
                    Dim foldername As String = ""
                    foldername = StringUtils.InvariantUCase("\")

                    Dim extension As String = ""
                    extension = StringUtils.InvariantUCase(".")

                    ' Only the upper-cased copy is searched; the substring comes from the original
                    ' path, so the name keeps its casing. Example: C:\Site\Main.master has its
                    ' last backslash at 7, so start is 8, the first dot after it is at 12, and the
                    ' result is Main.
                    startIndex = name.LastIndexOf(foldername)
                    ' With no backslash LastIndexOf gives -1, so start becomes 0 and the name runs
                    ' from the beginning of the string; with several dots only the text before the
                    ' first dot after the folder is kept.
                    startIndex = startIndex + 1
                    endIndex = name.IndexOf(extension, startIndex)

                    ' No dot after the start (endIndex -1) or an empty name such as \.master gives
                    ' an empty string.
                    If startIndex >= 0 And endIndex > startIndex Then
                        Return aMasterfileName.Substring(startIndex, endIndex - startIndex)
                    Else
                        Return ""
                    End If
                Else
                    Return ""
                End If

            Else
                Return ""
            End If
        End Function

        Private Function MastedPageMatch(ByVal aCurrentMasterPage As String, ByVal aLoopMasterFile As String) As Boolean
            Dim Match As Boolean = False

            If IsNothing(aCurrentMasterPage) OrElse IsNothing(aLoopMasterFile) Then
                Match = False
                Return Match
            End If

            If File.Exists(aLoopMasterFile) Then

                Dim loopMasterPageName As String = ""
                loopMasterPageName = ExtractMasterpageName(aLoopMasterFile)

                ' Both sides are upper-cased invariantly, so Main and MAIN match; a path whose
                ' name cannot be extracted gives an empty string, which matches only an empty
                ' current name.
                If StringUtils.InvariantUCase(loopMasterPageName).Equals(StringUtils.InvariantUCase(aCurrentMasterPage)) Then

                    Match = True
                Else
                    Match = False
                End If
            Else
                Match = False
            End If

            Return Match

        End Function

        ''' <summary>
        ''' Keeps only entries whose derived table-bean id is itself one of the control ids in the
        ''' list and removes the rest from the caller's list in place; it returns True on every
        ''' path.
        ''' </summary>
        Private Function StampOutListHaveOneAndOnlyOneMasterPage(ByRef aCriteriaToStampControls As ArrayList) As Boolean
            'This does ByRef changes to the input arraylist
            If IsNothing(aCriteriaToStampControls) OrElse aCriteriaToStampControls.Count < 1 Then Return True
            Dim AllControlHook As New Hashtable
            Dim ControlKey As String
            Dim LockDef As FieldCatalog.CatalogEntry
            Dim key As String
            Dim ControlNode As String
            For Each LockDef In aCriteriaToStampControls
                key = CType(LockDef, FieldCatalog.EntryKey).ControlUniqueId
                ' Hashtable.Add throws on a repeated ControlUniqueId, so the list must hold unique
                ' ids.
                AllControlHook.Add(key, LockDef)
            Next

            For Each ControlKey In AllControlHook.Keys
                ControlNode = NameFormatter.GetTableBeanIdFromControlId(ControlKey)

                If Not AllControlHook.ContainsKey(ControlNode) Then

                    ' Removing from the list while looping over the hashtable keys works because
                    ' the hashtable itself is not changed.
                    aCriteriaToStampControls.Remove(AllControlHook(ControlKey))

                End If
            Next

            Return True
        End Function

        Private Function ItemExist(ByVal tree As System.Windows.Forms.TreeView, ByVal addNode As DesignerCatalog.DesignerTreeNode) As Boolean
            Dim retNode As DesignerCatalog.DesignerTreeNode
            ' The search starts at the tree's TopNode and needs an exact text match; True means a
            ' node with addNode's text is already there.
            retNode = NodeTreeBase.FindNodeByExactText(CType(tree.TopNode, DesignerCatalog.DesignerTreeNode), addNode.Text)

            If IsNothing(retNode) Then
                Return False
            Else
                Return True
            End If
        End Function

    End Class
End Namespace
