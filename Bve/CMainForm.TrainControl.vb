' Advances the player's train by one frame. ctrlOurTrain brings together track resistance, a
' motor-current target from the line breaker and the notch curves, a jerk-limited current with
' re-adhesion, brake-cylinder pressures for the active brake type, and per-group adhesion, then
' updates speed, distance and the shown speed. The other routines move the preceding train along
' its timed points, push state to the panel, refresh signal aspects and distances, reset the train
' for a start or a reload, and feed serial input lines to onComm. They communicate through shared
' form fields: the _delayBrake ring with iHandleDly, AcceleAim2, Current, Velocity, blnSlip,
' PrsBc, BcPos, prsEr, prsBp and prsSap.
Imports Parse.Parse
Partial Public Class CMainForm
    Inherits CD3dForm


#Region "列車制御"


    ''' <summary>
    ''' Runs once per frame in a fixed order: brake delay, resistance, current target, jerk limit,
    ''' current per group, air brake, compressor, brake force, adhesion, and finally motion. Later
    ''' steps read values set by earlier ones, so the order matters. For example, BaseCurrent
    ''' normalises both the current target and the axle force, and the delayed brake value read at
    ''' iHandleDly drives both the current cut and the air brake.
    ''' </summary>
    Private Sub ctrlOurTrain()
        '------------------------------------------------
        '      自列車運動
        '------------------------------------------------

        '列車制御--------------------------------------

        Dim bEmr As Boolean = False  '非常ブザー

        'ブレーキ漁延
        For i As Integer = 1 To _envi.Steps
            ' _delayBrake is a ring buffer. Each simulation step writes the current command and
            ' advances the index, so afterwards iHandleDly points at the oldest entry. That entry
            ' is the command written one buffer length of steps ago, and it is the one the brake
            ' code below reads. If Steps is at least the buffer length, every slot holds the
            ' current command.
            _delayBrake(iHandleDly) = _mascon.ComBrake
            iHandleDly = (iHandleDly + 1) Mod _delayBrake.Length
        Next i

        '総抵抗Ｒ算出
        Dim ResistABC As Single = Spec.ResistRa * (_vehicleState.Speed ^ 2) + Spec.ResistRb * _vehicleState.Speed + Spec.ResistRc _
                                  + IIf(_vehicleState.Speed < 8, 0.625 * ((8 - _vehicleState.Speed) ^ 2) * Spec.Weight, 0)
        '編成長
        Dim cmpLen As Integer = CInt(Spec.Cars * Spec.CarLen) \ 25
        '曲線抵抗算出
        Dim ResistSW As Single = 0
        Dim ResistG As Single = 0
        ' cmpLen is the train length in 25 m blocks, e.g. 10 cars of length 20 give 200 \ 25 = 8.
        ' The loop starts at the current block and walks back over the blocks the train covers.
        Dim ii As Integer = _vehicleState.Block


        ' The exit test comes after accumulating, so the block Block − cmpLen is included. For
        ' example, Block 100 with cmpLen 8 sums blocks 100 down to 92, which is 9 blocks and
        ' matches the cmpLen + 1 divisor below. Near block 0 fewer blocks are summed, but the same
        ' divisor is still used.
        Do
            ResistSW = ResistSW + Math.Abs(_ourTrack.GetSwAngle(ii)) / 25
            ResistSW = ResistSW + Math.Abs(_ourTrack.GetRadInv(ii))
            ResistG = ResistG + _ourTrack.GetSlope(ii)
            If ii <= _vehicleState.Block - cmpLen Or ii = 0 Then Exit Do
            ii -= 1
        Loop
        ResistSW *= Spec.ResistC / (cmpLen + 1)
        ResistG *= Spec.ResistG / (cmpLen + 1)
        ' ResistABC adds a starting term below speed 8 to the quadratic running resistance. The
        ' term is 0.625·(8 − Speed)²·Weight, e.g. 40·Weight at standstill and 10·Weight at speed
        ' 4. Grade is kept apart because its sign matters, while curve and switch resistance
        ' always oppose motion.
        Dim Resist As Single = (ResistABC + ResistSW) * Convert.Resist


        '勾配抵抗算出
        Dim GradeResist As Single = -ResistG * Convert.Resist

        'VS算出

        Dim BaseCurrent As Single

        ' BaseCurrent is the full-power notch current at the present speed. Above Vlc1 it is
        ' cm1/Speed; otherwise it is the linear CM0·Speed + CB. The power and brake currents are
        ' divided by it, so AcceleAim becomes a share of CURRENTMAX relative to the top notch.
        If (_vehicleState.Speed > NotchPwr(_mascon.MaxPower).Vlc1) Then
            BaseCurrent = NotchPwr(_mascon.MaxPower).cm1 / _vehicleState.Speed
        Else
            BaseCurrent = NotchPwr(_mascon.MaxPower).CM0 * _vehicleState.Speed + NotchPwr(_mascon.MaxPower).CB
        End If

        ' The line breaker receives the signed velocity and runs for the same number of steps. Its
        ' Circuit then selects electric brake, power, or no current.
        _lineBreaker.SetSpeed(_vehicleState.Velocity)
        _lineBreaker.Run(_envi.Steps)
        Select Case _lineBreaker.Circuit
            Case CLineBreaker.ECircuit.Brake
                Dim work1 As Single
                ' With ElcAir 0 the brake current is a fixed −Convert.Current. Otherwise it scales
                ' with GetBrake plus CnsBrake and fades linearly below speed 10, e.g. half
                ' strength at speed 5. ElcAir 2 also limits the value to −500.
                If Spec.ElcAir = 0 Then
                    work1 = -Convert.Current
                Else
                    work1 = (-_lineBreaker.GetBrake - Spec.CnsBrake) * Convert.Current _
                               * Math.Min(_vehicleState.Speed / 10, 1) / BaseCurrent
                    If Spec.ElcAir = 2 Then
                        work1 = Math.Max(work1, -500)
                    End If
                End If

                ' Multiplying by Direction makes the brake current oppose the present motion,
                ' whatever the reverser position.
                AcceleAim = CInt(work1 * _vehicleState.Direction * AdaptLRatio)
            Case CLineBreaker.ECircuit.Power
                ' The chosen notch uses a three-part curve: cm2/Speed^CExp above Vlc2, cm1/Speed
                ' above Vlc1, and linear below. For example, when pwr equals MaxPower and Speed
                ' lies between Vlc1 and Vlc2, the ratio to BaseCurrent is 1 and AcceleAim is
                ' CURRENTMAX·ComReverser·AdaptLRatio.
                Dim pwr As Integer = CInt(_lineBreaker.GetPower)
                Dim work2 As Single
                If _vehicleState.Speed > NotchPwr(pwr).Vlc2 Then
                    work2 = NotchPwr(pwr).cm2 / (_vehicleState.Speed ^ NotchPwr(pwr).CExp)
                ElseIf _vehicleState.Speed > NotchPwr(pwr).Vlc1 Then
                    work2 = NotchPwr(pwr).cm1 / _vehicleState.Speed
                Else
                    work2 = NotchPwr(pwr).CM0 * _vehicleState.Speed + NotchPwr(pwr).CB
                End If
                AcceleAim = CInt(work2 / BaseCurrent * CURRENTMAX _
                           * _mascon.ComReverser * AdaptLRatio)
            Case Else
                AcceleAim = 0
        End Select


        '定速運転
        If blnConstant = False And ConstantVlc <> 360 Then
            AcceleAim = 0
        Else
            ' Multiplying by ComReverser makes forward positive. The target is then capped at the
            ' speed margin times CURRENTMAX, and the sign is restored. For example, with
            ' ConstantVlc 60 at forward velocity 59.5 the cap is 0.5·CURRENTMAX. A negative
            ' (brake) target passes through, and reverser 0 gives 0.
            AcceleAim = CInt(Math.Min(AcceleAim * _mascon.ComReverser, Math.Max(ConstantVlc - _
                       _vehicleState.Velocity * _mascon.ComReverser, 0) * CURRENTMAX) * _mascon.ComReverser)
        End If

        '定速ブレーキ
        If blnCnsBrake Then
            ' The constant-speed brake overrides the target. It uses the overspeed clamped to
            ' 0..1, e.g. 0.5 above CnsBrakeVlc gives −0.5·CURRENTMAX against the direction of
            ' motion. At or below CnsBrakeVlc the target is 0.
            AcceleAim = CInt(Math.Max(Math.Min(CnsBrakeVlc - _vehicleState.Speed, 0), -1) * CURRENTMAX * _vehicleState.Direction)
        End If


        'VS制御
        Dim Jerk As Integer
        ' The regime test uses AcceleAim2's sign against Direction when AcceleAim2 is non-zero.
        ' Otherwise it uses the new target's sign against the sign of velocity truncated in 0.2
        ' steps, so below 0.2 a zero target also counts as braking.
        Dim AcceleAim2OLD As Integer
        AcceleAim2OLD = AcceleAim2
        If IIf(AcceleAim2 <> 0, IIf(Math.Sign(AcceleAim2) = 0 - _vehicleState.Direction, -1, 1),
               IIf(Math.Sign(AcceleAim) = 0 - Math.Sign(Fix(_vehicleState.Velocity / 0.2)), -1, 1)) = -1 Then
            ' In the braking regime, a target that moves further against the motion uses CrntBUp
            ' and one moving back toward zero uses CrntBDown. Powering uses CrntPUp and CrntPDown
            ' the same way.
            If AcceleAim * _vehicleState.Direction < AcceleAim2 * _vehicleState.Direction Then
                Jerk = Spec.CrntBUp
            Else
                Jerk = Spec.CrntBDown
            End If
        Else
            If AcceleAim * _vehicleState.Direction < AcceleAim2 * _vehicleState.Direction Then
                Jerk = Spec.CrntPDown
            Else
                Jerk = Spec.CrntPUp
            End If
        End If
        ' AcceleAim2 approaches the target by Jerk·Steps and never overshoots, e.g. from 100
        ' toward 300 with Jerk 50 and Steps 2 it reaches 200.
        If AcceleAim2 < AcceleAim Then
            AcceleAim2 = Math.Min(AcceleAim2 + Jerk * _envi.Steps, AcceleAim)
        ElseIf AcceleAim2 > AcceleAim Then
            AcceleAim2 = Math.Max(AcceleAim2 - Jerk * _envi.Steps, AcceleAim)
        End If
        ' If the ramp crosses zero within one frame, AcceleAim2 stops at 0. The next frame then
        ' picks its jerk rate for the new regime.
        If Math.Sign(AcceleAim2) = 0 - Math.Sign(AcceleAim2OLD) Then
            AcceleAim2 = 0
        End If
        If AcceleAim2 = AcceleAim And blnConstant = False Then
            ConstantVlc = 360
        End If

        '電流遅れ
        Dim CurrentSum As Integer
        CurrentOld = Current(0)
        ' A delayed emergency brake or a neutral reverser cuts the current in both groups at once,
        ' with no re-adhesion smoothing.
        If _delayBrake(iHandleDly) = _mascon.EmgBrake Or _mascon.ComReverser = 0 Then
            For i As Integer = 0 To 1
                Current(i) = 0
            Next i
            CurrentSum = 0
        Else
            CurrentSum = 0
            For i As Integer = 0 To 1

                ' A group is marked as slipping when its wheel speed departs from the train speed.
                ' With ReAdhesion 0 that needs a 20% difference relative to a speed floored at 5,
                ' e.g. 2 at speed 10 or 1 below speed 5; other modes need a difference of 2. A
                ' difference below 1 clears the mark, and values in between keep the previous
                ' state.
                Dim idlv As Single = Math.Abs(Velocity(i) - _vehicleState.Velocity)
                If idlv < 1 Then
                    PreSlip(i) = False
                Else
                    Select Case Spec.ReAdhesion
                        Case 0
                            If idlv / Math.Max(_vehicleState.Speed, 5) >= 0.2F Then PreSlip(i) = True
                        Case Else
                            If idlv >= 2 Then PreSlip(i) = True
                    End Select
                End If


                ' nr is the current fraction the re-adhesion factor moves toward and range is its
                ' time constant. Mode 0 cuts almost at once (range 1) while slipping and recovers
                ' slowly (1600); modes 1 to 3 use one constant in both directions.
                Dim range As Integer
                Dim nr As Single
                If PreSlip(i) Then
                    Select Case Spec.ReAdhesion
                        Case 1
                            range = 630
                            nr = 0.4
                        Case 2
                            range = 630
                            nr = 0
                        Case 3
                            range = 63
                            nr = 0
                        Case Else
                            range = 1
                            nr = 0
                    End Select
                Else
                    nr = 1
                    Select Case Spec.ReAdhesion
                        Case 1
                            range = 630
                        Case 2
                            range = 630
                        Case 3
                            range = 63
                        Case Else
                            range = 1600
                    End Select
                End If
                ' This is an exponential approach. For example, with Delta/range 0.1 the factor is
                ' about 0.905, so a group at 1 heading for 0.4 reaches 0.4 + 0.6·0.905 ≈ 0.943 in
                ' one frame.
                reAdhesionNr(i) = nr + (reAdhesionNr(i) - nr) / Math.Exp(_envi.Delta / range)
                Current(i) = CInt(AcceleAim2 * reAdhesionNr(i))
                CurrentSum = CurrentSum + Current(i)
            Next i
            ' CurrentSum is the mean of the two groups. It feeds the electric-brake blending below
            ' through PrsBrake.
            CurrentSum \= 2
        End If

        '粘着---------------------------------------------

        '軸駆動力
        Dim Vsf(1) As Single
        ' Axle force scales the group current by BaseCurrent and Weight. When the mean current is
        ' zero, both forces stay 0.
        If Not CurrentSum = 0 Then
            For i As Integer = 0 To 1
                Vsf(i) = 1.1F * Spec.Weight * BaseCurrent _
                         * Current(i) / 1800
            Next i
        End If

        ' The Aa branch models an automatic air brake. The delayed handle value moves the
        ' equalising pressure prsEr, the brake pipe follows it, and the cylinder target comes from
        ' the pipe reduction. The emergency position drains prsEr by (prsEr + 1)/Fps per frame
        ' until it reaches 0.
        If Spec.Brake = EBrakeType.Aa Then
            If _delayBrake(iHandleDly) = _mascon.EmgBrake Then
                prsEr = _
                        Math.Max(prsEr - (prsEr + 1) / _envi.Fps, 0)
                '↑非常ゼロ
                _cabSounds.EmgBrake()
                '↑ブレーキ非常音
            Else
                Select Case _delayBrake(iHandleDly)
                    ' Value 2 lowers prsEr at a rate proportional to its square root. Value 0
                    ' recharges it toward the smaller of Mr and 5, taking air from Mr, with prsEr
                    ' rising by 4 times Mr's drop. Other values hold prsEr.
                    Case &H2
                        '↓非常減圧
                        If prsEr > 0 Then _
                            prsEr = CType(Math.Max(prsEr - Math.Sqrt(prsEr) * Spec.PrsMoveUp / (5 * _envi.Fps), 0), Single)
                    Case &H0
                        If prsEr < Math.Min(_compressor.Mr, 5) Then
                            Dim PrsBfDrn As Single = _compressor.Mr
                            _compressor.Mr = _compressor.Mr - Spec.PrsMoveDown / (10 * _envi.Fps)
                            prsEr = Math.Min(prsEr + 4 * (PrsBfDrn - _compressor.Mr), 5)
                            '↓非常弛緩
                            _cabSounds.EmgBrakeRel()
                        End If
                End Select
            End If
            '↓ブレーキパイプ
            If prsBp < prsEr Then _
                prsBp = Math.Min(prsBp + (prsEr - prsBp _
                + 0.1F) * Spec.PrsMoveDown * BPTOBC / (BPTOBC * _envi.Fps), prsEr)
            ' The brake pipe follows prsEr at a rate proportional to the gap plus 0.1, so it
            ' reaches prsEr instead of slowing forever; the clamp stops any overshoot.
            If prsBp > prsEr Then _
                prsBp = Math.Max(prsBp - (prsBp - prsEr _
                + 0.1F) * Spec.PrsMoveUp * BPTOBC / (BPTOBC * _envi.Fps), prsEr)
            '↓ブレーキシリンダ圧
            Dim PrsMaxEc As Single = Math.Min((5 - prsBp) * BPTOBC, Spec.PrsEmr) * AdaptLRatio
            ' The cylinder target grows as the pipe drops below 5: a pipe at 5 gives 0, and the
            ' target is capped at PrsEmr. On filling, the piston first travels to position 1000 at
            ' 2·Delta per frame and only then does pressure rise. On release, the piston retracts
            ' only once pressure is below 0.1.
            If PrsBc(0) < PrsMaxEc Then
                Dim PrsIncreFlowEc As Single = _
                         (PrsMaxEc - PrsBc(0) + 0.1F) * Spec.PrsMoveUp * 1.25F / _envi.Fps
                BcPos(0) += 2 * _envi.Delta
                If BcPos(0) >= 1000 Then
                    PrsBc(0) = _
                                Math.Min(PrsBc(0) + PrsIncreFlowEc, PrsMaxEc)
                    BcPos(0) = 1000
                End If
            ElseIf PrsBc(0) > PrsMaxEc Then
                PrsBc(0) = _
                            Math.Max(PrsBc(0) - (PrsBc(0) - PrsMaxEc _
                + 0.1F) * Spec.PrsMoveDown * 1.25F / _envi.Fps, PrsMaxEc)
                ' The release sound plays once per release, and the Else below clears the latch when
                ' BC sits at its target.
                If Not blnAirSnd Then
                    blnAirSnd = True
                    If PrsMaxEc < Spec.PrsOrd * 0.8F Then
                        _cabSounds.BrakeRelease()
                    Else
                        _cabSounds.BrakeReleaseFull()
                    End If
                End If
            Else
                If PrsBc(0) < 0.1F And BcPos(0) > 0 Then BcPos(0) = Math.Max(BcPos(0) - _envi.Delta, 0)
                blnAirSnd = False
            End If
            ' Under Aa both groups share one cylinder pressure.
            PrsBc(1) = PrsBc(0)
        Else
            ' For the other brake types, CrntBc is the target for prsEr (5 normally, 0 in
            ' emergency unless the type is Ec) and CrntBr is the commanded cylinder pressure.
            Dim CrntBc As Single = 5
            Dim CrntBr As Single = 0
            Dim PrsBrake As Single
            If _delayBrake(iHandleDly) = _mascon.EmgBrake Then  '**********非常
                If Spec.Brake = EBrakeType.Ec Then
                    CrntBr = Spec.PrsEmr
                Else
                    CrntBc = 0
                End If
            ElseIf Not blnCnsBrake Then '***********************************定速ブレーキ時でないとき
                ' A service notch maps linearly onto PrsOrd. For example, with MaxBrake 7 and
                ' CnsBrake 0, notch 3 gives 3/7·PrsOrd. While the constant-speed brake is on,
                ' CrntBr stays 0 and that braking comes only from current.
                CrntBr = Math.Max(Math.Min(_delayBrake(iHandleDly), _mascon.MaxBrake) + CInt(Spec.CnsBrake),
                                          0) * Spec.PrsOrd / (_mascon.MaxBrake + CInt(Spec.CnsBrake))

            End If
            ' PrsBrake is negative while the mean current brakes. Only with ElcAir 2 does that
            ' produce a negative PrsMaxEbPw, which lowers the air command to blend in the electric
            ' brake.
            PrsBrake = CurrentSum * _vehicleState.Direction
            Dim PrsMaxEbPw As Single
            If PrsBrake < 0 And Spec.ElcAir = 2 Then PrsMaxEbPw = PrsBrake * BaseCurrent * Convert.Pressure

            '↓ブレーキロック・ホールド
            If (PrsBrake < 0 Or blnCnsBrake) And
                _vehicleState.Speed >= _lineBreaker.ReviveLimit + 0.5F And Spec.ElcAir = 1 Then bEmr = True

            ' In the Hsc branch, prsSap moves toward CrntBr, falling at a square-root rate and
            ' rising with air taken from Mr. blnAirSnd and blnAirZeroSnd make each release sound
            ' play once until air is applied again. bEmr, set just above for ElcAir 1 while the
            ' electric brake works above the revive limit, zeroes the air command for group 1.
            If (Spec.Brake = EBrakeType.Hsc) Then
                If prsSap > CrntBr Then
                    prsSap = CType(Math.Max(prsSap - Math.Sqrt(prsSap) * Spec.PrsMoveDown / (2 * _envi.Fps), CrntBr),
                                                    Single)
                    If CrntBr = 0 Then
                        If Not blnAirZeroSnd Then
                            blnAirZeroSnd = True
                            _cabSounds.BrakeReleaseFull()
                        End If
                    Else
                        If Not blnAirSnd Then
                            blnAirSnd = True
                            If prsSap < Spec.PrsEmr * 0.8F Then
                                _cabSounds.BrakeRelease()
                            Else
                                _cabSounds.BrakeReleaseHigh()
                            End If

                        End If
                    End If
                Else

                    If blnAirZeroSnd And prsSap > 0 Then
                        blnAirZeroSnd = False
                        _cabSounds.BrakeApply()
                    End If
                    blnAirSnd = False

                    If prsSap < CrntBr And prsSap < _compressor.Mr Then
                        Dim mrs As Single = _compressor.Mr
                        _compressor.Mr = _compressor.Mr - Spec.PrsMoveUp / (24 * _envi.Fps)
                        prsSap = Math.Min(prsSap + (mrs - _compressor.Mr) _
                                          * 24, CrntBr)
                    End If
                End If
                '↓非常弛緩
                If prsEr < CrntBc And prsEr < _compressor.Mr Then
                    Dim mrm As Single = _compressor.Mr
                    _compressor.Mr = _compressor.Mr - (5.5F - prsEr) / (8 * Spec.Cars * _envi.Fps)
                    prsEr = Math.Min(prsEr + (mrm - _compressor.Mr) * 8, CrntBc)
                    _cabSounds.EmgBrakeRel()
                End If
                If prsEr > CrntBc Then
                    prsEr = Math.Max(prsEr - (prsEr + 0.5F) * 2 / _envi.Fps, CrntBc)
                    If prsEr - CrntBc > 0 Then _cabSounds.EmgBrake()
                End If
                ' The brake pipe follows prsEr at 2·(gap + 0.1)/Fps per frame.
                If prsBp < prsEr Then _
                    prsBp = Math.Min(prsBp + (prsEr - prsBp + 0.1F) * 2 / _envi.Fps, prsEr)
                If prsBp > prsEr Then _
                    prsBp = Math.Max(prsBp - (prsBp - prsEr + 0.1F) * 2 / _envi.Fps, prsEr)
                Dim PrsWork As Single
                ' When MRate is 1 or more, Int(MRate) is at least 1, so only group 1 is computed;
                ' otherwise both groups are.
                For i As Integer = CInt(Int(Spec.MRate)) To 1
                    If bEmr And i = 1 Then
                        PrsWork = 0
                    Else
                        PrsWork = Math.Max(prsSap + PrsMaxEbPw, 0)
                    End If

                    ' (1 − Int(prsBp/4.5)) is 1 while the pipe is below 4.5 and 0 from 4.5 up to
                    ' 9. A pipe drop below 4.5 therefore demands the full PrsEmr regardless of the
                    ' straight-air command.
                    CrntBr = Math.Max(PrsWork, _
                               (1 - Int(prsBp / 4.5F)) * Spec.PrsEmr) * AdaptLRatio
                    ' PrsDrc adds hysteresis. For example, with CrntBr 4, filling starts below
                    ' 3.21 and stops above 3.41, while release starts at 3.71 or more and stops at
                    ' 3.51. Direction 0 holds the pressure.
                    If PrsBc(i) < CrntBr * 0.94F - 0.55F Then _
                        PrsDrc(i) = 1
                    If PrsBc(i) >= CrntBr * 0.94F - 0.05F Then _
                        PrsDrc(i) = -1
                    Select Case PrsDrc(i)
                        Case -1
                            ' Near zero pressure, a release first retracts the piston; otherwise
                            ' pressure falls at a square-root rate. The single-line If/Else puts
                            ' both the fall and the 0.94·CrntBr − 0.25 stop in the Else part.
                            If PrsBc(i) < 0.02F And BcPos(i) > 0 Then BcPos(i) = Math.Max(BcPos(i) - _envi.Delta, 0) _
                            Else PrsBc(i) = CType(Math.Max(PrsBc(i) - Math.Sqrt(PrsBc(i)) _
            * Spec.PrsMoveDown * 1.25 / (2 * _envi.Fps), 0), Single) : _
            If PrsBc(i) < CrntBr * 0.94F - 0.25F Then PrsBc(i) = CrntBr * 0.94F - 0.25F : PrsDrc(i) = 0
                        Case 1

                            '********１油模圧上昇
                            Dim PrsIncreFlow As Single
                            Dim PrsBfDrn As Single
                            Dim DrainFlow As Single
                            PrsIncreFlow = (CrntBr - PrsBc(i)) _
                                           * Spec.PrsMoveUp * 1.25F / _envi.Fps
                            PrsBfDrn = _compressor.Mr
                            ' This is each group's share of the main reservoir draw: group 0 takes
                            ' (1−MRate)/24 and group 1 takes MRate/24, e.g. MRate 0.5 gives 1/48
                            ' each. Dividing the Mr drop by it below returns PrsIncreFlow as the
                            ' BC rise.
                            DrainFlow = (1 - i - Spec.MRate * Math.Sign(0.5 - i)) / 24

                            _compressor.Mr -= PrsIncreFlow * DrainFlow
                            ' Pressure first rises to 0.2. The piston then travels to 1000 with
                            ' the pressure held, and after that pressure keeps rising.
                            If PrsBc(i) >= 0.2F And BcPos(i) < 1000 Then
                                BcPos(i) += 2 * _envi.Delta
                            Else
                                PrsBc(i) += (PrsBfDrn - _compressor.Mr) / DrainFlow
                                If PrsBc(i) > CrntBr * 0.94F - 0.35F Then
                                    PrsBc(i) = Math.Max(CrntBr * 0.94F - 0.35F, 0)
                                    PrsDrc(i) = 0
                                End If
                            End If
                            ' CrntBc is only 5 or 0 here, so this apply sound plays during group 0
                            ' filling only when an emergency has set CrntBc to 0.
                            If i = 0 And CrntBc < 4.5F Then _cabSounds.BrakeApply()
                    End Select
                Next
            Else
                ' The remaining brake types command each group's cylinder directly: CrntBr plus
                ' the electric-brake offset, floored at 0, and 0 for group 1 when bEmr is set.
                ' prsSap is rewritten inside the loop, so group 1 leaves the final value.
                For i As Integer = CInt(Int(Spec.MRate)) To 1
                    '一編成内のブレーキシリンダー圧計算
                    If bEmr And i = 1 Then
                        CrntBc = 0
                    Else
                        CrntBc = Math.Max(CrntBr * AdaptLRatio + PrsMaxEbPw, 0)
                    End If
                    '↓ＳＡＰ指令値が自圧より大きいときSAPはCrntBcへ
                    If CrntBc >= prsSap + 0.1F Or CrntBc < prsSap Then prsSap = CrntBc

                    '↓ブレーキシャウト
                    If i = Spec.Head Then
                        If PrsBc(i) - prsSap >= 0.02F Then
                            If prsSap = 0 Then
                                If Not blnAirZeroSnd Then
                                    blnAirZeroSnd = True
                                    _cabSounds.BrakeReleaseFull()
                                End If
                            Else
                                If Not blnAirSnd Then
                                    blnAirSnd = True
                                    If PrsBc(i) < Spec.PrsEmr * 0.95F Then
                                        _cabSounds.BrakeRelease()
                                    Else
                                        _cabSounds.BrakeReleaseHigh()
                                    End If
                                End If
                            End If
                        Else
                            If PrsBc(i) - prsSap < 0.002F Then
                                blnAirSnd = False
                                blnAirZeroSnd = False
                            End If
                        End If
                    End If

                    ' Release falls at a rate proportional to pressure + 0.1 and stops at prsSap.
                    ' The piston retracts only after the pressure is nearly gone.
                    If PrsBc(i) > prsSap Then
                        If PrsBc(i) < 0.02F And BcPos(i) > 0 Then BcPos(i) = Math.Max(BcPos(i) - _envi.Delta, 0) _
                    Else PrsBc(i) = Math.Max(PrsBc(i) - (PrsBc(i) + 0.1F) _
            * Spec.PrsMoveDown / (BPTOBC * _envi.Fps), prsSap)

                    ElseIf PrsBc(i) < prsSap + 0.2F And PrsBc(i) < _compressor.Mr Then
                        '********１油模圧上昇
                        Dim PrsIncreFlow As Single
                        Dim PrsBfDrn As Single
                        Dim DrainFlow As Single
                        ' Filling flow scales with the square root of the gap to prsSap, so it
                        ' slows near the target and is 0 when the pressure already equals prsSap.
                        ' It only runs while the cylinder is below Mr.
                        PrsIncreFlow = _
                            CType(Math.Sqrt(prsSap - PrsBc(i)) _
                  * Spec.PrsMoveUp / (BPTOBC * _envi.Fps), Single)
                        PrsBfDrn = _compressor.Mr

                        DrainFlow = (1 - i - Spec.MRate * Math.Sign(0.5 - i)) / 16
                        _compressor.Mr -= PrsIncreFlow * DrainFlow


                        If PrsBc(i) >= 0.2F And BcPos(i) < 1000 Then
                            BcPos(i) += 2 * _envi.Delta
                        Else
                            ' The Mr drop divided by DrainFlow gives back PrsIncreFlow as the
                            ' cylinder rise, and the result is capped at prsSap.
                            PrsBc(i) = Math.Min(PrsBc(i) + (PrsBfDrn - _compressor.Mr) _
                                        / DrainFlow, prsSap)
                        End If
                    End If
                Next
            End If
        End If '******************************

        '空気圧ポンプ
        _compressor.Run()

        'ブレーキ減速
        Resist += Spec.Decelerate _
                                 * (PrsBc(0) * (1 - Spec.MRate) + PrsBc(1) * Spec.MRate) _
                                 * (1.5F * (1 + 0.03F * _vehicleState.Speed) / (1 + 0.07F * _vehicleState.Speed)) _
                                 * RailAdhesion(iRailAdhesion).sng _
                                 * Spec.AdhesionRnd(0) / (Spec.PrsOrd * ManWRate)

        ' The brake force added to Resist above weights the two groups' cylinders by MRate and is
        ' normalised by PrsOrd·ManWRate. The adhesion coefficient then falls with speed: (1 +
        ' 0.05v)/(1 + 0.1v) below 60, e.g. 0.6 at 40, and 85/(v + 85) above 60.
        Dim AdhesionBase As Single

        If _vehicleState.Speed < 60 Then
            AdhesionBase = Spec.Adhesion _
                      * RailAdhesion(iRailAdhesion).sng * (1 + 0.05F * _vehicleState.Speed) / (1 + 0.1F * _vehicleState.Speed)
        Else
            AdhesionBase = Spec.Adhesion _
                      * RailAdhesion(iRailAdhesion).sng * 85 / (_vehicleState.Speed + 85)
        End If

        Dim Dirc_VS(1) As Integer
        Dim VsMax As Single = 0
        Dim AdhesionMax As Single
        Dim idlVelocity As Single
        For i As Integer = 0 To 1
            idlVelocity = Velocity(i) - _vehicleState.Velocity
            ' Grip falls as slip speed grows, e.g. a difference of 5 gives (1.2)/(2) = 0.6 of the
            ' base value. It also scales with the group's share of mass through MRate and with
            ' FlangePrs.
            AdhesionMax = AdhesionBase * ((1 + 0.04F * Math.Abs(idlVelocity)) _
                        / (1 + 0.2F * Math.Abs(idlVelocity))) _
                        * Spec.AdhesionRnd(i) * Spec.Weight * Spec.MRate _
                        * ManWRate * GRAVITY _
                        * (1 - FlangePrs)
            ' A gripping group passes its whole force to the train. A slipping group accelerates
            ' its own wheels with the excess force over a small mass of 0.15·Weight·MRate and
            ' passes only AdhesionMax, in the slip direction, to the train. Dirc_VS records that
            ' direction for the exit test below.
            If Math.Abs(Vsf(i)) <= AdhesionMax And Not blnSlip(i) Then
                Dirc_VS(i) = 0
                ' 3.6 matches the units of Velocity, since distance per frame is
                ' Velocity/(3.6·Fps) in AddDistance. The result is halved because there are two groups.
                VsMax = VsMax + 3.6F * Vsf(i) / (Spec.Weight * (ManWRate + 0.15F) * 2)
            Else
                Dirc_VS(i) = Math.Sign(idlVelocity)
                If Dirc_VS(i) = 0 Then Dirc_VS(i) = Math.Sign(Vsf(i))
                Velocity(i) = Velocity(i) + 3.6F * (Vsf(i) - AdhesionMax * Dirc_VS(i)) _
                       / (0.15F * Spec.Weight * Spec.MRate * _envi.Fps)
                VsMax = VsMax + 3.6F * AdhesionMax * Dirc_VS(i) _
                        / (Spec.Weight * (ManWRate + 0.15F * (1 - Spec.MRate)) * 2)
                blnSlip(i) = True
            End If
        Next i


        '自列車運動比較
        With _vehicleState

            '列車運動
            .Velocity += (GradeResist + VsMax) / _envi.Fps '速度m毎秒
            ' Direction is saved before resistance is applied. If resistance alone would reverse
            ' the train, velocity stops at 0, and Resist is lowered by the overshoot speed times
            ' Fps so the Acceleration below matches the stop.
            Dim myDirc As Integer = .Direction
            .Velocity -= Resist * myDirc / _envi.Fps
            If .Direction <> myDirc Then
                Resist -= .Speed * _envi.Fps

                .Velocity = 0
            End If


            ' A group whose wheel speed is no longer on its recorded slip side ends its slip and
            ' takes the train velocity. A gripping group has Dirc_VS 0, so it is reset to the
            ' train velocity whenever the two differ.
            For i As Integer = 0 To 1
                If Not (Math.Sign(Velocity(i) - .Velocity) = Dirc_VS(i)) Then
                    blnSlip(i) = False
                    Velocity(i) = .Velocity
                End If
            Next i


            If Not Spec.Head = 0 Then
                ' When Head is non-zero the meter reads group 0's wheel speed, so slip shows on
                ' the speedometer; otherwise it reads the train speed.
                _materSpeed = Math.Abs(Velocity(0))
            Else
                _materSpeed = .Speed
            End If

            _indicator.Speed = _materSpeed

            Acceleration = GradeResist + VsMax - Resist * myDirc '加速度

            .AddDistance(.Velocity / (3.6F * _envi.Fps))

        End With


    End Sub

    ''' <summary>
    ''' Sets PrcTrain, the preceding train's position, from its list of timed points. updateSignals
    ''' uses that value, capped at LimitDst.
    ''' </summary>
    Private Sub ctrlPrcTrain()
        '-----------------------------------------
        '架空列車運動
        '-----------------------------------------
        While PrcTrainPoint(iPrcTrainPoint + 1).lng <> -1
            ' The point list ends with lng = −1. Points already passed are skipped, then position
            ' is interpolated linearly, e.g. times 100 and 200 with Dst 0 and 1000 give 500 at
            ' SimTime 150. After the last point, the last Dst holds.
            If PrcTrainPoint(iPrcTrainPoint + 1).lng <= _envi.SimTime Then
                iPrcTrainPoint += 1
            Else
                Dim a As Single = CType((_envi.SimTime - PrcTrainPoint(iPrcTrainPoint).lng) _
                                      / (PrcTrainPoint(iPrcTrainPoint + 1).lng - PrcTrainPoint(iPrcTrainPoint).lng), Single)
                PrcTrain = (1 - a) * PrcTrainPoint(iPrcTrainPoint).Dst _
                           + a * PrcTrainPoint(iPrcTrainPoint + 1).Dst
                Exit Sub
            End If
        End While
        ' Reached only after the terminator, so the train stays at the last point's Dst.
        PrcTrain = PrcTrainPoint(iPrcTrainPoint).Dst
    End Sub
#End Region


#Region "制御"

    ''' <summary>
    ''' The panel shows the cylinder pressure of the group named by Spec.Head. All five pressures
    ''' are multiplied by the same factor before display.
    ''' </summary>
    Private Sub updatePanel()
        With m_Panel
            .SetPressure(PrsBc(Spec.Head) * 98,
                         _compressor.Mr * 98,
                         prsSap * 98,
                         prsBp * 98,
                         prsEr * 98)
            .SetSpeed(_materSpeed)
            .SetTime(_envi.SimTime)
            .SetPower(_mascon.Power)
            .SetBrake(_mascon.Brake)
            .Refresh()
            .SetPilotlamp(_pilotlamp)
            .SetBrightness(_brightness.GetCurrentValue())
            .SetConstSpeed(blnConstant)
        End With
    End Sub

    Private Sub updateSignals()
        _section.UpdatePreTrainSection(Math.Min(PrcTrain, LimitDst))
        _section.UpdateCurrent(_vehicleState.Location)
        ' The flag is combined with Or, so a change found in any frame stays pending until
        ' refreshSignals handles it and clears the flag.
        _needToUpSig = _needToUpSig Or _section.UpdateSigns()
        _conductor.Repeater = _section.Forward.Sign > 0
    End Sub

    ''' <summary>
    ''' Handles signals from iSignaler onward that lie within BlockCount 25 m blocks ahead, at most
    ''' SIGCNT of them, kept in the m_sig ring by index Mod SIGCNT. Aspects change only when
    ''' flagged, but distances are recomputed on every call, scaled by the Z of the active view.
    ''' </summary>
    Private Sub refreshSignals()
        Dim k As Integer
        '表示中の35mブロックを抜ける信号がある時
        If _needToUpSig Then
            '新しい信号を内部変数に代入
            Dim i As Integer = iSignaler
            Do While Signaler(i).Dst \ 25 < _vehicleState.Block + m_Option.BlockCount _
                     And i < iSignaler + SIGCNT '***プリロード分も更新するため i < iSignaler + SIGCNT 追加
                If i < iSignaler + SIGCNT Then _
                    m_sig(i Mod SIGCNT).ChangeSignal(_section(Signaler(i).Section).Sign)
                i += 1
            Loop
            _needToUpSig = False
        End If

        k = iSignaler
        Do While Signaler(k).Dst \ 25 < _vehicleState.Block + m_Option.BlockCount And
                  k < iSignaler + SIGCNT '***プリロード分も更新するため k < iSignaler + SIGCNT 追加
            Dim Zi As Single = IIf(mnuViewer.Checked, _
                                   _viewer.Z, m_Panel.Z)
            m_sig(k Mod SIGCNT).SetDist(CType((Signaler(k).Dst - _vehicleState.Location) / Zi, Single))
            k += 1
        Loop
    End Sub

    ''' <summary>
    ''' Starts in neutral after a reload or when StartTerm is set, otherwise in forward. The
    ''' starting brake is released after a reload, position 1 for Aa, emergency when StartTerm is
    ''' set, and Brake67 otherwise; ATS is told each value.
    ''' </summary>
    Private Sub initHandle(ByVal reload As Boolean)
        Dim initReverser As Integer
        Dim initBrake As Integer

        If StartTerm <> -1 Or reload Then
            initReverser = 0
        Else
            initReverser = 1
        End If

        If reload Then
            initBrake = 0
        ElseIf Spec.Brake = EBrakeType.Aa Then
            initBrake = 1
        ElseIf StartTerm <> -1 Then
            initBrake = _mascon.EmgBrake
        Else
            initBrake = _mascon.Brake67
        End If

        _mascon.Initialize(initReverser, initBrake)
        _ats.MasconChanged(0)
        _ats.BrakeChanged(initBrake)
        _ats.ReverserChanged(initReverser)

        ' Filling the whole delay ring with the new command keeps stale entries from an earlier
        ' run from reaching the brake code after the reset.
        For i As Integer = 0 To _delayBrake.Length - 1
            _delayBrake(i) = _mascon.ComBrake
        Next

        iHandleDly = 0
    End Sub

    Private Sub initDoors(ByVal doorOpenFlag As Boolean)
        If doorOpenFlag Then
            ' A Door value of 0 or more opens the right side, otherwise the left; the pilot lamp
            ' goes off while the doors are open.
            Dim side As Boolean = _passenger.CurrentStation.Door >= 0
            _doorsL.Initialize(Not side)
            _doorsR.Initialize(side)
            _conductor.Initialize(True)

            _pilotlamp = False
            _ats.DoorOpened()

            doorOpend(False)
        Else
            _doorsL.Initialize(False)
            _doorsR.Initialize(False)
            _conductor.Initialize(False)

            _pilotlamp = True
            _ats.DoorClosed()
        End If
    End Sub

    ''' <summary>
    ''' Resets the run; blnRe true restarts in place instead of at station 1. Scenery and track
    ''' indices go back to their start, the handles and delay ring are reset before the brake
    ''' pressures, and each brake type gets starting pressures that match its starting handle
    ''' position.
    ''' </summary>
    Private Sub initialize(ByVal blnRe As Boolean)


        _ats.Initialize(StartTerm)

        iRailAdhesion = 0
        iSignaler = 1
        iVlcLim = 0
        iBack = 0
        _mbBack.SetTexture(_backImage(Back(iBack).lng).texture)

        iFog = 0
        iFogBk = 0
        iPointSnd = 0
        RailTypeFw = 0
        iAnnounce = 0
        iDoppler = 0

        _ourTrack.Initialize()

        iPrcTrainPoint = 0
        iGround = 0
        iMyRail = 0
        Dim k As Integer
        For k = 1 To 15
            Rails(k).Idx = 0
        Next k
        For k = 0 To 15
            Walls(k).Idx = 0
        Next k
        For k = 0 To 15
            Dikes(k).Idx = 0
        Next k
        For k = 0 To 15
            Poles(k).Idx = 0
        Next k

        iPlatform = 1
        iCrack = 1
        iFreeObj = 1

        initHandle(blnRe)
        _lineBreaker.Initialize()
        blnConstant = False
        ConstantVlc = 360

        ' With StartTerm set and no reload, the cylinders start at 0.875·PrsEmr and prsEr at 0
        ' (charged for Ec), matching the emergency or Aa handle position chosen in initHandle.
        If blnRe Or StartTerm = -1 Then
            PrsBc(0) = 0
        Else
            PrsBc(0) = Spec.PrsEmr * 0.875F
        End If
        PrsBc(1) = PrsBc(0)

        prsSap = 0

        'ブレーキ空気圧初期化
        If Spec.Brake = EBrakeType.Ec Or blnRe Or StartTerm = -1 Then
            prsEr = 5
        Else
            prsEr = 0
        End If

        prsBp = prsEr




        _compressor.Initialize()
        AcceleAim2 = 0

        ' The pistons start fully extended, so the first application raises pressure without
        ' piston travel.
        BcPos(0) = 1000
        BcPos(1) = BcPos(0)

        _airSusL.Initialize()
        _airSusR.Initialize()
        _dyn.Init()

        reAdhesionNr(0) = 1
        reAdhesionNr(1) = 1
        _vehicleState.Velocity = 0
        Velocity(0) = 0
        Velocity(1) = 0
        _materSpeed = 0
        PosStation = 1
        If Not blnRe Then
            _envi.SimTime = _sta(1).Arrival
            _passenger.SetCurretStation(1)
            ' Rnd returns a value in [0, 1), so the start point lies within 1 of station 1's
            ' position.
            _vehicleState.SetLocation(_sta(1).Pos + 2 * Rnd() - 1)
            _viewer.ReturnHome()
        Else
            _passenger.CurrentStationIndex = 1
            _vehicleState.Repair()
        End If

        Limit = PosStation - 1

        _beacon.SetLocation(0.0)
        simulateBeacon()

        _passenger.Now = 0
        setBodyMass()
        AdaptLRatio = 1

        ' Doors open at start only when the current station is PosStation and this is not a
        ' reload.
        initDoors(_passenger.CurrentStationIndex = PosStation AndAlso Not blnRe)
        m_Panel.SetPilotlamp(_pilotlamp)
        Dim ii As Integer = _passenger.CurrentStation.TimetableIndex
        m_Panel.Timetable.SetTextures(_timetableTextures(ii).Day, _timetableTextures(ii).Night)

        ' Clears the 60-entry passenger motion history and its write index.
        For k = 0 To 59
            Psgr.AglOld(k) = 0
            Psgr.VlcOld(k) = 0
            Psgr.AccOld(k) = 0
        Next k
        Psgr.Idx = 0
        RubVol = -10000
        blnBrakeSnd = False

        _cabSounds.Initialize()
        If mnuViewer.Checked Then _cabSounds.Suspend()

        'モーター初期化
        For k = 0 To 1
            iChMotor(k) = Vvvf(k, 0).Wav
        Next

        _showScoreTimer = 0
        _advice.Clear()
        '運転台モード-----------------------------------
        If m_Option.Controller = 2 Then
            ' In cab-controller mode, the serial input buffer is emptied and a single space is
            ' sent.
            AxMSComm1.InBufferCount = 0
            AxMSComm1.Output = " "
        End If
        '------------------------------------------------

    End Sub

    ''' <summary>
    ''' Reads everything waiting on the serial port at once and passes each vbCr-separated piece to
    ''' onComm, until the remainder is empty.
    ''' </summary>
    Private Sub inputComm()
        '運転台-----------------------------------------
        If AxMSComm1.InBufferCount = 0 Then Exit Sub

        Dim Tmp As String = CStr(AxMSComm1.Input)
        Do
            onComm(SplitLeft(Tmp, vbCr))
            Tmp = SplitRight(Tmp, vbCr)
        Loop Until Len(Tmp) = 0
    End Sub
#End Region

End Class
