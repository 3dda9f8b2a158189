' Finds the ")" that closes the first "(" at or after a start index by counting nesting depth, and
' can also report where that "(" sits. Returns -1 if no "(" follows or the brackets never balance.
Option Explicit On 

Public Class BracketFinder
    Private Shared anyOf() As Char = {")"c, "("c}
    Public Shared Function findBracket(ByVal string1 As String, ByVal start As Integer) As Integer
        Dim dummy As Integer
        Return findBracket(string1, start, dummy)
    End Function
    Public Shared Function findBracket(ByVal string1 As String, ByVal start As Integer, ByRef indexOfFirst As Integer) As Integer
        Dim inx As Integer = string1.IndexOf("("c, start)
        Dim count As Integer = 0
        If inx = -1 Then Return inx
        Do
            ' For "a(b(c))" from 0 the depth is 1 at index 1, 2 at 3, 1 at 5 and 0 at 6, so 6 is
            ' returned.
            inx = string1.IndexOfAny(anyOf, inx)
            If inx = -1 Then Return inx
            Select Case string1.Chars(inx)
                Case ")"c : count -= 1
                Case "("c
                    If count = 0 Then indexOfFirst = inx
                    count += 1
            End Select
            If count = 0 Then Exit Do
            inx += 1
        Loop
        Return inx
    End Function
End Class
