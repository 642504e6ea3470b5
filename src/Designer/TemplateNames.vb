Namespace Designer

    ''' <summary>
    ''' The values are plain strings, so changing one changes the text used wherever it is
    ''' referenced, not just the constant's name.
    ''' </summary>
    Friend Class TemplateNames

        ''' <summary>
        ''' The three kinds tell page, record control and table control templates apart.
        ''' </summary>
        Friend Const PageKind As String = "Page"
        Friend Const RecordControlKind As String = "RecordControl"
        Friend Const TableControlKind As String = "TableControl"

        'Constants representing the namespace parameter values
        Friend Const PageConstructorName As String = "CSharpPageConstructor"
        Friend Const TableControlConstructorName As String = "CSharpTableControlConstructor"
        Friend Const RecordControlConstructorName As String = "CSharpRecordControlConstructor"

        'Constants representing the DLL name parameter values
        Friend Const DataAccessClassName As String = "DataAccessClass"
        Friend Const SqlAccessClassName As String = "SQLAccessClass"

        Friend Const BasePageName As String = "BasePage"

        Friend Const SignInControlName As String = "SignInControl"

        'Constant used to add the name space 
        Friend Const SignInControlPageClassName As String = "SignInControlPageClass"

        'This is a data entry screen which does not have an underlying table
        'on which CRUD operations can be performed. This might include features
        'such as signup, signin, feedback, news subscription and so on.
        Friend Const InstructionsOnlyKind As String = "InstructionsOnly"

        'Constant used to add the name space for additional record class functions 
        Friend Const RecordClassName As String = "RecordClass"

        'Constants representing the namespace parameter values
        Friend Const RecordClassConstructorName As String = "CSharpRecordClassConstructor"

        'Constant for generating code for sign-in page
        Friend Const SignInControlConstructorName As String = "CSharpSignInControlConstructor"

        'Constant for generating namespace for sign-in page
        Friend Const SignInControlPageClassConstructorName As String = "CSharpSignInControlPageClassConstructor"
    End Class

End Namespace
