Namespace DesignerUI
Partial Friend Class DatabaseServerDialog

    ''' <summary>The tip says what the connection's user name and password are used for.</summary>
    Private Sub InitializeUI()
        ' Line breaks are written as <br> tags, not newline characters, and each entry's
        ' continuation lines start with spaces so they line up under the text after its "*"; keep
        ' both when editing the wording.
        _userDescriptionTip.InfoText = "The user name and password information is used by:<br>" & _
            "<br>*    GalvaVik Designer to retrieve the database schema to help you<br>" & _
            "      create web pages containing database information. No changes<br>" & _
            "      to the database are made during this retrieval process.<br>" & _
            "*    GalvaVik Designer to create a set of stored procedures when<br>" & _
            "      generating your application. <br>" & _
            "*    Your application to display and edit data."
    End Sub

End Class
End Namespace
