Imports System.Diagnostics
Imports System.Reflection

''' <summary>
''' The program finds its data files beside its executable (Application.StartupPath, taken from the
''' process's first argument), so a test that runs the program's forms re-runs itself in a child
''' process started from this test assembly's folder, where the build copies those files.
''' </summary>
Public Module ChildProcess
    Private Const CHILD_VARIABLE As String = "BVE_TEST_CHILD"

    ' The X server resets itself whenever its last client leaves, and the reset drops a connection
    ' that is still being set up. The programs the tests start come and go one at a time, and each
    ' connects twice as it starts, so on a busy machine a start could lose its connection to the
    ' reset that the one before caused. The test process keeps one connection open all along.
    <Runtime.InteropServices.DllImport("libX11.so.6")>
    Private Function XOpenDisplay(ByVal name As IntPtr) As IntPtr
    End Function

    Private _display As IntPtr

    Public Sub KeepDisplayOpen()
        If _display = IntPtr.Zero Then _display = XOpenDisplay(IntPtr.Zero)
    End Sub

    ''' <summary>In the test process: runs the calling test in a child and returns True. In the child: returns False.</summary>
    Public Function Spawn(Optional ByVal timeoutSeconds As Integer = 90) As Boolean
        If Environment.GetEnvironmentVariable(CHILD_VARIABLE) = "1" Then Return False
        KeepDisplayOpen()
        Dim caller As MethodBase = New StackFrame(1).GetMethod()
        Dim info As New ProcessStartInfo("mono", """" & GetType(ChildProcess).Assembly.Location & """ " & caller.DeclaringType.FullName & " " & caller.Name)
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        info.RedirectStandardError = True
        info.EnvironmentVariables(CHILD_VARIABLE) = "1"
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        ' A home of its own keeps the child's settings (the registry) apart from the user's and other tests'.
        info.EnvironmentVariables("HOME") = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "bvetest" & Guid.NewGuid().ToString("N"))).FullName
        Using p As Process = Process.Start(info)
            Dim output As Threading.Tasks.Task(Of String) = p.StandardOutput.ReadToEndAsync()
            Dim errors As Threading.Tasks.Task(Of String) = p.StandardError.ReadToEndAsync()
            If Not p.WaitForExit(timeoutSeconds * 1000) Then
                p.Kill()
                Throw New TimeoutException(caller.Name & " did not end within " & timeoutSeconds & " s")
            End If
            If p.ExitCode <> 0 Then Throw New Exception(caller.Name & " failed in the child process:" & vbLf & output.Result & errors.Result)
        End Using
        Return True
    End Function

    <STAThread()>
    Public Function Main(ByVal args() As String) As Integer
        Try
            Dim t As Type = GetType(ChildProcess).Assembly.GetType(args(0))
            t.GetMethod(args(1)).Invoke(Activator.CreateInstance(t), Nothing)
            Return 0
        Catch ex As TargetInvocationException
            Console.WriteLine(ex.InnerException.ToString())
            Return 1
        End Try
    End Function
End Module
