Option Explicit On
Imports System.Runtime.InteropServices
Public Class Joystick

    ''' <summary>
    ''' Reads each saved setting from StateInfo, passing a fallback as the second argument of
    ''' GetValue. Boolean settings are stored as integers by btnOk_Click, so they are read back by
    ''' testing for a non-zero value.
    ''' </summary>
    Sub New()
        MyBase.New()

        'Windows フォーム デザイナでの Visual Basic Form Designer サポートに必要です。
        InitializeComponent()
        ' Defaults: no controller, single-handle mode, reverser axis off.
        StateInfo.Open()
        joystickGuid = CStr(StateInfo.GetValue("JoystickGuid", ""))
        ' A handleType of 1 selects the single combined axis, and 0 selects separate power and
        ' brake axes.
        handleType = CInt(StateInfo.GetValue("HandleAxisType", 1))
        reverserEnable = (StateInfo.GetValue("ReverserAxisEnabled", 0) <> 0)
        power.Axis = CType(StateInfo.GetValue("PowerAxis", Axises.Y), Axises)
        power.Reverse = (StateInfo.GetValue("PowerAxisReverse", 0) <> 0)
        brake.Axis = CType(StateInfo.GetValue("BrakeAxis", Axises.X), Axises)
        brake.Reverse = (StateInfo.GetValue("BrakeAxisReverse", 0) <> 0)

        oneHandle.Axis = CType(StateInfo.GetValue("OneAxis", Axises.Y), Axises)
        oneHandle.Reverse = (StateInfo.GetValue("OneAxisReverse", 0) <> 0)

        reverser.Axis = CType(StateInfo.GetValue("ReverserAxis", Axises.Z), Axises)
        reverser.Reverse = (StateInfo.GetValue("ReverserAxisReverse", 0) <> 0)
        StateInfo.Close()
    End Sub

    ''' <summary>
    ''' Set by CreateDirectInput. StartDevice and Joystick_Load both depend on it.
    ''' </summary>
    Dim di As DxVBLib.DirectInput
    Dim joyDevice As DxVBLib.DirectInputDevice
    ''' <summary>
    ''' Filled by each UpdateNotches call and read by getPos, so getPos reports only the latest
    ''' poll.
    ''' </summary>
    Dim joyState As DxVBLib.DIJOYSTATE

    Dim EventHandle As Integer

    Dim joystickGuid As String
    Dim handleType As Integer
    Dim reverserEnable As Boolean
    ''' <summary>
    ''' Pairs the axis chosen for a handle with whether its reading is mirrored.
    ''' </summary>
    Structure AxisSetting
        Public Axis As Axises
        Public Reverse As Boolean
    End Structure

    Enum Axises
        X = 0
        Y = 1
        Z = 2
        Rx = 3
        Ry = 4
        Rz = 5
    End Enum

    Dim power As AxisSetting
    Dim brake As AxisSetting
    Dim oneHandle As AxisSetting
    Dim reverser As AxisSetting

    ''' <summary>
    ''' Kept from Joystick_Load so that btnOk_Click can map the list selection back to a device
    ''' GUID.
    ''' </summary>
    Dim devices As DxVBLib.DirectInputEnumDevices
    Dim winHandle As IntPtr

    ''' <summary>
    ''' Returns False when creation throws. That leaves di as Nothing, so DirectInputEnabled reports
    ''' False and StartDevice returns False.
    ''' </summary>
    Public Function CreateDirectInput() As Boolean
        Try
            'DirectInputオブジェクト作成
            di = CD3dForm.Dx7.DirectInputCreate()
        Catch
            'キャッチ。例外が発生したときの処理を書きます。
            Return False
        End Try

        Return True
    End Function

    Private MAXRANGE As Integer = 65535

    Public Sub UpdateNotches(ByVal mascon As CMascon)

        ' Without a device the notches are left unchanged.
        If joyDevice Is Nothing Then
            Exit Sub
        End If
        'ジョイスティックから値を取得
        joyDevice.Poll()
        joyDevice.GetDeviceStateJoystick(joyState)

        If handleType <> 0 Then
            'one axis
            Dim pos As Single = CSng(2 * getPos(oneHandle) / MAXRANGE - 1)
            If pos >= 0 Then
                'forward
                mascon.Power = CInt(pos * mascon.MaxPower)
                mascon.Brake = 0
            Else
                'backward
                mascon.Power = 0
                ' Brake uses MaxBrake + 1 steps, so full backward travel (pos -1) with MaxBrake 8
                ' gives 9.
                mascon.Brake = CInt(-pos * (mascon.MaxBrake + 1))
            End If
        Else
            ' Scales each axis separately. A full reading of 65535 gives MaxPower, or MaxBrake+1
            ' for brake. With 32768 and MaxPower 5, 163840/65535 is about 2.50004, which CInt
            ' rounds to 3.
            mascon.Power = CInt((getPos(power) * mascon.MaxPower) / MAXRANGE)
            mascon.Brake = CInt((getPos(brake) * (mascon.MaxBrake + 1)) / MAXRANGE)
        End If

        ' When this is off, mascon.Reverser is left as it was.
        If reverserEnable Then
            ' Gives three positions: 0 gives 1, 32767 gives 0 and 65535 gives -1.
            mascon.Reverser = 1 - CInt(2 * getPos(reverser) / MAXRANGE)
        End If

    End Sub

    Private Function getPos(ByVal profile As AxisSetting) As Integer
        Dim u As Integer
        ' An Axis value outside the six cases leaves u at 0.
        Select Case profile.Axis
            Case Axises.X
                u = joyState.x
            Case Axises.Y
                u = joyState.y
            Case Axises.Z
                u = joyState.z
            Case Axises.Rx
                u = joyState.rx
            Case Axises.Ry
                u = joyState.ry
            Case Axises.Rz
                u = joyState.rz
        End Select
        If profile.Reverse Then
            ' Inverting mirrors the value, so axis readings are taken to span 0..MAXRANGE.
            u = MAXRANGE - u
        End If
        Return u
    End Function

    Public Function createDevice() As Boolean
        'ジョイスティック作成
        If joyDevice IsNot Nothing Then joyDevice.Unacquire()
        joyDevice = Nothing
        Try
            ' If CreateDevice throws, joyDevice stays Nothing, and UpdateNotches then leaves the
            ' notches untouched.
            joyDevice = di.CreateDevice(joystickGuid)
        Catch err As COMException
            Return False
        End Try

        'デバイスの設定を行う(共通)
        joyDevice.SetCommonDataFormat(DxVBLib.CONST_DICOMMONDATAFORMATS.DIFORMAT_JOYSTICK)
        '排他制御を行う
        'バックグラウンド、非排他的に取得
        joyDevice.SetCooperativeLevel(winHandle.ToInt32, DxVBLib.CONST_DISCLFLAGS.DISCL_BACKGROUND Or DxVBLib.CONST_DISCLFLAGS.DISCL_NONEXCLUSIVE)
        'デバイスを動作状態にする

        joyDevice.Acquire()

        Return True
    End Function

    Public Function StartDevice(ByVal hwnd As IntPtr) As Boolean
        ' Without a DirectInput object no device can be created, so this reports failure straight
        ' away.
        If di Is Nothing Then
            Return False
        End If

        ' Must be set before createDevice, which passes it to SetCooperativeLevel.
        winHandle = hwnd

        Return createDevice()
    End Function

    Private Sub Joystick_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Requires CreateDirectInput to have succeeded before the form loads.
        devices = di.GetDIEnumDevices(CType(0, DxVBLib.CONST_DIDEVICETYPE), DxVBLib.CONST_DIENUMDEVICESFLAGS.DIEDFL_ALLDEVICES)
        ListBox1.Items.Clear()
        ' The first three enumerated devices are skipped, so list index = item index - 3; keep
        ' this offset in step with btnOk_Click.
        For i As Integer = 3 To devices.GetCount
            Dim item As DxVBLib.DirectInputDeviceInstance = devices.GetItem(i)
            ListBox1.Items.Add(item.GetInstanceName)
            If item.GetGuidInstance = joystickGuid Then
                ListBox1.SelectedIndex = i - 3
            End If
        Next

        ' The radio buttons follow the same handleType convention that btnOk_Click writes back.
        If handleType <> 0 Then
            radOne.Checked = True
        Else
            radTwo.Checked = True
        End If
        chkUseRev.Checked = reverserEnable

        ' Combo box items must be listed in Axises order, since the enum value is used directly as
        ' the index.
        cbxPower.SelectedIndex = power.Axis
        cbxBrake.SelectedIndex = brake.Axis
        cbxOne.SelectedIndex = oneHandle.Axis
        cbxRev.SelectedIndex = reverser.Axis

        chkPower.Checked = power.Reverse
        chkBrake.Checked = brake.Reverse
        chkOne.Checked = oneHandle.Reverse
        chkRev.Checked = reverser.Reverse

    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' handleType 0 means separate power and brake axes; any other value means one combined
        ' axis.
        handleType = CInt(IIf(radTwo.Checked, 0, 1))
        reverserEnable = chkUseRev.Checked

        ' Each SelectedIndex is cast straight to Axises, mirroring how Joystick_Load sets the
        ' combo boxes.
        power.Axis = CType(cbxPower.SelectedIndex, Axises)
        brake.Axis = CType(cbxBrake.SelectedIndex, Axises)
        oneHandle.Axis = CType(cbxOne.SelectedIndex, Axises)
        reverser.Axis = CType(cbxRev.SelectedIndex, Axises)

        power.Reverse = chkPower.Checked
        brake.Reverse = chkBrake.Checked
        oneHandle.Reverse = chkOne.Checked
        reverser.Reverse = chkRev.Checked

        ' With no list selection, the current GUID and device are kept.
        If ListBox1.SelectedIndex <> -1 Then
            ' Same offset of 3 as in Joystick_Load.
            joystickGuid = devices.GetItem(ListBox1.SelectedIndex + 3).GetGuidInstance
            ' Rebuilds the device so UpdateNotches reads the newly chosen controller.
            createDevice()
        End If

        ' When the settings cannot be opened for writing, the new values still apply in memory but
        ' are not saved.
        If StateInfo.OpenWritable() Then
            StateInfo.SetValue("JoystickGuid", joystickGuid)
            StateInfo.SetValue("HandleAxisType", handleType)
            ' In Visual Basic True converts to -1, so negating it stores 1. The constructor treats
            ' any non-zero value as True.
            StateInfo.SetValue("ReverserAxisEnabled", -CInt(reverserEnable))
            StateInfo.SetValue("PowerAxis", CInt(power.Axis))
            StateInfo.SetValue("PowerAxisReverse", -CInt(power.Reverse))
            StateInfo.SetValue("BrakeAxis", CInt(brake.Axis))
            StateInfo.SetValue("BrakeAxisReverse", -CInt(brake.Reverse))
            StateInfo.SetValue("OneAxis", CInt(oneHandle.Axis))
            StateInfo.SetValue("OneAxisReverse", -CInt(oneHandle.Reverse))
            StateInfo.SetValue("ReverserAxis", CInt(reverser.Axis))
            StateInfo.SetValue("ReverserAxisReverse", -CInt(reverser.Reverse))
            StateInfo.Close()
        End If

        Me.Close()

    End Sub

    Public ReadOnly Property DirectInputEnabled() As Boolean
        Get
            ' Reports whether CreateDirectInput succeeded.
            Return Not (di Is Nothing)
        End Get
    End Property

End Class
