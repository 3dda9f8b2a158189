''' <summary>
''' Holds every cab sound in _col, indexed by ESound. A Nothing slot means that sound is not
''' configured, and each player method skips it. _col itself is Nothing until LoadFromFile runs,
''' and again after Clear; only Suspend and Restore allow for that.
''' </summary>
Public Class CCabSounds

    ' インデックス //
    Private Const SWITCHCOUNT As Integer = 8
    ''' <summary>
    ''' The widths of the blocks in ESound follow these constants. Switch at 16 plus SWITCHCOUNT 8
    ''' ends at 23, just before Motor at 24. Motor plus MOTORCOUNT 16 ends at 39, just before Ats at
    ''' 40.
    ''' </summary>
    Private Const MOTORCOUNT As Integer = 16
    ''' <summary>
    ''' ROLLCOUNT bounds both the Rolling block (slots 0-7) and the Flange block (slots 8-15),
    ''' because setRuns serves both.
    ''' </summary>
    Private Const ROLLCOUNT As Integer = 8
    ''' <summary>
    ''' Ats at 40 plus 256 slots ends at 295, just before BrakeRel at 296. Changing a width means
    ''' shifting every enum value after it.
    ''' </summary>
    Private Const ATSCOUNT As Integer = 256
    Private _col() As CDsWave

    ''' <summary>
    ''' This latch lets EmgBrake play its sound only once until EmgBrakeRel clears it. Loading a new
    ''' emergency sound and Clear also reset it.
    ''' </summary>
    Private _emgPlayed As Boolean
    ''' <summary>
    ''' This prefix is joined directly to each file name from the list, so it has to end with a path
    ''' separator. LoadFromFile fills it from the list's own folder when it is empty.
    ''' </summary>
    Private _directory As String

#Region "Properties"

    ''' <summary>
    ''' Bell, StationAnnounce and Conductor use slots 331-333, which no section of LoadFromFile
    ''' fills, so these setters are the only way to give them a sound. The ReDim in LoadFromFile
    ''' drops anything set before it runs.
    ''' </summary>
    Public Property [Bell]() As CDsWave
        Get
            Return _col(ESound.Bell)
        End Get
        Set(ByVal Value As CDsWave)
            _col(ESound.Bell) = Value
        End Set
    End Property

    Public Property [StationAnnounce]() As CDsWave
        Get
            Return _col(ESound.Station)
        End Get
        Set(ByVal Value As CDsWave)
            _col(ESound.Station) = Value
        End Set
    End Property

    Public Property [Conductor]() As CDsWave
        Get
            Return _col(ESound.Conductor)
        End Get
        Set(ByVal Value As CDsWave)
            _col(ESound.Conductor) = Value
        End Set
    End Property


    ''' <summary>
    ''' Set this before LoadFromFile to take wave files from another folder. An empty value makes
    ''' LoadFromFile use the list file's folder instead.
    ''' </summary>
    Public Property [SearchDirectory]() As String
        Get
            Return _directory
        End Get
        Set(ByVal value As String)
            _directory = value
        End Set
    End Property

    ''' <summary>
    ''' The door sounds are handed to callers to play. Each is returned as Object and is Nothing
    ''' when the list gave no such key.
    ''' </summary>
    Public ReadOnly Property LeftDoorOpen() As Object
        Get
            Return _col(ESound.DoorOpenLeft)
        End Get
    End Property

    Public ReadOnly Property RightDoorOpen() As Object
        Get
            Return _col(ESound.DoorOpenRight)
        End Get
    End Property

    Public ReadOnly Property LeftDoorClose() As Object
        Get
            Return _col(ESound.DoorCloseLeft)
        End Get
    End Property

    Public ReadOnly Property RightDoorClose() As Object
        Get
            Return _col(ESound.DoorCloseRight)
        End Get
    End Property


    ''' <summary>
    ''' These are the slot numbers in _col. Rolling, Flange and Switch each start a block of 8,
    ''' Motor a block of 16 and Ats a block of 256, each addressed as base plus index. Single sounds
    ''' follow from 296 to 333, and Conductor, the last, sets the array's upper bound.
    ''' </summary>
    Public Enum ESound As Integer

        Rolling = 0
        Flange = 8
        Switch = 16

        Motor = 24
        Ats = 40

        ' brake handle
        BrakeRel = 296
        BrakeApp = 297
        BrakeMax = 298
        BrakeMin = 299
        PowerMax = 300
        PowerMin = 301
        PowerUp = 302
        PowerDown = 303
        RevOn = 304
        RevOff = 305

        ' compressor
        CompAttack = 306
        CompLooping = 307
        CompRelease = 308

        ' door
        DoorOpenLeft = 309
        DoorOpenRight = 310
        DoorCloseLeft = 311
        DoorCloseRight = 312

        'brake handle (continue)
        BcRelHigh = 313 'b-release-high
        BcRel = 314 'b-release
        BcRelFull = 315 'b-release-full
        EmgBrake = 316
        BpDecomp = 317

        ' horn
        Horn1 = 318
        Horn2 = 319
        MusicHorn = 320

        ' buzzer
        BuzCorrect = 321
        BuzDepart = 322

        ' suspension
        SusLeft = 323
        SusRight = 324

        ' breaker
        BreakerOn = 325
        BreakerOff = 326

        ' pilot lamp
        PlOn = 327
        PlOff = 328

        ' others
        Noise = 329
        Shue = 330

        ' optional
        Bell = 331
        Station = 332
        Conductor = 333

    End Enum

#End Region

#Region "Buttons"

    Public Sub PilotLampOn()
        If _col(ESound.PlOn) IsNot Nothing Then _col(ESound.PlOn).PlayNew()
    End Sub

    Public Sub PilotLampOff()
        If _col(ESound.PlOff) IsNot Nothing Then _col(ESound.PlOff).PlayNew()
    End Sub


    Public Sub BreakerOn()
        If _col(ESound.BreakerOn) IsNot Nothing Then _col(ESound.BreakerOn).PlayNew()
    End Sub

    Public Sub BreakerOff()
        If _col(ESound.BreakerOff) IsNot Nothing Then _col(ESound.BreakerOff).PlayNew()
    End Sub


    ''' <summary>
    ''' The suspension sounds are returned for the caller to play and are Nothing when the list has
    ''' no suspension entry.
    ''' </summary>
    Public ReadOnly Property [AirSusLeft]() As CDsWave
        Get
            Return _col(ESound.SusLeft)
        End Get
    End Property

    Public ReadOnly Property [AirSusRight]() As CDsWave
        Get
            Return _col(ESound.SusRight)
        End Get
    End Property

#End Region

#Region "Others"

    ''' <summary>
    ''' DecompStart and DecompStop share the BpDecomp slot: one starts a fresh playback, the other
    ''' stops it.
    ''' </summary>
    Public Sub DecompStart()
        If _col(ESound.BpDecomp) IsNot Nothing Then _col(ESound.BpDecomp).PlayNew()
    End Sub

    Public Sub DecompStop()
        If _col(ESound.BpDecomp) IsNot Nothing Then _col(ESound.BpDecomp).StopA()
    End Sub

    ' brake handle //
    Public Sub BrakeChangeed(ByVal def As Integer, ByVal lim As Boolean)
        ' The sign of def picks the direction: zero or more is towards application, negative is
        ' towards release. lim then picks the end-stop sound. For example, def 1 with lim False
        ' plays BrakeApp, and def -1 with lim True plays BrakeMin.
        If def >= 0 Then
            If lim Then
                ' max //
                If _col(ESound.BrakeMax) IsNot Nothing Then _col(ESound.BrakeMax).PlayNew()
            Else
                ' apply //
                If _col(ESound.BrakeApp) IsNot Nothing Then _col(ESound.BrakeApp).PlayNew()
            End If
        Else
            If lim Then
                ' min //
                If _col(ESound.BrakeMin) IsNot Nothing Then _col(ESound.BrakeMin).PlayNew()
            Else
                ' release //
                If _col(ESound.BrakeRel) IsNot Nothing Then _col(ESound.BrakeRel).PlayNew()
            End If
        End If
    End Sub

    ' power handle //
    Public Sub PowerChangeed(ByVal def As Integer, ByVal lim As Boolean)
        ' This uses the same split as BrakeChangeed. A def of 0 or more plays PowerMax with lim
        ' and PowerUp without it; a negative def plays PowerMin or PowerDown.
        If def >= 0 Then
            If lim Then
                ' max //
                If _col(ESound.PowerMax) IsNot Nothing Then _col(ESound.PowerMax).PlayNew()
            Else
                ' up //
                If _col(ESound.PowerUp) IsNot Nothing Then _col(ESound.PowerUp).PlayNew()
            End If
        Else
            If lim Then
                ' min //
                If _col(ESound.PowerMin) IsNot Nothing Then _col(ESound.PowerMin).PlayNew()
            Else
                ' down //
                If _col(ESound.PowerDown) IsNot Nothing Then _col(ESound.PowerDown).PlayNew()
            End If
        End If
    End Sub

    ' reverser //
    Public Sub ReverserChanged(ByVal pos As Integer)
        ' Any nonzero position, such as 1 or -1, counts as on; only 0 plays RevOff.
        If pos <> 0 Then
            ' on //
            If _col(ESound.RevOn) IsNot Nothing Then _col(ESound.RevOn).PlayNew()
        Else
            ' off //
            If _col(ESound.RevOff) IsNot Nothing Then _col(ESound.RevOff).PlayNew()
        End If
    End Sub

    Public Sub SetShoe(ByVal vol As Single, ByVal freq As Integer)
        ' The shoe sound runs as a loop whose volume comes from vol through ToDb and whose
        ' frequency is freq. The optional second argument is left out.
        If _col(ESound.Shue) IsNot Nothing Then _col(ESound.Shue).PlayLoopingNew(CDsWave.ToDb(vol), , freq)
    End Sub

    Public Sub BrakeReleaseHigh()
        If _col(ESound.BcRelHigh) IsNot Nothing Then _col(ESound.BcRelHigh).PlayNew()
    End Sub

    Public Sub BrakeRelease()
        If _col(ESound.BcRel) IsNot Nothing Then _col(ESound.BcRel).PlayNew()
    End Sub

    Public Sub BrakeReleaseFull()
        If _col(ESound.BcRelFull) IsNot Nothing Then _col(ESound.BcRelFull).PlayNew()
    End Sub

    ''' <summary>
    ''' Applying the brake cuts off the full-release sound if it is playing and starts no sound of
    ''' its own.
    ''' </summary>
    Public Sub BrakeApply()
        If _col(ESound.BcRelFull) IsNot Nothing Then _col(ESound.BcRelFull).StopA()
    End Sub

    Public Sub EmgBrake()
        ' This returns when there is no sound or the latch is set, so repeated calls during one
        ' emergency play the sound once. EmgBrakeRel reopens the latch.
        If _col(ESound.EmgBrake) Is Nothing Or _emgPlayed Then Return
        _col(ESound.EmgBrake).PlayNew()
        _emgPlayed = True
    End Sub

    Public Sub EmgBrakeRel()
        _emgPlayed = False
    End Sub

    ''' <summary>
    ''' index 0-255 addresses the Ats block, slots 40 to 295. ctrl is both an input and a reply: 1
    ''' plays the sound once and is changed to 2, so a caller that passes it back does not retrigger
    ''' it. A ctrl of 0 or less starts a loop, with ctrl as the first PlayLoopingNew argument; 2 or
    ''' more does nothing.
    ''' </summary>
    Public Sub AtsSound(ByVal index As Integer, ByRef ctrl As Integer)
        If _col(ESound.Ats + index) Is Nothing Then Return
        With _col(ESound.Ats + index)
            Select Case ctrl
                Case 1
                    .PlayNew()
                    ctrl = 2
                Case Is <= 0
                    .PlayLoopingNew(ctrl)
            End Select
        End With
    End Sub

    ' comp //
    Public Sub CompStarting()
        ' This hands over from the attack to the loop by stopping the attack before the loop
        ' starts. CompStart, CompStarting and CompStop thus give attack, loop and release in turn.
        If _col(ESound.CompAttack) IsNot Nothing Then _col(ESound.CompAttack).StopA()
        If _col(ESound.CompLooping) IsNot Nothing Then _col(ESound.CompLooping).PlayLoopingNew()
    End Sub

    Public Sub CompStart()
        If _col(ESound.CompAttack) IsNot Nothing Then _col(ESound.CompAttack).PlayNew()
    End Sub

    Public Sub CompStop()
        If _col(ESound.CompAttack) IsNot Nothing Then _col(ESound.CompAttack).StopA()
        If _col(ESound.CompLooping) IsNot Nothing Then _col(ESound.CompLooping).StopA()
        If _col(ESound.CompRelease) IsNot Nothing Then _col(ESound.CompRelease).PlayNew()
    End Sub

    ''' <summary>
    ''' Unlike CompStop, this silences all three compressor sounds without playing the release.
    ''' </summary>
    Public Sub CompInit()
        If _col(ESound.CompAttack) IsNot Nothing Then _col(ESound.CompAttack).StopA()
        If _col(ESound.CompLooping) IsNot Nothing Then _col(ESound.CompLooping).StopA()
        If _col(ESound.CompRelease) IsNot Nothing Then _col(ESound.CompRelease).StopA()
    End Sub

    ' horn //
    Public Sub PrimaryHorn()
        If _col(ESound.Horn1) IsNot Nothing Then _col(ESound.Horn1).PlayNew()
    End Sub

    Public Sub SecondaryHorn()
        If _col(ESound.Horn2) IsNot Nothing Then _col(ESound.Horn2).PlayNew()
    End Sub

    Public Sub MusicHorn()
        If _col(ESound.MusicHorn) IsNot Nothing Then
            With _col(ESound.MusicHorn)
                ' WasPlaying makes each call a toggle: a playing music horn is stopped, and a
                ' silent one starts looping.
                If .WasPlaying Then
                    .StopA()
                Else
                    .PlayLoopingNew()
                End If
            End With
        End If
    End Sub

    Public Sub CorrectingBuzzer()
        If _col(ESound.BuzCorrect) IsNot Nothing Then _col(ESound.BuzCorrect).PlayNew()
    End Sub

    Public Sub DepartingBuzzer()
        If _col(ESound.BuzDepart) IsNot Nothing Then _col(ESound.BuzDepart).PlayNew()
    End Sub

#End Region

    ''' <summary>
    ''' This stops a music horn left on and starts the background noise loop, where those sounds
    ''' exist.
    ''' </summary>
    Public Sub Initialize()
        If _col(ESound.MusicHorn) IsNot Nothing Then _col(ESound.MusicHorn).StopA()
        If _col(ESound.Noise) IsNot Nothing Then _col(ESound.Noise).PlayLoopingNew()
    End Sub

    ' 操作・管理 //
    ' 中断・再開 //
    Public Sub Suspend()
        ' Suspend and Restore work as a pair over every filled slot. The Nothing check lets them
        ' run before any load or after Clear.
        If _col Is Nothing Then Return
        Dim w As CDsWave

        For Each w In _col
            If w IsNot Nothing Then
                w.Suspend()
            End If
        Next
    End Sub

    Public Sub Restore()
        If _col Is Nothing Then Return
        Dim w As CDsWave

        For Each w In _col
            ' Each wave that reports WasPlaying is started again with PlayLooping; the others stay
            ' quiet.
            If w IsNot Nothing AndAlso w.WasPlaying Then
                w.PlayLooping()
            End If
        Next
    End Sub

#Region "Start Loop"

    ''' <summary>
    ''' Rolling uses freqRate for both volume and pitch. setRuns caps the volume part at 1 but not
    ''' the pitch, so freqRate 1.5 gives full volume at frequency 33075.
    ''' </summary>
    Public Sub SetRoll(ByVal freqRate As Single, ByVal fade As Single, ByVal index1 As Integer, ByVal index2 As Integer)
        setRuns(ESound.Rolling, freqRate, freqRate, fade, index1, index2)
    End Sub

    Public Sub SetFlange(ByVal volRate As Single, ByVal fade As Single, ByVal index1 As Integer, ByVal index2 As Integer)
        ' Flange passes 0 as freqRate, so setRuns gives each flange slot Frequency 0, and only
        ' volRate and fade vary.
        setRuns(ESound.Flange, volRate, 0, fade, index1, index2)
    End Sub

    ''' <summary>
    ''' This sets the level and pitch of the switch slots without starting them; PlaySwitch starts
    ''' the one at index. The slot at index gets ToDb(freqRate) with no cap at 1, and the others get
    ''' -10000, the level this class uses to mute a slot.
    ''' </summary>
    Public Sub SetSwitch(ByVal freqRate As Single, ByVal index As Integer)
        Dim i As Integer
        For i = 0 To SWITCHCOUNT - 1
            If _col(ESound.Switch + i) IsNot Nothing Then
                With _col(ESound.Switch + i)
                    If i = index Then
                        .Volume = CDsWave.ToDb(freqRate)
                    Else
                        .Volume = -10000
                    End If
                    ' Pitch scales from 22050; for example, freqRate 1.2 gives 26460.
                    .Frequency = CInt(22050 * freqRate)
                End With
            End If
        Next
    End Sub

    Public Sub PlaySwitch(ByVal index As Integer)
        Dim i As Integer
        For i = 0 To SWITCHCOUNT - 1
            ' Only the slot equal to index is played, so an index outside 0-7 plays nothing.
            If i = index And _col(ESound.Switch + i) IsNot Nothing Then
                _col(ESound.Switch + i).Play()
            End If
        Next
    End Sub

    ''' <summary>
    ''' This crossfades between two loops in a block of ROLLCOUNT slots starting at base. index2
    ''' gets sqrt(fade) and index1 gets sqrt(1 - fade) of volRate, so the summed power stays at
    ''' volRate squared. With fade 0.25 and volRate 0.8, index2 gets 0.4 and index1 about 0.69.
    ''' </summary>
    Private Sub setRuns(ByVal base As Integer, ByVal volRate As Single, ByVal freqRate As Single, ByVal fade As Single, ByVal index1 As Integer, ByVal index2 As Integer)
        ' When both indices are the same, fade 1 gives that slot the full volRate, since the
        ' index2 branch is tested first.
        If index1 = index2 Then fade = 1
        volRate = Math.Min(volRate, 1)
        Dim i As Integer
        For i = 0 To ROLLCOUNT - 1
            If _col(base + i) IsNot Nothing Then
                With _col(base + i)
                    If i = index2 Then
                        .Volume = CDsWave.ToDb(CSng(Math.Sqrt(fade) * volRate))
                    ElseIf i = index1 Then
                        .Volume = CDsWave.ToDb(CSng(Math.Sqrt(1 - fade) * volRate))
                    Else
                        .Volume = -10000
                    End If
                    .Frequency = CInt(22050 * freqRate)
                    ' All filled slots loop, the muted ones included, so moving between them is
                    ' done by volume alone.
                    .PlayLooping()
                End With
            End If
        Next
    End Sub

    ''' <summary>
    ''' This sets the volume through ToDb and an absolute frequency, then loops; StopMotor stops the
    ''' same slot.
    ''' </summary>
    Public Sub PlayMotor(ByVal index As Integer, ByVal vol As Single, ByVal freq As Integer)
        ' index must be 0-15 to stay in the motor block.
        If _col(ESound.Motor + index) IsNot Nothing Then
            With _col(ESound.Motor + index)
                .Volume = CDsWave.ToDb(vol)
                .Frequency = freq
                .PlayLooping()
            End With
        End If
    End Sub

    Public Sub StopMotor(ByVal index As Integer)
        If _col(ESound.Motor + index) IsNot Nothing Then
            _col(ESound.Motor + index).StopA()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' This reads a sound list whose first line must be version 1.0, followed by section headers in
    ''' brackets and key lines naming files. Problems come back as BveException entries rather than
    ''' being raised, so an empty returned collection means each line was accepted.
    ''' </summary>
    Public Function LoadFromFile(ByVal filename As String) As BveExceptionCollection

        Dim exs As New BveExceptionCollection

        ' An empty SearchDirectory is replaced by the folder of filename plus a backslash; for
        ' example, sounds\cab.cfg gives sounds\. A nonempty one is kept across loads.
        If _directory.Length = 0 Then _directory = IO.Path.GetDirectoryName(filename) & "\"

        Dim s As String
        Dim x As String
        Dim rd As IO.StreamReader

        ' Sizes _col to slots 0-333 and drops every sound from an earlier load, so a list that is
        ' refused leaves no sounds.
        ReDim _col(ESound.Conductor)
        Try
            rd = New IO.StreamReader(filename)
        Catch ex As Exception
            exs.Add(New BveException(String.Empty, 0, _
                String.Format("{0}: {1}", ex.Message, filename)))
            Return exs
        End Try

        Dim l As Integer

        ' ReadLine gives Nothing on an empty file. If turns that into an empty string, which then
        ' fails the version check below.
        s = Parse.Parse.InStatment(If(rd.ReadLine, "")).ToLower
        ' The cleaned, lowercased first line is split at a space into the first word x and the
        ' rest s. Only version followed by exactly 1.0 passes.
        Parse.Parse.SplitStatment(s, x, s, " ")
        If s = "1.0" AndAlso x = "version" Then
            ' version 1.0 or higher //
        Else
            exs.Add(New BveException(filename, 1, "Format is not supported"))
            rd.Close()
            Return exs
        End If
        ' l is the number of the line being read. It counts blank and header lines too, so errors
        ' point at real file lines.
        l = 2

        Dim section As String
        Dim key, value As String
        Dim fn As String

        Do
            s = rd.ReadLine
            If s Is Nothing Then Exit Do
            s = Parse.Parse.InStatment(s)
            ' Header lines are lowercased before they become the current section, which stays in
            ' force for every following key line.
            If Left(s, 1) = "[" Then
                ' section //
                section = s.ToLower
            ElseIf s <> "" Then
                ' key = s //
                Parse.Parse.SplitStatment(s, key, value)
                ' The value is joined to _directory with no separator added.
                fn = _directory & value
                ' A failure in any entry is added to exs, and the slot stays as it was. This
                ' covers a non-numeric key, a slot beyond 333, or a wave that will not load.
                Try
                    ' A key line that comes before any header matches no case and is reported
                    ' under Case Else with an empty section name.
                    Select Case section
                        Case "[flange]"
                            ' Numbered sections add CInt(key) to the block base; for example, key
                            ' 3 in [flange] fills slot 11.
                            _col(ESound.Flange + CInt(key)) = New CDsWave(fn)
                        Case "[run]"
                            _col(ESound.Rolling + CInt(key)) = New CDsWave(fn)
                        Case "[ats]"
                            ' Keys 0-255 here fill slots 40-295, the slots AtsSound reads.
                            _col(ESound.Ats + CInt(key)) = New CDsWave(fn, 2)
                        Case "[motor]"
                            _col(ESound.Motor + CInt(key)) = New CDsWave(fn)
                        Case "[switch]"
                            _col(ESound.Switch + CInt(key)) = New CDsWave(fn, 2)
                        Case "[buzzer]"
                            Select Case key
                                Case "correct"
                                    _col(ESound.BuzCorrect) = New CDsWave(fn)
                                Case "depart"
                                    _col(ESound.BuzDepart) = New CDsWave(fn)
                                Case Else
                                    exs.Add(New BveException(filename, l, String.Format("Syntax error: {0}", key)))
                            End Select
                        Case "[brake]"
                            Select Case key
                                Case "bc release high"
                                    _col(ESound.BcRelHigh) = New CDsWave(fn)
                                Case "bc release"
                                    _col(ESound.BcRel) = New CDsWave(fn)
                                Case "bc release full"
                                    _col(ESound.BcRelFull) = New CDsWave(fn)
                                Case "emergency"
                                    _col(ESound.EmgBrake) = New CDsWave(fn)
                                    ' A newly loaded emergency sound starts with the latch open.
                                    _emgPlayed = False
                                Case "bp decomp"
                                    _col(ESound.BpDecomp) = New CDsWave(fn)
                                ' Both keys are accepted and ignored, so they raise no error and
                                ' load no file.
                                Case "eb release", "bc close"
                                    ' is playing freely by brake handle
                                Case Else
                                    exs.Add(New BveException(filename, l, String.Format("Syntax error: {0}", key)))
                            End Select
                        Case "[brake handle]"
                            Select Case key
                                Case "max"
                                    _col(ESound.BrakeMax) = New CDsWave(fn, 2)
                                Case "min"
                                    _col(ESound.BrakeMin) = New CDsWave(fn, 2)
                                Case "release"
                                    _col(ESound.BrakeRel) = New CDsWave(fn, 2)
                                Case "apply"
                                    _col(ESound.BrakeApp) = New CDsWave(fn, 2)
                                Case Else
                                    exs.Add(New BveException(filename, l, String.Format("Syntax error: {0}", key)))
                            End Select
                        Case "[master controller]"
                            Select Case key
                                Case "max"
                                    _col(ESound.PowerMax) = New CDsWave(fn, 2)
                                Case "min"
                                    _col(ESound.PowerMin) = New CDsWave(fn, 2)
                                Case "up"
                                    _col(ESound.PowerUp) = New CDsWave(fn, 2)
                                Case "down"
                                    _col(ESound.PowerDown) = New CDsWave(fn, 2)
                                Case Else
                                    exs.Add(New BveException(filename, l, String.Format("Syntax error: {0}", key)))
                            End Select
                        Case "[reverser]"
                            Select Case key
                                Case "on"
                                    _col(ESound.RevOn) = New CDsWave(fn, 2)
                                Case "off"
                                    _col(ESound.RevOff) = New CDsWave(fn, 2)
                                Case Else
                                    exs.Add(New BveException(filename, l, String.Format("Syntax error: {0}", key)))
                            End Select
                        Case "[compressor]"
                            Select Case key
                                Case "attack"
                                    _col(ESound.CompAttack) = New CDsWave(fn)
                                Case "loop"
                                    _col(ESound.CompLooping) = New CDsWave(fn)
                                Case "release"
                                    _col(ESound.CompRelease) = New CDsWave(fn)
                                Case Else
                                    exs.Add(New BveException(filename, l, String.Format("Syntax error: {0}", key)))
                            End Select
                        Case "[door]"
                            Select Case key
                                Case "open left"
                                    _col(ESound.DoorOpenLeft) = New CDsWave(fn)
                                Case "close left"
                                    _col(ESound.DoorCloseLeft) = New CDsWave(fn)
                                Case "open right"
                                    _col(ESound.DoorOpenRight) = New CDsWave(fn)
                                Case "close right"
                                    _col(ESound.DoorCloseRight) = New CDsWave(fn)
                                Case Else
                                    exs.Add(New BveException(filename, l, String.Format("Syntax error: {0}", key)))
                            End Select
                        Case "[horn]"
                            Select Case key
                                Case "primary"
                                    _col(ESound.Horn1) = New CDsWave(fn, 2)
                                Case "secondary"
                                    _col(ESound.Horn2) = New CDsWave(fn, 2)
                                Case "music"
                                    _col(ESound.MusicHorn) = New CDsWave(fn)
                                Case Else
                                    exs.Add(New BveException(filename, l, String.Format("Syntax error: {0}", key)))
                            End Select
                        Case "[suspension]"
                            Select Case key
                                Case "left"
                                    _col(ESound.SusLeft) = New CDsWave(fn)
                                Case "right"
                                    _col(ESound.SusRight) = New CDsWave(fn)
                                Case Else
                                    exs.Add(New BveException(filename, l, String.Format("Syntax error: {0}", key)))
                            End Select
                        Case "[breaker]"
                            Select Case key
                                Case "on"
                                    _col(ESound.BreakerOn) = New CDsWave(fn, 2)
                                Case "off"
                                    _col(ESound.BreakerOff) = New CDsWave(fn, 2)
                                Case Else
                                    exs.Add(New BveException(filename, l, String.Format("Syntax error: {0}", key)))
                            End Select
                        Case "[pilot lamp]"
                            Select Case key
                                Case "on"
                                    _col(ESound.PlOn) = New CDsWave(fn, 2)
                                Case "off"
                                    _col(ESound.PlOff) = New CDsWave(fn, 2)
                                Case Else
                                    exs.Add(New BveException(filename, l, String.Format("Syntax error: {0}", key)))
                            End Select
                        Case "[others]"
                            Select Case key
                                Case "noise"
                                    _col(ESound.Noise) = New CDsWave(fn)
                                ' This key is accepted without loading anything.
                                Case "air conditioner"
                                    ' no implemented
                                Case "shoe"
                                    _col(ESound.Shue) = New CDsWave(fn)
                                Case Else
                                    exs.Add(New BveException(filename, l, String.Format("Syntax error: {0}", key)))
                            End Select
                        Case Else
                            ' An unknown section produces an error for each of its key lines, not
                            ' just for the header.
                            exs.Add(New BveException(filename, l, String.Format("Syntax error: {0}", section)))
                    End Select
                Catch ex As Exception
                    exs.Add(New BveException(filename, l, String.Format("{0}: {1}", ex.Message, fn)))
                End Try
            End If
            ' The count goes up after every line, including skipped ones.
            l += 1
        Loop
        rd.Close()

        Return exs

    End Function

    ''' <summary>
    ''' This puts the object back in its unloaded state. The emptied _directory makes the next
    ''' LoadFromFile take the folder from its own file name.
    ''' </summary>
    Public Sub Clear()
        _col = Nothing
        _emgPlayed = False
        _directory = ""
    End Sub

End Class
