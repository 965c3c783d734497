' A small script that shows a few of the translator's rules.
Dim strName, total
strName = "World"
total = Add(2, 3)
If total > 4 Then
    strName = "Hello " & strName
Else
    strName = "Bye " & strName
End If
strToday = Date()

Function Add(ByVal a, ByVal b)
    Add = a + b
End Function
