Imports System.Runtime.InteropServices

''' <summary>
''' Host of a native ATS plug-in. Each export is bound by name through GetProcAddress; calls made
''' while no plug-in is loaded do nothing.
''' </summary>
Public Class CAtsAgent
    ''' <summary>
    ''' IsSupportedVersion tests GetPluginVersion for equality with this value, so any other value,
    ''' higher or lower, counts as unsupported.
    ''' </summary>
    Private Const ATS_VERSION As Integer = &H20000

    ''' <summary>
    ''' These structures cross into native code by value with sequential layout. Their field order
    ''' and types must match what the plug-in expects, so reordering or retyping a field changes
    ''' what the plug-in reads.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> Public Structure ATS_VEHICLESPEC
        Public BrakeNotches As Integer
        Public PowerNotches As Integer
        Public AtsNotch As Integer
        Public B67Notch As Integer
        Public Cars As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential)> Public Structure ATS_VEHICLESTATE
        Public Location As Double
        Public Speed As Single
        Public Time As Integer
        Public BcPressure As Single
        Public MrPressure As Single
        Public ErPressure As Single
        Public BpPressure As Single
        Public SapPressure As Single
    End Structure

    <StructLayout(LayoutKind.Sequential)> Public Structure ATS_HANDLES
        Public Brake As Integer
        Public Power As Integer
        Public Reverser As Integer
        Public ConstSpeed As Integer
    End Structure

    Public Enum ATS_CONSTANTSPEED
        [CONTINUE] = 0
        DISABLE = 1
    End Enum

    <StructLayout(LayoutKind.Sequential)> Public Structure ATS_BEACONDATA
        Public Type As Integer
        Public Signal As Integer
        Public Distance As Single
        Public OptionalValue As Integer
    End Structure

    ''' <summary>
    ''' The path is marshalled as an ANSI string, as LoadLibraryA requires.
    ''' </summary>
    <DllImport("kernel32", EntryPoint:="LoadLibraryA", CharSet:=CharSet.Ansi, ExactSpelling:=True)>
    Private Shared Function LoadLibrary(ByVal lpFileName As String) As IntPtr
    End Function
    <DllImport("kernel32", CharSet:=CharSet.Ansi, ExactSpelling:=True)>
    Private Shared Function GetProcAddress(ByVal hModule As IntPtr, ByVal lpProcName As String) As IntPtr
    End Function
    <DllImport("kernel32", ExactSpelling:=True)>
    Private Shared Function FreeLibrary(ByVal hModule As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Each delegate must match its export's stdcall signature exactly. A mismatch in arguments or
    ''' return type breaks the call at run time.
    ''' </summary>
    <UnmanagedFunctionPointer(CallingConvention.StdCall)> Private Delegate Sub VoidProc()
    <UnmanagedFunctionPointer(CallingConvention.StdCall)> Private Delegate Sub IntProc(ByVal value As Integer)
    <UnmanagedFunctionPointer(CallingConvention.StdCall)> Private Delegate Function VersionProc() As Integer
    <UnmanagedFunctionPointer(CallingConvention.StdCall)> Private Delegate Sub SpecProc(ByVal spec As ATS_VEHICLESPEC)
    <UnmanagedFunctionPointer(CallingConvention.StdCall)> Private Delegate Function ElapseProc(ByVal state As ATS_VEHICLESTATE, ByVal panel As IntPtr, ByVal sound As IntPtr) As ATS_HANDLES
    <UnmanagedFunctionPointer(CallingConvention.StdCall)> Private Delegate Sub BeaconProc(ByVal data As ATS_BEACONDATA)

    ''' <summary>
    ''' IntPtr.Zero means that no plug-in is loaded, and HasLoaded tests for it.
    ''' </summary>
    Private _hModule As IntPtr = IntPtr.Zero
    Private _version As Integer
    Private _load, _dispose, _doorOpen, _doorClose As VoidProc
    Private _initialize, _setPower, _setBrake, _setReverser, _keyDown, _keyUp, _hornBlow, _setSignal As IntProc
    Private _getVersion As VersionProc
    Private _setVehicleSpec As SpecProc
    Private _elapse As ElapseProc
    Private _setBeaconData As BeaconProc

    ''' <summary>
    ''' GetProcAddress returns IntPtr.Zero for a missing export, and GetDelegateForFunctionPointer
    ''' then throws ArgumentNullException, which Load catches.
    ''' </summary>
    Private Function bind(Of T)(ByVal name As String) As T
        Return Marshal.GetDelegateForFunctionPointer(Of T)(GetProcAddress(_hModule, name))
    End Function

    ''' <summary>
    ''' Returns False when the library cannot be loaded or lacks an export. A plug-in loaded
    ''' before is released first.
    ''' </summary>
    Public Function Load(ByVal path As String) As Boolean
        ' The earlier plug-in is disposed and freed before _hModule is overwritten; otherwise its
        ' handle would be lost.
        unload()
        _hModule = LoadLibrary(path)
        If _hModule = IntPtr.Zero Then Return False
        ' All sixteen exports are required, and the first missing one aborts the load.
        Try
            _load = bind(Of VoidProc)("Load")
            _dispose = bind(Of VoidProc)("Dispose")
            _getVersion = bind(Of VersionProc)("GetPluginVersion")
            _setVehicleSpec = bind(Of SpecProc)("SetVehicleSpec")
            _initialize = bind(Of IntProc)("Initialize")
            _elapse = bind(Of ElapseProc)("Elapse")
            _setPower = bind(Of IntProc)("SetPower")
            _setBrake = bind(Of IntProc)("SetBrake")
            _setReverser = bind(Of IntProc)("SetReverser")
            _keyDown = bind(Of IntProc)("KeyDown")
            _keyUp = bind(Of IntProc)("KeyUp")
            _hornBlow = bind(Of IntProc)("HornBlow")
            _doorOpen = bind(Of VoidProc)("DoorOpen")
            _doorClose = bind(Of VoidProc)("DoorClose")
            _setSignal = bind(Of IntProc)("SetSignal")
            _setBeaconData = bind(Of BeaconProc)("SetBeaconData")
        Catch e As ArgumentNullException
            ' The module is freed and the handle reset, so HasLoaded stays False after a failed
            ' bind.
            FreeLibrary(_hModule)
            _hModule = IntPtr.Zero
            Return False
        End Try
        ' The plug-in's Load runs before GetPluginVersion. True is returned even for an
        ' unsupported version, so callers must check IsSupportedVersion themselves.
        _load()
        _version = _getVersion()
        Return True
    End Function

    Private Sub unload()
        If _hModule = IntPtr.Zero Then Return
        ' Dispose is called while the module is still mapped, before FreeLibrary unmaps its code.
        _dispose()
        FreeLibrary(_hModule)
        _hModule = IntPtr.Zero
    End Sub

    Public ReadOnly Property HasLoaded() As Boolean
        Get
            Return _hModule <> IntPtr.Zero
        End Get
    End Property

    Public ReadOnly Property IsSupportedVersion() As Boolean
        Get
            Return _version = ATS_VERSION
        End Get
    End Property

    Public Sub SetRsPorperty(ByVal spec As ATS_VEHICLESPEC)
        If HasLoaded Then _setVehicleSpec(spec)
    End Sub

    Public Sub Initialize(ByVal mode As Integer)
        If HasLoaded Then _initialize(mode)
    End Sub

    ''' <summary>
    ''' The plug-in writes panel and sound in place; both stay pinned for the call.
    ''' </summary>
    Public Function Elapse(ByVal state As ATS_VEHICLESTATE, ByVal panel As Integer(), ByVal sound As Integer()) As ATS_HANDLES
        ' The plug-in gets bare pointers without lengths, so each array must be at least as long
        ' as the plug-in writes into it.
        Dim hPanel As GCHandle = GCHandle.Alloc(panel, GCHandleType.Pinned)
        Dim hSound As GCHandle = GCHandle.Alloc(sound, GCHandleType.Pinned)
        Try
            Return _elapse(state, hPanel.AddrOfPinnedObject, hSound.AddrOfPinnedObject)
        Finally
            ' The handles are freed in Finally, so the arrays are unpinned even when the native
            ' call throws.
            hSound.Free()
            hPanel.Free()
        End Try
    End Function

    Public Sub MasconChanged(ByVal notch As Integer)
        If HasLoaded Then _setPower(notch)
    End Sub

    Public Sub BrakeChanged(ByVal notch As Integer)
        If HasLoaded Then _setBrake(notch)
    End Sub

    Public Sub ReverserChanged(ByVal pos As Integer)
        If HasLoaded Then _setReverser(pos)
    End Sub

    Public Sub KeyDown(ByVal key As Integer)
        If HasLoaded Then _keyDown(key)
    End Sub

    Public Sub KeyUp(ByVal key As Integer)
        If HasLoaded Then _keyUp(key)
    End Sub

    Public Sub HornBlow(ByVal horn As Integer)
        If HasLoaded Then _hornBlow(horn)
    End Sub

    Public Sub DoorOpened()
        If HasLoaded Then _doorOpen()
    End Sub

    Public Sub DoorClosed()
        If HasLoaded Then _doorClose()
    End Sub

    Public Sub SignalChanged(ByVal aspect As Integer)
        If HasLoaded Then _setSignal(aspect)
    End Sub

    ''' <summary>
    ''' Beacon data goes to the plug-in only through this call; ATS_BEACONDATA holds Distance as a
    ''' Single.
    ''' </summary>
    Public Sub TrPassed(ByVal data As ATS_BEACONDATA)
        If HasLoaded Then _setBeaconData(data)
    End Sub
End Class
