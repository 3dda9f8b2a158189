' Stand-in for DirectX 7 for Visual Basic (DxVBLib): keeps state, reads no device.
' The enumeration lists the system mouse and keyboard, then one joystick whose six axes are
' read at each poll from the environment variable BVE_JOYSTICK_AXES ("x,y,z,rx,ry,rz").
Namespace DxVBLib

    Public Class DirectInput
        Friend Const JoystickGuid As String = "{6F1D2B62-D5A0-11CF-BFC7-444553540000}"
        Private Shared ReadOnly _devices As String(,) = { _
            {"System Mouse", "{6F1D2B60-D5A0-11CF-BFC7-444553540000}"}, _
            {"System Keyboard", "{6F1D2B61-D5A0-11CF-BFC7-444553540000}"}, _
            {"Joystick", JoystickGuid}}

        Public Function CreateDevice(ByVal guid As String) As DirectInputDevice
            For i As Integer = 0 To _devices.GetUpperBound(0)
                If String.Equals(_devices(i, 1), guid, StringComparison.OrdinalIgnoreCase) Then Return New DirectInputDevice(_devices(i, 1))
            Next
            Throw Fail(DIERR_DEVICENOTREG, "Device not registered: " & guid)
        End Function

        ''' <summary>
        ''' In this stub, type and flags are ignored: mouse, keyboard and joystick are always
        ''' listed, in that order, whether or not such devices exist.
        ''' </summary>
        Public Function GetDIEnumDevices(ByVal type As CONST_DIDEVICETYPE, ByVal flags As CONST_DIENUMDEVICESFLAGS) As DirectInputEnumDevices
            Dim list As New List(Of DirectInputDeviceInstance)
            For i As Integer = 0 To _devices.GetUpperBound(0)
                list.Add(New DirectInputDeviceInstance(_devices(i, 0), _devices(i, 1)))
            Next
            Return New DirectInputEnumDevices(list)
        End Function
    End Class

    ' Items are numbered from 1 to GetCount.
    Public Class DirectInputEnumDevices
        Private _items As List(Of DirectInputDeviceInstance)

        Friend Sub New(ByVal items As List(Of DirectInputDeviceInstance))
            _items = items
        End Sub

        Public Function GetCount() As Integer
            Return _items.Count
        End Function

        Public Function GetItem(ByVal index As Integer) As DirectInputDeviceInstance
            If index < 1 OrElse index > _items.Count Then Throw Fail(E_FAIL, "No device " & index)
            Return _items(index - 1)
        End Function
    End Class

    Public Class DirectInputDeviceInstance
        Private _name, _guid As String

        Friend Sub New(ByVal name As String, ByVal guid As String)
            _name = name
            _guid = guid
        End Sub

        Public Function GetInstanceName() As String
            Return _name
        End Function

        Public Function GetGuidInstance() As String
            Return _guid
        End Function
    End Class

    Public Class DirectInputDevice
        Private _guid As String
        Private _format As CONST_DICOMMONDATAFORMATS
        Private _hwnd As Integer
        Private _level As CONST_DISCLFLAGS
        Private _acquired As Boolean

        Friend Sub New(ByVal guid As String)
            _guid = guid
        End Sub

        Public Sub SetCommonDataFormat(ByVal format As CONST_DICOMMONDATAFORMATS)
            _format = format
        End Sub

        Public Sub SetCooperativeLevel(ByVal hwnd As Integer, ByVal flags As CONST_DISCLFLAGS)
            _hwnd = hwnd
            _level = flags
        End Sub

        Public Sub Acquire()
            _acquired = True
        End Sub

        Public Sub Unacquire()
            _acquired = False
        End Sub

        Public Sub Poll()
        End Sub

        ' Axes rest at the centre (32767) where the setting gives no number.
        Public Sub GetDeviceStateJoystick(ByRef state As DIJOYSTATE)
            ' An unacquired device fails here with E_FAIL, where DirectInput reports
            ' DIERR_NOTACQUIRED.
            If Not _acquired Then Throw Fail(E_FAIL, "Device not acquired.")
            Dim v() As Integer = {32767, 32767, 32767, 32767, 32767, 32767}
            Dim s As String = Environment.GetEnvironmentVariable("BVE_JOYSTICK_AXES")
            If s IsNot Nothing AndAlso _guid = DirectInput.JoystickGuid Then
                Dim parts() As String = s.Split(","c)
                For i As Integer = 0 To Math.Min(parts.Length, 6) - 1
                    Dim n As Integer
                    If Integer.TryParse(parts(i).Trim(), n) Then v(i) = n
                Next
            End If
            ' Only the six axes are written. Any other member of state keeps whatever the caller
            ' left in it.
            state.x = v(0)
            state.y = v(1)
            state.z = v(2)
            state.rx = v(3)
            state.ry = v(4)
            state.rz = v(5)
        End Sub
    End Class

End Namespace
