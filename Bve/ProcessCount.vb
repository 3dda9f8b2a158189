''' <summary>
''' Process.GetProcessesByName(name).Length as Windows answers it. Under Mono another copy of the
''' program is named after the runtime, so where /proc exists a copy is a process whose first
''' argument after the runtime's options is name.exe.
''' </summary>
Friend Module ProcessCount
    Function ByName(ByVal name As String) As Integer
        If Not IO.Directory.Exists("/proc") Then Return Process.GetProcessesByName(name).Length
        Dim n As Integer = 0
        For Each dir As String In IO.Directory.GetDirectories("/proc")
            If Not IsNumeric(IO.Path.GetFileName(dir)) Then Continue For
            Try
                Dim args() As String = IO.File.ReadAllText(dir & "/cmdline").Split(ChrW(0))
                Dim i As Integer = 1
                While i < args.Length - 1 AndAlso args(i).StartsWith("-")
                    i += 1
                End While
                If i < args.Length AndAlso String.Equals(IO.Path.GetFileName(args(i)), name & ".exe", StringComparison.OrdinalIgnoreCase) Then n += 1
            Catch
            End Try
        Next
        Return n
    End Function
End Module
