Option Strict Off
Imports BaseClasses.Configuration
Imports BaseClasses.Client
Imports GalvaVik.DesignerUI
Imports BaseClasses.Data
Imports GalvaVik.DesignerUtility
Imports BaseClasses.Configuration.IDatabaseEngine

Namespace Designer
    Partial Friend Class CompositeKeyForm

        Inherits System.Windows.Forms.Form
        Friend DbServersMap As Hashtable
        Friend DbConnections As BaseClasses.Configuration.DatabaseConnection()
        'Constructor for this class
        Friend Sub New(ByVal DBConns As BaseClasses.Configuration.DatabaseConnection(), ByVal dbServersMap As Hashtable)

            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()
            Me.DbServersMap = dbServersMap
            Me.DbConnections = DBConns
            inityabity(DBConns)

        End Sub

        'Constructor for this class
        Friend Sub New(ByRef dbconns As BaseClasses.Configuration.DatabaseConnection())

            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            ' This overload leaves DbConnections and DbServersMap as Nothing.
            inityabity(dbconns)

        End Sub

        ''' <summary>
        ''' Fills ComboBox with fld's items minus the one selected in fld, so a field can't be
        ''' picked twice. fld needs a selection, or RemoveAt throws. It also needs at least two
        ''' items, or setting SelectedIndex to 0 throws. E.g. three items with index 1 selected
        ''' leave items 0 and 2, with the first selected.
        ''' </summary>
        Private Sub initComboForField(ByRef ComboBox As DropDownTooltipComboBox, ByVal fld As System.Windows.Forms.ComboBox)

            ComboBox.Items.Clear()
            Dim fldItems() As Object
            fldItems = Array.CreateInstance(GetType(Object), fld.Items.Count)
            fld.Items.CopyTo(fldItems, 0)
            ComboBox.Items.AddRange(fldItems)
            ' The copy keeps fld's order, so fld's index also locates the item here.
            ComboBox.Items.RemoveAt(fld.SelectedIndex)
            CType(ComboBox, System.Windows.Forms.ComboBox).SelectedIndex = 0
            ComboBox.Enabled = True

        End Sub

        ''' <summary>Loads the fields of the connections (and DbServersMap's tables) into the field selector.</summary>
        Private Sub inityabity(ByVal dbConnections As BaseClasses.Configuration.DatabaseConnection())
            DbftGroup.LoadConnections(dbConnections, DbServersMap)
        End Sub

        Private Sub ShowHelpButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowHelpButton.Click
            HelpLauncher.ShowHelpTopic(Me, "VirtualPrimaryKeys")
        End Sub
    End Class

End Namespace
