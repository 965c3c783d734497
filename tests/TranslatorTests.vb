Imports Xunit

''' <summary>
''' Tests VbsToJs, ModernizeJScript, the shared text helpers and the example, then the rules
''' that VbsToJs rests on, one group a rule.
''' </summary>
Public Class TranslatorTests

    Private ReadOnly objTranslator As New rdVbScriptTranslator.rdVbScriptTranslator

    ''' <summary>
    ''' Joins the lines with vbNewLine as a caller does, translates them and shows the output's
    ''' lines separated by " / ".
    ''' </summary>
    Private Function Translate(ParamArray strLines() As String) As String
        ' Output lines are shown joined by " / ", so an empty output line appears as "/  /".
        Return objTranslator.VbsToJs(Join(strLines, vbNewLine)).Replace(vbNewLine, " / ")
    End Function

    <Fact>
    Public Sub VbsToJsTranslatesAScript()
        ' Dim becomes var, & becomes +, <> becomes !=, a block If gets braces on their own lines,
        ' and Date() becomes vbDate().
        Assert.Equal("var a / a= ""x"" + 1 / if ( a != """" ) / { / a= vbDate() / }",
                     Translate("Dim a", "a = ""x"" & 1", "If a <> """" Then", "a = Date()", "End If"))
    End Sub

    <Fact>
    Public Sub ModernizeJScriptSplitsDeclaresAndQuotesEval()
        ' Statements split at semicolons, the undeclared a gains a var line at the top, eval's
        ' argument is quoted with inner quotes escaped, and blank lines follow.
        Assert.Equal("var a" & vbNewLine & "a = 1;" & vbNewLine & " var b = eval(""f(\""x\"")"");" & vbNewLine & vbNewLine & vbNewLine,
                     objTranslator.ModernizeJScript("a = 1; var b = eval(f(""x""));"))
        ' A property assignment gets no var line.
        Assert.Equal("o.value = 1" & vbNewLine & vbNewLine, objTranslator.ModernizeJScript("o.value = 1"))
        Assert.Equal("", objTranslator.ModernizeJScript(""))
    End Sub

    <Fact>
    Public Sub TextHelpersFindQuotesDoubleEqualsAndEscapeBackslashes()
        ' Position 7 lies inside the quoted "b = c"; position 9 lies after the closing quote.
        Assert.True(objTranslator.bolIsQuoted("a = ""b = c""", 7))
        Assert.False(objTranslator.bolIsQuoted("a = ""b"" = c", 9))
        ' Only the bare = outside quotes is doubled; the quoted "=" and the existing == stay.
        Assert.Equal("a == ""="" == b", objTranslator.sDoubleEquals("a = ""="" == b"))
        Dim strLine As String = "C:\dir\"
        ' strLine is rewritten in place; True doubles every backslash, while with False this line
        ' comes back unchanged.
        objTranslator.checkBackSlash(strLine, True)
        Assert.Equal("C:\\dir\\", strLine)
        strLine = "x = 7 \"
        objTranslator.checkBackSlash(strLine, False)
        Assert.Equal("x = 7 \", strLine)
    End Sub

    <Fact>
    Public Sub ExamplePrintsTheJavaScriptOfAFileWithLfEndings()
        Dim strFile As String = IO.Path.GetTempFileName
        ' LF-only endings check that the example rejoins lines before translating.
        IO.File.WriteAllText(strFile, "Dim a" & vbLf & "a = 7 \ 2" & vbLf)
        Dim objOut As New IO.StringWriter
        Dim objConsoleOut As IO.TextWriter = Console.Out
        Console.SetOut(objOut)
        Try
            example.Program.Main({strFile})
        Finally
            ' Restoring the console and deleting the file happen even if Main throws.
            Console.SetOut(objConsoleOut)
            IO.File.Delete(strFile)
        End Try
        Assert.Equal("var a" & vbNewLine & "a= 3", objOut.ToString.Trim)
    End Sub

    <Fact>
    Public Sub CommentsAndColons()
        ' Comments are dropped and a colon splits statements, except inside a string literal.
        Assert.Equal("x= 1 / a= 1 / b= ""x:y'z""", Translate("x = 1 ' note", "' whole line", "a = 1: b = ""x:y'z"""))
    End Sub

    <Fact>
    Public Sub BuiltInNamesAreRecased()
        Assert.Equal("x= Len(s) + UCase(t) + ""ucase""", Translate("x = len(s) + ucase(t) + ""ucase"""))
    End Sub

    <Fact>
    Public Sub AmpersandAndContinuation()
        ' A trailing _ joins the next line; & inside the literal is kept.
        Assert.Equal("s= ""a"" + b + ""c&d""", Translate("s = ""a"" & _", "b & ""c&d"""))
    End Sub

    <Fact>
    Public Sub AndOrNot()
        ' not becomes a spaced !, and = inside parentheses becomes ==.
        Assert.Equal("c= a && b ||  ! d / y=  ! (a == b)", Translate("c = a and b Or not d", "y = not(a = b)"))
    End Sub

    <Fact>
    Public Sub IntegerDivisionOutsideStrings()
        ' 7 \ 2 with literal operands folds to 3; inside a string or with x1 it stays.
        Assert.Equal("q= 3 / s= ""7 \ 2"" / y= x1 \ 2", Translate("q = 7 \ 2", "s = ""7 \ 2""", "y = x1 \ 2"))
    End Sub

    <Fact>
    Public Sub CallsAreRewrittenToHelpers()
        ' String with two arguments maps to vbString; String(s) with one is left alone.
        Assert.Equal("d= vbDate() / r= vbRound(1.5) / a= vbSplit(s, "","") / s= vbString(3, ""x"") + String(s)",
                     Translate("d = date()", "r = round(1.5)", "a = split(s, "","")", "s = String(3, ""x"") & String(s)"))
    End Sub

    <Fact>
    Public Sub DoubledQuotesAndNamedDateFormats()
        ' Doubled quotes become \"; vbLongDate and vbShortTime become 1 and 4.
        Assert.Equal("s= ""say \""hi\"""" / t= FormatDateTime(d, 1) + FormatDateTime(d, 4)",
                     Translate("s = ""say """"hi""""""", "t = FormatDateTime(d, vbLongDate) & FormatDateTime(d, vbShortTime)"))
    End Sub

    <Fact>
    Public Sub CreateObjectAndFileSystemPaths()
        ' Path literals get doubled backslashes, yet the later 7 \ 2 still folds to 3.
        Assert.Equal("fso= new ActiveXObject(""Scripting.FileSystemObject"") / f= fso.OpenTextFile(""C:\\temp\\a.txt"", 1) / " &
                     "if (fso.FileExists(""C:\\a\\b.txt"")) { / fso.DeleteFile ""C:\\a\\b.txt"" / } / q= 3",
                     Translate("Set fso = CreateObject(""Scripting.FileSystemObject"")", "Set f = fso.OpenTextFile(""C:\temp\a.txt"", 1)",
                               "If fso.FileExists(""C:\a\b.txt"") Then fso.DeleteFile ""C:\a\b.txt""", "q = 7 \ 2"))
    End Sub

    <Fact>
    Public Sub ListedMethodsGetParentheses()
        ' Listed methods called bare gain (); Closed is untouched though it starts with Close, and
        ' a bare argument list is wrapped in parentheses.
        Assert.Equal("s= f.ReadLine() / f.Close() / t= f.ReadLine(1) / u= f.Closed / f.WriteLine(""x"" + s)",
                     Translate("s = f.ReadLine", "f.Close", "t = f.ReadLine(1)", "u = f.Closed", "f.WriteLine ""x"" & s"))
    End Sub

    <Fact>
    Public Sub FirstRegExpWithItsOptions()
        ' Pattern, Global and IgnoreCase fold into one constructor with flags "gi"; re.Replace(x,
        ' y) becomes x.replace(re, y).
        Assert.Equal("re= new RegExp(""a+"", ""gi"") / s= t.replace(re, ""-"") / res= res.replace(re, """")",
                     Translate("Set re = New RegExp", "re.Pattern = ""a+""", "re.Global = True", "re.IgnoreCase = True", "s = re.Replace(t, ""-"")",
                               "res = re.Replace(res, """")"))
        ' A variable pattern stays unquoted, and Global False leaves the flags empty.
        Assert.Equal("re= new RegExp(p ,"""")", Translate("Set re = New RegExp", "re.Pattern = p", "re.Global = False"))
    End Sub

    <Fact>
    Public Sub LineBreakConstantsAndMod()
        ' Mod becomes % even when glued between parentheses.
        Assert.Equal("s= ""a"" + '\r\n' + '\r' + '\n' / m= x % 3 + (y)%(2)", Translate("s = ""a"" & vbCrLf & vbCr & vbLf", "m = x mod 3 + (y)Mod(2)"))
    End Sub

    <Fact>
    Public Sub DeclarationsAndNothing()
        Assert.Equal("var a, b / o= null / const K= 5", Translate("Option Explicit", "dim a, b", "Set o = Nothing", "Const K = 5"))
    End Sub

    <Fact>
    Public Sub SingleLineAndBlockIf()
        ' The single-line If puts its statement in braces; the block form gives each branch its
        ' own braces.
        Assert.Equal("if (a== 1) { / b= 2 / } / if ( a > b ) / { / c= 1 / } / else if (a < b) / { / c= 2 / } / else / { / c= 3 / }",
                     Translate("If a = 1 Then b = 2", "If a > b Then", "c = 1", "ElseIf a < b Then", "c = 2", "Else", "c = 3", "End If"))
    End Sub

    <Fact>
    Public Sub FunctionAndSubWithExitAndEnd()
        ' Assignments to a Function's name go to a local NameOutput, which Exit Function and End
        ' Function return; AddOne keeps its name. In a Sub both exits become a bare return.
        Assert.Equal("function Add( a,  b) { / var AddOutput / if (a== 0) { / return AddOutput / } / AddOutput= a + b / AddOutput= AddOutput + AddOne(b) / return AddOutput / } / " &
                     "function Foo() { / if (x) { / return / } / y= 1 / return / }",
                     Translate("Function Add(ByVal a, ByVal b)", "If a = 0 Then Exit Function", "Add = a + b", "Add = Add + AddOne(b)", "End Function",
                               "Sub Foo()", "If x Then Exit Sub", "y = 1", "End Sub"))
    End Sub

    <Fact>
    Public Sub OnErrorResumeNextWrapsStatements()
        ' Statements after On Error Resume Next sit in try until On Error GoTo 0 closes it with an
        ' empty catch.
        Assert.Equal("try { z= 1 / 0 }  / catch (e) { } / w= 2", Translate("On Error Resume Next", "z = 1 / 0", "On Error GoTo 0", "w = 2"))
    End Sub

    <Fact>
    Public Sub AssignmentsAndComparisons()
        ' In x = a = b the first = assigns and the second compares; => and =< become >= and <=.
        Assert.Equal("x= a == b / c= a != b / d= a >= b / e= a <= b / f= a >= b / if ( a<= b ) / { / }",
                     Translate("x = a = b", "c = a <> b", "d = a >= b", "e = a <= b", "f = a => b", "If a =< b Then", "End If"))
    End Sub

    <Fact>
    Public Sub ExponentHelperIsAppendedWhenCalled()
        ' Calling exponent appends an Exponent function built on Math.pow, after a blank line.
        Assert.Equal("x= Exponent(2, 3) /  / function Exponent(number,power) { / return Math.pow(number,power); }", Translate("x = exponent(2, 3)"))
    End Sub

    <Fact>
    Public Sub EscapeMarkerDoublesBackslashesAndIsRemoved()
        ' The marker doubles backslashes in its own line and is removed; the next line is
        ' unaffected.
        Assert.Equal("p= ""C:\\temp\\x.txt"" / q= 1", Translate("p = ""C:\temp\x.txt"" rdDisableJsEscapeCharacter=true;", "q = 1"))
    End Sub

End Class
