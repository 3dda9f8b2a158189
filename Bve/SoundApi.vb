' Thin wrapper over the winmm PlaySound call: Play passes the name and the DwFlags value with no
' module handle.
Option Explicit On
imports Microsoft.VisualBasic

Public Class SoundApi

    Public Enum DwFlags
        Sync = &H0
        ASync = &H1
        Memory = &H4
        LoopA = &H8
        NoStop = &H10
        NoWait = &H2000
    End Enum

    Private Declare Function PlaySound Lib "winmm.dll" Alias "PlaySound" ( _
            ByVal lpszName As String, _
            ByVal hModule As Integer, _
            ByVal dwFlags As Integer) As Integer

    Public Shared Sub Play(ByVal lpszName As String, ByVal dwFlags As DwFlags)
        ' Flags can be combined with Or, e.g. ASync Or LoopA plays repeatedly without blocking.
        PlaySound(lpszName, 0, CInt(dwFlags))
    End Sub
End Class
