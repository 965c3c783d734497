''' <summary>
''' Translates VBScript source text into JavaScript through a fixed chain of text passes, and
''' supplies date, number and string helpers named after VBScript built-ins. VbsToJs works line by
''' line: each pass splits the current text on line breaks, rewrites the lines and joins them again,
''' so a break inserted by one pass becomes a separate line for the next. Later passes depend on
''' earlier ones, such as canonical casing before the case-sensitive Mod replacement, or = doubling
''' before the &lt;= and &gt;= folds. bolIsQuoted tells whether a position lies inside a
''' double-quoted literal and guards the rewrites that must leave literals alone, while
''' checkBackSlash and sDoubleEquals handle backslashes and equals signs. ModernizeJScript is a
''' separate pass over JavaScript text, and the remaining methods convert loosely typed arguments
''' before calling Microsoft.VisualBasic runtime functions or .NET date formatting.
''' </summary>
Public Class rdVbScriptTranslator

    ''' <summary>
    ''' Gets its result from passes run in this order: a per-line pass that strips comments, splits
    ''' statements on colons and rewrites operators and built-in calls; object, file-system and
    ''' bracket passes; a RegExp pass; declarations and single-line If; Function and Sub bodies;
    ''' block If; On Error Resume Next; and finally = doubling with its operator folds. Several of
    ''' these passes run only when the text built so far is longer than 20 characters, so a very
    ''' short input skips them. The final text is trimmed.
    ''' </summary>
    Public Function VbsToJs(ByVal strInput As String) As String
        ' Line breaks stored as the XML character references &#xD;&#xA; are turned back into real
        ' breaks before the text is split into lines.
        strInput = strInput.Replace("&#xD;&#xA;", vbNewLine)
        Dim strVbline As String
        Dim intPos As Integer
        Dim strFunctions() As String
        Dim strOutPut As String = ""
        ' strPreOutPut collects the lines of the Function and Sub passes, which build their
        ' results separately from strOutPut.
        Dim strPreOutPut As String = ""
        ' These two flags are set after the first pass has assembled the whole text, and they turn
        ' on the file-system pass and the RegExp pass.
        Dim bolCleanupCreateObjects As Boolean = False
        Dim bolContainsRegExp As Boolean = False
        Dim iPos As Integer
        ' Each input line is trimmed and rewritten on its own; a line that ends in _ is appended
        ' without a break, so the next line joins it.
        For Each Line As String In Split(strInput, vbNewLine)
            strVbline = Line
            strVbline = strVbline.Trim
            ' A ' outside a string literal starts a comment, so the line is cut there, while one
            ' inside quotes is kept, as in x = "it's" ' note, which ends as x = "it's". A ' at
            ' index 0 is left to the check below, which empties the whole line.
            intPos = strVbline.IndexOf("'")
            Do While intPos > 0
                If bolIsQuoted(strVbline, intPos) = False Then
                    strVbline = strVbline.Substring(0, intPos).Trim
                End If
                ' Once the cut leaves no room for another ' after intPos, the scan ends.
                If intPos + 2 > strVbline.Length Then
                    intPos = 0
                Else
                    intPos = strVbline.IndexOf("'", intPos + 1)
                End If
            Loop
            If strVbline.StartsWith("'") Then
                strVbline = ""
            Else
                ' Each : outside quotes ends a statement and is replaced by a line break, so a = 1
                ' : b = 2 becomes two lines; the rest of this loop treats both pieces as one
                ' string that holds a break.
                iPos = strVbline.IndexOf(":")
                Do While iPos > 0
                    If bolIsQuoted(strVbline, iPos) = False Then
                        strVbline = strVbline.Substring(0, iPos).Trim & vbNewLine & strVbline.Substring(iPos + 1, strVbline.Length - iPos - 1).Trim
                    End If
                    iPos = strVbline.IndexOf(":", iPos + 1)
                Loop
                ' Each listed built-in, and true and false, is respelled as written here wherever
                ' it stands outside quotes and is not preceded by a lowercase letter, so lcase(x)
                ' becomes LCase(x) and x = True becomes x = true. Only the preceding character is
                ' checked. The canonical spelling is what the later case-sensitive replacement of
                ' "Mod " and the Exponent check rely on.
                strFunctions = {"Abs", "Asc", "Atn", "CBool", "CDate", "CDbl", "Chr", "CInt", "CLng", "Cos", "CSng", "CStr", "CXmlDate", "Date", "DateAdd", _
                                "DateDiff", "DatePart", "DateSerial", "DateValue", "Day", "Exponent", "Escape", "Exp", "false", "Filter", "Fix", "FormatCurrency", _
                                "FormatDateTime", "FormatNumber", "FormatPercent", "Hex", "Hour", "IIF", "InStr", "InStrRev", "Int", "IsDate", "IsNumeric", "LCase", _
                                 "Left", "Len", "Log", "LTrim", "Mid", "Minute", "Mod", "Month", "MonthName", "Now", "Oct", "Replace", "RGB", "Right", _
                                 "Rnd", "Round", "RTrim", "Second", "Sgn", "Sin", "Space", "Split", "Sqr", "String", "StrReverse", "Tan", _
                                "TimeSerial", "TimeValue", "Trim", "true", "Unescape", "UCase", "Weekday", "WeekdayName", "Year"}
                Dim strFunction As String
                For Each strFunction In strFunctions
                    intPos = strVbline.ToLower.IndexOf(strFunction.ToLower)
                    While intPos > -1
                        If bolIsQuoted(strVbline, intPos) = False Then
                            Dim chrPrevious As String = " "
                            If intPos > 0 Then chrPrevious = strVbline.Substring(intPos - 1, 1).ToLower
                            ' chrPrevious is lowercased, so any letter before the match blocks the
                            ' change, while a digit, space, dot or bracket counts as a boundary;
                            ' at the start of the line a space is assumed.
                            If Asc(chrPrevious) < 97 Or Asc(chrPrevious) > 122 Then
                                strVbline = strVbline.Substring(0, intPos) & strFunction & strVbline.Substring(intPos + strFunction.Length)
                            End If
                        End If
                        intPos = strVbline.ToLower.IndexOf(strFunction.ToLower, intPos + 1)
                    End While
                Next

                'Strings concatenation
                intPos = strVbline.IndexOf("&")
                ' An & outside quotes becomes " + " with the spaces around it trimmed, so "a" & b
                ' gives "a" + b; an & at index 0 is not converted.
                Do While intPos > 0
                    If bolIsQuoted(strVbline, intPos) = False Then
                        strVbline = strVbline.Substring(0, intPos).Trim & " + " & strVbline.Substring(intPos + 1).Trim
                    End If
                    intPos = strVbline.IndexOf("&", intPos + 1)
                Loop
                'Multiline Expressions
                If strVbline.EndsWith("_") Then
                    ' Dropping the trailing _ and adding no break makes the next input line
                    ' continue this one in the output.
                    strVbline = strVbline.Substring(0, strVbline.Length - 1)
                Else
                    ' Every other line is closed here with a break, and the later passes use that
                    ' break to split the text again.
                    strVbline = strVbline & vbNewLine
                End If
                ' And, Or and Not are matched without case and outside quotes, and become &&, ||
                ' and !; And and Or need a space on both sides, while Not needs only the space
                ' after it.
                intPos = strVbline.ToLower.IndexOf(" and ")
                Do While intPos > -1
                    If bolIsQuoted(strVbline, intPos) = False Then
                        strVbline = strVbline.Substring(0, intPos) & " && " & strVbline.Substring(intPos + 5)
                    End If
                    intPos = strVbline.ToLower.IndexOf(" and ", intPos + 1)
                Loop
                intPos = strVbline.ToLower.IndexOf(" or ")
                Do While intPos > -1
                    If bolIsQuoted(strVbline, intPos) = False Then
                        strVbline = strVbline.Substring(0, intPos) & " || " & strVbline.Substring(intPos + 4)
                    End If
                    intPos = strVbline.ToLower.IndexOf(" or ", intPos + 1)
                Loop
                intPos = strVbline.ToLower.IndexOf("not ")
                Do While intPos > -1
                    If bolIsQuoted(strVbline, intPos) = False Then
                        strVbline = strVbline.Substring(0, intPos) & " ! " & strVbline.Substring(intPos + 4)
                    End If
                    intPos = strVbline.ToLower.IndexOf("not ", intPos + 1)
                Loop
                ' Runs checkBackSlash in its folding mode, so x = 7 \ 2 becomes x = 3, unless the
                ' line carries the marker that switches it to escape mode.
                checkBackSlash(strVbline, False)
                ' not( keeps its parenthesis: not(x) becomes " ! (x)".
                intPos = strVbline.ToLower.IndexOf("not(")
                Do While intPos > -1
                    If bolIsQuoted(strVbline, intPos) = False Then
                        strVbline = strVbline.Substring(0, intPos) & " ! " & strVbline.Substring(intPos + 3)
                    End If
                    intPos = strVbline.ToLower.IndexOf("not(", intPos + 1)
                Loop

                ' Each of the four renames below adds the vb prefix to a call outside quotes whose
                ' name is not preceded by a lowercase letter, so Date() becomes vbDate(). The next
                ' search starts at intPos + 4, because the new text holds the old name again at
                ' offset 2, as in vbdate(), and must not be matched a second time.
                intPos = strVbline.ToLower.IndexOf("date()")
                While intPos > -1
                    If bolIsQuoted(strVbline, intPos) = False Then
                        Dim chrPrevious As String = " "
                        If intPos > 0 Then chrPrevious = strVbline.Substring(intPos - 1, 1).ToLower
                        If Asc(chrPrevious) < 97 Or Asc(chrPrevious) > 122 Then
                            strVbline = strVbline.Substring(0, intPos) & "vbDate()" & strVbline.Substring(intPos + 6)
                        End If
                    End If
                    intPos = strVbline.ToLower.IndexOf("date()", intPos + 4)
                End While
                intPos = strVbline.ToLower.IndexOf("round(")
                While intPos > -1
                    If bolIsQuoted(strVbline, intPos) = False Then
                        Dim chrPrevious As String = " "
                        If intPos > 0 Then chrPrevious = strVbline.Substring(intPos - 1, 1).ToLower
                        If Asc(chrPrevious) < 97 Or Asc(chrPrevious) > 122 Then
                            strVbline = strVbline.Substring(0, intPos) & "vbRound(" & strVbline.Substring(intPos + 6)
                        End If
                    End If
                    intPos = strVbline.ToLower.IndexOf("round(", intPos + 4)
                End While

                intPos = strVbline.ToLower.IndexOf("split(")
                While intPos > -1
                    If bolIsQuoted(strVbline, intPos) = False Then
                        Dim chrPrevious As String = " "
                        If intPos > 0 Then chrPrevious = strVbline.Substring(intPos - 1, 1).ToLower
                        If Asc(chrPrevious) < 97 Or Asc(chrPrevious) > 122 Then
                            strVbline = strVbline.Substring(0, intPos) & "vbSplit(" & strVbline.Substring(intPos + 6)
                        End If
                    End If
                    intPos = strVbline.ToLower.IndexOf("split(", intPos + 4)
                End While

                intPos = strVbline.ToLower.IndexOf("string(")
                While intPos > -1
                    If bolIsQuoted(strVbline, intPos) = False Then
                        Dim chrPrevious As String = " "
                        If intPos > 0 Then chrPrevious = strVbline.Substring(intPos - 1, 1).ToLower
                        If Asc(chrPrevious) < 97 Or Asc(chrPrevious) > 122 Then
                            Dim iPosMax, iPosComma As Integer
                            ' String( is renamed only when a comma comes before the first ) after
                            ' it, so only the two-argument form String(3, "x") becomes vbString(3,
                            ' "x"); a call with no comma inside its first pair of parentheses is
                            ' left alone.
                            iPosMax = strVbline.Substring(intPos).IndexOf(")")
                            If iPosMax > -1 Then
                                iPosComma = strVbline.Substring(intPos).IndexOf(",")
                                If iPosComma > -1 AndAlso iPosComma < iPosMax Then
                                    strVbline = strVbline.Substring(0, intPos) & "vbString(" & strVbline.Substring(intPos + 7)
                                End If
                            End If
                        End If
                    End If
                    intPos = strVbline.ToLower.IndexOf("string(", intPos + 4)
                End While

                ' Walking from the end of the line toward its start, each "" pair inside a string
                ' literal becomes \", the JavaScript escape for a quote, so "a""b" becomes "a\"b".
                ' Each bounded LastIndexOf looks only left of the last match.
                intPos = strVbline.LastIndexOf("""""", strVbline.Length, strVbline.Length)
                Do While intPos > -1
                    If bolIsQuoted(strVbline, intPos) = True Then
                        strVbline = strVbline.Substring(0, intPos) & "\""" & strVbline.Substring(intPos + 2)
                    End If
                    intPos = strVbline.ToLower.LastIndexOf("""""", intPos, intPos)
                Loop

                ' The VBScript date-format constants become 0 to 4, the DateFormat values that
                ' vbFormatDateTime passes on; a constant at index 0 of the line is not replaced.
                If strVbline.IndexOf("vbGeneralDate") > 0 Then
                    strVbline = strVbline.Replace("vbGeneralDate", "0")
                End If
                If strVbline.IndexOf("vbLongDate") > 0 Then
                    strVbline = strVbline.Replace("vbLongDate", "1")
                End If
                If strVbline.IndexOf("vbShortDate") > 0 Then
                    strVbline = strVbline.Replace("vbShortDate", "2")
                End If
                If strVbline.IndexOf("vbLongTime") > 0 Then
                    strVbline = strVbline.Replace("vbLongTime", "3")
                End If
                If strVbline.IndexOf("vbShortTime") > 0 Then
                    strVbline = strVbline.Replace("vbShortTime", "4")
                End If
            End If

            ' Each processed line already ends in its own break, or in none for a continued line,
            ' so plain concatenation rebuilds the text.
            strOutPut = strOutPut & strVbline
        Next
        ' Texts of 20 characters or less skip the object, RegExp detection, compare-constant,
        ' file-system and bracket passes.
        If strOutPut.Length > 20 Then
            'Objects
            If strOutPut.IndexOf("CreateObject") > -1 Then
                ' Any CreateObject turns on the file-system pass, which doubles backslashes and
                ' quoted slashes on lines that call the listed methods.
                strOutPut = strOutPut.Replace("CreateObject", "new ActiveXObject")
                bolCleanupCreateObjects = True
            End If
            'RegEx
            If strOutPut.ToLower.IndexOf("new regexp") > -1 Then
                ' A New RegExp anywhere, matched without case, turns on the RegExp pass below.
                bolContainsRegExp = True
            End If
            ' vbTextCompare and vbBinaryCompare become 1 and 0, the CompareMethod values that
            ' vbReplace and vbSplit pass on.
            strOutPut = strOutPut.Replace("vbTextCompare", "1")
            strOutPut = strOutPut.Replace("vbBinaryCompare", "0")

            'File system stuff
            If bolCleanupCreateObjects Then
                strInput = strOutPut
                strOutPut = ""
                For Each line As String In Split(strInput, vbNewLine)
                    strVbline = line
                    strFunctions = {"createtextfile", "deletefile", "deletefolder", "fileexists", "folderexists", "getabsolutepathname", "getbasename", "getdrive ", "getdrivename", "getextensionname", "getfile", "getfilename ", "getfileversion", "getfolder", "getparentfoldername ", "move", "movefile", "movefolder", "opentextfile"}
                    For Each strFunction As String In strFunctions
                        If strVbline.ToLower.IndexOf(strFunction) > -1 Then
                            checkBackSlash(strVbline, True)
                            ' Only slashes in string literals are doubled; a division stays.
                            Dim intSlash As Integer = strVbline.IndexOf("/")
                            Do While intSlash > -1
                                ' After an insert, intSlash steps onto the second slash of the new
                                ' pair, and the next search starts past both.
                                If bolIsQuoted(strVbline, intSlash) Then strVbline = strVbline.Insert(intSlash, "/") : intSlash += 1
                                intSlash = strVbline.IndexOf("/", intSlash + 1)
                            Loop
                        End If
                    Next
                    strOutPut = strOutPut & strVbline & vbNewLine
                Next
            End If

            'Functions calling without brackets
            strInput = strOutPut
            strOutPut = ""
            For Each line As String In Split(strInput, vbNewLine)
                strVbline = line
                ' Methods called without parentheses get them: f.Close becomes f.Close(), s =
                ' f.ReadLine becomes s = f.ReadLine(), and a call that is the whole statement
                ' takes the rest of the line as its arguments. For each name, only its first
                ' occurrence on the line is looked at, and one preceded by a lowercase letter is
                ' skipped.
                strFunctions = {"close", "delete", "gettempname", "openastextstream", "readall", "readline", "removeall", "skipline", "writeline"}
                For Each strFunction As String In strFunctions
                    If strVbline.ToLower.StartsWith(strFunction) Then
                        intPos = 0
                    Else
                        intPos = strVbline.ToLower.IndexOf(strFunction)
                        If intPos > 0 Then
                            Dim intChar As Integer = Asc(strVbline.Substring(intPos - 1, 1).ToLower)
                            If intChar > 96 And intChar < 123 Then intPos = -1
                        End If
                    End If
                    If intPos > -1 AndAlso bolIsQuoted(strVbline, intPos) = False Then
                        Dim strAfterFunction As String = strVbline.Substring(intPos + strFunction.Length).Trim
                        If Not String.IsNullOrEmpty(strAfterFunction) Then
                            Dim strChar As String = strVbline.Substring(intPos + strFunction.Length, 1)
                            Dim intCharCode As Integer = Asc(strChar.ToLower)
                            ' Nothing is added when the name is already followed by (, or directly
                            ' by a letter or digit, as in Closed or ReadLine2.
                            If Not strAfterFunction.StartsWith("(") Then
                                If Not (intCharCode > 96 And intCharCode < 123) Then
                                    If Not (intCharCode > 47 And intCharCode < 58) Then
                                        ' A call that makes up the whole statement, such as
                                        ' f.WriteLine "x" alone or after Then or Else, takes the
                                        ' rest of the line as arguments.
                                        If strChar = " " AndAlso (" " & strVbline.Substring(0, intPos)).ToLower.Split({" then ", " else "}, StringSplitOptions.None).Last.Trim.IndexOfAny({" "c, "="c}) = -1 Then
                                            strVbline = strVbline.Substring(0, intPos + strFunction.Length) & "(" & strAfterFunction & ")"
                                        Else
                                            strVbline = strVbline.Substring(0, intPos + strFunction.Length) & "()" & strAfterFunction
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            strVbline = strVbline.Substring(0, intPos + strFunction.Length) & "()" & strAfterFunction
                        End If
                    End If
                Next
                strOutPut = strOutPut & strVbline & vbNewLine
            Next
        End If

        If bolContainsRegExp Then
            'Create RegEx....basic stuff
            strInput = strOutPut
            strOutPut = ""
            Dim strRegExName As String = ""
            ' Only the first New RegExp in the text is handled. Its object name is read by walking
            ' left past spaces and = signs, then over the name until a line feed, space or
            ' parenthesis; the name ends at the next space or =. Both re = New RegExp and Set re =
            ' New RegExp give re, and re=New RegExp gives re through the = check.
            intPos = strInput.ToLower.IndexOf("new regexp")
            iPos = intPos - 1
            Do While strInput.Chars(iPos) = " " Or strInput.Chars(iPos) = "="
                iPos -= 1
            Loop
            Do While strInput.Chars(iPos) <> vbLf AndAlso Not strInput.Chars(iPos) = " " AndAlso Not strInput.Chars(iPos) = ")" AndAlso Not strInput.Chars(iPos) = "("
                iPos -= 1
            Loop
            Dim iSpace = strInput.IndexOf(" ", iPos + 1)
            If (strInput.IndexOf("=", iPos + 1) < iSpace) Then
                iSpace = strInput.IndexOf("=", iPos + 1)
            End If
            strRegExName = strInput.Substring(iPos, iSpace - iPos).Trim

            ' The passes that follow pick out lines by the name text, compared with case, and
            ' collect the pattern and flags that the constructor line is rebuilt from.
            Dim strPattern As String = ""
            Dim bolQuotes As Boolean = True
            For Each strLine As String In Split(strInput, vbNewLine)
                Dim iStart As Integer = 0
                Dim iEnd As Integer = 0
                Dim ii As Integer = strLine.ToLower.IndexOf(".pattern")
                ' A .Pattern line for this object is removed. When its value is a quoted literal
                ' whose quote is not at index 0, the text between the first two quotes is kept and
                ' bolQuotes turns False, so re.Pattern = "\d+" gives \d+. Otherwise the trimmed
                ' text after the = is kept as an expression.
                If ii > -1 And strLine.IndexOf(strRegExName) > -1 Then
                    iStart = strLine.IndexOf(Chr(34)) + 1
                    iEnd = strLine.IndexOf(Chr(34), iStart + 1)
                    If iStart > 1 AndAlso iEnd > iStart Then
                        bolQuotes = False
                        strPattern = strLine.Substring(iStart, iEnd - iStart)
                    Else
                        iStart = strLine.IndexOf("=", ii) + 1
                        If iStart > 0 Then
                            strPattern = strLine.Substring(iStart).Trim
                        End If
                    End If
                Else
                    strOutPut = strOutPut & strLine & vbNewLine
                End If
            Next

            strInput = strOutPut
            strOutPut = ""
            Dim strOptions As String = ""
            For Each strLine As String In Split(strInput, vbNewLine)
                ' Global and IgnoreCase lines for this object are removed as well; a True after
                ' index 0 adds g or i to the options.
                If strLine.ToLower.IndexOf("global") > -1 And strLine.IndexOf(strRegExName) > -1 Then
                    If strLine.ToLower.IndexOf("true") >= 1 Then strOptions = strOptions & "g"
                Else
                    strOutPut = strOutPut & strLine & vbNewLine
                End If
            Next
            strInput = strOutPut
            strOutPut = ""
            For Each strLine As String In Split(strInput, vbNewLine)
                ' This pass runs after the Global pass, so an i is placed after any g, whatever
                ' the order of the source lines.
                If strLine.ToLower.IndexOf("ignorecase") > -1 And strLine.IndexOf(strRegExName) > -1 Then
                    If strLine.ToLower.IndexOf("true") >= 1 Then strOptions = strOptions & "i"
                Else
                    strOutPut = strOutPut & strLine & vbNewLine
                End If
            Next


            strInput = strOutPut
            strOutPut = ""
            For Each strLine As String In Split(strInput, vbNewLine)
                ' The constructor line is replaced whole, which also drops a Set: a literal
                ' pattern is quoted again, as in re = new RegExp("\d+", "g"), while an expression
                ' pattern is passed as it stands.
                If strLine.ToLower.IndexOf("new regexp") > -1 And strLine.IndexOf(strRegExName) > -1 Then
                    If bolQuotes = True Then
                        strLine = strRegExName & " = new RegExp(" & strPattern & " ,""" & strOptions & """)"
                    Else
                        strLine = strRegExName & " = new RegExp(""" & strPattern & """, """ & strOptions & """)"
                    End If
                End If
                strOutPut = strOutPut & strLine & vbNewLine
            Next
            strInput = strOutPut
            strOutPut = ""
            For Each strLine As String In Split(strInput, vbNewLine)
                ' The VBScript call re.Replace(s, "-") becomes the JavaScript s.replace(re, "-").
                ' The regex name and the first argument swap places in the call alone, so other
                ' names on the line that hold either text are kept.
                If strLine.ToLower.IndexOf(".replace") > -1 And strLine.IndexOf(strRegExName) > -1 Then
                    Dim iStart As Integer
                    Dim strFirstArgument As String
                    ' The first argument is the text between the line's first ( and its first
                    ' comma; once the swap is done, every .Replace on the line is lowercased.
                    iStart = strLine.IndexOf("(") + 1
                    strFirstArgument = strLine.Substring(iStart, strLine.IndexOf(",") - iStart)
                    strLine = strLine.Replace(strRegExName & ".Replace(" & strFirstArgument & ",", strFirstArgument & ".Replace(" & strRegExName & ",")
                    strLine = strLine.Replace(".Replace", ".replace")
                End If
                strOutPut = strOutPut & strLine & vbNewLine
            Next
        End If
        strInput = strOutPut
        ' vbCrLf is replaced before vbCr and vbLf, because vbCr is the start of vbCrLf; the
        ' constants become JavaScript string literals in single quotes. The Mod replacement is
        ' case-sensitive and relies on the spelling set in the first pass, so x mod 2 ends as x %
        ' 2.
        strInput = strInput.Replace("vbCrLf", "'\r\n'")
        strInput = strInput.Replace("vbCr", "'\r'")
        strInput = strInput.Replace("vbLf", "'\n'")
        strInput = strInput.Replace("Mod ", "% ")
        strInput = strInput.Replace("Mod(", "%(")

        strOutPut = ""

        ' Each line is trimmed, and declarations lose their VBScript form: Dim becomes var, Set is
        ' dropped, Const becomes const, a trailing Nothing becomes null, and Option Explicit is
        ' emptied.
        For Each line As String In Split(strInput, vbNewLine)
            strVbline = line
            strVbline = strVbline.Trim
            If strVbline.ToLower = "option explicit" Then strVbline = ""
            If strVbline.StartsWith("dim ", StringComparison.CurrentCultureIgnoreCase) Then
                strVbline = "var " & strVbline.Substring(4)
            ElseIf strVbline.StartsWith("set ", StringComparison.CurrentCultureIgnoreCase) Then
                strVbline = strVbline.Substring(4)
            ElseIf strVbline.StartsWith("Const ") Then
                strVbline = strVbline.Replace("Const", "const")
            End If
            If strVbline.EndsWith("nothing", StringComparison.CurrentCultureIgnoreCase) Then
                strVbline = strVbline.Substring(0, strVbline.Length - 7) & "null"
            End If
            ' A single-line If, one that starts with If and does not end with Then, becomes a
            ' braced block: If x Then y = 1 gives "if (x) {", "y = 1" and "}" on three lines. The
            ' body is the text after the first " then ", so the line needs " then " with a space
            ' on each side.
            If strVbline.StartsWith("if ", StringComparison.CurrentCultureIgnoreCase) AndAlso Not strVbline.EndsWith("then", StringComparison.CurrentCultureIgnoreCase) = True Then
                Dim strCondition As String = strVbline.Substring(3, strVbline.IndexOf(" then ", StringComparison.CurrentCultureIgnoreCase) - 3)
                Dim strInstruction As String = strVbline.Substring(strVbline.IndexOf(" then ", StringComparison.CurrentCultureIgnoreCase) + 6)
                strVbline = "if (" + strCondition + ") {" & vbNewLine & strInstruction & vbNewLine & "}"
            End If
            strOutPut = strOutPut & strVbline & vbNewLine
        Next
        ' The Function and Sub passes run only on texts longer than 20 characters.
        If strOutPut.Length > 20 Then
            'Functions
            strInput = strOutPut
            strOutPut = ""
            Dim strFunctionName As String = ""
            Dim strFunctionOutput As String = ""
            ' strFunctionName and strFunctionOutput keep their values after End Function;
            ' bolInFunction alone decides whether lines are renamed.
            Dim bolInFunction As Boolean = False
            For Each line As String In Split(strInput, vbNewLine)
                strVbline = line
                strVbline = strVbline.Trim
                ' A Function's return value is held in a local named after the function plus
                ' Output, since VBScript returns a value by assigning to the function name.
                ' "Function Add(a, b)" opens as "function Add(a, b) {" followed by "var
                ' AddOutput". "Add = a + b" becomes "AddOutput = a + b", where only the whole name
                ' is renamed, so AddOne stays. End Function or Exit Function becomes "return
                ' AddOutput". The name runs from index 9 to the first "(", so the declaration
                ' needs parentheses.
                If strVbline.StartsWith("function ", StringComparison.CurrentCultureIgnoreCase) Then
                    bolInFunction = True
                    strFunctionName = strVbline.Substring(9, strVbline.IndexOf("(") - 9)
                    strFunctionOutput = strFunctionName.Trim & "Output"
                    strVbline = "function " & strFunctionName & strVbline.Substring(strVbline.IndexOf("(")) + " {"
                    strVbline = strVbline & vbNewLine & "var " & strFunctionOutput
                    ' ByVal is found without case, and every occurrence spelled like the first one
                    ' is removed from the declaration, so "ByVal a, ByVal b" gives " a,  b".
                    intPos = strVbline.ToLower.IndexOf("byval")
                    If intPos > 0 Then
                        strVbline = strVbline.Replace(strVbline.Substring(intPos, 5), "")
                    End If
                Else
                    If bolInFunction Then
                        ' An assignment to the function name starts its line, which is how the
                        ' return assignment is recognized.
                        If strVbline.StartsWith(strFunctionName) Then
                            strVbline = Text.RegularExpressions.Regex.Replace(strVbline, "\b" & strFunctionName.Trim & "\b", strFunctionOutput)
                        End If
                        If strVbline.StartsWith("try { " & strFunctionName) Then
                            strVbline = Text.RegularExpressions.Regex.Replace(strVbline, "\b" & strFunctionName.Trim & "\b", strFunctionOutput)
                        End If
                        ' End Function closes the body with a return of the output variable and
                        ' ends the function scope, while Exit Function returns early and leaves
                        ' the scope open.
                        If strVbline.StartsWith("end function", StringComparison.CurrentCultureIgnoreCase) Then
                            strVbline = "return " & strFunctionOutput & vbNewLine & "}"
                            bolInFunction = False
                        End If
                        If strVbline.StartsWith("try { end function", StringComparison.CurrentCultureIgnoreCase) Then
                            strVbline = "return " & strFunctionOutput & vbNewLine & "}"
                            bolInFunction = False
                        End If
                        If strVbline.StartsWith("exit function", StringComparison.CurrentCultureIgnoreCase) Then
                            strVbline = "return " & strFunctionOutput & vbNewLine
                        End If
                        If strVbline.StartsWith("try { exit function", StringComparison.CurrentCultureIgnoreCase) Then
                            strVbline = "return " & strFunctionOutput & vbNewLine
                        End If
                    End If
                End If
                strPreOutPut = strPreOutPut & strVbline & vbNewLine
            Next

            ' strPreOutPut is cleared because the Sub pass below appends to it again.
            strOutPut = strPreOutPut
            strPreOutPut = ""


            strInput = strOutPut
            strOutPut = ""
            Dim strSub As String = ""
            Dim bolInSub As Boolean = False
            For Each line As String In Split(strInput, vbNewLine)
                strVbline = line
                strVbline = strVbline.Trim
                ' Sub Name(args) becomes function Name(args) {, End Sub becomes a bare return
                ' followed by a closing brace, and Exit Sub becomes a bare return. The name runs
                ' from index 4 to the first (, so the declaration needs parentheses.
                If strVbline.StartsWith("sub ", StringComparison.CurrentCultureIgnoreCase) Then
                    bolInSub = True
                    strSub = strVbline.Substring(4, strVbline.IndexOf("(") - 4)
                    strVbline = "function " & strSub & strVbline.Substring(strVbline.IndexOf("(")) + " {"
                Else
                    If bolInSub Then
                        If strVbline.StartsWith("end sub", StringComparison.CurrentCultureIgnoreCase) Then
                            strVbline = "return " & vbNewLine & "}"
                            bolInSub = False
                        End If
                        If strVbline.StartsWith("exit sub", StringComparison.CurrentCultureIgnoreCase) Then
                            strVbline = "return " & vbNewLine
                        End If
                    End If
                End If
                strPreOutPut = strPreOutPut & strVbline & vbNewLine
            Next
            strOutPut = strPreOutPut
            'If Then Else
        End If
        strInput = strOutPut
        strOutPut = ""
        For Each line As String In Split(strInput, vbNewLine)
            strVbline = line
            strVbline = strVbline.Trim
            ' A block If line loses its first two and last four characters and becomes if (...)
            ' followed by { on the next line, so "If x > 1 Then" gives "if ( x > 1 ) " and "{".
            ' This assumes that the line ends with Then.
            If strVbline.ToLower.IndexOf("if") = 0 AndAlso strVbline.ToLower.IndexOf("then") > 0 Then
                strVbline = "if (" & strVbline.Substring(strVbline.ToLower.IndexOf("if") + 2, strVbline.Length - 6) & ") " & vbNewLine & "{"
            End If
            ' ElseIf is tested first, since its text also starts with else: ElseIf c Then closes
            ' the open block and opens else if (c). A line starting with Else closes the block and
            ' opens an else block, with any text after Else kept inside it.
            If strVbline.ToLower.IndexOf("elseif") = 0 Then
                Dim strCondition As String = strVbline.Substring(7, strVbline.ToLower.IndexOf(" then") - 7)
                strVbline = "}" & vbNewLine & "else if (" & strCondition & ") " & vbNewLine & " {" & vbNewLine
            Else
                If strVbline.ToLower.IndexOf("else") = 0 Then
                    strVbline = vbNewLine & "}" & vbNewLine & "else" & vbNewLine & "{" & vbNewLine & strVbline.Substring(4)
                End If
            End If
            If strVbline.ToLower.IndexOf("end if") = 0 Then
                strVbline = "}"
            End If
            strOutPut = strOutPut & strVbline & vbNewLine
        Next
        strInput = strOutPut
        strOutPut = ""
        Dim strOnErrorResumeNext As String = ""
        Dim strOnErrorResumeNextStop As String = ""

        ' After On Error Resume Next, each following non-empty line that does not start with if is
        ' written as try { line } with catch (e) { } on the next line, so a failing statement is
        ' skipped. Wrapping ends at On Error GoTo 0 and at any line starting with { or }, and that
        ' line itself is not wrapped. Empty lines are dropped from the output.
        For Each line As String In Split(strInput, vbNewLine)
            strVbline = line
            strVbline = strVbline.Trim
            If strVbline.ToLower.StartsWith("on error resume next") Then
                strOnErrorResumeNext = "try { "
                strOnErrorResumeNextStop = " } " & vbNewLine & "catch (e) { }"
                strVbline = ""
            End If
            If strVbline.StartsWith("}") Then
                strOnErrorResumeNext = ""
                strOnErrorResumeNextStop = ""
            End If
            If strVbline.StartsWith("{") Then
                strOnErrorResumeNext = ""
                strOnErrorResumeNextStop = ""
            End If
            If strVbline.ToLower.StartsWith("on error goto 0") Then
                strOnErrorResumeNext = ""
                strOnErrorResumeNextStop = ""
                strVbline = ""
            End If
            If strVbline.Length > 0 Then
                If strVbline.ToLower.StartsWith("if") Then
                    strOutPut = strOutPut & strVbline & vbNewLine
                Else
                    strOutPut = strOutPut & strOnErrorResumeNext & strVbline & strOnErrorResumeNextStop & vbNewLine
                End If
            End If

        Next

        strInput = strOutPut
        strOutPut = ""

        ' The first = on each line decides its role. When it lies inside a literal, every unquoted
        ' = on the line is doubled. Otherwise the text on its left decides between assignment and
        ' comparison: an assignment keeps this = and doubles any later ones, while a comparison
        ' doubles it too. x = 5 gives x= 5, and if (a = 1) gives if (a== 1).
        For Each line As String In Split(strInput, vbNewLine)
            strVbline = line
            intPos = strVbline.IndexOf("=")
            If intPos > -1 AndAlso bolIsQuoted(strVbline, intPos) = True Then
                strVbline = sDoubleEquals(strVbline)
                intPos = -1
            End If
            If intPos > -1 Then
                Dim strLeft As String = strVbline.Substring(0, intPos).Trim
                Dim strBoth As String = strVbline.Substring(intPos + 1)
                Dim strRight As String = strBoth
                ' A right side that begins with = means the source already had ==, so that pair is
                ' kept and the rest is doubled.
                If strRight.StartsWith("=") OrElse intPos = 0 Then
                    strRight = "=" & sDoubleEquals(strRight.Substring(1))
                Else
                    Dim bolAssign As Boolean = True
                    ' A left side that contains a space counts as an assignment only when it holds
                    ' a declaration keyword; the "try { " that On Error Resume Next puts in front
                    ' is not counted. A left side with a parenthesis, quote or operator, or whose
                    ' first character is not a to z, is treated as a comparison.
                    If strLeft.Replace("try { ", "").IndexOf(" ") > -1 Then
                        If strLeft.ToLower.IndexOf("dim ") = -1 _
                        AndAlso strLeft.ToLower.IndexOf("const ") = -1 _
                        AndAlso strLeft.ToLower.IndexOf("var ") = -1 Then bolAssign = False
                    ElseIf strLeft.IndexOf("(") > -1 Then
                        bolAssign = False
                    ElseIf strLeft.IndexOf(Chr(34)) > -1 Then
                        bolAssign = False
                    ElseIf strLeft.IndexOf("<") > -1 Then
                        bolAssign = False
                    ElseIf strLeft.IndexOf(">") > -1 Then
                        bolAssign = False
                    ElseIf strLeft.IndexOf("+") > -1 Then
                        bolAssign = False
                    ElseIf strLeft.IndexOf("-") > -1 Then
                        bolAssign = False
                    ElseIf strLeft.IndexOf("*") > -1 Then
                        bolAssign = False
                    ElseIf strLeft.IndexOf("/") > -1 Then
                        bolAssign = False
                    ElseIf strLeft.IndexOf("\") > -1 Then
                        bolAssign = False
                    ElseIf strLeft.IndexOf("&") > -1 Then
                        bolAssign = False
                    ElseIf Asc(strLeft.ToLower.Chars(0)) < 97 Or Asc(strLeft.ToLower.Chars(0)) > 122 Then
                        bolAssign = False
                    End If
                    If bolAssign Then
                        strRight = sDoubleEquals(strRight)
                    Else
                        strRight = "=" & sDoubleEquals(strRight)
                    End If
                End If
                strVbline = strLeft & "=" & strRight
            End If
            strOutPut = strOutPut & strVbline & vbNewLine
        Next

        ' These replacements run after the = doubling. "a >= b" is first doubled to "a >== b", and
        ' the last two replacements fold it back to ">="; "a => b" is doubled to "a ==> b".
        strOutPut = strOutPut.Replace("<>", "!=")
        strOutPut = strOutPut.Replace("><", "!=")
        strOutPut = strOutPut.Replace("==<", "<=")
        strOutPut = strOutPut.Replace("==>", ">=")
        strOutPut = strOutPut.Replace("<==", "<=")
        strOutPut = strOutPut.Replace(">==", ">=")

        ' The first pass spells exponent calls as Exponent, so they match the helper appended
        ' here, which uses Math.pow.
        If strOutPut.ToUpper.IndexOf("EXPONENT(") > -1 Then
            strOutPut = strOutPut & "function Exponent(number,power) {" & vbCrLf & "return Math.pow(number,power); }" & vbCrLf
        End If

        Return strOutPut.Trim

    End Function

    ''' <summary>
    ''' This routine has two modes. In escape mode (bEscape, or the marker on the line) each lone
    ''' backslash is doubled and existing \\ pairs are skipped. In the other mode, each backslash
    ''' right of the first = with numeric literals on both sides is folded, so "x = 7 \ 2" becomes
    ''' "x = 3". An operand is a run of digits and dots, past spaces only, and the right one may
    ''' start with a minus; digits that end a name such as x1 are no operand. Both are rounded
    ''' with Math.Round first, which rounds halves to even.
    ''' </summary>
    Public Sub checkBackSlash(ByRef strVbLine As String, ByVal bEscape As Boolean)
        Dim ipos As Integer
        ' The marker is matched without case; its presence alone turns on escape mode, and it is
        ' cut from the line afterwards.
        ipos = strVbLine.ToLower.IndexOf("rddisablejsescapecharacter=true;")
        If ipos > -1 Or bEscape Then
            Dim iSlash As Integer = strVbLine.IndexOf("\")
            Do While iSlash > -1
                ' A lone backslash gets a second one inserted before it and the scan steps over
                ' the pair, while an existing \\ pair is stepped over unchanged; a backslash at
                ' the very end is doubled and ends the scan. a\b becomes a\\b.
                If iSlash < strVbLine.Length - 1 Then
                    Dim strChar As String = strVbLine.Substring(iSlash + 1, 1)
                    If strChar <> "\" Then
                        strVbLine = strVbLine.Insert(iSlash, "\")
                    End If
                    iSlash = iSlash + 2
                Else
                    strVbLine = strVbLine.Insert(iSlash, "\")
                    Exit Do
                End If
                iSlash = strVbLine.IndexOf("\", iSlash)
            Loop
            If ipos > -1 Then
                ' 32 is the length of "rddisablejsescapecharacter=true;". Its index is taken
                ' again, since doubled backslashes before it have moved it.
                strVbLine = strVbLine.Remove(strVbLine.ToLower.IndexOf("rddisablejsescapecharacter=true;"), 32)
            End If
        Else
            Dim iPos2 As Integer = 0
            iPos2 = strVbLine.IndexOf("\")
            Do While iPos2 > -1
                If iPos2 < strVbLine.Length - 1 Then
                    Dim strChar As String = strVbLine.Substring(iPos2 + 1, 1)
                    If strChar <> "\" Then
                        Dim iPosEqual As Integer = strVbLine.IndexOf("=")
                        If iPosEqual = -1 Then iPosEqual = 0
                        ' Only backslashes right of the first = and outside string literals are
                        ' folded. On a line without an =, scanning starts at index 0.
                        If iPosEqual < iPos2 AndAlso bolIsQuoted(strVbLine, iPos2) = False Then
                            Dim iPos3 As Integer = 0
                            Dim strNumber1 As String = ""
                            Dim bolIsNumber As Boolean = False

                            ' This walks left from the backslash, skipping spaces, and collects
                            ' the operand's characters in reverse order; StrReverse restores them.
                            ' It stops at the first character that is no digit, dot or leading
                            ' space. A minus on the left is left in place, which gives the same
                            ' value.
                            For iPos3 = (iPos2 - 1) To iPosEqual Step -1
                                Dim iChar As Integer = Asc(strVbLine.Substring(iPos3, 1))
                                If (iChar > 47 And iChar < 58) Or iChar = 46 Then
                                    bolIsNumber = True
                                    strNumber1 = strNumber1 & strVbLine.Substring(iPos3, 1)
                                Else
                                    If bolIsNumber AndAlso (Char.IsLetter(strVbLine, iPos3) Or iChar = 95) Then strNumber1 = ""
                                    If bolIsNumber Or iChar <> 32 Then
                                        Exit For
                                    End If
                                End If
                            Next
                            If strNumber1.Length > 0 Then
                                strNumber1 = StrReverse(strNumber1)
                                Dim strNumber2 As String = ""
                                Dim iPos4 As Integer = 0
                                bolIsNumber = False
                                ' The right operand is read past leading spaces, and a minus
                                ' counts only before its first digit or dot, so x = 7 \ -2 reads
                                ' -2 and folds to x = -3.
                                For iPos4 = (iPos2 + 1) To strVbLine.Length - 1
                                    Dim iChar As Integer = Asc(strVbLine.Substring(iPos4, 1))
                                    If (iChar > 47 And iChar < 58) Or (iChar = 45 And Not bolIsNumber) Or iChar = 46 Then
                                        bolIsNumber = True
                                        strNumber2 = strNumber2 & strVbLine.Substring(iPos4, 1)
                                    Else
                                        If bolIsNumber Or iChar <> 32 Then
                                            Exit For
                                        End If
                                    End If
                                Next
                                If strNumber2.Length > 0 Then
                                    ' iPos3 is where the left scan stopped, so the removal runs
                                    ' from the left operand's first character through the right
                                    ' operand's last, with the spaces and backslash between them.
                                    strVbLine = strVbLine.Remove(iPos3 + 1, iPos4 - 1 - iPos3)
                                    Dim dNum1, dNum2 As Double
                                    Dim intResult As Integer
                                    Double.TryParse(strNumber2, dNum2)
                                    Double.TryParse(strNumber1, dNum1)
                                    ' Both operands are rounded half to even and divided with \,
                                    ' which truncates toward zero. A right operand that rounds to
                                    ' 0 raises DivideByZeroException, and an operand that does not
                                    ' parse counts as 0.
                                    intResult = CInt(Math.Round(dNum1) \ Math.Round(dNum2))
                                    strVbLine = strVbLine.Insert(iPos3 + 1, intResult)
                                    ' iPos2 lies past the first = and so above 0, which makes this
                                    ' 0; after the increment below, the scan restarts near the
                                    ' line start and a chain folds from left to right: x = 20 \ 3
                                    ' \ 2 becomes x = 6 \ 2 and then x = 3.
                                    iPos2 = CInt(iPos2 = 0)
                                End If
                            End If
                        End If
                    Else
                        iPos2 = iPos2 + 1 'found a double slash
                    End If
                Else
                    Exit Do
                End If
                iPos2 = iPos2 + 1
                iPos2 = strVbLine.IndexOf("\", iPos2)
            Loop
        End If
    End Sub


    ''' <summary>
    ''' Doubles each = outside string literals that is not already part of ==, scanning from left to
    ''' right, so a = "x=y" becomes a == "x=y". An = inside a literal makes the scan jump to the
    ''' next double quote, the one that closes the literal, and a == pair is stepped over whole.
    ''' </summary>
    Public Function sDoubleEquals(ByVal strInput As String) As String
        Dim iPos As Integer = strInput.IndexOf("=")
        Do While iPos > -1
            If bolIsQuoted(strInput, iPos) Then
                If iPos < strInput.Length Then
                    iPos = strInput.IndexOf(Chr(34), iPos)
                Else
                    iPos = -1
                End If
            ElseIf iPos + 1 < strInput.Length AndAlso strInput.Chars(iPos + 1) = "=" Then
                iPos += 2
            Else
                strInput = strInput.Substring(0, iPos) + "=" + strInput.Substring(iPos)
                iPos += 2
            End If
            If iPos < strInput.Length Then
                iPos = strInput.IndexOf("=", iPos)
            Else
                iPos = -1
            End If
        Loop
        Return strInput
    End Function

    ''' <summary>
    ''' Counts the double quotes before intPos, and an odd count means the position lies inside a
    ''' string literal. A doubled quote inside a literal adds two, so the parity holds: in "a""b"
    ''' the b has three quotes before it and counts as quoted. Single quotes are not counted, and
    ''' intPos must be from 0 to the length of the text.
    ''' </summary>
    Public Function bolIsQuoted(ByVal strInput As String, ByVal intPos As Integer) As Boolean
        strInput = strInput.Substring(0, intPos)
        Dim Quotes As Integer = strInput.Length - strInput.Replace(Chr(34), "").Length
        Return Quotes Mod 2 = 1
    End Function

    ''' <summary>
    ''' Works in three passes over JavaScript text: statements are put on their own lines, the first
    ''' assignment to each undeclared plain name gets a var line, and eval arguments that are not
    ''' string literals are wrapped in quotes. Null or empty input gives an empty string.
    ''' </summary>
    Public Function ModernizeJScript(ByVal strInput As String) As String
        If String.IsNullOrEmpty(strInput) Then Return ""
        Dim strVbline As String
        Dim strOutput As String = ""
        Dim strPreOutput As String = ""
        For Each line As String In Split(strInput, vbNewLine)
            strVbline = line
            ' Lines starting with // are kept whole; in other lines each ; outside quotes, except
            ' one at index 0, is followed by a line break, so a = 1; b = 2 becomes "a = 1;" and "
            ' b = 2".
            If Not strVbline.Trim.StartsWith("//") Then
                Dim intPos As Integer = strVbline.IndexOf(";")
                Do While intPos > 0
                    If bolIsQuoted(strVbline, intPos) = False Then
                        strVbline = strVbline.Substring(0, intPos) & ";" & vbNewLine & strVbline.Substring(intPos + 1)
                    End If
                    intPos = (strVbline & "   ").IndexOf(";", intPos + 1)
                Loop
            End If
            strOutput = strOutput & strVbline & vbNewLine
        Next
        strInput = strOutput
        strOutput = ""
        Dim lstVariables As New List(Of String)
        Dim strDeclarations As String

        ' The names already declared are gathered from lines that start with var: the text after
        ' var is split at commas, and each piece is stored as it stands, without trimming.
        For Each strVbline In Split(strInput, vbNewLine)
            If strVbline.Trim.ToLower.StartsWith("var ") Then
                strDeclarations = strVbline.Substring(strVbline.ToLower.IndexOf("var") + 4)

                For Each strVar As String In strDeclarations.Split(",")
                    lstVariables.Add(strVar)
                Next
            End If
        Next
        ' The first assignment to an undeclared name that starts with a letter or underscore gets
        ' a "var name" line above it. The name is then recorded, so later assignments are left
        ' alone. "total = 0" becomes "var total" then "total = 0". Indexed, called and dotted
        ' (member and prototype) targets are skipped.
        For Each strVbline In Split(strInput, vbNewLine)
            Dim intPos As Integer = strVbline.IndexOf("=")
            Dim strLeft As String
            If intPos > 0 Then
                ' After < or > the = belongs to <= or >=, so the line is copied unchanged.
                strLeft = strVbline.Substring(intPos - 1, 1)
                If intPos > 0 AndAlso strLeft <> ">" AndAlso strLeft <> "<" Then
                    Dim strVar As String = strVbline.Substring(0, strVbline.IndexOf("=")).Trim
                    Dim intSpace As Integer = strVar.LastIndexOf(" ")
                    ' With no space on the left, the name starts at the beginning of the line.
                    If intSpace = -1 Then intSpace = 0
                    Dim strVariable As String = strVbline.Substring(intSpace, strVbline.IndexOf("=") - intSpace).Trim
                    If lstVariables.Contains(strVariable) Then
                        strOutput = strOutput & strVbline & vbNewLine
                        Continue For
                    End If
                    If strVariable.IndexOf(" ") > -1 Then
                        strOutput = strOutput & strVbline & vbNewLine
                        Continue For
                    End If
                    If strVariable.IndexOf("(") > -1 Then
                        strOutput = strOutput & strVbline & vbNewLine
                        Continue For
                    End If
                    If strVariable.IndexOf("[") > -1 Then
                        strOutput = strOutput & strVbline & vbNewLine
                        Continue For
                    End If
                    If strVariable.IndexOf(".") > -1 Then
                        strOutput = strOutput & strVbline & vbNewLine
                        Continue For
                    End If
                    Dim iChar = Asc(strVariable.Substring(0, 1))
                    ' The first character must be an ASCII letter A to Z or a to z, or an
                    ' underscore; a target that starts with anything else passes through without a
                    ' declaration.
                    If iChar = Asc("_") Or (iChar > Asc("@") And iChar < Asc("[")) Or (iChar > Asc("`") And iChar < Asc("{")) Then
                        strVbline = "var " & strVariable & vbNewLine & strVbline
                        lstVariables.Add(strVariable)
                    End If
                End If
            End If
            strOutput = strOutput & strVbline & vbNewLine
        Next
        ' Each eval( whose next character is not a double quote has its argument, up to the
        ' matching ) found by counting nesting, wrapped in double quotes with inner quotes escaped
        ' as \", so eval(f("a")) becomes eval("f(\"a\")"). The match ignores case, and an argument
        ' with no matching ) is left alone.
        Dim intPos2 As Integer = strOutput.ToLower.IndexOf("eval(")
        Dim iPos As Integer
        Do While intPos2 > -1
            iPos = 0
            If strOutput.Chars(intPos2 + 5) <> Chr(34) Then
                Dim iLevel As Integer = 1
                For i As Integer = intPos2 + 5 To strOutput.Length - 1
                    If strOutput.Chars(i) = "(" Then iLevel += 1
                    If strOutput.Chars(i) = ")" Then iLevel -= 1
                    If iLevel = 0 Then
                        iPos = i
                        Exit For
                    End If
                Next
                If iPos > 0 Then
                    strOutput = strOutput.Substring(0, intPos2 + 5) & Chr(34) & strOutput.Substring(intPos2 + 5, iPos - intPos2 - 5).Replace(Chr(34), "\" & Chr(34)) & Chr(34) & strOutput.Substring(iPos)
                End If
            End If
            intPos2 = strOutput.ToLower.IndexOf("eval(", intPos2 + 1)
        Loop

        Return strOutput
    End Function

    ''' <summary>
    ''' Parses with Date.TryParse in the current culture and returns the short date; text that
    ''' cannot be parsed gives an error message ending in the input instead of an exception.
    ''' ShowShortDate returns the same text.
    ''' </summary>
    Public Function ShowDate(ByVal strDate) As String
        Dim dDate As Date
        If Date.TryParse(strDate, dDate) = False Then Return "Error: invalid date string " & strDate
        Return dDate.ToShortDateString
    End Function

    ''' <summary>
    ''' Returns the short date, a space and the long time, the same text as ShowShortDateLongTime.
    ''' </summary>
    Public Function ShowDateTime(ByVal strDate) As String
        Dim dDate As Date
        If Date.TryParse(strDate, dDate) = False Then Return "Error: invalid date string " & strDate
        Return dDate.ToShortDateString & " " & dDate.ToLongTimeString
    End Function

    Public Function ShowShortDate(ByVal strDate) As String
        Dim dDate As Date
        If Date.TryParse(strDate, dDate) = False Then Return "Error: invalid date string " & strDate
        Return dDate.ToShortDateString
    End Function

    Public Function ShowShortDateLongTime(ByVal strDate) As String
        Dim dDate As Date
        If Date.TryParse(strDate, dDate) = False Then Return "Error: invalid date string " & strDate
        Return dDate.ToShortDateString & " " & dDate.ToLongTimeString
    End Function

    ''' <summary>
    ''' Returns only the long time, and its error message names a time string.
    ''' </summary>
    Public Function ShowTime(ByVal strDate) As String
        Dim dDate As Date
        If Date.TryParse(strDate, dDate) = False Then Return "Error: invalid time string " & strDate
        Return dDate.ToLongTimeString
    End Function

    ''' <summary>
    ''' VbsToJs rewrites date() calls outside quotes to vbDate(), the name of this method; the
    ''' result is today's date as a short date.
    ''' </summary>
    Public Function vbDate() As String
        Return Today.ToShortDateString
    End Function

    ''' <summary>
    ''' CDate converts the argument with the current culture and throws InvalidCastException when it
    ''' cannot; the day of the month, 1 to 31, is returned as text.
    ''' </summary>
    Public Function vbDay(ByVal strDate) As String
        Return Day(CDate(strDate))
    End Function

    Public Function vbTime() As String
        Return Date.Now.ToLongTimeString
    End Function

    ''' <summary>
    ''' Date.Now is read twice, once for each part.
    ''' </summary>
    Public Function vbNow() As String
        Return Date.Now.ToShortDateString & " " & Date.Now.ToLongTimeString
    End Function

    ''' <summary>
    ''' Concatenating with "" turns the argument into a String before TimeValue parses it, and the
    ''' Date it returns is converted to text for the String result.
    ''' </summary>
    Public Function vbTimeValue(ByVal strTime) As String
        Return TimeValue("" & strTime)
    End Function

    Public Function vbYear(ByVal strDate)
        Return Year(CDate(strDate))
    End Function

    ''' <summary>
    ''' Weekday counts Sunday as 1 by default, giving 1 to 7.
    ''' </summary>
    Public Function vbWeekday(ByVal strDate)
        Return Weekday(CDate(strDate))
    End Function

    ''' <summary>
    ''' The first-day argument is read through its text as a Double in the current culture and
    ''' narrowed to FirstDayOfWeek, where 0 is the system setting and 1 Sunday to 7 Saturday. The
    ''' helpers below repeat this text-to-Double-then-narrow step, and the narrowing rounds halves
    ''' to even, so 2.5 gives 2.
    ''' </summary>
    Public Function vbWeekday(ByVal strDate, ByVal firstdayofweek)
        Dim DateFirstDayOfWeek As Microsoft.VisualBasic.FirstDayOfWeek = Convert.ToDouble(firstdayofweek.ToString)
        Return Weekday(CDate(strDate), DateFirstDayOfWeek)
    End Function

    ''' <summary>
    ''' WeekdayName takes 1 to 7, counted here from the system's first day of the week, and throws
    ''' ArgumentException outside that range.
    ''' </summary>
    Public Function vbWeekdayName(ByVal intVal)
        Dim intInput As Integer = Convert.ToDouble(intVal.ToString)
        Return WeekdayName(intInput, False, FirstDayOfWeek.System)
    End Function

    Public Function vbWeekdayName(ByVal intVal, ByVal abbreviate)
        Dim intInput As Integer = Convert.ToDouble(intVal.ToString)
        Return WeekdayName(intInput, abbreviate, FirstDayOfWeek.System)
    End Function

    ''' <summary>
    ''' Convert.ToBoolean accepts a Boolean, a number where nonzero is true, or the text True or
    ''' False; any other text throws FormatException.
    ''' </summary>
    Public Function vbWeekdayName(ByVal intVal, ByVal abbreviate, ByVal firstdayofweek)
        Dim intInput As Integer = Convert.ToDouble(intVal.ToString)
        Dim intfdw As Integer = Convert.ToDouble(firstdayofweek.ToString)
        Dim bolAbbre As Boolean = Convert.ToBoolean(abbreviate)
        Return WeekdayName(intInput, bolAbbre, intfdw)
    End Function

    ''' <summary>
    ''' The value is read through its text as a Double and formatted with the current culture's
    ''' currency settings.
    ''' </summary>
    Public Function vbFormatCurrency(ByVal inVal)
        Dim dblInput As Double = Convert.ToDouble(inVal.ToString)
        Return FormatCurrency(dblInput)
    End Function

    Public Function vbFormatCurrency(ByVal inVal, ByVal intNumDigAfterDec)
        Dim dblInput As Double = Convert.ToDouble(inVal.ToString)
        Dim iNumDigAfterDec As Integer = Convert.ToDouble(intNumDigAfterDec.ToString)
        Return FormatCurrency(dblInput, iNumDigAfterDec)
    End Function

    ''' <summary>
    ''' The TriState values are -1 for true, 0 for false and -2 for the regional default, and the
    ''' argument's number is narrowed to that enum.
    ''' </summary>
    Public Function vbFormatCurrency(ByVal inVal, ByVal intNumDigAfterDec, ByVal IncludeLeadingDigit)
        Dim dblInput As Double = Convert.ToDouble(inVal.ToString)
        Dim iNumDigAfterDec As Integer = Convert.ToDouble(intNumDigAfterDec.ToString) 'Integer
        Dim iLeadDigit As TriState 'TriState
        iLeadDigit = Convert.ToDouble(IncludeLeadingDigit.ToString)
        Return FormatCurrency(dblInput, iNumDigAfterDec, iLeadDigit)
    End Function

    Public Function vbFormatCurrency(ByVal inVal, ByVal intNumDigAfterDec, ByVal IncludeLeadingDigit, ByVal UseParensForNegativeNumbers)
        Dim dblInput As Double = Convert.ToDouble(inVal.ToString)
        Dim iNumDigAfterDec As Integer = Convert.ToDouble(intNumDigAfterDec.ToString) 'Integer
        Dim iLeadDigit As TriState 'TriState
        iLeadDigit = Convert.ToDouble(IncludeLeadingDigit.ToString)
        Dim iUseParens As TriState
        iUseParens = Convert.ToDouble(UseParensForNegativeNumbers.ToString)
        Return FormatCurrency(dblInput, iNumDigAfterDec, iLeadDigit, iUseParens)
    End Function

    ''' <summary>
    ''' The five arguments map in order to FormatCurrency's digits after the decimal, leading digit,
    ''' parentheses for negatives and digit grouping.
    ''' </summary>
    Public Function vbFormatCurrency(ByVal inVal, ByVal intNumDigAfterDec, ByVal IncludeLeadingDigit, ByVal UseParensForNegativeNumbers, ByVal GroupDigit)
        Dim dblInput As Double = Convert.ToDouble(inVal.ToString)
        Dim iNumDigAfterDec As Integer = Convert.ToDouble(intNumDigAfterDec.ToString) 'Integer
        Dim iLeadDigit As TriState 'TriState
        iLeadDigit = Convert.ToDouble(IncludeLeadingDigit.ToString)
        Dim iUseParens As TriState
        iUseParens = Convert.ToDouble(UseParensForNegativeNumbers.ToString)
        Dim iGroupDigit As TriState
        iGroupDigit = Convert.ToDouble(GroupDigit.ToString)
        Return FormatCurrency(dblInput, iNumDigAfterDec, iLeadDigit, iUseParens, iGroupDigit)
    End Function

    ''' <summary>
    ''' FormatPercent multiplies by 100 before formatting, so 0.25 is shown as 25 with a percent
    ''' sign in the culture's format.
    ''' </summary>
    Public Function vbFormatPercent(ByVal inVal)
        Dim dblInput As Double = Convert.ToDouble(inVal.ToString)
        Return FormatPercent(dblInput)
    End Function

    Public Function vbFormatPercent(ByVal inVal, ByVal NumDigAfterDec)
        Dim dblInput As Double = Convert.ToDouble(inVal.ToString)
        Dim iNumDigAfterDec As Integer = Convert.ToDouble(NumDigAfterDec.ToString) 'Integer
        Return FormatPercent(dblInput, iNumDigAfterDec)
    End Function

    ''' <summary>
    ''' GeneralDate shows the date, the time or both, depending on which parts the value holds.
    ''' </summary>
    Public Function vbFormatDateTime(ByVal strDate)
        Dim diDate As Date = CDate(strDate)
        Return FormatDateTime(diDate, DateFormat.GeneralDate)
    End Function

    ''' <summary>
    ''' The format number 0 to 4 is used as the DateFormat value, and VbsToJs turns vbGeneralDate
    ''' through vbShortTime into these numbers.
    ''' </summary>
    Public Function vbFormatDateTime(ByVal strDate, ByVal strFormat)
        Dim diDate As Date = CDate(strDate)
        Dim iFormat As Integer = Convert.ToDouble(strFormat.ToString)
        Return FormatDateTime(diDate, iFormat)
    End Function

    Public Function vbHour(ByVal strDate)
        Return Hour(CDate(strDate))
    End Function

    Public Function vbMinute(ByVal strDate)
        Return Minute(CDate(strDate))
    End Function

    Public Function vbMonth(ByVal strDate)
        Return Month(CDate(strDate))
    End Function

    ''' <summary>
    ''' MonthName takes 1 to 12 and throws ArgumentException outside that range.
    ''' </summary>
    Public Function vbMonthName(ByVal intVal)
        Dim iInput As Integer = Convert.ToDouble(intVal.ToString)
        Return MonthName(iInput)
    End Function

    Public Function vbMonthName(ByVal intVal, ByVal abbreviate)
        Dim iInput As Integer = Convert.ToDouble(intVal.ToString)
        Return MonthName(iInput, abbreviate)
    End Function

    Public Function vbSecond(ByVal strDate)
        Return Second(CDate(strDate))
    End Function

    ''' <summary>
    ''' The interval is a DateAdd code string such as d, m or yyyy, and the count is narrowed as in
    ''' the other helpers. The result is turned into culture-formatted text; if it starts with the
    ''' tested prefix that prefix is removed, and otherwise every " 12:00:00 AM" in it is removed.
    ''' </summary>
    Public Function vbDateAdd(ByVal strInterval, ByVal intNumber, ByVal strDate)
        Dim iNumber As Integer = Convert.ToDouble(intNumber.ToString)
        Dim sBaseAnswer As String = CStr(DateAdd(strInterval.ToString, iNumber, CDate(strDate)))
        If sBaseAnswer.StartsWith("01/01/0001") Then
            sBaseAnswer = sBaseAnswer.Replace("01/01/0001", "")
        Else
            sBaseAnswer = sBaseAnswer.Replace(" 12:00:00 AM", "")  ' handle date contains timepart
        End If
        Return sBaseAnswer

    End Function

    ''' <summary>
    ''' DateDiff counts the interval boundaries crossed from the first date to the second, negative
    ''' when the second is earlier; the interval is a code string such as d, h or yyyy. An exception
    ''' from parsing or from an unknown interval reaches the caller.
    ''' </summary>
    Public Function vbDateDiff(ByVal strInterval, ByVal strDateA, ByVal strDateB)
        Dim i As Long = 0
        Dim ex As Exception
        Try
            i = DateDiff(strInterval.ToString, CDate(strDateA), CDate(strDateB))
        Catch ex
            Throw ex
        End Try
        Return i
    End Function

    ''' <summary>
    ''' This overload fixes FirstWeekOfYear to Jan1, and the first-day argument is converted with
    ''' CInt.
    ''' </summary>
    Public Function vbDateDiff(ByVal strInterval, ByVal strDateA, ByVal strDateB, ByVal firstdayofweek)
        Dim fdow As Microsoft.VisualBasic.FirstDayOfWeek = Microsoft.VisualBasic.FirstDayOfWeek.System
        fdow = CInt(firstdayofweek)

        Dim i As Long = 0
        Dim ex As Exception
        Try
            i = DateDiff(strInterval.ToString, CDate(strDateA), CDate(strDateB), fdow, FirstWeekOfYear.Jan1)
        Catch ex
            Throw ex
        End Try
        Return i
    End Function

    ''' <summary>
    ''' Both week settings come from the arguments through CInt: FirstDayOfWeek 0 is the system
    ''' setting and 1 Sunday to 7 Saturday, and FirstWeekOfYear 0 is the system setting, 1 Jan1, 2
    ''' FirstFourDays and 3 FirstFullWeek.
    ''' </summary>
    Public Function vbDateDiff(ByVal strInterval, ByVal strDateA, ByVal strDateB, ByVal firstdayofweek, ByVal firstweekofyear)
        Dim fdow As Microsoft.VisualBasic.FirstDayOfWeek = Microsoft.VisualBasic.FirstDayOfWeek.System
        fdow = CInt(firstdayofweek)

        Dim fwoy As Microsoft.VisualBasic.FirstWeekOfYear = Microsoft.VisualBasic.FirstWeekOfYear.System
        fwoy = CInt(firstweekofyear)
        Dim i As Long = 0
        Dim ex As Exception
        Try
            i = DateDiff(strInterval.ToString, CDate(strDateA), CDate(strDateB), fdow, fwoy)
        Catch ex
            Throw ex
        End Try
        Return i
    End Function

    ''' <summary>
    ''' Unlike the CDate helpers, these overloads parse the date text with DateTime.Parse, which
    ''' throws FormatException on text it cannot read.
    ''' </summary>
    Public Function vbDatePart(ByVal strInterval, ByVal strDate)
        Return DatePart(strInterval, DateTime.Parse(strDate))
    End Function

    Public Function vbDatePart(ByVal strInterval, ByVal strDate, ByVal iFirstDay)
        Dim fdow As Microsoft.VisualBasic.FirstDayOfWeek = FirstDayOfWeek.System
        fdow = CInt(iFirstDay)
        Return DatePart(strInterval, DateTime.Parse(strDate), fdow)
    End Function

    Public Function vbDatePart(ByVal strInterval, ByVal strDate, ByVal iFirstDay, ByVal iFirstWeek)
        Dim fdow As Microsoft.VisualBasic.FirstDayOfWeek = FirstDayOfWeek.System
        Dim fwoy As Microsoft.VisualBasic.FirstWeekOfYear = FirstWeekOfYear.System
        fdow = CInt(iFirstDay)
        fwoy = CInt(iFirstWeek)
        Return DatePart(strInterval, DateTime.Parse(strDate), fdow, fwoy)
    End Function

    ''' <summary>
    ''' Concatenating with "" makes the argument a String, and DateValue returns only its date part.
    ''' </summary>
    Public Function vbDateValue(ByVal strDate)
        Return DateValue("" & strDate)
    End Function

    ''' <summary>
    ''' Asc returns the code of the first character in the current code page, and an empty string
    ''' raises ArgumentException.
    ''' </summary>
    Public Function vbAsc(ByVal strIn)
        Return Asc(strIn)
    End Function

    ''' <summary>
    ''' CBool accepts True or False text or numeric text, with zero giving False; other text throws
    ''' InvalidCastException.
    ''' </summary>
    Public Function vbCBool(ByVal strIn)
        Return CBool(strIn)
    End Function

    ''' <summary>
    ''' The value is read as a Double, and CByte rounds halves to even and throws OverflowException
    ''' outside 0 to 255.
    ''' </summary>
    Public Function vbCByte(ByVal strIn)
        Dim dblVal As Double = Convert.ToDouble(strIn)
        Return CByte(dblVal)
    End Function

    ''' <summary>
    ''' Chr throws ArgumentException for codes below -32768 or above 65535.
    ''' </summary>
    Public Function vbChr(ByVal strIn)
        Dim intStrIn As Integer = Convert.ToDouble(strIn.ToString)
        Return Chr(intStrIn)
    End Function

    ''' <summary>
    ''' The value goes through CDbl, and its Double text is parsed back as a Decimal with currency
    ''' number styles, so 12.5 returns 12.5 as a Decimal.
    ''' </summary>
    Public Function vbCCur(ByVal strIn)
        Dim dblVal As Double = CDbl(strIn.ToString)
        Return Decimal.Parse(dblVal.ToString, System.Globalization.NumberStyles.Currency)
    End Function

    Public Function vbCDate(ByVal strIn)
        Return CDate(strIn)
    End Function

    Public Function vbCDbl(ByVal strIn)
        Return CDbl(strIn.ToString)
    End Function

    Public Function vbCSng(ByVal strIn)

        Return CSng(strIn.ToString)
    End Function

    ''' <summary>
    ''' The value is read through its text as a Double and formatted with the culture's decimal and
    ''' group settings.
    ''' </summary>
    Public Function vbFormatNumber(ByVal inVal)
        Dim dblInput As Double = Convert.ToDouble(inVal.ToString)
        Return FormatNumber(dblInput)
    End Function

    Public Function vbFormatNumber(ByVal inVal, ByVal NumDigAfterDec)
        Dim dblInput As Double = Convert.ToDouble(inVal.ToString)
        Dim iNumDigAfterDec As Integer = Convert.ToDouble(NumDigAfterDec.ToString) 'Integer
        Return FormatNumber(dblInput, iNumDigAfterDec)
    End Function

    Public Function vbFormatNumber(ByVal inVal, ByVal NumDigAfterDec, ByVal IncLeadingDig)
        Dim dblInput As Double = Convert.ToDouble(inVal.ToString)
        Dim iNumDigAfterDec As Integer = Convert.ToDouble(NumDigAfterDec.ToString) 'Integer
        Dim iIncLeadingDig As TriState = Convert.ToDouble(IncLeadingDig.ToString) 'TriState
        Return FormatNumber(dblInput, iNumDigAfterDec, iIncLeadingDig)
    End Function

    Public Function vbFormatNumber(ByVal inVal, ByVal NumDigAfterDec, ByVal IncLeadingDig, ByVal UseParForNegNum)
        Dim dblInput As Double = Convert.ToDouble(inVal.ToString)
        Dim iNumDigAfterDec As Integer = Convert.ToDouble(NumDigAfterDec.ToString) 'Integer
        Dim iIncLeadingDig As TriState = Convert.ToDouble(IncLeadingDig.ToString) 'TriState
        Dim iUseParForNegNum As TriState = Convert.ToDouble(UseParForNegNum.ToString)
        Return FormatNumber(dblInput, iNumDigAfterDec, iIncLeadingDig, iUseParForNegNum)
    End Function

    Public Function vbFormatNumber(ByVal inVal, ByVal NumDigAfterDec, ByVal IncLeadingDig, ByVal UseParForNegNum, ByVal GroupDig)
        Dim dblInput As Double = Convert.ToDouble(inVal.ToString)
        Dim iNumDigAfterDec As Integer = Convert.ToDouble(NumDigAfterDec.ToString) 'Integer
        Dim iIncLeadingDig As TriState = Convert.ToDouble(IncLeadingDig.ToString) 'TriState
        Dim iUseParForNegNum As TriState = Convert.ToDouble(UseParForNegNum.ToString)
        Dim iGroupDig As TriState = Convert.ToDouble(GroupDig.ToString)
        Return FormatNumber(dblInput, iNumDigAfterDec, iIncLeadingDig, iUseParForNegNum, iGroupDig)
    End Function

    ''' <summary>
    ''' All six Replace arguments are required here. start, count and compare are read through their
    ''' text and narrowed: count -1 replaces every match, and compare 0 is binary and 1 text, the
    ''' values VbsToJs gives vbBinaryCompare and vbTextCompare. Replace returns the text from
    ''' position start onward, so start 3 drops the first two characters.
    ''' </summary>
    Public Function vbReplace(ByVal strIn, ByVal strFind, ByVal strReplace, ByVal start, ByVal count, ByVal [compare])
        Dim iStart As Integer 'Integer
        iStart = Convert.ToDouble(start.ToString)
        Dim iCount As Integer 'Integer
        iCount = Convert.ToDouble(count.ToString)
        Dim iCompare As Integer '(Microsoft.VisualBasic.CompareMethod)
        iCompare = Convert.ToDouble([compare].ToString)
        Return Replace(CStr(strIn), CStr(strFind), CStr(strReplace), iStart, iCount, iCompare)
    End Function

    ''' <summary>
    ''' Text that does not parse rounds as 0, and Math.Round rounds halves to even, so 2.5 gives 2
    ''' and 3.5 gives 4. VbsToJs rewrites round( calls to vbRound(.
    ''' </summary>
    Public Function vbRound(ByVal inVal)
        Dim dblInput As Double
        Double.TryParse(inVal.ToString, dblInput)
        Return Math.Round(dblInput)
    End Function

    Public Function vbRound(ByVal inVal, ByVal intDigits)
        Dim iDig As Integer 'Integer
        Dim dblInput As Double
        iDig = Convert.ToDouble(intDigits.ToString)
        Double.TryParse(inVal.ToString, dblInput)

        ' Digits from 0 up go to Math.Round, which throws ArgumentOutOfRangeException above 15.
        ' Negative digits round to tens, hundreds and so on: vbRound(1234, -2) divides by 100 to
        ' 12.34, CInt gives 12, and 12 * 100 returns 1200.
        If iDig > -1 Then
            Return Math.Round(dblInput, iDig)
        Else
            ' iDig is reused to hold the power of ten.
            iDig = Math.Pow(10, Math.Abs(iDig))
            dblInput = dblInput / iDig
            dblInput = CInt(dblInput) * iDig
            Return dblInput
        End If


    End Function

    ''' <summary>
    ''' TimeSerial carries overflowing parts into the next unit, so vbTimeSerial(0, 90, 0) returns
    ''' 01:30:00, in the hh:mm:ss text of the TimeSpan from TimeOfDay.
    ''' </summary>
    Public Function vbTimeSerial(ByVal intHour, ByVal intMinute, ByVal intSecond)
        Dim iHour As Integer 'Integer
        iHour = Convert.ToDouble(intHour.ToString)
        Dim iMinute As Integer 'Integer
        iMinute = Convert.ToDouble(intMinute.ToString)
        Dim iSecond As Integer 'Integer
        iSecond = Convert.ToDouble(intSecond.ToString)
        Return TimeSerial(iHour, iMinute, iSecond).TimeOfDay.ToString
    End Function

    ''' <summary>
    ''' The shorter overloads fill in the defaults: a space as the delimiter, -1 for no limit on the
    ''' count, and compare 1, a text comparison that ignores case when matching the delimiter.
    ''' VbsToJs rewrites split( calls outside quotes to vbSplit(.
    ''' </summary>
    Public Function vbSplit(ByVal sExpr As String)
        Return vbSplit(sExpr, " ", -1, 1)
    End Function
    Public Function vbSplit(ByVal sExpr As String, ByVal sDelim As String)
        Return vbSplit(sExpr, sDelim, -1, 1)
    End Function
    Public Function vbSplit(ByVal sExpr As String, ByVal sDelim As String, ByVal iCount As Integer)
        Return vbSplit(sExpr, sDelim, iCount, 1)
    End Function
    ''' <summary>
    ''' The count caps the number of pieces, and the last piece holds the rest, so vbSplit("a,b,c",
    ''' ",", 2, 1) gives a and b,c.
    ''' </summary>
    Public Function vbSplit(ByVal sExpr As String, ByVal sDelim As String, ByVal iCount As Integer, ByVal iCompare As Integer)
        Return Split(sExpr, sDelim, iCount, iCompare)
    End Function

    ''' <summary>
    ''' The translator rewrites String(count, char) to vbString(count, char). Returns the first
    ''' character of strChar repeated intNumber times, so vbString(2, "ab") gives "aa".
    ''' </summary>
    Public Function vbString(ByVal intNumber, ByVal strChar)
        ' The count is read through its text and narrowed as in the other helpers, and a negative
        ' count makes StrDup throw ArgumentException.
        Dim iNumber As Integer = Convert.ToDouble(intNumber.ToString)
        Return StrDup(iNumber, strChar.ToString)
    End Function


End Class
