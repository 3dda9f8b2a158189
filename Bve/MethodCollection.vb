' Splits a statement such as "foo.bar(1;2) = 3" into an ordered list of MethodString entries with
' lowercased names: "foo", then "bar" with parameters 1 and 2, then "=" holding the right side.
' Parsing stops at "=", at an argument list that follows a space without brackets, or at the end
' of the text.
Option Explicit On 

Public Class MethodCollection
    Inherits CollectionBase

    Private anyOf() As Char = {"("c, "."c, " "c, "="c}
    Private var As VariableReplacer
    Public Function Parse(ByVal sel As String) As Integer
        Dim mtd As MethodString
        sel = sel.TrimEnd
        While True
            Dim inx As Integer = sel.IndexOfAny(anyOf)
            mtd = New MethodString(var)
            If inx = -1 Then
                mtd.Method = sel.ToLower
                List.Add(mtd)
                Exit While
            End If
            mtd.Method = sel.Substring(0, inx).ToLower
            Dim a As String = sel.Substring(inx)
            If a.Chars(0) = "." Then
                List.Add(mtd)
                sel = a.Substring(1).TrimStart
            Else
                a = a.TrimStart()
                Select Case a.Chars(0)
                    Case "("c
                        ' If the bracket never closes, everything after "(" becomes the parameters
                        ' and parsing ends.
                        Dim rbr As Integer = BracketFinder.findBracket(a, 0)
                        If rbr = -1 Then
                            mtd.ParseParams(a.Substring(1))
                            List.Add(mtd)
                            Exit While
                        End If
                        mtd.ParseParams(a.Substring(1, rbr - 1))
                        List.Add(mtd)
                        If rbr = a.Length - 1 Then
                            Exit While
                        End If
                        If a.Chars(rbr + 1) = "." Then
                            sel = a.Substring(rbr + 2).TrimStart
                        Else
                            ' The leading space makes the next pass find a separator at index 0
                            ' and so an empty name; the "=" case then drops that empty entry
                            ' instead of adding it.
                            sel = " " & a.Substring(rbr + 1)
                        End If

                    Case "="c
                        If mtd.Method <> String.Empty Then
                            List.Add(mtd)
                            mtd = New MethodString(var)
                        End If
                        mtd.Method = "="
                        mtd.ParseParams(a.Substring(1))
                        List.Add(mtd)
                        Exit While
                    Case Else

                        ' Text after the name and a space, with no bracket, is taken as the
                        ' parameter list.
                        mtd.ParseParams(a)
                        List.Add(mtd)
                        Exit While
                End Select
            End If
        End While
    End Function
    Public Default ReadOnly Property Item(ByVal index As Integer) As MethodString
        Get
            Return CType(List(index), MethodString)
        End Get
    End Property
    Public Sub New(ByVal vr As VariableReplacer)
        var = vr
    End Sub
End Class
