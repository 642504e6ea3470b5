Imports System.IO
Imports System.Text
Imports System.Globalization
Imports System.CodeDom
Imports System.CodeDom.Compiler

Imports GalvaVik.Designer
Imports GalvaVik.Designer.ComponentDefinitions.ComponentDefinitionTypes
Imports System.Management
Imports BaseClasses.Utils

Namespace Designer.CodeGenerator
    ''' <summary>
    ''' Collects generated code-behind pieces in memory and writes event handler methods through the
    ''' indented writer. Everything buffered here is text. The Get methods only read the buffers;
    ''' only the eventHookups list is cleared after use.
    ''' </summary>
    Public Class ImlCodeBehindWriter
        Inherits IndentedTextWriter
        ' List of definitions of control variables in webform
        '   Each entry is a string holding one control variable declaration.
        Private controlVariableDecls As IList
        ' List of variables required by some control tree behind the scene.
        ' These may not really correspond to any "control" of data binding.
        ' Each entry is a string holding one variable declaration.
        Private helperVariableDecls As IList
        ' List of initialization of control variables in webform
        '   Each entry is a string holding one line of variable initialization code.
        Private helperVariableInits As IList
        ' List of property definitions in webform
        '   Each entry is a string holding one property definition.
        Private controlPropertyDefns As IList
        ' List of control classes used in a jsp, each of which has been converted into its own class.
        ' This hashtable does not include those control classes that are base classes of other
        '   control classes.
        ' The key is a string holding the class name
        ' The value is a string holding the class definition
        Private controlClassDefinitions As Hashtable
        ' List of those control classes that have been inherited into other control definitions.
        ' This hashtable does not include those control classes that are not base classes of other
        '   control classes.
        ' The key is a string holding the class name
        ' The value is a string holding the class definition
        Private baseControlClassDefinitions As Hashtable
        ' A list containing method definitions for helper methods.
        ' This includes the databind methods used for validators and starting new transactions.
        Private helperMethodsDecls As IList
        ' A list containing lines of code in which various events are hooked up to their corresponding
        ' event handlers.
        ' We actually build event handler methods as we write out control javascript functions, so
        '   we can provide the body of some methods as we write the event handler list.
        Private eventHookups As IList
        ' A list containing declarations for properties of any interfaces that our generated classes
        '   need to implement.
        Private interfacePropertyDefinitions As IList
        ' A list containing the actual implementations of the properties of the interfaces that our
        '   generated classes need to implement.
        Private interfacePropertyImplementations As IList

        Public Sub New(ByVal writer As TextWriter)
            MyBase.New(writer)
            controlVariableDecls = New ArrayList
            helperVariableDecls = New ArrayList
            helperVariableInits = New ArrayList
            controlPropertyDefns = New ArrayList
            controlClassDefinitions = New Hashtable
            baseControlClassDefinitions = New Hashtable
            helperMethodsDecls = New ArrayList
            eventHookups = New ArrayList
            interfacePropertyDefinitions = New ArrayList
            interfacePropertyImplementations = New ArrayList
        End Sub

        Public Sub New()
            ' Output goes to an internal StringWriter, which can only be reached through
            ' InnerWriter.
            Me.New(New System.IO.StringWriter)
        End Sub

#Region "Add information to the code writer buffers"
        Public Sub AddControlVariableDeclaration(ByVal controlDecl As String)
            controlVariableDecls.Add(controlDecl)
        End Sub

        Public Sub AddHelperVariableDeclaration(ByVal controlDecl As String)
            helperVariableDecls.Add(controlDecl)
        End Sub

        Public Sub AddHelperVariableInitialization(ByVal controlDecl As String)
            helperVariableInits.Add(controlDecl)
        End Sub

        Public Sub AddControlPropertyDefinition(ByVal controlPropertyDefn As String)
            controlPropertyDefns.Add(controlPropertyDefn)
        End Sub

        Public Sub AddControlClassDefinition(ByVal controlClassName As String, ByVal controlClassDef As String)
            ' Hashtable.Add throws on a duplicate or Nothing class name, so each control class can
            ' be added once only.
            controlClassDefinitions.Add(controlClassName, controlClassDef)
        End Sub

        Public Sub AddBaseControlClassDefinition(ByVal controlClassName As String, ByVal controlClassDef As String)
            ' Same rule as above: the same base class name cannot be added twice.
            baseControlClassDefinitions.Add(controlClassName, controlClassDef)
        End Sub

        Public Sub AddHelperMethodsDeclarations(ByVal controlClassDef As String)
            helperMethodsDecls.Add(controlClassDef)
        End Sub

        Public Sub AddInterfaceProperty(ByVal interfacePropertyDefn As String)
            interfacePropertyDefinitions.Add(interfacePropertyDefn)
        End Sub

        Public Sub AddInterfaceImplementation(ByVal interfacePropertyImpl As String)
            interfacePropertyImplementations.Add(interfacePropertyImpl)
        End Sub
#End Region

#Region "Get information from the code writer buffers"
        Public Function GetAllControlDeclarations() As String
            Dim controlDecl As String
            ' Every Get result starts with a CRLF, even when its list is empty. Only declarations
            ' and property definitions get a CRLF after each entry.
            Dim allControlDecls As New StringBuilder(vbCrLf)
            For Each controlDecl In controlVariableDecls
                allControlDecls.Append(controlDecl)
                allControlDecls.Append(vbCrLf)
            Next
            Return allControlDecls.ToString
        End Function

        Public Function GetAllHelperVariablesDeclarations() As String
            Dim helperVarDecl As String
            Dim allHelperVarDecls As New StringBuilder(vbCrLf)
            For Each helperVarDecl In helperVariableDecls
                allHelperVarDecls.Append(helperVarDecl)
                allHelperVarDecls.Append(vbCrLf)
            Next
            Return allHelperVarDecls.ToString
        End Function

        Public Function GetAllHelperVariableInitializations() As String
            Dim helperVarInit As String
            Dim allHelperVarInits As New StringBuilder(vbCrLf)
            For Each helperVarInit In helperVariableInits
                ' No separator is added here, so each initialization must end with its own line
                ' break. The same holds for helper methods and interface members.
                allHelperVarInits.Append(helperVarInit)
            Next
            Return allHelperVarInits.ToString
        End Function

        Public Function GetAllControlPropertyDefinitions() As String
            Dim controlPropertyDefn As String
            Dim allButtonPropertyDefns As New StringBuilder(vbCrLf)
            For Each controlPropertyDefn In controlPropertyDefns
                allButtonPropertyDefns.Append(controlPropertyDefn)
                allButtonPropertyDefns.Append(vbCrLf)
            Next
            Return allButtonPropertyDefns.ToString
        End Function

        ' get class defs for each control and eliminate duplicates
        Public Function GetAllControlClassDefinitions(ByVal existingClasses As ArrayList) As String
            Dim allControlClassDefs As New StringBuilder(vbCrLf)
            ' Hashtable enumeration order is not insertion order, so the order of classes in the
            ' output is not fixed.
            For Each entry As DictionaryEntry In controlClassDefinitions
                If existingClasses Is Nothing Then
                    allControlClassDefs.Append(entry.Value)
                Else
                    Dim found As Boolean = False
                    For Each candidateClass As String In existingClasses
                        If StringUtils.InvariantUCase(entry.Value).IndexOf(" " & StringUtils.InvariantUCase(candidateClass) & " ") >= 0 Then
                            found = True
                            Exit For
                        End If
                    Next
                    If Not (found) Then
                        allControlClassDefs.Append(entry.Value)
                    End If
                End If
            Next
            Return allControlClassDefs.ToString
        End Function

        ' end of eliminate duplicates

        Public Function GetAllControlClassNames() As ArrayList
            Dim allControlClassNames As New ArrayList()
            For Each entry As DictionaryEntry In controlClassDefinitions
                allControlClassNames.Add(entry.Key)
            Next
            Return allControlClassNames
        End Function

        Public Function GetControlClassDefinition(ByVal className As String) As String
            ' A missing name gives Nothing, not an exception.
            Return CStr(controlClassDefinitions.Item(className))
        End Function

        Public Function GetAllBaseControlClassDefinitions() As String
            Dim allControlClassDefs As New StringBuilder(vbCrLf)
            For Each entry As DictionaryEntry In baseControlClassDefinitions
                allControlClassDefs.Append(entry.Value)
            Next
            Return allControlClassDefs.ToString
        End Function

        Public Function GetAllBaseControlClassNames() As ArrayList
            Dim allControlClassNames As New ArrayList()
            For Each entry As DictionaryEntry In baseControlClassDefinitions
                allControlClassNames.Add(entry.Key)
            Next
            Return allControlClassNames
        End Function

        Public Function GetBaseControlClassDefinition(ByVal className As String) As String
            Return CStr(baseControlClassDefinitions.Item(className))
        End Function

        Public Function GetAllHelperMethodsDeclarations() As String
            Dim helperMethodsDecl As String
            Dim allHelperMethodsDecls As New StringBuilder(vbCrLf)
            For Each helperMethodsDecl In helperMethodsDecls
                allHelperMethodsDecls.Append(helperMethodsDecl)
            Next
            Return allHelperMethodsDecls.ToString
        End Function

        Public Function GetAllInterfaceProperties() As String
            Dim interfacePropertyDefn As String       ' String variable holding a property defn.
            Dim allInterfaceProperties As New StringBuilder(vbCrLf)
            For Each interfacePropertyDefn In interfacePropertyDefinitions
                allInterfaceProperties.Append(interfacePropertyDefn)
            Next
            Return allInterfaceProperties.ToString
        End Function

        Public Function GetAllInterfacePropertyImplementations() As String
            Dim interfacePropertyImpl As String       ' String variable holding a property implementation.
            Dim allInterfacePropertyImpl As New StringBuilder(vbCrLf)
            For Each interfacePropertyImpl In interfacePropertyImplementations
                allInterfacePropertyImpl.Append(interfacePropertyImpl)
            Next
            Return allInterfacePropertyImpl.ToString
        End Function
#End Region

#Region "Helper methods to write event handlers"

        Protected Overridable Function GenerateEventHookup(ByVal producerReference As String, _
                            ByVal consumerReference As String, ByVal codeLang As CodeLanguage) As String
            Dim eventHookup As StringBuilder
            ' Only VB and CSharp are handled. Any other value leaves eventHookup unset before
            ' Replace is called.
            Select Case codeLang
                Case CodeLanguage.VB
                    ' The capacity is twice the template length, which leaves room for the two
                    ' references.
                    eventHookup = New StringBuilder("BaseClasses.ApplicationEventArgs.RegisterEventConsumer(${CONSUMER}, ${PRODUCER}, False)", 2 * "BaseClasses.ApplicationEventArgs.RegisterEventConsumer(${CONSUMER}, ${PRODUCER}, False)".Length)
                Case CodeLanguage.CSharp
                    eventHookup = New StringBuilder("BaseClasses.ApplicationEventArgs.RegisterEventConsumer(${CONSUMER}, ${PRODUCER}, false);", 2 * "BaseClasses.ApplicationEventArgs.RegisterEventConsumer(${CONSUMER}, ${PRODUCER}, false);".Length)
            End Select

            Select Case codeLang
                Case CodeLanguage.VB
                    ' Example for VB with producer "Button1" and consumer "Me":
                    ' "...RegisterEventConsumer(CType(Me, BaseClasses.IEventConsumer),
                    ' CType(Button1, BaseClasses.IEventProducer), False)". The consumer comes
                    ' first.
                    producerReference = "CType(" & producerReference & ", BaseClasses.IEventProducer)"
                    consumerReference = "CType(" & consumerReference & ", BaseClasses.IEventConsumer)"
                Case CodeLanguage.CSharp
                    ' The C# prefix cast binds only to the first operand, so a reference here must
                    ' be a plain name or member access.
                    producerReference = "(BaseClasses.IEventProducer)" & producerReference
                    consumerReference = "(BaseClasses.IEventConsumer)" & consumerReference
            End Select

            eventHookup.Replace("${PRODUCER}", producerReference)
            eventHookup.Replace("${CONSUMER}", consumerReference)

            Return eventHookup.ToString
        End Function

        Overridable Sub WriteEventHookupMethod(ByVal methodName As String, _
                ByVal owningControlReference As String, _
                ByVal validEventBindings As ProducerConsumerPair(), _
                ByVal codeLang As CodeLanguage)
            ' validEventBindings must not be Nothing. When it is empty, the method is still
            ' written with an empty body.
            If validEventBindings.Length > 0 Then
                Dim prodCons As ProducerConsumerPair
                For Each prodCons In validEventBindings
                    AddEventHookup(prodCons.Producer, prodCons.Consumer, codeLang)
                Next prodCons
            End If

            ' Lines already queued through AddEventHookup before this call go into the same method
            ' body.
            WriteStandardEventHandlerMethod(methodName, owningControlReference, "Init", eventHookups, codeLang)

            ' Clearing here keeps one method's hookups out of the next. If the write throws, the
            ' list keeps its entries.
            eventHookups.Clear()
        End Sub

        Protected Overridable Sub AddEventHookup(ByVal producerReference As String, ByVal consumerReference As String, ByVal codeLang As CodeLanguage)
            eventHookups.Add(GenerateEventHookup(producerReference, consumerReference, codeLang))
        End Sub

        Overridable Sub WriteStandardEventHandlerMethod(ByVal methodName As String, ByVal eventSourceIdentifier As String, _
                ByVal eventName As String, ByVal methodContentLines As IList, ByVal codeLang As CodeLanguage)
            ' The default name is built from the arguments as passed, before "me" is rewritten and
            ' before eventName defaults to "Init". Example: source "Me", event "Load" gives
            ' "Me_Load" and "Handles MyBase.Load". An empty eventName gives a name ending in "_".
            If Len(methodName) < 1 Then
                methodName = eventSourceIdentifier & "_" & eventName
            End If

            ' The match ignores case. eventSourceIdentifier must not be Nothing.
            If eventSourceIdentifier.ToLower(CultureInfo.InvariantCulture) = "me" Then
                Select Case codeLang
                    Case CodeLanguage.CSharp
                        eventSourceIdentifier = "base"
                    Case CodeLanguage.VB
                        eventSourceIdentifier = "MyBase"
                End Select
            End If
            If Len(eventName) < 1 Then
                eventName = "Init"
            End If

            Select Case codeLang
                Case CodeLanguage.VB
                    ' The trailing " _" continues the line, so the Handles clause on the next line
                    ' stays part of the header.
                    Dim methodHeader As String = "Protected Overridable Sub ${METHODNAME}(ByVal sender As System.Object, ByVal e As System.EventArgs) _".Replace("${METHODNAME}", methodName)
                    Dim eventHandlesClause As String = "Handles ${EVENTSOURCE}.${EVENT}".Replace("${EVENTSOURCE}", eventSourceIdentifier).Replace("${EVENT}", eventName)
                    Dim contentLine As String
                    WriteLine(methodHeader)
                    ' The Handles clause and the body lines are each written one level deeper than
                    ' the header.
                    Indent = Indent + 1
                    WriteLine(eventHandlesClause)
                    For Each contentLine In methodContentLines
                        WriteLine(contentLine)
                    Next
                    Indent = Indent - 1
                    WriteLine("End Sub")
                Case CodeLanguage.CSharp
                    ' C# output has no Handles clause, so the event source and event name do not
                    ' appear in it. Wiring the handler is left to other generated code.
                    WriteLine("protected virtual void {0}(object sender, System.EventArgs e)", methodName)
                    WriteLine("{")
                    Indent = Indent + 1
                    For Each contentLine As String In methodContentLines
                        WriteLine(contentLine)
                    Next
                    Indent = Indent - 1
                    WriteLine("}")
            End Select

            ' This writes an empty line with no indentation to separate the method from whatever
            ' follows.
            WriteLineNoTabs("")

        End Sub
#End Region

    End Class
End Namespace
