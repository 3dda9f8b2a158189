' Reads a train parameter file into shared simulation state and advances that state one frame at a
' time. loadTraindat checks the header version and parses each "#" section into Spec, NotchPwr,
' Vvvf, _mascon, _lineBreaker and _compressor. It then fills missing values with version-dependent
' and random defaults, derives the Convert factors and places the cab. elapse runs once per frame.
' It steps time, the handles, the ATS and the train physics, then moves frames, signals, sounds
' and the panel, and finally renders. operateAts and motorSound read the pressures and Vvvf tables
' that the loader fills.
Option Strict Off
Option Explicit On

Imports DxVBLib

Partial Public Class CMainForm
    Inherits CD3dForm

    '---Original settings-----------------------------

    '---Actual values from each collisions----------

    '------------------------------------------------

    Private Function loadTextureSafe( _
        ByRef tx As Direct3DRMTexture3, _
        ByVal sFile As String) _
        As Boolean

        ' If LoadTexture throws, the assignment never happens, so tx keeps whatever it held before
        ' and the function falls out returning False.
        Try
            tx = m_rm.LoadTexture(sFile)
        Catch ex As Exception
            Exit Function
        End Try

        Return True
    End Function


    '----Load Train.dat--------
    Private Function loadTraindat() As Boolean
        Dim d As Single
        Dim f1, f2, f3, f4, k As Integer
        Dim A(3) As Single
        Dim motorSuffix, T As String
        Dim fn As String = m_TrainPath & "Train.dat"
        Dim data As Integer
        Dim id As Integer
        Dim ver As Integer
        ' Returning False here leaves the caller with no train data; the same happens when the
        ' header check below rejects the format.
        If Not System.IO.File.Exists(fn) Then
            m_LogForm.Add("", 0, String.Format("{0}: {1}", New System.IO.FileNotFoundException().Message, fn))
            Return False
        End If

        ' From here on, any runtime error jumps to vbsError, which logs it and resumes at the
        ' following statement, so parsing goes on past a bad value.
        On Error GoTo vbsError
        data = FreeFile()
        FileOpen(data, fn, OpenMode.Input)

        drawLogo(BackgroundLogo.Images.Loading, fn)
        Input(data, T)
        ' The first three characters of the header must match APPTITLE, and the remainder is read
        ' as a number. The accepted range is 1210000 to 2000000 inclusive, plus exactly 2060000;
        ' for example, 2050000 is rejected.
        If T.Substring(0, 3).ToUpper = APPTITLE Then
            ver = Val(Mid$(T, 4))

            If (ver < 1210000 Or ver > 2000000) And ver <> 2060000 Then
                m_LogForm.Add(fn, 0, "Format is not supported")
                FileClose(data)
                ' Exit Function returns the Boolean default, False, just as the early file-missing
                ' return does.
                Exit Function
            End If
        Else
            m_LogForm.Add(fn, 0, "Format is not supported")
            FileClose(data)
            Exit Function
        End If

        ' T always holds the token currently being examined, so every section case must leave it
        ' holding the next section's first token.
        Input(data, T)


        Do While Not EOF(data)
            Select Case UCase$(T)
                Case "#ACCELERATION"
                    id = 1
                    Input(data, T)
                    ' At most eight power notches are read, and a row that starts with "#" ends
                    ' the table early. Each row holds five values: two acceleration figures, two
                    ' speeds and a curve exponent.
                    Do While id <= 8 And Strings.Left(T, 1) <> "#"
                        A(0) = Val(T)
                        Input(data, A(1))
                        Input(data, NotchPwr(id).Vlc1)
                        Input(data, NotchPwr(id).Vlc2)
                        Input(data, d)
                        If ver < 2000000 Then
                            ' Files older than 2000000 give d in another form. It is turned into
                            ' an exponent through the logarithm and the second speed, and the
                            ' result is capped at 8.
                            NotchPwr(id).CExp = Math.Min(1 - Math.Log(d) * NotchPwr(id).Vlc2 * 1.233152, 8)
                        Else
                            NotchPwr(id).CExp = d
                        End If

                        ' Worked example with A0=2, A1=3, Vlc1=40, Vlc2=60 and exponent 2:
                        ' CM0=(3-2)/40=0.025, cm1=40*3=120, A2=120/60=2, cm2=60^2*2=7200.
                        NotchPwr(id).CB = A(0)
                        If NotchPwr(id).Vlc1 > 0 Then
                            NotchPwr(id).CM0 = (A(1) - A(0)) / NotchPwr(id).Vlc1
                        Else
                            NotchPwr(id).CM0 = 0
                        End If
                        NotchPwr(id).cm1 = NotchPwr(id).Vlc1 * A(1)
                        If NotchPwr(id).Vlc2 > 0 Then
                            A(2) = NotchPwr(id).cm1 / NotchPwr(id).Vlc2
                        Else
                            A(2) = A(1)
                        End If
                        NotchPwr(id).cm2 = (NotchPwr(id).Vlc2 ^ NotchPwr(id).CExp) * A(2)

                        id = id + 1
                        Input(data, T)
                    Loop
                    '----Speeles of Brake-----------------
                Case "#DECELERATION", "#PERFORMANCE"
                    ' Adhesion is stored in the file only from version 2000000 onwards. Older
                    ' files get it from the defaults applied after the loop.
                    Input(data, Spec.Decelerate)
                    If ver >= 2000000 Then
                        Input(data, Spec.Adhesion)
                    End If
                    Input(data, T)

                Case "#DELAY"
                    'instantaneous cutoff
                    Input(data, d)
                    ' Each delay is multiplied by 60 and truncated, so 0.5 becomes 30.
                    _lineBreaker.PowerHis.SetDelayC(Int(d * 60))
                    'Normal cutoff
                    Input(data, d)
                    _lineBreaker.PowerHis.SetDelayB(Int(d * 60))
                    'brake
                    Input(data, d)
                    ' ReDim takes an upper bound and is kept at 1 or more, so the brake delay
                    ' buffer always has at least two slots, even for a zero delay.
                    ReDim _delayBrake(Math.Max(Int(d * 60), 1))
                    'emergency brake
                    Input(data, d)
                    Spec.ReplyEmr = Int(d * 60)

                    'brake
                    Input(data, d)
                    _lineBreaker.BrakeHis.SetDelayC(Int(d * 60))
                    'emergency brake
                    Input(data, d)
                    _lineBreaker.BrakeHis.SetDelayB(Int(d * 60))

                    Input(data, T)

                Case "#MOVE"
                    'Shift Current
                    Input(data, f1)
                    ' Each shift current is scaled by 5/60, so a value of 12 becomes 1.
                    Spec.CrntPUp = f1 * 5 / 60
                    Input(data, f1)
                    Spec.CrntPDown = f1 * 5 / 60
                    Input(data, f1)
                    Spec.CrntBUp = f1 * 5 / 60
                    Input(data, f1)
                    Spec.CrntBDown = f1 * 5 / 60

                    'Shift solenoid valve
                    Input(data, d)
                    ' Each pressure is divided by 98, so 490 is stored as 5. operateAts later
                    ' multiplies pressures by 98000, giving 1000 times the file figure.
                    Spec.PrsMoveUp = d / 98
                    Input(data, d)
                    Spec.PrsMoveDown = d / 98
                    Input(data, T)

                Case "#BRAKE"
                    'breke system
                    Input(data, Spec.Brake)
                    ' The line breaker keeps its own copy of the brake type. The value may be
                    ' changed afterwards, since Spec.Brake stays unchanged while ElcAir may be
                    ' raised or cleared below.
                    _lineBreaker.BrakeType = Spec.Brake

                    Input(data, Spec.ElcAir)
                    Input(data, _lineBreaker.ReviveLimit)
                    Input(data, T)
                    '----Air pressure on train---------------------
                Case "#PRESSURE"

                    Input(data, d) 'ordinary service braking pressure
                    Spec.PrsOrd = d / 98

                    Input(data, d) 'EmergencyBraking pressure
                    Spec.PrsEmr = d / 98

                    Input(data, d) 'lower limit pressure of applied air
                    _compressor.LowerPressure = d / 98

                    Input(data, d)
                    _compressor.UpperPressure = d / 98 'cutoff pressure of applied air

                    Input(data, T)
                    '----Handle of train-----------------------------  
                Case "#HANDLE"
                    Input(data, Spec.LeverType)

                    ' A zero notch count is kept as read here. The defaults block after the loop
                    ' replaces it, and tsNotch.Brake is copied before that happens.
                    Input(data, _mascon.MaxPower) 'number of notches of power(=0:One handle type)
                    Input(data, _mascon.MaxBrake) 'number of notches of brake(=0:One handle type)
                    Input(data, _mascon.Reversable)
                    Input(data, T)

                Case "#COCKPIT", "#CAB"
                    'position of cab
                    Input(data, f1)
                    ' Cab coordinates are divided by 1000, so 1500 becomes 1.5. The loader later
                    ' moves the train frame by the negated values.
                    Spec.x = f1 / 1000
                    Input(data, f1)
                    Spec.y = f1 / 1000
                    Input(data, f1)
                    Spec.z = f1 / 1000
                    Input(data, T)
                    '----Size of car------------------------------------
                Case "#CAR"
                    'form mass
                    Input(data, f1) 'mass of form of motor car
                    Input(data, f3) 'number of car of motor car
                    ' f1 and f2 become total masses. With a motor mass of 35 times 4 cars and a
                    ' trailer mass of 30 times 6 cars, Weight=140+180=320, Cars=10 and
                    ' MRate=4/10=0.4.
                    f1 = f1 * f3
                    Input(data, f2) 'mass of form of trailer car
                    Input(data, f4) 'number of cars of trailer car
                    f2 = f2 * f4

                    Spec.Weight = f1 + f2
                    Spec.Cars = f3 + f4
                    Spec.MRate = f3 / (f3 + f4)
                    '----Running resistance---------------
                    '(ResisR:cars=9.8/Gravity[kgf]
                    'ResisR=(ResisRA*(cars-1)+ResisRB*M+ResisRC*N)*Gravity/1000[kN]
                    Spec.ResistRa = 0.264! + 0.077! * (f3 + f4 - 1)
                    ' These resistance terms use the total masses f1 and f2, not the per-car
                    ' masses. For 10 cars, ResistRa=0.264+0.077*9=0.957.
                    Spec.ResistRb = 0.242! * f1 + 0.0275! * f2
                    Spec.ResistRc = 16.2! * f1 + 7.65! * f2
                    Spec.ResistG = GRAVITY * Spec.Weight * 1000 'gravity resistance

                    'rotation resistance
                    'ResistC=64.5*(543.4783f*trackGauge + 20.1087f)*Gravity[N]
                    '(0.390@600,0.086@536.5,0.0156@432,0.0043@184)
                    Spec.ResistC = GRAVITY * (543.4783! * trackGauge + 20.1087!) * Spec.Weight
                    ' Car length appears only from version 1220000 onwards, and Head only from
                    ' 2000000 onwards. For older files both keep their previous values.
                    If ver >= 1220000 Then
                        Input(data, Spec.CarLen)
                    End If
                    If ver >= 2000000 Then
                        Input(data, Spec.Head)
                    End If
                    Input(data, T)

                    '----direction,ATC-ATP,--------------------
                Case "#DEVICE"
                    'type of ATS
                    Input(data, k)
                    Spec.Atsp = (k <> 0)
                    'type of ATC
                    Input(data, k)
                    ' Any nonzero ATC type turns ATC on, but AutoSc is set only for type 1.
                    Spec.Atc = (k <> 0)
                    Spec.AutoSc = (k = 1)
                    'type of EB
                    Input(data, k)
                    Spec.Eb = (k <> 0)
                    'type of TASC
                    Input(data, k)
                    Spec.ConstantDvc = (k <> 0)
                    'type of constant brake
                    Input(data, k)
                    Spec.CnsBrake = (k <> 0)
                    If ver >= 2000000 Then
                        Input(data, Spec.ReAdhesion)
                        Input(data, Spec.AdaptLoad)
                        Input(data, Spec.PassageAlarm)
                    End If
                    Input(data, T)

                Case Else
                    '----Moter--------------------------------------
                    If Strings.Left(UCase$(T), 6) = "#MOTOR" Then
                        '--identfy of Moter---------------
                        motorSuffix = Mid$(UCase$(T), 7)
                        Select Case motorSuffix
                            Case "_P2"
                                k = 1
                            Case "_B1"
                                k = 2
                            Case "_B2"
                                k = 3
                            Case Else
                                k = 0
                        End Select
                        id = 0
                        Input(data, T)
                        ' Each row holds up to 800 entries of wave, frequency and volume. Entry id
                        ' serves speeds from id/5 up to (id+1)/5, matching the index that
                        ' motorSound computes. Frequencies are stored multiplied by 220.5.
                        Do While id < 800 And Strings.Left(T, 1) <> "#"
                            Vvvf(k, id).Wav = Val(T)
                            Input(data, T)
                            Vvvf(k, id).frq = Val(T) * 220.5
                            Input(data, T)
                            Vvvf(k, id).vol = Val(T)

                            id = id + 1
                            Input(data, T)
                        Loop
                    Else
                        ' An unknown section header is logged, and the next token is read so the
                        ' loop can move on.
                        m_LogForm.Add(fn, 0, "Syntax error: " & T)
                        Input(data, T)
                    End If

            End Select
        Loop
        FileClose(data)

        ' Files older than 2000000 lack these fields, so they are filled in here. Head follows
        ' whether ElcAir equals 1, and the adhesion defaults depend on whether CrntPUp is at most
        ' 100/3.6, about 27.78.
        If ver < 2000000 Then
            If Spec.ElcAir = 1 Then
                Spec.Head = 1
            Else
                Spec.Head = 0
            End If
            If Spec.CrntPUp <= 100 / 3.6! Then
                Spec.Adhesion = 0.35
                Spec.ReAdhesion = 2
                Spec.AdaptLoad = 20
            Else
                Spec.Adhesion = 0.25
                Spec.ReAdhesion = 0
                Spec.AdaptLoad = 0
            End If
            If Spec.Brake = EBrakeType.Aa Then
                _lineBreaker.ReviveLimit = 360
            Else
                ' For brake types other than Aa, old files get an ElcAir of at least 1.
                Spec.ElcAir = Math.Max(Spec.ElcAir, 1)
            End If
        End If

        For id = 0 To 1
            ' Each adhesion factor is scattered randomly in the range 0.95 to 1.05. Rub falls in
            ' 0.5 to 1, and Leak in 1/900 to 2/900, so each load gives a slightly different train.
            Spec.AdhesionRnd(id) = 1 + (Rnd() * 0.1! - 0.05!)
        Next id
        Spec.Rub = 0.5! + Rnd() * 0.5!
        _compressor.Leak = (1 + Rnd()) / 900

        ' Cart distance is 70% of the car length, and the dynamics half-length l is 35% of it. The
        ' remaining suspension constants are fixed.
        Spec.CartDist = Spec.CarLen * 0.7!
        _trWarp.BetweenCarts = Spec.CartDist
        With _dyn
            .l = Spec.CarLen * 0.35!
            .b = 0.85
            .H0 = 0.937
            .H3 = 0.467
            .H6 = 0.467
            .n = 0.647
            .Kx = 131300
            .cx = 58800
            .Ky = 855000
            .Ky2 = 0
            .cy = 48000
            .Iz = 1.5
            .Ix = 6.5
            .Iy = 6
            .cr = 23200
        End With

        ' tsNotch.Brake is copied before the defaults below, so it keeps the count read from the
        ' file, which may be 0.
        tsNotch.Brake = _mascon.MaxBrake
        If _mascon.MaxPower = 0 Then
            _mascon.MaxPower = 8
        End If
        ' For brake type Aa, the brake lever gets 2 notches, tsNotch.Brake becomes 5, and constant
        ' brake and ElcAir are cleared, whatever the file said.
        If Spec.Brake = EBrakeType.Aa Then
            _mascon.MaxBrake = 2
            tsNotch.Brake = 5
            Spec.CnsBrake = False
            Spec.ElcAir = 0
        ElseIf _mascon.MaxBrake = 0 Then
            _mascon.MaxBrake = 8
        End If
        tsNotch.Power = _mascon.MaxPower
        ' CInt(True) is -1 in Visual Basic, so AtsCancel is 2 when constant brake is on and 1 when
        ' it is off.
        _mascon.AtsCancel = -CInt(Spec.CnsBrake) + 1
        'load factor
        Convert.Resist = 3.6! / (1.1! * Spec.Weight * 1000)

        'converting coefficieent of air pressure from kPa to km/h/s/g
        Convert.Pressure = Spec.PrsOrd / (CURRENTMAX * Spec.Decelerate)

        'maximal braking current
        If Spec.ElcAir = 0 Then
            ' Without electric braking, a fixed maximum braking current of 250 is used.
            Convert.Current = 250
        Else
            'number of brake notch that can be controled is Bnotch-CNotch
            Convert.Current = Spec.Decelerate * CURRENTMAX / _
                (_mascon.MaxBrake + CInt(Spec.CnsBrake))
            'if period of brake current is 25HZ, force of brake is smallerthan
            '(deceleration of data)
            If Spec.ElcAir = 2 Then
                ' ElcAir 2 scales the current by a flat 0.95. Any other nonzero value scales it by
                ' the motor-car ratio, for example 0.4.
                Convert.Current = Convert.Current * 0.95!
            Else
                Convert.Current = Convert.Current * Spec.MRate
            End If
        End If

        'converting coefficient of weight of line breaker from kg to meter
        Convert.ManWeight = Spec.CarLen * 0.07! * 0.055!

        ' The indicator and the rotation centre are set only after the notch defaults and CarLen
        ' are final, because both read those values.
        _indicator.SetCab(Spec.LeverType, _mascon.MaxPower, _mascon.MaxBrake, Spec.CnsBrake)
        setCarLength()
        'move to the place of train
        m_trainFrame.SetPosition(Nothing, -Spec.x, -Spec.y, -Spec.z)
        ' Because the handler resumes after each error, a file with bad values still usually
        ' reaches this line and returns True.
        Return True

vbsError:
        m_LogForm.Add(fn, 0, Err.Description)
        ' Resume Next continues with the statement after the one that failed, so later sections
        ' are still parsed.
        Resume Next
    End Function

    '-----Length of car-----------------
    Private Sub setCarLength()

        ' In viewer mode, the rotation centre sits almost at the origin. Otherwise it sits at body
        ' height H0 and half the car length.
        If mnuViewer.Checked Then
            _ourTrack.SetRotationCenter(0, 0.0005)
        Else
            _ourTrack.SetRotationCenter(_dyn.H0, Spec.CarLen / 2)
        End If
    End Sub

    '----Control of ATS-----------
    Private Sub operateAts()
        Dim v As CAtsAgent.ATS_VEHICLESTATE
        Dim hand As CAtsAgent.ATS_HANDLES
        Dim i As Integer

        If _ats.HasLoaded Then
            v.Time = _envi.SimTime
            v.Location = _vehicleState.Location
            ' When Spec.Head is nonzero, the ATS receives Velocity(0); otherwise it receives the
            ' vehicle state's velocity.
            If Spec.Head Then
                v.Speed = Velocity(0)
            Else
                v.Speed = _vehicleState.Velocity
            End If
            ' Stored pressures are multiplied by 98000 before being passed to the ATS, so a stored
            ' 5 is sent as 490000.
            v.BcPressure = PrsBc(0) * (98000.0!)
            v.BpPressure = prsBp * (98000.0!)
            v.ErPressure = prsEr * (98000.0!)
            v.MrPressure = _compressor.Mr * (98000.0!)
            v.SapPressure = prsSap * (98000.0!)

            ' Elapse fills the gauge and alarm arrays and returns the handle positions, which
            ' override the mascon notches.
            hand = _ats.Elapse(v, _atsGauge, _atsAlarm)
            _mascon.SetAtsNotch(hand)

            Select Case hand.ConstSpeed
                Case CAtsAgent.ATS_CONSTANTSPEED.CONTINUE
                    constantSpeed()
                Case CAtsAgent.ATS_CONSTANTSPEED.DISABLE
                    blnConstant = False
            End Select
        Else
            ' With no ATS loaded, the mascon takes its commands directly from the driver's
            ' handles.
            _mascon.DirectCom()
        End If

        m_Panel.SetAts(_atsGauge)

        ' All 255 alarm slots are compared with the copy from the previous frame. A sound is
        ' triggered only when a slot changes, and the copy is updated so the same change does not
        ' fire again.
        For i = 0 To 254
            If _atsAlarm(i) <> _atsAlarmBf(i) Then
                _cabSounds.AtsSound(i, _atsAlarm(i))
                _atsAlarmBf(i) = _atsAlarm(i)
            End If
        Next
    End Sub

    Private Sub simulateBeacon()
        setDepSigRed()
        updateSignals()
        ' The departure limit and signals are updated before the beacon sees the new location.
        _beacon.ChangeLocation(_vehicleState.Location)
    End Sub

    '--Move elements forward one step
    Private Sub elapse()

        ' Viewer mode skips everything that advances simulated time. The camera still moves and
        ' the scene still renders.
        If Not mnuViewer.Checked Then
            _envi.CountSimTime()

            ' Handle input is read before the ATS runs, and the ATS runs before the train physics,
            ' so the ATS can override notches in the same frame they are applied.
            ctrlHandle()
            operateAts()
            ctrlOurTrain()

        End If

        If _drawBlock <> EDrawBlock.None Then
            changeBlock()
        End If

        moveFrame()
        setFog()
        simulateBeacon()

        refreshSignals()

        If Not mnuViewer.Checked Then
            _doorsL.Run()
            _doorsR.Run()
            _conductor.Run()
            checkViolation()
            dopplerEffect()
            runningNoise()
            motorSound()

            ' Panel bounds feed the viewport planes in both modes.
            updatePanel()

            With m_Panel
                .Move()
                m_rmViewport.SetPlane(.Left, .Right, .Bottom, .Top)
            End With
        Else
            With _viewer
                .Move()
                m_rmViewport.SetPlane(.Left, .Right, .Bottom, .Top)

                _viewPoint.X = .X
                _viewPoint.Y = .Y
                _viewPoint.Z = _vehicleState.Location
            End With
        End If

        render()
    End Sub

    Private Sub checkViolation()
        If _pilotlamp Then
            If _mascon.Power > 0 Then
                ' A warning is raised if power is applied while a brake is set at standstill, or
                ' while the reverser is in neutral.
                If _mascon.Brake <> 0 AndAlso _vehicleState.Velocity = 0 Then
                    _advice.Add(CAdvice.EAdvice.BrakeApplied)
                End If
                If _mascon.Reverser = 0 Then
                    _advice.Add(CAdvice.EAdvice.ReverserNeutral)
                End If
            End If
            'with passenger
            If _vehicleState.Location > _passenger.CurrentStation.PosFw Then
                If _vehicleState.Velocity <= 0 Then
                    _advice.Add(CAdvice.EAdvice.OverrunStop)
                End If
            ElseIf _vehicleState.Location >= _passenger.CurrentStation.Dst Then
                If _vehicleState.Velocity <= 0 Then
                    If _vehicleState.Location < _passenger.CurrentStation.PosBk Then
                        _advice.Add(CAdvice.EAdvice.UnderrunStop)
                    End If
                End If
            Else
                If -_vehicleState.Velocity >= 5 Then
                    _advice.Add(CAdvice.EAdvice.Backed)
                End If
            End If
        Else
            If _mascon.Power > 0 Then
                _advice.Add(CAdvice.EAdvice.DoorOpened)
            End If
            ' When _pilotlamp is False, drifting 0.3 or more from _stopedPos raises TrainMoving.
            ' The reference point is reset only once the train is stopped again.
            If Math.Abs(_vehicleState.Location - _stopedPos) >= 0.3! Then
                _advice.Add(CAdvice.EAdvice.TrainMoving)
                If _vehicleState.Velocity = 0 Then _stopedPos = _vehicleState.Location
            End If
        End If
        ' A signal aspect of 0 tolerates speeds below 17. Other aspects, like the line speed limit
        ' below, allow a margin of 2 above the limit.
        If _section.Current.Sign = 0 Then
            If _vehicleState.Velocity >= 17 Then
                _advice.Add(CAdvice.EAdvice.SignalPassed)
            End If
        Else
            If _vehicleState.Velocity >= _section.SignalSpeed(_section.Current.Sign) + 2 Then
                _advice.Add(CAdvice.EAdvice.SignalSpeedViolated)
            End If
        End If
        If _vehicleState.Speed >= CarLimVlc + 2 Then
            _advice.Add(CAdvice.EAdvice.SpeedLimitViolated)
        End If
    End Sub

    Private Sub motorSound()
        Dim i, j As Integer
        Dim k As Integer
        Dim iMot() As Integer

        ' Speed selects one of 800 table entries, five per unit and capped at 799, so a speed of
        ' 12.3 gives entry 61.
        k = Math.Min(Int(Math.Abs(Velocity(0)) * 5), 799)
        ' If velocity and current have opposite signs while the train is moving, rows 2 and 3 are
        ' used; otherwise rows 0 and 1. Channels 0 and 1 take the pair j and j+1.
        If Math.Sign(Velocity(0)) = -Math.Sign(Current(0)) And
            Math.Sign(Velocity(0)) <> 0 Then
            j = 2
        Else : j = 0
        End If

        ' Any nonzero current counts as true here.
        If Current(0) Then
            ReDim iMot(1)
            ' The previous wave IDs are kept so that a channel's old sound is stopped only when
            ' its wave changes. A value of -1 marks a silent channel.
            iChMotor.CopyTo(iMot, 0)
            For i = 0 To 1
                iChMotor(i) = Vvvf(j + i, k).Wav
            Next
            For i = 0 To 1
                If iChMotor(i) <> iMot(i) And iMot(i) <> -1 Then
                    _cabSounds.StopMotor(iMot(i))
                End If
            Next
            For i = 0 To 1
                If iChMotor(i) <> -1 Then
                    ' Volume is the table volume divided by 127, times the square root of the
                    ' current fraction capped at 1. A quarter of CURRENTMAX gives a factor of 0.5.
                    _cabSounds.PlayMotor( _
                        iChMotor(i), Vvvf(j + i, k).vol / 127 * _
                        Math.Sqrt(Math.Min(Math.Abs(Current(0)) / CURRENTMAX, 1)), _
                        Vvvf(j + i, k).frq _
                    )
                End If
            Next
        Else
            ' With zero current, every playing channel is stopped and marked -1.
            For i = 0 To 1
                If iChMotor(i) <> -1 Then
                    _cabSounds.StopMotor(iChMotor(i))
                    iChMotor(i) = -1
                End If
            Next
        End If
    End Sub

    '----Limit speed, stop position----
    Private Sub setDepSigRed()
        Dim Num, i As Integer

        ' Once the train is past the current station's PosBk, and that station is not the
        ' terminal, the limit moves to the next station. If the departure time is nonnegative and
        ' still more than stoppage plus 5000 ahead, the limit stays on the current station.
        If _vehicleState.Location >= _passenger.CurrentStation.PosBk AndAlso _
         _passenger.CurrentStationIndex < Terminal Then
            If _envi.SimTime < _passenger.CurrentStation.Departure - _
             _passenger.CurrentStation.Stoppage - 5000 AndAlso _
             _passenger.CurrentStation.Departure >= 0 Then
                Num = PosStation
            Else
                Num = PosStation + 1
            End If
        Else
            Num = PosStation
        End If

        ' Limit only ever increases. It then skips forward to the next principal station or past
        ' Terminal.
        If Limit < Num Then
            Limit = Num
            Do Until _sta(Limit).Principal = True Or Limit > Terminal
                Limit = Limit + 1
            Loop
            i = 1
            ' The search finds the first section whose Dist is beyond the limit station's
            ' position, and LimitDst lies 1 past that section's start.
            Do While _section.Item(i).Dist <= _sta(Limit).Pos
                i = i + 1
            Loop
            LimitDst = _section.Item(i).Dist + 1
        End If
    End Sub

    '--Move movable elements---
    Private Sub moveFrame()
        Dim World As Single
        Dim zoomH As Single
        Dim texU As Single
        Dim lngQuads As Integer

        With _ourTrack
            setFlangeVol()

            'move rail and train
            World = .Yaw + _viewer.Yaw
            With .Body
                Dim d As Single = .x + _viewer.X
                fmBase.SetPosition(m_trainFrame, _
                    -d * Math.Cos(World) + .z * Math.Sin(World), _
                    -.y - _viewer.Y, _
                    -.z * Math.Cos(World) - d * Math.Sin(World))
            End With
            fmBase.SetOrientation(m_trainFrame, _
                -Math.Sin(World), 0, Math.Cos(World), 0, 1, 0)

            ' zoomH is the fraction of a full turn, in the range 0 to 1, because Int floors
            ' negative values too.
            zoomH = (.Compass + World) / McD3dLib.PI2
            zoomH = zoomH - Int(zoomH)
            With _mbBack
                lngQuads = _backImage(Back(iBack).lng).x
                texU = lngQuads * zoomH
                .SetTextureCoordinates(3, texU, 1)
                .SetTextureCoordinates(0, texU, 0)
                ' The background quad spans one third of a turn. With 6 repeats and zoomH 0.25, u
                ' runs from 1.5 to 3.5.
                texU = lngQuads * (zoomH + 1 / 3!)
                .SetTextureCoordinates(1, texU, 0)
                .SetTextureCoordinates(2, texU, 1)
            End With
        End With

        If Not mnuViewer.Checked Then
            'seting parameters of dynamic motion
            _dyn.GetOnOff = stirPassenger()
            _trWarp.SetDist(_vehicleState.BlockRem)
            With _dyn
                .Gx = _ourTrack.AccelBody.x
                .Gy = _ourTrack.AccelBody.y
                ' Gz is Acceleration times 3.2/3.6.
                .Gz = 3.2! * Acceleration / 3.6!
                .AlphaY = _ourTrack.YawAcc
                .XFront = _trWarp.Pass
                .XRear = _trWarp.PassBack
                .YFront = _trWarp.Height + _ourTrack.FrontBogie.y - _ourTrack.Body.y
                .YRear = _trWarp.HeightBack + _ourTrack.RearBogie.y - _ourTrack.Body.y
                ' Roll is the difference between the warp level and the cant, divided by track
                ' gauge.
                .RollFront = (_trWarp.Level - _ourTrack.CantFront) / trackGauge
                .RollRear = (_trWarp.LevelBack - _ourTrack.CantRear) / trackGauge
                .StepFrame(_envi.Steps)

                _airSusL.Run(.FrontLeftSus, .RearLeftSus)
                _airSusR.Run(.FrontRightSus, .RearRightSus)

                Dim thetaX As Single = .Thx
                m_trainFrame.SetOrientation(Nothing, -.Thy, thetaX, 1, .Thz, 1, -thetaX)
                ' The frame is offset by the cab position and half the car length. This keeps the
                ' cab as the view origin while the body moves by the dynamics X and Y.
                m_trainFrame.SetPosition(Nothing, -.X - Spec.x, -.Y - Spec.y + .H0, -Spec.z - Spec.CarLen / 2)
            End With
        Else
            With _viewer
                Dim vec As PointF
                ' In viewer mode, the frame is only pitched by the viewer's angle and stays at the
                ' origin.
                vec.X = Math.Cos(.Pitch)
                vec.Y = Math.Sin(.Pitch)

                m_trainFrame.SetOrientation(Nothing, 0, -vec.Y, vec.X, 0, vec.X, vec.Y)
                m_trainFrame.SetPosition(Nothing, 0, 0, 0)
            End With
        End If
    End Sub

End Class
