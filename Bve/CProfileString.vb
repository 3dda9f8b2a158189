' Reads string values from String.ini in the application's startup folder through the ANSI
' GetPrivateProfileString call.
Option Explicit On
imports Microsoft.VisualBasic

Public Class CProfileString

    '//テキスト文字列の取得（セクション内）
    Private Declare Function GetPrivateProfileString Lib "kernel32" _
        Alias "GetPrivateProfileStringA" ( _
        ByVal lpApplicationName As String, _
        ByVal lpKeyName As String, _
        ByVal lpDefault As String, _
        ByVal lpReturnedString As String, _
        ByVal nSize As Integer, _
        ByVal lpFileName As String) As Integer

    Public Shared Function GetProfileString(ByVal strSection As String, ByVal strKey As String) As String
        Dim strRes As String
        Dim strBuf As String
        Dim strFile As String
        Dim intSize As Integer

        ' A 255-space buffer for the API to write into; a missing key yields the empty default.
        strBuf = Space(255)
        strRes = ""
        intSize = 255
        strFile = System.Windows.Forms.Application.StartupPath & "\String.ini"

        '//文字列情報に一致するキーの値を取得
        GetPrivateProfileString(strSection, strKey, _
                                strRes, strBuf, intSize, strFile)

        ' The API writes the value followed by a null char, so only the text before the first null
        ' is kept: "abc" comes back as "abc", without the padding.
        strBuf = Left(strBuf, InStr(strBuf, vbNullChar) - 1)
        Return strBuf
    End Function
End Class
