' Splits a parameter list on ";" while skipping over bracketed groups, storing each piece trimmed
' and passed through VariableReplacer. ParamCollection returns an empty string for indexes past
' its end. VariableReplacer expands $name(...) forms against a 256-slot string table and parses
' their arguments with MethodString, so nested $ forms inside arguments are expanded first.
Option Explicit On 

Public Class MethodString
    Private mthd As String = ""
    Public Property Method() As String
        Get
            Return mthd
        End Get
        Set(ByVal Value As String)
            mthd = Value
        End Set
    End Property
    Private pars As ParamCollection
    Dim anyOf() As Char = {";"c, "("c}
    Public Sub ParseParams(ByVal s As String)
        Dim start As Integer = 0
        Dim inx As Integer = 0
        Do
            inx = s.IndexOfAny(anyOf, inx)
            If inx = -1 Then Exit Do
            ' A "(" jumps past its matching ")", so "1;f(2;3);4" gives "1", "f(2;3)" and "4"; an
            ' unclosed "(" ends the scan and the rest becomes the last piece.
            If s.Chars(inx) = "(" Then
                Dim rBr As Integer = BracketFinder.findBracket(s, inx)
                If rBr = -1 Then
                    Exit Do
                End If
                inx = rBr + 1
            Else
                pars.Add(s.Substring(start, inx - start))
                inx = inx + 1
                start = inx
            End If
        Loop
        ' The last piece is always added, so an empty string still gives one empty parameter.
        pars.Add(s.Substring(start, s.Length - start))
    End Sub

    Public ReadOnly Property Params() As ParamCollection
        Get
            Return pars
        End Get
    End Property

    Public Sub New(ByVal vr As VariableReplacer)
        pars = New ParamCollection(vr)
    End Sub
End Class


Public Class ParamCollection
    Inherits CollectionBase
    Private var As VariableReplacer
    Public Sub Add(ByVal s As String)
        List.Add(var.Replace(s.Trim))
    End Sub

    Public Default ReadOnly Property Item(ByVal index As Integer) As String
        Get
            If index >= List.Count Then
                Return String.Empty
            End If
            Return CType(List(index), String)
        End Get
    End Property

    Public Sub New(ByVal vr As VariableReplacer)
        var = vr
    End Sub
End Class

Public Class VariableReplacer
    Public Const COUNT As Integer = 256
    Private var(COUNT - 1) As String
    Public Function Replace(ByVal str As String) As String
        Dim s As String = ""
        Dim inx As Integer = 0
        Do
            Dim dl As Integer = str.IndexOf("$", inx)
            If dl < 0 Then
                s = s & str.Substring(inx)
                Exit Do
            End If
            Dim rbr, lbr As Integer
            ' lbr receives the first "(" after "$", and the text between them becomes the
            ' lowercased name.
            rbr = BracketFinder.findBracket(str, dl + 1, lbr)
            If rbr >= 0 Then
                Dim mthd As New MethodString(Me)
                mthd.Method = str.Substring(dl + 1, lbr - dl - 1).TrimEnd.ToLower
                mthd.ParseParams(str.Substring(lbr + 1, rbr - lbr - 1))
                s &= str.Substring(inx, dl - inx)
                Select Case mthd.Method
                    Case "sub"
                        ' The index must lie from 0 to COUNT - 1.
                        s &= var(Integer.Parse(mthd.Params.Item(0)))
                        inx = rbr + 1
                    Case "rnd"
                        Dim lower, upper As Integer
                        lower = Integer.Parse(mthd.Params.Item(0))
                        upper = Integer.Parse(mthd.Params.Item(1))
                        ' Gives an integer from lower to upper inclusive: with 1 and 3, Rnd() * 3
                        ' is below 3, Int gives 0 to 2, and adding 1 gives 1 to 3.
                        s &= (CInt(Int(Rnd() * (upper - lower + 1))) + lower).ToString
                        inx = rbr + 1
                    Case "chr"
                        s &= Chr(Integer.Parse(mthd.Params.Item(0)))
                        inx = rbr + 1
                    Case Else
                        ' Unknown names emit the "$" alone and resume right after it, so the
                        ' following text is handled on later passes.
                        s += str.Substring(dl, 1)
                        inx = dl + 1
                End Select
            Else
                s &= str.Substring(inx, dl + 1 - inx)
                inx = dl + 1
            End If
        Loop Until inx >= str.Length
        Return s
    End Function

    Public ReadOnly Property Variable() As String()
        Get
            ' The backing array itself is returned, so callers set variables by writing into it.
            Return var
        End Get
    End Property
End Class
