Imports Microsoft.Win32

''' <summary>
''' The settings store: values under HKEY_CURRENT_USER\Software\&lt;company&gt;\&lt;product&gt;.
''' Open or OpenWritable, then GetValue/SetValue, then Close.
''' </summary>
Public Class StateInfo
    Private Shared _keyName As String
    Private Shared _key As RegistryKey

    Public Shared Sub SetKeyName(ByVal company As String, ByVal product As String)
        _keyName = "Software\" & company & "\" & product
    End Sub

    ' A key that does not exist yet leaves every GetValue on its default.
    Public Shared Sub Open()
        _key = Registry.CurrentUser.OpenSubKey(_keyName)
    End Sub

    Public Shared Function OpenWritable() As Boolean
        Try
            _key = Registry.CurrentUser.CreateSubKey(_keyName)
        Catch
            _key = Nothing
        End Try
        Return _key IsNot Nothing
    End Function

    Public Shared Sub Close()
        If _key IsNot Nothing Then _key.Close()
        _key = Nothing
    End Sub

    Public Shared Function GetValue(ByVal name As String, ByVal defaultValue As Object) As Object
        If _key Is Nothing Then Return defaultValue
        Return _key.GetValue(name, defaultValue)
    End Function

    Public Shared Sub SetValue(ByVal name As String, ByVal value As Object)
        _key.SetValue(name, value)
    End Sub
End Class
