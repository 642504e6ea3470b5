' Handler delegates for asynchronous web-service completions, generated by the wsdl tool; each one
' takes a sender and one completion-args type.
Namespace Tools

    ''' <summary>
    ''' Pick a handler by its argument type, not its name: ProgressHandler takes
    ''' ActivateCompletedEventArgs, and ErrorHandler takes ValidateCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub ProgressHandler(ByVal sender As Object, ByVal e As ActivateCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub CompletedHandler(ByVal sender As Object, ByVal e As DeactivateCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub ErrorHandler(ByVal sender As Object, ByVal e As ValidateCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub ValidationHandler(ByVal sender As Object, ByVal e As AVCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub ChangedHandler(ByVal sender As Object, ByVal e As CVCompletedEventArgs)

End Namespace
