''' <summary>
''' The status line shown under the start and loading logo (e.g. the file being loaded).
''' </summary>
Public Class StatusLabel
    Implements ISuperimposedLetter

    Private _message As String = String.Empty

    Public Sub SetMessage(ByVal text As String)
        _message = text
    End Sub

    Public Function CreateString() As Specialized.StringCollection Implements ISuperimposedLetter.CreateString
        Dim list As New Specialized.StringCollection
        list.Add(_message)
        Return list
    End Function
End Class
