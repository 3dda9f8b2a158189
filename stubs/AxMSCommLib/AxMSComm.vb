' Stand-in for the MSComm serial-port ActiveX control (MSCOMM32.OCX through its AxMSCommLib wrapper).
' Port N is the device file that the environment variable BVE_COMM<N> names (e.g. a socat pseudo-terminal).
Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports System.Threading
Imports System.Windows.Forms

Public Class AxMSComm
    Inherits Control
    Implements ISupportInitialize

    Private Const comEvReceive As Short = 2
    Private Shared ReadOnly _enc As Encoding = Encoding.GetEncoding(28591)
    Private ReadOnly _buf As New StringBuilder()
    Private _in As FileStream
    Private _out As FileStream
    Private _reader As Thread
    Private _commEvent As Short

    Public Event OnComm As EventHandler

    Public Property OcxState As AxHost.State
    Public Shadows Property RightToLeft As Boolean
    Public Property CommPort As Short = 1

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
    End Sub

    Public ReadOnly Property CommEvent As Short
        Get
            Return _commEvent
        End Get
    End Property

    Public Property PortOpen As Boolean
        Get
            Return _in IsNot Nothing
        End Get
        Set(ByVal value As Boolean)
            If value = PortOpen Then Return
            If value Then
                Dim path As String = Environment.GetEnvironmentVariable("BVE_COMM" & CommPort)
                If path Is Nothing Then Throw New IOException("COM" & CommPort & ": BVE_COMM" & CommPort & " is not set")
                _in = New FileStream(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1)
                _out = New FileStream(path, FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)
                If Not IsHandleCreated Then CreateHandle()
                _reader = New Thread(AddressOf readLoop) With {.IsBackground = True}
                _reader.Start(_in)
            Else
                _reader.Abort()
                _in.Dispose()
                _out.Dispose()
                _in = Nothing
                _out = Nothing
                InBufferCount = 0
            End If
        End Set
    End Property

    Public Property InBufferCount As Short
        Get
            SyncLock _buf
                Return CShort(_buf.Length)
            End SyncLock
        End Get
        Set(ByVal value As Short)
            SyncLock _buf
                _buf.Length = 0
            End SyncLock
        End Set
    End Property

    Public ReadOnly Property Input As Object
        Get
            SyncLock _buf
                Dim s As String = _buf.ToString()
                _buf.Length = 0
                Return s
            End SyncLock
        End Get
    End Property

    Public WriteOnly Property Output As Object
        Set(ByVal value As Object)
            Dim b As Byte() = _enc.GetBytes(CStr(value))
            _out.Write(b, 0, b.Length)
            _out.Flush()
        End Set
    End Property

    Private Sub readLoop(ByVal stream As Object)
        Dim fs As FileStream = DirectCast(stream, FileStream)
        Dim b(255) As Byte
        Try
            Do
                Dim n As Integer = fs.Read(b, 0, b.Length)
                If n <= 0 OrElse fs IsNot _in Then Exit Do
                SyncLock _buf
                    _buf.Append(_enc.GetString(b, 0, n))
                End SyncLock
                ' In this stub, OnComm is raised with CommEvent set to receive after every chunk
                ' that is read, whatever the threshold. The MSComm control raises receive events
                ' only when RThreshold is above zero, and this stub has no such property.
                If IsHandleCreated Then BeginInvoke(New MethodInvoker(AddressOf raiseReceive))
            Loop
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is ObjectDisposedException
        End Try
    End Sub

    Private Sub raiseReceive()
        _commEvent = comEvReceive
        RaiseEvent OnComm(Me, EventArgs.Empty)
    End Sub
End Class
