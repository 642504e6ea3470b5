Namespace Designer.CodeGenerator
    ''' <summary>
    ''' Every fragment method takes the same makeitPublic flag. Only BuildName takes none.
    ''' </summary>
    Interface ICodeFragmentBuilder
        ''' <summary>
        ''' Each method returns its fragment as a String; the interface sets no call order and holds
        ''' no shared state, so combining fragments is left to the caller.
        ''' </summary>
        Function BuildHeader(ByVal makeitPublic As Boolean) As String
        Function BuildFooter(ByVal makeitPublic As Boolean) As String
        Function BuildBody(ByVal makeitPublic As Boolean) As String
        Function BuildFilter(ByVal makeitPublic As Boolean) As String
        Function BuildSort(ByVal makeitPublic As Boolean) As String
        Function BuildGroup(ByVal makeitPublic As Boolean) As String
        Function BuildJoin(ByVal makeitPublic As Boolean) As String
        Function BuildWhere(ByVal makeitPublic As Boolean) As String

        ''' <summary>
        ''' With no argument, BuildName's result cannot vary with visibility the way the fragment
        ''' methods' results may.
        ''' </summary>
        Function BuildName() As String

    End Interface
End Namespace
