''' <summary>
''' Translates the VBScript file named on the command line and prints its JavaScript.
''' </summary>
Public Module Program
    Sub Main(ByVal args As String())
        If args.Length = 0 Then
            Console.Error.WriteLine("Usage: dotnet run --project example -- file.vbs")
            Environment.Exit(1)
        End If
        ' VbsToJs splits on vbNewLine, so the file's lines are joined with it whatever its endings.
        Dim strInput As String = Join(IO.File.ReadAllLines(args(0)), vbNewLine)
        Dim objTranslator As New rdVbScriptTranslator.rdVbScriptTranslator
        Console.WriteLine(objTranslator.VbsToJs(strInput))
    End Sub
End Module
