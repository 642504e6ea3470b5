' Sets up a dialog for choosing among the Access, SQL Server, MySQL and Oracle database types. It
' keeps the selection control and the current server type it was opened with.
Namespace DesignerUI
Partial Friend Class DatabaseTypeForm
    Inherits System.Windows.Forms.Form

    Friend DatabaseControl As DatabaseServerSelection
    Friend ServerType As GalvaVik.Designer.DesignerSettings.WhichDatabaseTypeValue

    Friend Sub New(ByVal dbCtl As DatabaseServerSelection, ByVal servType As GalvaVik.Designer.DesignerSettings.WhichDatabaseTypeValue)
        MyBase.New()

        ' Both values are stored before InitAccForm runs, so they are already available to it.
        ServerType = servType
        DatabaseControl = dbCtl
        InitializeComponent()
        InitAccForm()
        ' Wired after InitializeComponent, which creates the buttons these handlers attach to.
        AddHandler OkButton.Click, AddressOf OkButton_Click
        AddHandler MicrosoftAccessRadioButton.DoubleClick, AddressOf MicrosoftAccessRadioButton_DoubleClick
        AddHandler SqlServerRadioButton.DoubleClick, AddressOf SqlServerRadioButton_DoubleClick
        AddHandler MySqlRadioButton.DoubleClick, AddressOf MySqlRadioButton_DoubleClick
        AddHandler OracleRadioButton.DoubleClick, AddressOf OracleRadioButton_DoubleClick
    End Sub

End Class
End Namespace
