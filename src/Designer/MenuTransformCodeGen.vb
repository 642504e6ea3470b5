' Builds menu-related values for generated code from settings given to the constructor: a
' predefined menu step, the list of menu items, a shared list of names already used, the
' orientation and the menu file name. GetUniqueMenuComp records each name it hands out in the
' used-name list, so repeated calls never return the same name twice, case-insensitively.
' SetMenuHighlightName rewrites a layout file so that menu components pointing at this menu's file
' carry a highlight setting.
Imports BaseClasses
Imports BaseClasses.Utils
Imports BaseClasses.Utils.StringUtils
Imports BaseClasses.Utils.FileUtils

Namespace Designer

Partial Public Class MenuTransformCodeGen

#Region "Constructor"

    ''' <summary>
    ''' preDefinedMenu is passed ByRef, but only its current value is stored, so reassigning the
    ''' field later does not change the caller's variable.
    ''' </summary>
    Friend Sub New(ByRef preDefinedMenu As DatabaseConnectionWizardStep, _
                                ByVal MenuItemList As ArrayList, _
                                ByVal UsedMenuList As ArrayList, ByVal IsHorizontal As Boolean, ByVal MenuName As String)

        _preDefinedMenu = preDefinedMenu
        _MenuItemList = MenuItemList
        Me.UsedMenuList = UsedMenuList
        _IsHorizontal = IsHorizontal
        _MenuName = MenuName
        ' InitializeMenuItem runs only after all five fields are assigned, so it can read any of
        ' them.
        InitializeMenuItem()

    End Sub

#End Region

#Region "State_Variables"

    Private _preDefinedMenu As DatabaseConnectionWizardStep

    Private _MenuItemList As ArrayList

    ''' <summary>
    ''' Shared with the caller, which passes the list in. Entries are stored upper-cased with the
    ''' invariant culture, so lookups here ignore case.
    ''' </summary>
    Private _UsedMenuList As ArrayList
    Private _IsHorizontal As Boolean
    Private _MenuName As String

    Private Property preDefinedMenu() As DatabaseConnectionWizardStep
        Get
            Return _preDefinedMenu
        End Get
        Set(ByVal value As DatabaseConnectionWizardStep)
            _preDefinedMenu = value
        End Set
    End Property

    Private Property MenuItemList() As ArrayList
        Get
            Return _MenuItemList
        End Get
        Set(ByVal value As ArrayList)
            _MenuItemList = value
        End Set
    End Property

    Private Property UsedMenuList() As ArrayList
        Get
            Return _UsedMenuList
        End Get
        Set(ByVal value As ArrayList)
            _UsedMenuList = value
        End Set
    End Property

    Private Property IsHorizontal() As Boolean
        Get
            Return _IsHorizontal
        End Get
        Set(ByVal value As Boolean)
            _IsHorizontal = value
        End Set
    End Property

    Private Property MenuName() As String
        Get
            Return _MenuName
        End Get
        Set(ByVal value As String)
            _MenuName = value
        End Set
    End Property

#End Region

#Region "Functions related to code Gen for dot Menu_Utils.vb"

    Public Function IsHorizontalMenu() As Boolean
        Return IsHorizontal
    End Function

    ''' <summary>
    ''' Returns a name not yet in UsedMenuList. On a clash it retries with basename plus index, then
    ''' with the index one higher, recursing until a free name is found. For example, if "FILE" and
    ''' "ITEM1" are taken, calling with ("File", "Item", 1) tries "Item1" and then "Item2", and
    ''' returns "Item2". Blank or Nothing input returns Nothing, and any exception returns an empty
    ''' string.
    ''' </summary>
    Public Function GetUniqueMenuComp(ByVal name As String, ByVal basename As String, ByVal index As Integer) As String
        Try
            If name Is Nothing OrElse name.Trim() = "" Then
                Return Nothing
            End If
            If UsedMenuList.Contains(InvariantUCase(name)) Then
                name = basename + index.ToString
                index = index + 1
                Return GetUniqueMenuComp(name, basename, index)
            End If
            ' The chosen name is recorded only when a menu item list exists; otherwise it is
            ' returned without being reserved.
            If Not MenuItemList Is Nothing Then
                UsedMenuList.Add(InvariantUCase(name))
            End If
            Return name

        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try

        Return ""
    End Function

    Public Function GetMenuFile() As String
        Return MenuName
    End Function

    ''' <summary>
    ''' Strips everything from the first dot onward, so "Main.menu" gives "Main"; a name with no dot
    ''' comes back whole.
    ''' </summary>
    Public Function GetMenuName() As String
        Dim strarray() As String = (MenuName).Split(New Char() {"."c})
        Return CStr(strarray.GetValue(0))
    End Function

    ''' <summary>
    ''' Reads the MenuItemNumber option under NewAppOptions/MenuControls, with 0 as the fallback.
    ''' </summary>
    Public Function GetNumOfMenuItems() As Integer
        Return CInt(AppInfoSettings.Current.GetOptionInteger("MenuItemNumber", "NewAppOptions/MenuControls", 0))
    End Function

    Private Function CallMe() As String
        Console.WriteLine("Inside Call Me of the Menu Transform Code Gen")
        Return ""
    End Function

    Public Function SameStrings(ByVal str1 As String, ByVal str2 As String) As Boolean
        If InvariantUCase(str1).Equals(InvariantUCase(str2)) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Resolves CBFLayoutFile against the application path and opens it only when it exists and
    ''' passes the save check. Every Menu-type component whose Layout file name equals MenuName then
    ''' gets a HiliteSettings passthrough attribute set to MenuItemName. Errors are written to the
    ''' console.
    ''' </summary>
    Private Sub SetMenuHighlightName(ByVal MenuItemName As String, ByVal CBFLayoutFile As String)
        Dim CDF As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition = Nothing
        If (CBFLayoutFile IsNot Nothing) Then
            CBFLayoutFile = SharedUtils.GetApplicationPath("", GetFilePath(CBFLayoutFile))
        End If
        If (System.IO.File.Exists(CBFLayoutFile)) AndAlso (GalvaVik.DesignerUI.Editing.MigrationHelpers.CheckIfSaveSuccess(CBFLayoutFile, False, True, "saved")) Then
            Try
                CDF = New GalvaVik.Designer.ComponentDefinitions.ComponentDefinition(CBFLayoutFile)
                If CDF IsNot Nothing Then
                    Dim vcDesignFileText As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition = New GalvaVik.Designer.ComponentDefinitions.ComponentDefinition()
                    ' A second, empty definition parses the raw file text only to enumerate the
                    ' component ids. Attributes are read from and written to CDF.
                    Dim pComponentTree As IDictionary = vcDesignFileText.GetSubComponentAttributeGroups(ReadTextFile(CBFLayoutFile, False))
                    Dim pComponentTreeEnumeration As IEnumerator = pComponentTree.Keys.GetEnumerator
                    Dim pComponentTreeIndex As Integer = 0
                    While pComponentTreeEnumeration.MoveNext
                        Dim componentId As String = CStr(pComponentTreeEnumeration.Current)
                        Dim currentCompositor As GalvaVik.Designer.ComponentDefinitions.ComponentAttributeGroup = CDF.GetCompositor(componentId)
                        If (currentCompositor.IsAttributePresent("Type")) AndAlso (currentCompositor.GetAttribute("Type").Equals("Menu")) Then
                            If (currentCompositor.IsAttributePresent("Layout")) AndAlso (GetFileName(currentCompositor.GetAttribute("Layout")).Equals(MenuName)) Then
                                ' An existing HiliteSettings value is kept and never overwritten.
                                If Not currentCompositor.IsPropertyExists("HiliteSettings", False) Then
                                    CDF.CreateOrUpdateCompositorPassthroughAttribute(componentId, "HiliteSettings", MenuItemName)

                                End If
                            End If
                        End If
                    End While
                    ' The file is written back even when no component matched.
                    CDF.PrintToFile(CBFLayoutFile)
                End If
            Catch ex As Exception
                Console.WriteLine(ex.Message)
            End Try
        End If

    End Sub

#End Region

End Class
End Namespace
