' Collects load errors as formatted text lines and shows them in the form's text box when it
' loads. Every Add overload leads to the BveException one, which appends a line to a growing array
' and advances the counter that ErrorCount reports. ClearLog resets both, and errors must be added
' before the form loads.
Option Strict On

Imports System.Windows.Forms

Public Class CErrorForm

    ' Passed where Add takes a line number; values of 0 or less print no "(n)".
    Public Enum ErrorLevel
        Warning = -1
        Err_TrainError = -2
    End Enum

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub Add(ByVal col As BveExceptionCollection)
        For Each e As BveException In col
            Add(e)
        Next
    End Sub
    Public Sub Add(ByVal e As BveException)
        ' The 101st error stores one limit notice instead of its text. Later errors store nothing
        ' but still raise the counter, so ErrorCount can exceed the lines shown.
        If (m_LogIndex = 100) Then
            ReDim Preserve m_Log(m_LogIndex)
            m_Log(m_LogIndex) = "The number of errors exceeded the limit."
        ElseIf (m_LogIndex < 100) Then
            ReDim Preserve m_Log(m_LogIndex)
            m_Log(m_LogIndex) = e.Filename
            If (e.Line > 0) Then
                m_Log(m_LogIndex) += "(" & e.Line & ") "
            End If
            m_Log(m_LogIndex) += ": " & e.Text
        End If
        m_LogIndex += 1
    End Sub
    Public Sub Add(ByVal sFile As String, ByVal sLine As Integer, ByVal sError As String)
        Add(New BveException(sFile, sLine, sError))
    End Sub

    Public Sub ClearLog()
        m_Log = Nothing
        m_LogIndex = 0
    End Sub

    'ログ
    Private m_Log() As String
    Private m_LogIndex As Integer
    Public ReadOnly Property ErrorCount() As Integer
        Get
            Return m_LogIndex
        End Get
    End Property

    Private Sub CErrorForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'ログ
        txtLog.Text = ""
        For counter As Integer = 0 To m_Log.Length - 1
            txtLog.Text += m_Log(counter) & ControlChars.CrLf
        Next
    End Sub
End Class

Public Structure BveException
    Public Sub New(ByVal filename As String, ByVal line As Integer, ByVal text As String)
        Me.Filename = filename
        Me.Line = line
        Me.Text = text
    End Sub

    Public Filename As String
    Public Line As Integer
    Public Text As String
End Structure

Public Class BveExceptionCollection
    Inherits CollectionBase

    Public Sub Add(ByVal bveException As BveException)
        List.Add(bveException)
    End Sub
End Class
