' Turns identifiers into English-looking text: pronouns and verbs matched to a count, "a" or "an"
' by first letter, tokens replaced from a Hashtable, and FormatDisplayName, which rewrites a
' database or field name as a label. FormatDisplayName sends one working string through fixed
' passes: symbol cleanup, letter counts, splitting run-together words, prefix removal, camel-case
' splitting, casing, dropping short leading words and abbreviation expansion through ReplaceWord.
' The string keeps a space at each end until the last pass, because ReplaceWord matches only
' space-bounded words. English-only passes need both the current culture and the session value
' "DesignerCulture" to start with "en-".
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports BaseClasses

Namespace Designer
Partial Friend Class DesignerUtilities

#Region "PluralizePronoun, ConjugateVerb"

    ''' <summary>
    ''' Each entry has a space on both sides so it matches only a whole word inside a title. It is
    ''' written in Title case because CapitalizeTitle looks for that form and lowers it. Phrases
    ''' come before the single words they contain. Lowering " In Spite Of " first lowers all three
    ''' words. Lowering " In " and " Of " first would leave "Spite" capitalized, and the phrase
    ''' would no longer match.
    ''' </summary>
    Friend Shared PrepositionsAndConjunctions() As String = {" As Far As ", " By Means Of ", " In Accordance With ", " In Spite Of ", " On Behalf Of ", _
        " Ahead Of ", " Because Of ", " Close To ", " Due To ", " Far From ", " In To ", " Inside Of ", " Instead Of ", _
        " On To ", " Out Of ", " Outside Of ", " Near To ", " Not Only ", " About ", " Among ", " Around ", " At ", _
        " Before ", " Between ", " By ", " Despite  ", " Down ", " For ", " From ", " In ", " Into ", " Of ", " On ", _
        " Onto ", " Out ", " Outside ", " Over ", " Since ", " Through ", " Throughout ", " To ", " Under ", " Underneath ", _
        " Until ", " Up ", " Upon ", " With ", " Within ", " Without ", _
        " The ", " A ", " An ", " Some ", _
        " For ", " And ", " Nor ", " But ", " Or ", " Yet ", " So ", " Both ", _
        " Either ", " Neither ", " Whether ", _
        " After ", " Although ", " As ", " Because ", " Before ", " For ", " How ", _
        " If ", " Lest ", " Provided ", " Providing ", " Since ", " So ", " Supposing ", " Yhan ", " Unless ", " Until ", _
        " Though ", " 'Til ", " Till ", " When ", " Whenever ", " Where ", " Wherever ", " Whereas ", " Whether ", " While "}

    '
    Friend Shared Function PluralizePronoun(ByVal strToPlural As String, ByVal intCount As Integer, _
        Optional ByVal bIsPossessive As Boolean = False) As String
        ' Works on a lower-case copy in three steps: the plural form when intCount is anything but
        ' 1 (so 0 and negative counts are plural), then the possessive form if asked, then the
        ' original's casing copied back. Worked case: "Category" with count 3 gives "category",
        ' then "categories", then "Categories". A Nothing argument fails at ToLower.
        Dim strWord, strLower As String

        ' strWord keeps the caller's casing for the last step. The plural and possessive rules
        ' test only the lower-case copy, so "HIM" and "Him" match like "him".
        strWord = strToPlural
        strLower = strWord.ToLower(System.Globalization.CultureInfo.InvariantCulture)

        '
        ' Find the plural form of the word
        '
        If intCount <> 1 Then
            ' The four singular third-person forms all become "them". "it", "this" and "that" have
            ' their own plurals, and every other word falls through to the spelling rules below.
            If strLower = "him" Or strLower = "he" Or strLower = "she" Or strLower = "her" Then
                strLower = "them"
            ElseIf strLower = "it" Then
                strLower = "they"
            ElseIf strLower = "this" Then
                strLower = "these"
            ElseIf strLower = "that" Then
                strLower = "those"
            Else
                ' Any final "y" becomes "ies": "Category" with count 2 gives "Categories".
                If strLower.EndsWith("y") Then
                    strLower = strLower.Substring(0, strLower.Length - 1) & "ies"
                Else
                    ' A final "us" becomes "i": "radius" with count 0 gives "radii".
                    If strLower.EndsWith("us") Then
                        strLower = strLower.Substring(0, strLower.Length - 2) & "i"
                    Else
                        ' Everything else gains an "s": "Order" with count 5 gives "Orders".
                        strLower = strLower & "s"
                    End If
                End If
            End If
        End If

        ' The possessive is built from the result of the plural step. So "him" gives "his" for
        ' count 1 but "their" for count 2 (via "them"), and "it" with count 3 gives "their" via
        ' "they".
        If bIsPossessive = True Then
            If strLower = "him" Then
                strLower = "his"
            ElseIf strLower = "her" Then
                strLower = "hers"
            ElseIf strLower = "it" Then
                strLower = "its"
            ElseIf strLower = "they" Then
                strLower = "their"
            ElseIf strLower = "them" Then
                strLower = "their"
            ElseIf strLower = "we" Then
                strLower = "our"
            Else
                ' Words ending in "s" get only an apostrophe, so "boxes" gives "boxes'". Other
                ' words get "'s".
                If strLower.EndsWith("s") Then
                    strLower = strLower & "'"
                Else
                    strLower = strLower & "'s"
                End If
            End If
        End If

        '
        ' Fix the case
        '
        If strWord = strWord.ToUpper(System.Globalization.CultureInfo.InvariantCulture) Then
            strLower = strLower.ToUpper(System.Globalization.CultureInfo.InvariantCulture)
        Else
            ' strWord cannot be empty here. An empty string equals its upper-case form and takes
            ' the branch above, so Substring(0, 1) has a character to read.
            If strWord.Substring(0, 1) = strWord.Substring(0, 1).ToUpper(System.Globalization.CultureInfo.InvariantCulture) Then
                strLower = strLower.Substring(0, 1).ToUpper(System.Globalization.CultureInfo.InvariantCulture) & strLower.Substring(1)
            End If
        End If

        ' Assigning to the function name sets the value that is returned.
        PluralizePronoun = strLower
    End Function

    ''' <summary>
    ''' Same shape as PluralizePronoun without the possessive step. For any count other than 1,
    ''' "is", "was" and "has" become "are", "were" and "have", and any other verb loses one trailing
    ''' "s", so "Contains" with count 2 gives "Contain". A count of 1 changes nothing but casing.
    ''' Because casing is rebuilt from the lower-case copy, "cONTAINS" with count 1 comes back as
    ''' "contains". An empty string passes through unchanged.
    ''' </summary>
    Friend Shared Function ConjugateVerb(ByVal strToPlural As String, ByVal intCount As Integer) As String
        Dim strWord, strLower As String
        strWord = strToPlural
        strLower = strWord.ToLower(System.Globalization.CultureInfo.InvariantCulture)

        '
        ' Start with the verb and find the plural/singular form of the verb
        '
        If intCount <> 1 Then
            If strLower = "is" Then
                strLower = "are"
            ElseIf strLower = "was" Then
                strLower = "were"
            ElseIf strLower = "has" Then
                strLower = "have"
            Else
                ' Only one trailing "s" is removed. A verb without one, such as "Run", keeps its
                ' form for plural counts.
                If strLower.EndsWith("s") Then
                    strLower = strLower.Substring(0, strLower.Length - 1)
                End If
            End If
        End If

        '
        ' Fix the case
        '
        If strWord = strWord.ToUpper(System.Globalization.CultureInfo.InvariantCulture) Then
            strLower = strLower.ToUpper(System.Globalization.CultureInfo.InvariantCulture)
        Else
            If strWord.Substring(0, 1) = strWord.Substring(0, 1).ToUpper(System.Globalization.CultureInfo.InvariantCulture) Then
                strLower = strLower.Substring(0, 1).ToUpper(System.Globalization.CultureInfo.InvariantCulture) & strLower.Substring(1)
            End If
        End If

        ConjugateVerb = strLower
    End Function

#End Region

#Region "ChooseArticle(strInput)"

    ''' <summary>
    ''' Decides only by the first character, lower-cased. a, e, i, o or u gives "an"; anything else
    ''' gives "a", including digits, an empty string and Nothing (which VB compares equal to "").
    ''' Sound is not considered, so "hour" gets "a" and "unit" gets "an". bForceUpper only
    ''' capitalizes the article.
    ''' </summary>
    Friend Shared Function ChooseArticle(ByVal strInput As String, Optional ByVal bForceUpper As Boolean = False) As String
        Dim strWord As String
        Dim strFirstLetter As String

        strWord = ""
        If strInput <> "" Then
            strWord = Utils.StringUtils.InvariantLCase(strInput.Substring(0, 1))
        End If

        strFirstLetter = strWord
        Select Case strFirstLetter
            Case "a", "e", "i", "o", "u"
                ' IIf evaluates both branches and returns Object, hence the CStr.
                Return CStr(IIf(bForceUpper = True, "An", "an"))
        End Select
        Return CStr(IIf(bForceUpper = True, "A", "a"))

    End Function

#End Region

#Region "Replace Variables"

    ''' <summary>
    ''' Replaces every occurrence of each Hashtable key with its value. With bUseISDMarkup the key
    ''' is wrapped as "${key}", so { "Name" -&gt; "Customer" } turns "Hi ${Name}" into "Hi
    ''' Customer"; without it the bare key is replaced, giving "Hi ${Customer}". Keys come in
    ''' Hashtable enumeration order, which is unrelated to insertion order. So when one key contains
    ''' another, or a value contains a key, the result depends on that order. An empty key without
    ''' markup makes StringBuilder.Replace throw ArgumentException; a value of Nothing removes the
    ''' token.
    ''' </summary>
    Friend Shared Function ReplaceTemplateTokens(ByVal strOriginalText As String, _
        ByVal VariablesAndReplacements As Hashtable, Optional ByVal bUseISDMarkup As Boolean = False) As String
        Dim e As IDictionaryEnumerator
        Dim strInit, strFinal As String
        ' The builder starts as a copy of the text, and each Replace edits it in place, so later
        ' keys also see text inserted by earlier replacements.
        Dim result As New System.Text.StringBuilder(strOriginalText)
        '
        e = VariablesAndReplacements.GetEnumerator()
        strInit = ""
        strFinal = ""
        If bUseISDMarkup Then
            strInit = "${"
            strFinal = "}"
        End If

        While e.MoveNext()
            result.Replace(strInit & CStr(e.Key) & strFinal, CStr(e.Value))
        End While

        ReplaceTemplateTokens = result.ToString()
    End Function

#End Region

#Region "Display Names"

    '
    ' Replaces a whole word (surrounded by spaces) as written, in lower case and in upper case.
    '
    Private Shared Sub ReplaceWord(ByRef strText As String, ByVal strWord As String, ByVal strReplacement As String)
        ' An empty word returns at once, since a padded "  " would match any double space. Each
        ' pass below pads the word and the replacement and repeats String.Replace until no match
        ' is left. Repeating matters because neighbouring words share a space: in " Id Id " the
        ' first match consumes the middle space, so one Replace call misses the second "Id". A
        ' pass is skipped when the padded word equals the padded replacement, since the loop could
        ' never finish. An empty replacement leaves a double space for callers to collapse.
        If strWord = "" Then
            Return
        End If

        strWord = " " & strWord & " "
        strReplacement = " " & strReplacement & " "
        If strWord <> strReplacement Then
            Do While strText.IndexOf(strWord, StringComparison.InvariantCulture) >= 0
                strText = strText.Replace(strWord, strReplacement)
            Loop
        End If

        ' The second and third passes use the lower-case and upper-case forms of the word but keep
        ' the replacement as given. So ReplaceWord(s, "Script", "Script") skips the first pass yet
        ' turns " script " and " SCRIPT " into " Script ", and "BRANCH" -> "Branch" maps all three
        ' casings to "Branch". ToLower and ToUpper here use the current culture.
        strWord = strWord.ToLower()
        If strWord <> strReplacement Then
            Do While strText.IndexOf(strWord, StringComparison.InvariantCulture) >= 0
                strText = strText.Replace(strWord, strReplacement)
            Loop
        End If

        strWord = strWord.ToUpper()
        If strWord <> strReplacement Then
            Do While strText.IndexOf(strWord, StringComparison.InvariantCulture) >= 0
                strText = strText.Replace(strWord, strReplacement)
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Nothing, blank input, or text ending in ":" gives "". Otherwise only the text after the
    ''' first colon is used, so "dbo:OrderDate" gives "OrderDate". Then every character that is not
    ''' lower case, except the first, gets a space in front, because lastLower is always below i
    ''' once i &gt; 0. "OrderDate" gives "Order Date", while capitals and digits in a row are split
    ''' one by one, so "AB1" gives "A B 1".
    ''' </summary>
    Friend Shared Function SplitCamelCase(ByVal strText As String) As String
        If strText Is Nothing OrElse strText.Trim() = "" Then
            Return ""
        End If

        Dim i, lastLower As Integer
        Dim result As String
        Dim strName As String = ""
        If strText.IndexOf(":") < 0 Then
            strName = strText
        Else
            If strText.IndexOf(":") = strText.Length - 1 Then
                Return ""
            End If
            strName = strText.Substring(strText.IndexOf(":") + 1)
        End If

        If strName Is Nothing OrElse strName.Trim() = "" Then
            Return ""
        End If

        result = ""
        lastLower = 0
        Dim ch As Char
        For i = 0 To strName.Length - 1
            ch = strName.Chars(i)
            If Char.IsLower(ch) Then
                lastLower = i
                result &= ch
            Else
                If lastLower < i Then
                    result &= " "
                End If
                result &= ch
            End If
        Next
        Return result
    End Function

    '
    ' Turns a database or field name into a readable display name.
    '
    Friend Shared Function FormatDisplayName(ByVal strName As String) As String
        ' Every pass runs inside Try, and an exception anywhere returns strName as passed (Nothing
        ' having become ""). Order matters: letter counts are taken before symbols turn into
        ' words, and bHasUpper and bHasLower describe the original until the all-capital lowering
        ' sets bHasLower. While bIsAcronym is set, it blocks hyphen removal, letter/digit
        ' splitting and the English word pass. Worked case in an English culture: "CUSTOMER_NAME"
        ' becomes " CUSTOMER NAME ", keeps its first word (it has a vowel), is lowered,
        ' capitalized to " Customer Name " and returned as "Customer Name".
        Dim result As String
        Dim ch As Char
        Dim prevChar As Char
        Dim prevPrevChar As Char
        Dim i As Integer
        Dim strOriginal As String
        Dim strWork As String
        Dim strUpper As String
        Dim strWord As String
        Dim bIsEnglish As Boolean
        Dim bIsAcronym As Boolean
        Dim bHasLower, bHasUpper As Boolean
        Dim bOriginalHasLower, bOriginalHasUpper As Boolean
        Dim bFoundFirstLetter, bFirstIsUpper As Boolean
        Dim bHasSpace, bHasDash, bHasUnderscore As Boolean
        Dim bIsShort, bIsVeryShort As Boolean
        Dim letterCount, vowelCount, consonantCount As Integer
        Dim words() As String
        Dim knownParts() As String
        Dim strPart, strPrefix, strSuffix As String
        Dim bSplitWord, bFound As Boolean
        Dim passCount As Integer
        Dim cutPos, lastSpace, lastSpaceBefore, maxPos, prefixLength As Integer
        Dim bHasSpaceBreak, bSeenUpper, bSeenLower As Boolean
        Dim textLength, vowelPos, startPos As Integer
        Dim wordList() As String
        Dim strWordItem As String
        Dim wordIndex As Integer
        Dim bChanged, bFoundRealWord, bMakeUpper, bRemoved As Boolean
        Dim wordVowels, wordConsonants, wordUpper, wordLower As Integer
        Dim strTrimmedUpper As String
        Dim idPos As Integer

        Try
            ' Nothing becomes "" so the string calls below work; this is also the value the Catch
            ' block returns.
            If IsNothing(strName) Then
                strName = ""
            End If
            strOriginal = strName
            strWork = strOriginal
            bIsAcronym = False

            ' If either culture object is missing, the input comes back unchanged before the
            ' session is touched.
            If IsNothing(CultureInfo.CurrentCulture) OrElse IsNothing(CultureInfo.InvariantCulture) Then
                Return strName
            End If

            ' Stores "" when no designer culture is set, so the check below reads a string. A
            ' session without a stored culture therefore counts as non-English. This writes to the
            ' session as a side effect.
            If IsNothing(SessionState.Item("DesignerCulture")) Then
                SessionState.Item("DesignerCulture") = ""
            End If
            ' Both names are upper-cased and tested for the prefix "EN-". "en-GB" with a stored
            ' "en-US" is English; "fr-FR" with "en-US", or any culture with an unset stored value,
            ' is not.
            bIsEnglish = CultureInfo.CurrentCulture.Name.ToUpper(CultureInfo.InvariantCulture).StartsWith("en-".ToUpper(CultureInfo.InvariantCulture)) AndAlso _
                CStr(SessionState.Item("DesignerCulture")).ToUpper(CultureInfo.InvariantCulture).StartsWith("en-".ToUpper(CultureInfo.InvariantCulture))

            ' Every character that is neither a word character (letter, digit, underscore) nor one
            ' of % # $ + & / ? - becomes a space, so "Order.Date(1)" becomes "Order Date 1 ".
            ' Underscores survive the regex and become spaces on the next line.
            strWork = Regex.Replace(strWork, "[^\w%#$+&\/\?-]", " ")
            strWork = strWork.Replace("_", " ")
            ' The kept symbols are padded so each one is a separate token; after the letter count
            ' they are swapped for words.
            strWork = strWork.Replace("%", " % ")
            strWork = strWork.Replace("#", " # ")
            strWork = strWork.Replace("$", " $ ")
            strWork = strWork.Replace("+", " + ")
            strWork = strWork.Replace("&", " & ")
            strWork = strWork.Replace("?", " ? ")
            ' Collapses runs of spaces. This repeats because one Replace pass only halves a run,
            ' turning four spaces into two.
            Do While strWork.IndexOf("  ", StringComparison.InvariantCulture) >= 0
                strWork = strWork.Replace("  ", " ")
            Loop
            ' The slash becomes its own token too; the final cleanup joins the words on either
            ' side back to it.
            strWork = Regex.Replace(strWork, "\/", " / ")
            ' From here on strWork starts and ends with a space, which lets ReplaceWord match the
            ' first and last word.
            strWork = " " & strWork & " "
            Do While strWork.IndexOf("  ", StringComparison.InvariantCulture) >= 0
                strWork = strWork.Replace("  ", " ")
            Loop

            '
            ' Count the letters, vowels and consonants
            '
            bOriginalHasLower = False
            ' The bOriginalHas flags keep the input's case for the rest of the method. bHasLower,
            ' by contrast, is later set to True when an all-capital name is lowered.
            bOriginalHasUpper = False
            bHasLower = False
            bHasUpper = False
            letterCount = 0
            vowelCount = 0
            consonantCount = 0
            bFoundFirstLetter = False
            bFirstIsUpper = False
            ' Y counts as both a vowel and a consonant. Digits and symbols are not counted.
            ' bFirstIsUpper records the case of the first letter met, skipping digits and spaces,
            ' so "2ndQuarter" counts as starting lower case. Example: "custID" gives 6 letters, 2
            ' vowels (u, I) and 4 consonants.
            For i = 0 To strWork.Length - 1
                ch = strWork.Chars(i)
                If Char.IsLower(ch) Then
                    bHasLower = True
                    bOriginalHasLower = True
                    letterCount += 1
                    If "AEIOUaeiou".IndexOf(ch) >= 0 Then
                        vowelCount += 1
                    ElseIf "Yy".IndexOf(ch) >= 0 Then
                        vowelCount += 1
                        consonantCount += 1
                    Else
                        consonantCount += 1
                    End If
                    If Not bFoundFirstLetter Then
                        bFoundFirstLetter = True
                        bFirstIsUpper = False
                    End If
                ElseIf Char.IsUpper(ch) Then
                    bHasUpper = True
                    bOriginalHasUpper = True
                    letterCount += 1
                    If "AEIOUaeiou".IndexOf(ch) >= 0 Then
                        vowelCount += 1
                    ElseIf "Yy".IndexOf(ch) >= 0 Then
                        vowelCount += 1
                        consonantCount += 1
                    Else
                        consonantCount += 1
                    End If
                    If Not bFoundFirstLetter Then
                        bFoundFirstLetter = True
                        bFirstIsUpper = True
                    End If
                End If
            Next

            ' Symbol words follow the input's casing. With any capital present, "Price%" becomes "
            ' Price Percent "; in an all-lower name, "price%" becomes " price percent ". "$" is
            ' dropped, and both "+" and "&" become "And" or "and".
            If bOriginalHasUpper Then
                strWork = strWork.Replace("%", " Percent ")
                strWork = strWork.Replace("#", " Number ")
                strWork = strWork.Replace("$", " ")
                strWork = strWork.Replace("+", " And ")
                strWork = strWork.Replace("&", " And ")
                strWork = strWork.Replace("?", " Questions ")
            Else
                strWork = strWork.Replace("%", " percent ")
                strWork = strWork.Replace("#", " number ")
                strWork = strWork.Replace("$", " ")
                strWork = strWork.Replace("+", " and ")
                strWork = strWork.Replace("&", " and ")
                strWork = strWork.Replace("?", " questions ")
            End If

            ' The length flags come from the raw input, before padding and cleanup: fewer than 6
            ' characters is very short, fewer than 10 is short. Short names skip both
            ' prefix-removal passes, and very short names also keep the short leading words the
            ' English pass would otherwise drop.
            bIsVeryShort = strOriginal.Length < 6
            bIsShort = strOriginal.Length < 10
            bHasSpace = strOriginal.Trim().IndexOf(" ", StringComparison.InvariantCulture) >= 0
            bHasDash = strOriginal.IndexOf("-", StringComparison.InvariantCulture) >= 0
            bHasUnderscore = strOriginal.IndexOf("_", StringComparison.InvariantCulture) >= 0

            ' A mixed-case name whose first letter is a capital, such as "CustomerAddressLine", is
            ' always treated as short, so its first word is never cut as a prefix. Without
            ' underscores it also counts as very short.
            If bOriginalHasUpper AndAlso bOriginalHasLower AndAlso bFirstIsUpper Then
                bIsShort = True
                If Not bHasUnderscore Then
                    bIsVeryShort = True
                End If
            End If

            '
            ' A single upper case word without vowels or with many consonants is an acronym
            '
            If Not bHasUnderscore AndAlso Not bHasSpace Then
                If bHasUpper AndAlso Not bHasLower Then
                    If bIsEnglish Then
                        If letterCount <= 1 Then
                            bIsAcronym = True
                        ElseIf vowelCount = 0 OrElse consonantCount = 0 Then
                            bIsAcronym = True
                        ElseIf vowelCount = 1 Then
                            If consonantCount > 4 Then
                                bIsAcronym = True
                            End If
                        ElseIf vowelCount = 2 Then
                            If consonantCount > 8 Then
                                bIsAcronym = True
                            End If
                        ElseIf consonantCount / vowelCount > 3 Then
                            bIsAcronym = True
                        End If
                    End If
                End If
            End If

            '
            ' Split a single word made of known parts
            '
            If bIsEnglish Then
                ' Applies only in English, to a name that is one token after cleanup and was
                ' entirely lower case or entirely upper case. A name with no letters has neither
                ' case and fails this test. The token is upper-cased so it can be compared with
                ' knownParts.
                words = strWork.Trim().ToUpper(CultureInfo.InvariantCulture).Split(" "c)
                bSplitWord = False
                If Not IsNothing(words) AndAlso words.Length = 1 AndAlso bOriginalHasUpper <> bOriginalHasLower Then
                    strWord = words(0)
                    ' The list is searched in order and the first entry that fits wins. Longer
                    ' forms sit before their stems ("ORDERS" before "ORDER", "CREATING" before
                    ' "CREATE"), so moving an entry can change how words split.
                    knownParts = New String() { _
                        "CREATING", "CREATION", "CREATOR", "CREATED", "CREATE", "MODIFYING", "MODIFIED", "UPDATOR", "UPDATED", "UPDATE", _
                        "INSERTING", "INSERTOR", "INSERTED", "INSERT", "STARTING", "STARTED", "START", "CANDIDATES", "CANDIDATE", "DETAILS", _
                        "DETAIL", "NOTES", "NOTE", "COMMENTARY", "COMMENTS", "COMMENT", "YEARS", "YEAR", "PREFIXES", "PREFIX", _
                        "SUFFIXES", "SUFFIX", "NICKNAMES", "NICKNAME", "USERNAMES", "USERNAME", "STATEMENTS", "STATEMENT", "STATUS", "STATES", _
                        "STATE", "SHIPPERS", "SHIPPER", "SHIPPED", "SHIPMENTS", "SHIPMENT", "SHIPS", "SHIP", "ACCOUNTING", "ACCOUNTS", _
                        "ACCOUNT", "ADDRESSES", "ADDRESS", "ADDR", "AUTOMATIC", "AUTOS", "AUTO", "BASIS", "BILLTO", "BILLING", _
                        "BILL", "CARDINALITY", "CARDS", "CARD", "CATEGORY", "CHILD", "CITY", "CODE", "COLUMN", "CONTROLLERS", _
                        "CONTROLLER", "CONTROLING", "CONTROLS", "CONTROL", "COSTS", "COSTLY", "COST", "DISCOUNTED", "DISCOUNTS", "DISCOUNT", _
                        "COUNTRY", "COUNTRIES", "RECOUNTS", "RECOUNT", "COUNT", "COURTESY", "CREDITORS", "CREDITOR", "CREDITS", "CREDITED", _
                        "CREDIT", "CUSTOMERS", "CUSTOMER", "DATA", "DATES", "DATED", "DATE", "TODAYS", "TODAY", "BANNERS", _
                        "BANNER", "BIRTHDAYS", "BIRTHDAY", "COSTS", "COST", "DATA", "DAYS", "MONDAY", "TUESDAY", "WEDNESDAY", _
                        "THURSDAY", "FRIDAY", "SATURDAY", "SUNDAY", "DAY", "DAY", "DB", "DEFAULTS", "DEFAULT", "DEPTS", _
                        "DEPT", "DESCRIPTION", "DESCN", "DESC", "EMPLOYEES", "EMPLOYEE", "EMPLOYERS", "EMPLOYER", "EMPTY", "EMPEROR", _
                        "EMP", "EXPRESSION", "EXPR", "FAVORITES", "FAVORITE", "FAV", "FK", "PROFILES", "PROFILE", "FILES", _
                        "FILER", "FILE", "FIRST", "FLAGS", "FLAG", "FREQUENCY", "FREQ", "FROM", "GRADING", "GRADES", _
                        "GRADE", "GROUPS", "GROUP", "HINTS", "HINT", "IDX", "ITEMS", "ITEM", "LANGUAGES", "LANGUAGE", _
                        "LANG", "LAST", "LENGTH", "LEN", "LEVELS", "LEVEL", "LISTS", "LISTING", "LIST", "MSGS", _
                        "MSG", "NAMES", "NAME", "ORDERS", "ORDER", "OWNERS", "OWNER", "PAGEING", "PAGES", "PAGER", _
                        "PAGE", "PARENTS", "PARENT", "PATHS", "PATH", "PERSONS", "PERSON", "PK", "TELEPHONE", "PHONES", _
                        "PHONE", "POSITIONS", "POSITION", "POSTAL", "PREFERENTIAL", "PREFERENCES", "PREFERENCE", "PREF", "PRODUCTION", "PRODUCTS", _
                        "PRODUCT", "PRICES", "PRICE", "REORDERING", "REORDERS", "REORDERED", "REORDER", "ORDERING", "ORDERS", "ORDER", _
                        "QUANTITY", "QUANTITIES", "QUANT", "REPORTING", "REPORTS", "REPORT", "RESET", "ROWS", "ROW", "RELATIONSHIPS", _
                        "RELATIONSHIP", "STATUS", "TYPES", "TYPE", "TITLES", "TITLE", "REUNITED", "REUNITE", "UNITED", "UNITY", _
                        "UNITS", "UNIT", "YRS", "ZIP", "LINES", "LINE", "TEXTS", "TEXT", "TIMESTAMPS", "TIMESTAMP", _
                        "TIMES", "TIMER", "TIME", "TIME", "TIME", "STOCKINGS", "STOCKING", "STOCKS", "STOCK", "SUBTOTALS", _
                        "SUBTOTAL", "TOTALS", "TOTAL", "IDS", "GUID", "ID", "MY", "OPTIONS", "OPTION", "OPT", _
                        "PERIODICALS", "PERIODICAL", "PERIODIC", "PERIODS", "PERIOD", "PER"}
                    strPart = ""
                    strPrefix = ""
                    strSuffix = ""
                    bFound = False
                    passCount = 0
                    ' Each pass strips one known part. It first looks for the first listed entry
                    ' the word ends with (never "MY"), and only if none fits, the first entry it
                    ' starts with (never "ID" or "OPT"). Each new suffix goes in front of earlier
                    ' ones and each new prefix after earlier ones, which keeps the original word
                    ' order. The loop ends when nothing fits, or after 21 passes. Trace:
                    ' "ORDERDATE" loses "DATE", then "ORDER", leaving "" with strSuffix " ORDER
                    ' DATE".
                    Do
                        bFound = False
                        For Each strPart In knownParts
                            If strWord.EndsWith(strPart) AndAlso strPart <> "MY" Then
                                strSuffix = " " & strPart & strSuffix
                                strWord = strWord.Substring(0, strWord.Length - strPart.Length)
                                words(0) = strWord
                                bSplitWord = True
                                bFound = True
                                Exit For
                            End If
                        Next
                        If Not bFound Then
                            For Each strPart In knownParts
                                If strWord.StartsWith(strPart) AndAlso strPart <> "ID" AndAlso strPart <> "OPT" Then
                                    strPrefix = strPrefix & strPart & " "
                                    strWord = strWord.Substring(strPart.Length)
                                    words(0) = strWord
                                    bSplitWord = True
                                    bFound = True
                                    Exit For
                                End If
                            Next
                        End If
                        If Not bFound Then
                            Exit Do
                        End If
                        passCount += 1
                    Loop While passCount <= 20

                    ' The rebuilt token takes the input's single case, upper if it had capitals
                    ' and lower otherwise, so "orderdate" becomes " order date ". strWork is then
                    ' rebuilt with its padding spaces.
                    If bSplitWord Then
                        words(0) = strPrefix & words(0) & strSuffix
                        If bHasUpper Then
                            words(0) = words(0).ToUpper(CultureInfo.InvariantCulture)
                        Else
                            words(0) = words(0).ToLower(CultureInfo.InvariantCulture)
                        End If
                        strWork = " "
                        For Each strWord In words
                            If strWord = "" Then
                                strWork &= " "
                            Else
                                strWork = strWork & strWord & " "
                            End If
                        Next
                        words = strWork.Trim().Split(" "c)
                    End If
                End If
            End If

            '
            ' Remove a lower case or upper case prefix
            '
            If Not bIsShort AndAlso bHasUpper AndAlso bHasLower Then
                cutPos = CInt(strWork.Length * 0.75 - 1)
                lastSpace = strWork.TrimEnd().LastIndexOf(" ", StringComparison.InvariantCulture)
                If lastSpace > cutPos Then
                    lastSpace = strWork.Substring(0, cutPos).TrimEnd().LastIndexOf(" ", StringComparison.InvariantCulture)
                End If
                bHasSpaceBreak = lastSpace >= 0
                If bHasSpaceBreak AndAlso Not bHasUnderscore Then
                    bHasSpaceBreak = False
                End If
                If lastSpace >= 1 Then
                    cutPos = lastSpace
                    lastSpaceBefore = cutPos
                    ' Walks up to lastSpace and keeps the last space met before the first capital.
                    ' The cut then ends at a word break ahead of the first capitalized word.
                    For i = 0 To cutPos
                        ch = strWork.Chars(i)
                        If ch = " "c Then
                            lastSpaceBefore = i
                        Else
                            If bFirstIsUpper Then
                                If Char.IsLower(ch) Then
                                    Exit For
                                End If
                            ElseIf Char.IsUpper(ch) Then
                                Exit For
                            End If
                        End If
                    Next
                    cutPos = lastSpaceBefore
                End If

                bSeenUpper = False
                bSeenLower = False
                ' Scanning from the start, cutPos moves to just before the first capital that
                ' follows a lower-case letter. Trace for "txtCustomerName": strWork "
                ' txtCustomerName " has 17 characters, and cutPos = CInt(11.75) = 12. There is no
                ' inner space, and the scan meets "C" at index 4, so cutPos becomes 3.
                For i = 0 To cutPos
                    ch = strWork.Chars(i)
                    If Char.IsUpper(ch) Then
                        bSeenUpper = True
                    ElseIf Char.IsLower(ch) Then
                        bSeenLower = True
                    End If
                    If bSeenUpper AndAlso bSeenLower Then
                        If Char.IsUpper(ch) Then
                            cutPos = i - 1
                            Exit For
                        End If
                        cutPos = i - 2
                        Exit For
                    End If
                Next
                ' cutPos is kept between 0 and the same three-quarter mark, which bounds the
                ' prefix that can be cut.
                If cutPos < 0 Then
                    cutPos = 0
                End If
                maxPos = CInt(strWork.Length * 0.75 - 1)
                If cutPos > maxPos Then
                    cutPos = maxPos
                End If

                ' prefixLength counts the characters from index 1 up to cutPos that come before
                ' the first capital; in the trace that is 3 ("txt").
                prefixLength = 0
                If cutPos >= 1 Then
                    If Not bFirstIsUpper Then
                        For i = 1 To cutPos
                            ch = strWork.Chars(i)
                            If Char.IsUpper(ch) Then
                                Exit For
                            End If
                            prefixLength += 1
                        Next
                    ElseIf bFirstIsUpper Then
                        If bHasSpaceBreak Then
                            For i = 1 To cutPos
                                ch = strWork.Chars(i)
                                If Char.IsLower(ch) Then
                                    prefixLength = 0
                                    Exit For
                                End If
                                prefixLength += 1
                            Next
                        End If
                    End If
                End If
                ' A prefix is cut only when more than 4 characters would remain. In the trace 17 -
                ' 3 = 14, and Substring(4) drops the padding space and "txt", giving "
                ' CustomerName ". The result is no longer treated as an acronym.
                If prefixLength > 0 AndAlso strWork.Length - prefixLength > 4 Then
                    strWork = " " & strWork.Substring(prefixLength + 1)
                    bIsAcronym = False
                End If
            End If
            Do While strWork.IndexOf("  ", StringComparison.InvariantCulture) >= 0
                strWork = strWork.Replace("  ", " ")
            Loop

            ' Hyphens become spaces unless the name was judged an acronym. "XML-RPC" has no vowels
            ' and keeps its hyphen, while "ORDER-LINE" ends up as two words.
            If Not bIsAcronym Then
                Do While strWork.IndexOf("-", StringComparison.InvariantCulture) >= 0
                    strWork = strWork.Replace("-", " ")
                Loop
            End If

            '
            ' Put a space before each word that starts with a capital
            '
            If bHasLower Then
                prevChar = " "c
                i = 0
                textLength = strWork.Length
                Do While i < textLength
                    ch = strWork.Chars(i)
                    If Not Char.IsUpper(prevChar) AndAlso Char.IsUpper(ch) Then
                        strWork = strWork.Substring(0, i) & " " & strWork.Substring(i)
                        textLength += 1
                        i += 1
                    End If
                    prevChar = ch
                    i += 1
                Loop
            End If

            '
            ' Put a space between letters and what follows them
            '
            If Not bIsAcronym Then
                prevChar = " "c
                i = 0
                textLength = strWork.Length
                Do While i < textLength
                    ch = strWork.Chars(i)
                    If Char.IsLetter(prevChar) AndAlso Not Char.IsLetter(ch) Then
                        strWork = strWork.Substring(0, i) & " " & strWork.Substring(i)
                        textLength += 1
                        i += 1
                    End If
                    prevChar = ch
                    i += 1
                Loop
            End If
            Do While strWork.IndexOf("  ", StringComparison.InvariantCulture) >= 0
                strWork = strWork.Replace("  ", " ")
            Loop

            '
            ' Remove a prefix without vowels
            '
            If Not bIsShort AndAlso bHasUpper <> bHasLower Then
                If bHasUnderscore OrElse bHasDash Then
                    vowelPos = CInt(strWork.Length * 0.75 - 1)
                    startPos = vowelPos
                    For i = 0 To vowelPos
                        ch = strWork.Chars(i)
                        If "AEIOUYaeiouy".IndexOf(ch) >= 0 Then
                            vowelPos = i
                            Exit For
                        End If
                        If CStr(ch) = " " Then
                            startPos = i
                        End If
                    Next
                    strWork = " " & strWork.Substring(startPos)
                    If startPos > 0 Then
                        bIsAcronym = False
                    End If
                End If
            End If
            Do While strWork.IndexOf("  ", StringComparison.InvariantCulture) >= 0
                strWork = strWork.Replace("  ", " ")
            Loop

            '
            ' Separate an acronym from the word that follows it
            '
            If bHasLower AndAlso bHasUpper Then
                If strOriginal.Trim().IndexOf(" ", StringComparison.InvariantCulture) < 0 AndAlso strOriginal.Trim().IndexOf("_", StringComparison.InvariantCulture) < 0 AndAlso strOriginal.Trim().IndexOf("-", StringComparison.InvariantCulture) < 0 Then
                    prevChar = " "c
                    prevPrevChar = " "c
                    For i = 0 To strWork.Length - 1
                        ch = strWork.Chars(i)
                        If i >= 2 AndAlso Char.IsUpper(prevPrevChar) AndAlso Char.IsUpper(prevChar) AndAlso Char.IsLower(ch) Then
                            strWork = strWork.Substring(0, i - 1) & " " & strWork.Substring(i - 1)
                        End If
                        prevPrevChar = prevChar
                        prevChar = ch
                    Next
                End If
            End If
            Do While strWork.IndexOf("  ", StringComparison.InvariantCulture) >= 0
                strWork = strWork.Replace("  ", " ")
            Loop
            Do While strWork.IndexOf("  ", StringComparison.InvariantCulture) >= 0
                strWork = strWork.Replace("  ", " ")
            Loop

            ' An all-capital result is lowered so the next pass can title-case it. In English an
            ' acronym keeps its capitals. Setting bHasLower lets the capitalizing pass run.
            If bHasUpper AndAlso Not bHasLower Then
                If bIsEnglish Then
                    If Not bIsAcronym Then
                        strWork = strWork.ToLower(CultureInfo.InvariantCulture)
                        bHasLower = True
                    End If
                Else
                    strWork = strWork.ToLower(CultureInfo.InvariantCulture)
                    bHasLower = True
                End If
            End If

            '
            ' Capitalize each word
            '
            prevChar = " "c
            If bHasLower Then
                For i = 0 To strWork.Length - 1
                    ch = strWork.Chars(i)
                    If Not Char.IsLetter(prevChar) Then
                        strWork = strWork.Substring(0, i) & CStr(Char.ToUpper(ch, CultureInfo.InvariantCulture)) & strWork.Substring(i + 1)
                    End If
                    prevChar = ch
                Next
            End If

            '
            ' Drop short prefixes and table markers, upper case the acronyms
            '
            If bIsEnglish AndAlso Not bIsAcronym Then
                wordList = strWork.Trim().Split(" "c)
                bChanged = False
                wordIndex = 0
                If wordList.Length >= 2 Then
                    If wordList(0).IndexOf("T", StringComparison.InvariantCulture) >= 0 Then
                        strWordItem = " " & wordList(0) & " "
                        ReplaceWord(strWordItem, "Tbl", "")
                        ReplaceWord(strWordItem, "Table", "")
                        wordList(0) = strWordItem.Trim()
                        bChanged = True
                    ElseIf wordList(wordList.Length - 1).IndexOf("T", StringComparison.InvariantCulture) >= 0 Then
                        strWordItem = " " & wordList(wordList.Length - 1) & " "
                        ReplaceWord(strWordItem, "Tbl", "")
                        ReplaceWord(strWordItem, "Table", "")
                        wordList(wordList.Length - 1) = strWordItem.Trim()
                        bChanged = True
                    End If
                End If

                bFoundRealWord = False
                ' Examines only words that start with a capital, counting letters up to the first
                ' non-letter. bFoundRealWord becomes True at the first word kept as a real word
                ' and stays True, so only short words before it can be dropped.
                For Each strWordItem In wordList
                    If strWordItem.Length >= 1 Then
                        ch = strWordItem.Chars(0)
                        If Char.IsUpper(ch) Then
                            wordVowels = 0
                            wordConsonants = 0
                            wordUpper = 0
                            wordLower = 0
                            If Char.IsUpper(ch) Then
                                wordUpper += 1
                            ElseIf Char.IsLower(ch) Then
                                wordLower += 1
                            End If
                            If "AEIOUaeiou".IndexOf(ch) >= 0 Then
                                wordVowels += 1
                            ElseIf "Yy".IndexOf(ch) >= 0 Then
                                wordVowels += 1
                                wordConsonants += 1
                            Else
                                wordConsonants += 1
                            End If
                            For i = 1 To strWordItem.Length - 1
                                ch = strWordItem.Chars(i)
                                If Not Char.IsLetter(ch) Then
                                    Exit For
                                End If
                                If Char.IsUpper(ch) Then
                                    wordUpper += 1
                                ElseIf Char.IsLower(ch) Then
                                    wordLower += 1
                                End If
                                If "AEIOUaeiou".IndexOf(ch) >= 0 Then
                                    wordVowels += 1
                                ElseIf "Yy".IndexOf(ch) >= 0 Then
                                    wordVowels += 1
                                    wordConsonants += 1
                                Else
                                    wordConsonants += 1
                                End If
                            Next

                            bMakeUpper = False
                            bRemoved = False
                            ' Words of up to three characters that appear in either semicolon list
                            ' count as real words. The surrounding semicolons make it a
                            ' whole-entry match. Such words are never dropped.
                            If strWordItem.Length <= 3 Then
                                If ";I;Ad;An;As;At;Ax;Be;By;Bye;Go;He;Hi;Id;If;In;Is;It;Low;My;No;Of;Or;Os;Up;Us;Abs;Add;Age;Aim;Air;All;Alt;And;Ant;Any;Ape;Arc;Art;Ash;Ask;Att;Axe;Bad;Bag;Ban;Bar;Bat;Bay;Bed;Bee;Beg;Bet;Bid;Big;Bin;Bio;Bit;Bob;Bop;Bow;Box;Boy;Bra;Bud;Bug;Bum;Bun;Bur;Bus;But;Buy;Cab;Cad;Cam;Can;Cap;Car;Cat;Cog;Col;Con;Cop;Cow;Cry;Cub;Cue;Cup;Cut;Dad;Dam;Day;Den;Dew;Did;Die;Dig;Dim;Din;Doc;Dog;Dom;Dos;Dot;Dry;Due;Dug;Dui;Dup;Dye;Ear;Eat;Eel;Eft;Egg;Ego;Elf;Elk;Elm;Emf;End;Eon;Era;Err;Eta;Eye;Fad;Fan;Far;Fat;Fax;Fed;Fee;Fib;Fig;Fin;Fit;Fix;Flu;Fly;fog;For;Fox;Fry;Fun;Fur;Gas;Gay;Gem;Get;Gig;God;Got;Gum;Gun;Guy;Gym;Ham;Has;Hat;Hay;Hen;Her;Hex;Hey;Hic;Hid;Him;Hip;His;Hit;Hog;Hop;Hot;How;Hug;Hum;Ice;Icy;Iff;Ill;Ink;Inn;Ion;Irk;Its;Jab;Jam;Jar;Jay;Jet;Jew;Jig;Job;Joe;Jog;Jot;Keg;Key;Kid;Kin;Kit;Lab;Lad;Lag;Lap;Lat;Law;Lax;Lay;Led;Lee;Leg;Let;Lid;Lie;Lip;Lit;Lob;Log;Lot;Lox;Lug;Luv;Lye;Mad;Man;Map;Mat;Max;May;Met;Mob;Mom;Mop;Mud;Mug;Mum;Nag;Nap;Nay;Net;Nil;Nip;Nit;Nix;Nod;Nor;Not;Nut;Oaf;Oak;Oar;Ode;Off;Ohm;Oil;Old;One;Opt;Orb;Org;Our;Out;Owe;Owl;Own;Pac;Pad;Pal;Pam;Pan;Par;Pat;Paw;Pay;Pec;Pee;Peg;Pen;Pep;Pet;Pic;Pie;Pig;Pin;Pit;Pod;Pop;Pot;Pow;Pro;Pry;Pub;Pun;Pub;Pur;Pus;Put;Rag;Ram;Ran;Rap;Rat;Raw;Ray;Red;Ref;Rev;Rim;Rip;Rob;Rod;Rom;Row;Row;Rub;Rug;Rum;Run;Rut;Sad;Sag;Sat;Saw;Sax;Say;Sea;See;Set;Sew;Sex;Shy;Sin;Sip;Sir;Sit;Six;Ski;Sky;Sly;Sob;Sod;Son;Sow;Sox;Soy;Spy;Spy;Sty;sub;Sue;Sum;Sun;Tab;Tag;Tan;Tap;Tar;Tax;Tea;Ted;Tee;Ten;The;Thy;Tic;Tie;Tin;Tip;Toe;Tom;Ton;Too;Top;Tot;Tow;Toy;Try;Tub;Tug;Twa;Two;Ups;Urn;Van;Var;Vat;Vex;Via;Vie;Vow;Vox;Wag;Wan;Was;Wax;Way;Web;Wed;Who;Why;Wig;Win;Wit;Wiz;Wok;Won;Woo;Wow;Wry;Yam;Yea;Yes;Yet;Yip;You;Yrs;Yum;Zag;Zig;Zip;Zit;Zoo;".IndexOf(";" & strWordItem & ";", StringComparison.InvariantCulture) >= 0 OrElse _
                                    ";Aaa;Aa;Abs;Ack;Ad;Alt;Amt;App;Aux;Avg;Bcc;Bin;Biz;Cc;Chk;Clr;Cpu;Db;Dob;Err;Exp;Ext;Grp;Hr;Id;Iis;Io;Lvl;Max;Mfg;Min;Mph;Mpg;Msg;Nbr;Nxt;No;Oid;Ok;Phn;Pref;Qty;Rcv;Rma;Sku;Src;Ssn;Tv;Upc;Ups;Url;Vat;Yes;Zip;".IndexOf(";" & strWordItem & ";", StringComparison.InvariantCulture) >= 0 Then
                                    bFoundRealWord = True
                                End If
                            End If

                            ' A word of 1 to 3 letters ahead of any real word is dropped unless
                            ' the input was very short. "Frm_Customer_Name" loses "Frm" and gives
                            ' "Customer Name".
                            If Not bFoundRealWord AndAlso wordUpper + wordLower >= 1 AndAlso wordUpper + wordLower <= 3 AndAlso Not bIsVeryShort Then
                                bChanged = True
                                wordList(wordIndex) = ""
                                bRemoved = True
                            ElseIf bHasUpper <> bHasLower OrElse wordUpper <= 1 Then
                                If wordVowels + wordConsonants >= 2 Then
                                    If strWordItem = "A" AndAlso Not bFoundRealWord Then
                                        If Not bIsVeryShort Then
                                            bChanged = True
                                            wordList(wordIndex) = ""
                                        End If
                                    ElseIf wordLower >= 2 OrElse strWordItem.Length = 2 OrElse strWordItem.Chars(strWordItem.Length - 1) <> "s"c Then
                                        If wordVowels = 0 OrElse wordConsonants = 0 Then
                                            bMakeUpper = True
                                        ElseIf wordVowels = 1 Then
                                            If wordConsonants > 4 Then
                                                bMakeUpper = True
                                            End If
                                        ElseIf wordVowels = 2 Then
                                            If wordConsonants > 8 Then
                                                bMakeUpper = True
                                            End If
                                        ElseIf wordConsonants / wordVowels > 3 Then
                                            bMakeUpper = True
                                        End If
                                    End If
                                End If
                            End If

                            ' ToUpper here uses the current culture. A word upper-cased here can
                            ' still be expanded later, because ReplaceWord also tries the
                            ' upper-case form: "Ssn" becomes "SSN" here and then "Social Security
                            ' Number".
                            If bMakeUpper Then
                                bChanged = True
                                wordList(wordIndex) = strWordItem.ToUpper()
                            ElseIf Not bRemoved Then
                                bFoundRealWord = True
                            End If
                        End If
                    End If
                    wordIndex += 1
                Next

                ' Rebuilds the padded string; removed words leave extra spaces, collapsed just
                ' below.
                If bChanged Then
                    strWork = " "
                    For Each strWordItem In wordList
                        If strWordItem = "" Then
                            strWork &= " "
                        Else
                            strWork = strWork & strWordItem & " "
                        End If
                    Next
                End If
            End If

            ' If every word was removed, the padded original is used again.
            If strWork.Trim() = "" Then
                strWork = " " & strOriginal & " "
            End If
            Do While strWork.IndexOf("  ", StringComparison.InvariantCulture) >= 0
                strWork = strWork.Replace("  ", " ")
            Loop

            '
            ' Well known acronyms
            '
            strUpper = strWork.ToUpper(CultureInfo.InvariantCulture)
            If strUpper.IndexOf(" A", StringComparison.InvariantCulture) >= 0 Then
                ReplaceWord(strWork, "Aaa", "AAA")
                ReplaceWord(strWork, "Aa", "AA")
                ReplaceWord(strWork, "Ascii", "ASCII")
            End If
            If strUpper.IndexOf(" B", StringComparison.InvariantCulture) >= 0 Then
                ReplaceWord(strWork, "Blob", "BLOB")
            End If
            If strUpper.IndexOf(" C", StringComparison.InvariantCulture) >= 0 Then
                ReplaceWord(strWork, "Clob", "CLOB")
                ReplaceWord(strWork, "Cpu", "CPU")
            End If
            If strUpper.IndexOf(" F", StringComparison.InvariantCulture) >= 0 Then
                ' This group runs for every culture, so "Fav" is already "Favorites" by the time
                ' the English group reaches its own "Fav" entry.
                ReplaceWord(strWork, "Fav", "Favorites")
            End If
            If strUpper.IndexOf(" G", StringComparison.InvariantCulture) >= 0 Then
                ReplaceWord(strWork, "Guid", "GUID")
            End If
            If strUpper.IndexOf(" I", StringComparison.InvariantCulture) >= 0 Then
                ' The numbered forms are listed separately because ReplaceWord treats "Id1" as one
                ' word that does not match "Id".
                ReplaceWord(strWork, "Id", "ID")
                ReplaceWord(strWork, "Id1", "ID1")
                ReplaceWord(strWork, "Id2", "ID2")
                ReplaceWord(strWork, "Id3", "ID3")
                ReplaceWord(strWork, "Io", "I/O")
                ReplaceWord(strWork, "Isbn", "ISBN")
                ReplaceWord(strWork, "Iso", "ISO")
            End If
            If strUpper.IndexOf(" M", StringComparison.InvariantCulture) >= 0 Then
                ReplaceWord(strWork, "Master Card", "MasterCard")
            End If
            If strUpper.IndexOf(" O", StringComparison.InvariantCulture) >= 0 Then
                ReplaceWord(strWork, "Ob", "Object")
                ReplaceWord(strWork, "Ok", "OK")
                ReplaceWord(strWork, "Os", "OS")
            End If
            If strUpper.IndexOf(" S", StringComparison.InvariantCulture) >= 0 Then
                ReplaceWord(strWork, "Ses", "Session")
                ReplaceWord(strWork, "Sku", "SKU")
                ' Replacing a word with itself still rewrites its lower-case and upper-case forms,
                ' so "string" and "STRING" become "String".
                ReplaceWord(strWork, "String", "String")
            End If
            If strUpper.IndexOf(" U", StringComparison.InvariantCulture) >= 0 Then
                ReplaceWord(strWork, "Upc", "UPC")
                ReplaceWord(strWork, "Url", "URL")
                ReplaceWord(strWork, "Userid", "User ID")
            End If
            If strUpper.IndexOf(" V", StringComparison.InvariantCulture) >= 0 Then
                ReplaceWord(strWork, "Vat", "VAT")
            End If
            If strUpper.IndexOf(" Z", StringComparison.InvariantCulture) >= 0 Then
                ReplaceWord(strWork, "Zip", "ZIP")
                ReplaceWord(strWork, "Zipcode", "ZIP Code")
            End If

            '
            ' English abbreviations
            '
            If bIsEnglish Then
                If strUpper.IndexOf(" A", StringComparison.InvariantCulture) >= 0 Then
                    ReplaceWord(strWork, "Abbr", "Abbreviation")
                    ReplaceWord(strWork, "Abbrev", "Abbreviation")
                    ReplaceWord(strWork, "Abs", "Absolute")
                    ReplaceWord(strWork, "Acct", "Account")
                    ReplaceWord(strWork, "Ack", "Acknowledgement")
                    ReplaceWord(strWork, "Ad", "Advertisement")
                    ReplaceWord(strWork, "Addl", "Additional")
                    ReplaceWord(strWork, "Addr", "Address")
                    ReplaceWord(strWork, "Addr1", "Address1")
                    ReplaceWord(strWork, "Addr2", "Address2")
                    ReplaceWord(strWork, "Addr3", "Address3")
                    ReplaceWord(strWork, "Address1", "Address 1")
                    ReplaceWord(strWork, "Address2", "Address 2")
                    ReplaceWord(strWork, "Address3", "Address 3")
                    ReplaceWord(strWork, "Advert", "Advertisement")
                    ReplaceWord(strWork, "Admin", "Administrator")
                    ReplaceWord(strWork, "Agmt", "Agreement")
                    ReplaceWord(strWork, "Agrmt", "Agreement")
                    ReplaceWord(strWork, "Agrmnt", "Agreement")
                    ReplaceWord(strWork, "Alt", "Alternate")
                    ReplaceWord(strWork, "Amt", "Amount")
                    ReplaceWord(strWork, "Ampm", "AM/PM")
                    ReplaceWord(strWork, "App", "Application")
                    ReplaceWord(strWork, "Ap", "AP")
                    ReplaceWord(strWork, "Ar", "AR")
                    ReplaceWord(strWork, "Asgn", "Assign")
                    ReplaceWord(strWork, "Assgn", "Assign")
                    ReplaceWord(strWork, "Assoc", "Association")
                    ReplaceWord(strWork, "Attr", "Attribute")
                    ReplaceWord(strWork, "Attrib", "Attribute")
                    ReplaceWord(strWork, "Au", "Author")
                    ReplaceWord(strWork, "Auth", "Authorization")
                    ReplaceWord(strWork, "Auto", "Automatic")
                    ReplaceWord(strWork, "Aux", "Auxillary")
                    ReplaceWord(strWork, "Avg", "Average")
                End If
                If strUpper.IndexOf(" B", StringComparison.InvariantCulture) >= 0 Then
                    ReplaceWord(strWork, "Bck", "Back")
                    ' Two-word entries such as "Back Color" are matched as a whole padded phrase,
                    ' so they apply only when the words are separated by exactly one space.
                    ReplaceWord(strWork, "Back Color", "Background Color")
                    ReplaceWord(strWork, "Bcc", "Bcc")
                    ReplaceWord(strWork, "Billto", "Bill To")
                    ReplaceWord(strWork, "Billaddr", "Bill Address")
                    ReplaceWord(strWork, "Billaddress", "Bill Address")
                    ReplaceWord(strWork, "Billfrom", "Bill From")
                    ReplaceWord(strWork, "Bin", "Binary")
                    ReplaceWord(strWork, "Biz", "Business")
                    ReplaceWord(strWork, "Blocks", "Blocks")
                    ReplaceWord(strWork, "BRANCH", "Branch")
                    ReplaceWord(strWork, "BRIGHT", "Bright")
                    ReplaceWord(strWork, "BRIGHTS", "Brights")
                    ReplaceWord(strWork, "Bs", "BS")
                End If
                If strUpper.IndexOf(" C", StringComparison.InvariantCulture) >= 0 Then
                    ReplaceWord(strWork, "Cal", "Calendar")
                    ' "Cat" becomes "Category" unless "DOG" appears anywhere in the name, so "Cat
                    ' Name" gives "Category Name" while "Dog Cat" keeps "Cat".
                    If strUpper.IndexOf("DOG", StringComparison.InvariantCulture) < 0 Then
                        ReplaceWord(strWork, "Cat", "Category")
                    End If
                    ReplaceWord(strWork, "Cardnumber", "Card Number")
                    ' letterCount comes from the first count, before symbols became words. A name
                    ' made of just "Cc" (2 letters) is left alone, and any name containing "MAIL"
                    ' keeps "Cc". Otherwise, as in "Cc Number", it becomes "Credit Card". The Else
                    ' line still normalizes "cc" and "CC" to "Cc".
                    If letterCount > 2 AndAlso strUpper.IndexOf("MAIL", StringComparison.InvariantCulture) < 0 Then
                        ReplaceWord(strWork, "Cc", "Credit Card")
                    Else
                        ReplaceWord(strWork, "Cc", "Cc")
                    End If
                    ReplaceWord(strWork, "Ccexp", "Credit Card Expiration")
                    ReplaceWord(strWork, "Ccnumber", "Credit Card Number")
                    ReplaceWord(strWork, "Chk", "Check")
                    ReplaceWord(strWork, "Clr", "Color")
                    ReplaceWord(strWork, "Cmt", "Comment")
                    ReplaceWord(strWork, "Cnt", "Count")
                    ReplaceWord(strWork, "Cntct", "Contact")
                    ReplaceWord(strWork, "Comm", "Commission")
                    ReplaceWord(strWork, "Comp", "Company")
                    ReplaceWord(strWork, "Comt", "Comment")
                    ReplaceWord(strWork, "Concur", "Cuncurrency")
                    ReplaceWord(strWork, "Conf", "Configuration")
                    ReplaceWord(strWork, "Config", "Configuration")
                    ReplaceWord(strWork, "Const", "Constant")
                    ReplaceWord(strWork, "Corp", "Corporation")
                    ReplaceWord(strWork, "Cr", "Credit")
                    ReplaceWord(strWork, "Crd", "Credit")
                    ReplaceWord(strWork, "Credi", "Credit")
                    ReplaceWord(strWork, "Crs", "Course")
                    ReplaceWord(strWork, "Cse", "Case")
                    ReplaceWord(strWork, "Cust", "Customer")
                    ReplaceWord(strWork, "Curr", "Current")
                End If
                If strUpper.IndexOf(" D", StringComparison.InvariantCulture) >= 0 Then
                    ReplaceWord(strWork, "Datetime", "Date And Time")
                    ReplaceWord(strWork, "Db", "Database")
                    ReplaceWord(strWork, "Dbinc", "Database Increment")
                    ReplaceWord(strWork, "Decr", "Decrement")
                    ReplaceWord(strWork, "Def", "Default")
                    ReplaceWord(strWork, "Dept", "Department")
                    ReplaceWord(strWork, "Deq", "Deque")
                    ReplaceWord(strWork, "Desc", "Description")
                    ReplaceWord(strWork, "Descn", "Description")
                    ReplaceWord(strWork, "Desn", "Description")
                    ReplaceWord(strWork, "Dest", "Destination")
                    ReplaceWord(strWork, "Disc", "Discount")
                    ReplaceWord(strWork, "Dob", "Date Of Birth")
                    ReplaceWord(strWork, "Doc", "Document")
                    ReplaceWord(strWork, "Dr", "Debit")
                End If
                If strUpper.IndexOf(" E", StringComparison.InvariantCulture) >= 0 Then
                    ReplaceWord(strWork, "Ed", "Education")
                    ReplaceWord(strWork, "Eff", "Effective")
                    ReplaceWord(strWork, "Emp", "Employee")
                    ReplaceWord(strWork, "Empl", "Employee")
                    ReplaceWord(strWork, "Enq", "Enque")
                    ReplaceWord(strWork, "Enum", "Enumeration")
                    ReplaceWord(strWork, "Err", "Error")
                    ReplaceWord(strWork, "Equip", "Equipment")
                    ReplaceWord(strWork, "Evt", "Event")
                    ReplaceWord(strWork, "Evts", "Events")
                    ReplaceWord(strWork, "Exp", "Expiration")
                    ReplaceWord(strWork, "Expr", "Expiration")
                    ReplaceWord(strWork, "Expir", "Expiration")
                    ReplaceWord(strWork, "Expiry", "Expiration")
                    ReplaceWord(strWork, "Ext", "Extension")
                End If
                If strUpper.IndexOf(" F", StringComparison.InvariantCulture) >= 0 Then
                    ReplaceWord(strWork, "Fav", "Favorite")
                    ReplaceWord(strWork, "Fed Ex", "FedEx")
                    ReplaceWord(strWork, "Fis", "Fiscal")
                    ' A few entries map to "" and remove the word outright: "Fk" here, and "Idx",
                    ' "Nul", "Null" and "Pk" further on. The space left behind is collapsed in the
                    ' final cleanup.
                    ReplaceWord(strWork, "Fk", "")
                    ReplaceWord(strWork, "Fore Color", "Foreground Color")
                    ReplaceWord(strWork, "Fname", "First Name")
                    ReplaceWord(strWork, "F Name", "First Name")
                    ReplaceWord(strWork, "Freq", "Frequency")
                    ReplaceWord(strWork, "Firstname", "First Name")
                End If
                If strUpper.IndexOf(" G", StringComparison.InvariantCulture) >= 0 Then
                    ReplaceWord(strWork, "Gen", "Generated")
                    ReplaceWord(strWork, "Geo", "Geographical")
                    ReplaceWord(strWork, "Gl", "GL")
                    ReplaceWord(strWork, "Gnd", "Gender")
                    ReplaceWord(strWork, "Grp", "Group")
                End If
                If strUpper.IndexOf(" H", StringComparison.InvariantCulture) >= 0 Then
                    ReplaceWord(strWork, "Hier", "Hierarchy")
                    ReplaceWord(strWork, "Hist", "History")
                End If
                If strUpper.IndexOf(" I", StringComparison.InvariantCulture) >= 0 Then
                    ReplaceWord(strWork, "Iff", "If And Only If")
                    strTrimmedUpper = strUpper.Trim()
                    ' A trailing standalone ID (or ID1 to ID3) is cut off, so " Customer ID "
                    ' becomes " Customer ". The test uses strUpper, taken before the expansions.
                    ' strWork already has "ID" in capitals from the well-known group. A name that
                    ' is only "ID" is kept, since its trimmed form does not end with " ID".
                    If strTrimmedUpper.EndsWith(" ID") Then
                        idPos = strWork.LastIndexOf("ID", StringComparison.InvariantCulture)
                        If idPos >= 1 Then
                            strWork = strWork.Substring(0, idPos)
                        End If
                    ElseIf strTrimmedUpper.EndsWith(" ID1") Then
                        idPos = strWork.LastIndexOf("ID1", StringComparison.InvariantCulture)
                        If idPos >= 1 Then
                            strWork = strWork.Substring(0, idPos)
                        End If
                    ElseIf strTrimmedUpper.EndsWith(" ID2") Then
                        idPos = strWork.LastIndexOf("ID2", StringComparison.InvariantCulture)
                        If idPos >= 1 Then
                            strWork = strWork.Substring(0, idPos)
                        End If
                    ElseIf strTrimmedUpper.EndsWith(" ID3") Then
                        idPos = strWork.LastIndexOf("ID3", StringComparison.InvariantCulture)
                        If idPos >= 1 Then
                            strWork = strWork.Substring(0, idPos)
                        End If
                    End If
                    ReplaceWord(strWork, "Idx", "")
                    ReplaceWord(strWork, "Img", "Image")
                    ReplaceWord(strWork, "Inc", "Increment")
                    ReplaceWord(strWork, "Incr", "Increment")
                    ReplaceWord(strWork, "Info", "Information")
                    ReplaceWord(strWork, "Inst", "Instructions")
                    ReplaceWord(strWork, "Instr", "Instructions")
                    ReplaceWord(strWork, "Intro", "Introduction")
                    ReplaceWord(strWork, "Itm", "Item")
                End If
                If strUpper.IndexOf(" J", StringComparison.InvariantCulture) >= 0 Then
                    ReplaceWord(strWork, "Jd", "JD")
                End If
                If strUpper.IndexOf(" L", StringComparison.InvariantCulture) >= 0 Then
                    ReplaceWord(strWork, "Len", "Length")
                    ReplaceWord(strWork, "Lang", "Language")
                    ReplaceWord(strWork, "Lastname", "Last Name")
                    ReplaceWord(strWork, "Lic", "License")
                    ReplaceWord(strWork, "LIGHT", "Light")
                    ReplaceWord(strWork, "LIGHTS", "Lights")
                    ReplaceWord(strWork, "L Name", "Last Name")
                    ReplaceWord(strWork, "Lname", "Last Name")
                    ReplaceWord(strWork, "Loc", "Location")
                    ReplaceWord(strWork, "Lvl", "Level")
                End If
                If strUpper.IndexOf(" M", StringComparison.InvariantCulture) >= 0 Then
                    ReplaceWord(strWork, "Max", "Maximum")
                    ReplaceWord(strWork, "Md", "MD")
                    ReplaceWord(strWork, "Mft", "Manufacturer")
                    ReplaceWord(strWork, "Mfg", "Manufacturer")
                    ReplaceWord(strWork, "Mfr", "Manufacturer")
                    ReplaceWord(strWork, "Mgr", "Manager")
                    ReplaceWord(strWork, "Min", "Minimum")
                    ReplaceWord(strWork, "Minit", "Middle Initial")
                    ReplaceWord(strWork, "Msg", "Message")
                    ReplaceWord(strWork, "Msgid", "Message ID")
                End If
                If strUpper.IndexOf(" N", StringComparison.InvariantCulture) >= 0 Then
                    ReplaceWord(strWork, "Nbr", "Number")
                    ReplaceWord(strWork, "NIGHT", "Night")
                    ReplaceWord(strWork, "NIGHTS", "Nights")
                    ReplaceWord(strWork, "Nul", "")
                    ReplaceWord(strWork, "Null", "")
                    ReplaceWord(strWork, "Num", "Number")
                    ReplaceWord(strWork, "Numb", "Number")
                    ReplaceWord(strWork, "Number Number", "Number")
                    ReplaceWord(strWork, "Nxt", "Next")
                    ' "No" becomes "Number" only when the name ends in "NO" and contains no "YES".
                    ' So "Order No" gives "Order Number" and "Yes No" is kept. A longer word
                    ' ending in "no" is not matched, since ReplaceWord needs the standalone word.
                    If strUpper.IndexOf("YES", StringComparison.InvariantCulture) < 0 AndAlso strUpper.Trim().EndsWith("NO") Then
                        ReplaceWord(strWork, "No", "Number")
                    End If
                End If
                If strUpper.IndexOf(" O", StringComparison.InvariantCulture) >= 0 Then
                    ReplaceWord(strWork, "Offr", "Offer")
                    ReplaceWord(strWork, "Oid", "Object ID")
                    ReplaceWord(strWork, "Ok", "OK")
                    ReplaceWord(strWork, "Opt", "Options")
                    ReplaceWord(strWork, "Opts", "Options")
                    ReplaceWord(strWork, "Ord", "Order")
                    ReplaceWord(strWork, "Org", "Organization")
                    ReplaceWord(strWork, "Orig", "Original")
                    ReplaceWord(strWork, "Own", "Owner")
                End If
                If strUpper.IndexOf(" P", StringComparison.InvariantCulture) >= 0 Then
                    ReplaceWord(strWork, "Pct", "Percent")
                    ReplaceWord(strWork, "Percent Percent", "Percent")
                    ReplaceWord(strWork, "Percentage Percent", "Percentage")
                    ReplaceWord(strWork, "Pfx", "Prefix")
                    ReplaceWord(strWork, "Pg", "Page")
                    ReplaceWord(strWork, "Pgr", "Pager")
                    ReplaceWord(strWork, "Phn", "Phone")
                    ReplaceWord(strWork, "Phd", "PhD")
                    ReplaceWord(strWork, "Pic", "Picture")
                    ReplaceWord(strWork, "Pk", "")
                    ReplaceWord(strWork, "Pos", "Position")
                    ReplaceWord(strWork, "Posn", "Position")
                    ReplaceWord(strWork, "Pref", "Preferences")
                    ReplaceWord(strWork, "Prefs", "Preferences")
                    ReplaceWord(strWork, "Prep", "Preparation")
                    ReplaceWord(strWork, "Prev", "Previous")
                    ReplaceWord(strWork, "Prv", "Previous")
                    ReplaceWord(strWork, "Prim", "Primary")
                    ReplaceWord(strWork, "Priv", "Privilege")
                    ReplaceWord(strWork, "Prod", "Product")
                    ReplaceWord(strWork, "Prom", "Promotion")
                    ReplaceWord(strWork, "Promo", "Promotion")
                    ReplaceWord(strWork, "Promotion", "Promotion")
                    ReplaceWord(strWork, "Prov", "Province")
                    ReplaceWord(strWork, "Proc", "Processing")
                End If
                If strUpper.IndexOf(" Q", StringComparison.InvariantCulture) >= 0 Then
                    ' Only a standalone "Q" becomes "Queue"; a Q inside a longer word is
                    ' untouched.
                    ReplaceWord(strWork, "Q", "Queue")
                    ReplaceWord(strWork, "Quant", "Quantity")
                    ReplaceWord(strWork, "Qty", "Quantity")
                End If
                If strUpper.IndexOf(" R", StringComparison.InvariantCulture) >= 0 Then
                    ReplaceWord(strWork, "Rcv", "Received")
                    ReplaceWord(strWork, "Rec", "Received")
                    ReplaceWord(strWork, "Recid", "Record ID")
                    ReplaceWord(strWork, "Recv", "Received")
                    ReplaceWord(strWork, "Ref", "Reference")
                    ReplaceWord(strWork, "Rep", "Representative")
                    ReplaceWord(strWork, "Req", "Request")
                    ReplaceWord(strWork, "Resync", "Resynchronize")
                    ReplaceWord(strWork, "Rev", "Revision")
                    ReplaceWord(strWork, "RIGHT", "Right")
                    ReplaceWord(strWork, "RIGHTS", "Rights")
                    ReplaceWord(strWork, "Rgn", "Region")
                    ReplaceWord(strWork, "Rm", "Room")
                    ReplaceWord(strWork, "Rma", "RMA")
                    ReplaceWord(strWork, "Rmaid", "RMA ID")
                    ReplaceWord(strWork, "Rowid", "Row ID")
                    ReplaceWord(strWork, "Rpt", "Report")
                    ReplaceWord(strWork, "Rprt", "Report")
                End If
                If strUpper.IndexOf(" S", StringComparison.InvariantCulture) >= 0 Then
                    ReplaceWord(strWork, "Sched", "Schedule")
                    ReplaceWord(strWork, "Schd", "Schedule")
                    ReplaceWord(strWork, "Script", "Script")
                    ReplaceWord(strWork, "Sec", "Secondary")
                    ' "Seq" becomes "Sequence" only when the working string is at most 5
                    ' characters, which is just " Seq "; otherwise it is removed. " Seq No "
                    ' becomes " Seq Number " in the N group, then loses "Seq" here and ends as
                    ' "Number".
                    If strWork.TrimEnd() = "" OrElse strWork.Length <= 5 Then
                        ReplaceWord(strWork, "Seq", "Sequence")
                    Else
                        ReplaceWord(strWork, "Seq", "")
                    End If
                    ReplaceWord(strWork, "Sem", "Semester")
                    ReplaceWord(strWork, "Ser", "Serial")
                    ReplaceWord(strWork, "Shipaddr", "Ship Address")
                    ReplaceWord(strWork, "Shipaddress", "Ship Address")
                    ReplaceWord(strWork, "Shipto", "Ship To")
                    ReplaceWord(strWork, "Shipfrom", "Ship From")
                    ReplaceWord(strWork, "Sn", "Serial Number")
                    ReplaceWord(strWork, "Spec", "Special")
                    ReplaceWord(strWork, "Src", "Source")
                    ReplaceWord(strWork, "Ssn", "Social Security Number")
                    ReplaceWord(strWork, "Ss Number", "Social Security Number")
                    ReplaceWord(strWork, "SS Number", "Social Security Number")
                    ReplaceWord(strWork, "Stat", "Status")
                    ReplaceWord(strWork, "Std", "Standard")
                    ReplaceWord(strWork, "Stdnt", "Student")
                    ReplaceWord(strWork, "Stk", "Stock")
                    ReplaceWord(strWork, "Stor", "Store")
                    ReplaceWord(strWork, "Subcat", "Subcategory")
                    ReplaceWord(strWork, "Subj", "Subject")
                    ReplaceWord(strWork, "Supp", "Supplier")
                    ReplaceWord(strWork, "SWITCH", "Switch")
                    ReplaceWord(strWork, "Sys", "System")
                    ' strUpper equals " SAL " only when the whole name was "Sal" in some casing;
                    ' the result is then replaced outright.
                    If strUpper = " SAL " Then
                        strWork = " Salary "
                    End If
                End If
                If strUpper.IndexOf(" T", StringComparison.InvariantCulture) >= 0 Then
                    ReplaceWord(strWork, "Tbl", "Table")
                    ReplaceWord(strWork, "Tel", "Telephone")
                    ReplaceWord(strWork, "Timedate", "Time And Date")
                    ReplaceWord(strWork, "Tmp", "Temporary")
                    ReplaceWord(strWork, "Temp", "Temporary")
                    ReplaceWord(strWork, "Tot", "Total")
                    ReplaceWord(strWork, "Tran", "Transaction")
                    ReplaceWord(strWork, "Trans", "Transaction")
                    ReplaceWord(strWork, "Trig", "Trigger")
                    ReplaceWord(strWork, "Ttl", "Total")
                    ReplaceWord(strWork, "Txt", "Text")
                    ReplaceWord(strWork, "Tv", "TV")
                    ReplaceWord(strWork, "Typ", "Type")
                End If
                If strUpper.IndexOf(" U", StringComparison.InvariantCulture) >= 0 Then
                    ReplaceWord(strWork, "Unspc", "Unspecified")
                    ReplaceWord(strWork, "Ups", "UPS")
                    ReplaceWord(strWork, "Us", "US")
                    ReplaceWord(strWork, "Usa", "USA")
                    ReplaceWord(strWork, "Usr", "User")
                End If
                If strUpper.IndexOf(" V", StringComparison.InvariantCulture) >= 0 Then
                    ReplaceWord(strWork, "Val", "Value")
                    ReplaceWord(strWork, "Ver", "Version")
                    ReplaceWord(strWork, "Vers", "Version")
                End If
                If strUpper.IndexOf(" W", StringComparison.InvariantCulture) >= 0 Then
                    ReplaceWord(strWork, "Wh", "Warehouse")
                End If
                If strUpper.IndexOf(" Y", StringComparison.InvariantCulture) >= 0 Then
                    ReplaceWord(strWork, "Yr", "Year")
                    ReplaceWord(strWork, "Yrs", "Years")
                    ReplaceWord(strWork, "Ytd", "Year To Date")
                End If
                If strUpper.IndexOf(" Z", StringComparison.InvariantCulture) >= 0 Then
                    ReplaceWord(strWork, "Zip/", "ZIP/")
                End If
                ' Runs after every group, so a "Number Number" produced by the "No" rule ("Number
                ' No" becomes "Number Number") is merged. The same line inside the N group ran
                ' before that rule.
                If strUpper.IndexOf(" N", StringComparison.InvariantCulture) >= 0 Then
                    ReplaceWord(strWork, "Number Number", "Number")
                End If
            End If

            ' Removes the padding and any trailing colons, then collapses spaces.
            strWork = strWork.Trim()
            strWork = strWork.TrimEnd(":"c)
            Do While strWork.IndexOf("  ", StringComparison.InvariantCulture) >= 0
                strWork = strWork.Replace("  ", " ")
            Loop
            ' Spaces around slashes are removed, rejoining the tokens split apart at the start, so
            ' " Date / Time " becomes "Date/Time".
            Do While strWork.IndexOf(" /", StringComparison.InvariantCulture) >= 0
                strWork = strWork.Replace(" /", "/")
            Loop
            Do While strWork.IndexOf("/ ", StringComparison.InvariantCulture) >= 0
                strWork = strWork.Replace("/ ", "/")
            Loop
            ' If nothing is left, the original text is used as is.
            If strWork.Trim() = "" Then
                strWork = strOriginal
            End If
            ' An original that is empty or only underscores, such as "___", ends up here and
            ' returns "<no name>".
            If strWork.Trim().TrimEnd("_"c) = "" Then
                strWork = "<no name>"
            End If
            ' Capitalizes a lower-case first character, which covers paths that bypassed the
            ' capitalizing pass, such as the fallback to the original text.
            If strWork.Length > 0 AndAlso Char.IsLower(strWork.ToCharArray()(0)) Then
                strWork = strWork.Substring(0, 1).ToUpper(CultureInfo.InvariantCulture) & strWork.Substring(1)
            End If
            ' Underscores can reach this point only through the fallbacks to the original text,
            ' and become spaces here.
            strWork = strWork.Replace("_", " ")
            result = strWork
        Catch ex As Exception
            result = strName
        End Try

        Return result
    End Function

#End Region

End Class
End Namespace
