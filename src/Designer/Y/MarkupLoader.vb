' Turns IML markup into an IsdRootElement tree: LoadDocument hands a file to ReadIml, which passes
' content and the file extension to ParseDocument. ParseDocument first makes sure the shared
' PolicyManager has loaded the parser policy. It then tokenizes, filters and checks the tokens,
' builds the DOM and runs semantic validation. Each failed check stops the parse with an
' ImlParseException carrying the collected errors.
Imports GalvaVik.Designer.ComponentDefinitions.Resources

Namespace Designer.Y
Partial Friend Class MarkupLoader

    Friend Sub New()

    End Sub

    Friend Function LoadDocument(ByVal filename As String) As GalvaVik.Designer.ImlParser.IsdRootElement
        Return ReadIml(filename)
    End Function

    Private Function ReadIml(ByVal filename As String) As GalvaVik.Designer.ImlParser.IsdRootElement
        ' The parser receives, as its content, whatever DesignerUtilities.ToDisplayPath returns
        ' for the file name.
        Dim contentString As String = DesignerUtilities.ToDisplayPath(filename)
        Dim fileInfo As New System.IO.FileInfo(filename)
        ' The extension keeps its leading dot, e.g. ".xsl", which is the form ParseDocument
        ' compares against.
        Dim extension As String = fileInfo.Extension

        Return ParseDocument(contentString, extension)
    End Function

    Private Function ReadResxLink(ByVal filename As String) As GalvaVik.Designer.ImlParser.IsdRootElement
        Dim p As New GalvaVik.Designer.ImlParser.Parser
        Return p.ParseFile(filename)
    End Function

    Private Function CompareIsdRoots(ByVal isdRoot1 As GalvaVik.Designer.ImlParser.IsdRootElement, ByVal isdRoot2 As GalvaVik.Designer.ImlParser.IsdRootElement) As Boolean
        Dim xmlSerializer As New GalvaVik.Designer.ImlParser.IsdXmlSerializer()

        Dim xmlElement1 As System.Xml.XmlElement = DirectCast(xmlSerializer.Visit(isdRoot1), System.Xml.XmlElement)
        Dim xmlElement2 As System.Xml.XmlElement = DirectCast(xmlSerializer.Visit(isdRoot2), System.Xml.XmlElement)

        Dim xmlString1 As String = xmlElement1.InnerXml
        Dim xmlString2 As String = xmlElement2.InnerXml
        If (xmlString1 = xmlString2) Then
            Return True
        End If
        Return False
    End Function

    Friend Function ParseDocument(ByVal content As String, Optional ByVal extension As String = ".html") As GalvaVik.Designer.ImlParser.IsdRootElement

        Dim uniCode As New UnicodeString(content)
        ConfigurePolicyManager()
        Dim tokens As GalvaVik.Designer.ImlParser.TokenManager = GetIMLMarkup(uniCode)
        tokens.ApplyFilters()
        Dim errors As IList
        ' Only an exact ".xsl" skips the well-formedness check. The comparison is case-sensitive,
        ' so ".XSL" is still checked, and callers that omit the extension get the ".html" default
        ' and the check.
        If extension <> ".xsl" Then
            errors = tokens.CheckWellFormedness()
            If (errors.Count <> 0) Then
                Throw New ImlParser.ImlParseException(errors)
            End If
        End If


        'filters may be applied after checking well formedness as
        'may cause the skiptokenizer to remove open <iml:script> and close </iml:script>
        'elements both the markup checks as well as Attribute checks need to be performed after the filters are applied
        errors = tokens.CheckAttributes()

        If (errors.Count <> 0) Then
            Dim err As String = "Attribute check FAILURE!"
            ' A summary line is appended after the collected errors, so the exception shows which
            ' stage failed.
            errors.Add(err)
            Throw New ImlParser.ImlParseException(errors)
        End If
        Dim isdObjectFactory As New ImlParser.IsdElementFactory()
        ' The DOM is built from the filtered token list, so tokens removed by ApplyFilters never
        ' become elements.
        Dim isdStream As IList = isdObjectFactory.ConstructDom(tokens.GetTokenList())


        Dim isdRoot As New ImlParser.IsdRootElement(isdStream)

        ' Semantic checks run against the whole tree rather than the tokens, and they report the
        ' same way with their own summary line.
        errors = ImlParser.PolicyManager.RunSemanticValidations(isdRoot)

        If (errors.Count <> 0) Then
            Dim err As String = "Semantic validation FAILURE!"
            errors.Add(err)

            Throw New ImlParser.ImlParseException(errors)
        End If
        ' This runs last, only once the tree has passed every earlier check.
        isdRoot.ValidateMarkupElements()
        Return isdRoot
    End Function

    Private Sub ConfigurePolicyManager()

        'If the policy has already be configured to handle any one of the namespaces,
        'skip loading the policy file.
        If (ImlParser.PolicyManager.IsConfiguedPrefix("GEN")) Then
            Return
        End If

        Dim installationDir As String = ImlParser.ImlParserUtil.GetInstallDirectory()
        Dim schema As String = installationDir + "\Designer\XML\ParserConfigurationXML.xsd"
        Dim configFileName As String = installationDir + "\Designer\XML\Parser.policy"
        ' Both paths sit under the install directory. The policy is validated and only then read,
        ' and either step throws with its errors plus lines naming the policy file.
        ImlParser.PolicyManager.Init(schema, configFileName)

        Dim policyErrors As IList = ImlParser.PolicyManager.ValidatePolicy()

        If (policyErrors.Count <> 0) Then
            policyErrors.Add("There is a problem validating parser policy file " + configFileName)
            Throw New ImlParser.ImlParseException(policyErrors)
        End If

        policyErrors = ImlParser.PolicyManager.ReadPolicy()

        If (policyErrors.Count <> 0) Then
            policyErrors.Add("There is a problem validating parser policy file " + configFileName)
            policyErrors.Add("There is a problem reading parser policy file " + configFileName)
            Throw New ImlParser.ImlParseException(policyErrors)
        End If

    End Sub

End Class
End Namespace
