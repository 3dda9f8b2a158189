' Builds the 3D route scenery in fixed 25-unit blocks around the train, loads the train's sound
' and panel setup, and runs the main frame loop and several menu commands. createNewBlock fills
' one slot of the blockFrames ring (slot = block mod BlockCount) from route lists that are scanned
' with persistent cursors, and changeBlock chains the block frames end to end along the track's
' curvature and slope. Run prepares devices and meshes, opens a route, then repeatedly calls
' elapse at about 16 per frame until _working turns False. The sound helpers are called per frame.
' The menu handlers suspend sound before a modal dialog and call restore afterwards.
Imports DxVBLib

Partial Public Class CMainForm
    Inherits CD3dForm

#Region " Load Rollingstock "

    ''' <summary>
    ''' Returns False when the train data or the panel fails to load. An ATS load failure only
    ''' clears _atsLoaded and loading continues. Train data must come first because the vehicle spec
    ''' below reads _mascon and Spec.
    ''' </summary>
    Private Function loadRollingstock() As Boolean

        If Not loadTraindat() Then Return False

        _atsLoaded = loadAts()

        ' Notch counts from the master controller and the car count are handed to the ATS agent
        ' through SetRsPorperty.
        Dim vehicleSpec As CAtsAgent.ATS_VEHICLESPEC
        With vehicleSpec
            .BrakeNotches = _mascon.MaxBrake
            .PowerNotches = _mascon.MaxPower
            .B67Notch = _mascon.Brake67
            .AtsNotch = _mascon.AtsCancel
            .Cars = Spec.Cars
        End With
        _ats.SetRsPorperty(vehicleSpec)

        ' When the train folder has no sound.cfg, one is generated from the folder's files into
        ' the temp directory, and that path is loaded instead. Only in this case is
        ' _cabSounds.SearchDirectory set to the train folder.
        Dim SoundCfg As String = m_TrainPath & "sound.cfg"
        If Not System.IO.File.Exists(SoundCfg) Then
            With New scfggen.SoundCfgGen()
                .SearchDirectory = m_TrainPath
                ' The generator's AutoBrake is True only for brake type Aa.
                .AutoBrake = (Spec.Brake = EBrakeType.Aa)
                SoundCfg = _bveTempDir & "sound.cfg"
                .Generate(SoundCfg)
            End With
            _cabSounds.SearchDirectory = m_TrainPath
        End If
        drawLogo(BackgroundLogo.Images.Loading, SoundCfg)

        m_LogForm.Add(_cabSounds.LoadFromFile(SoundCfg))

        '空気バネのサウンドを別システムに
        _airSusL.SetSounds(_cabSounds.AirSusLeft)
        ' Rnd() is in [0,1), so the factor lies in [0.95, 1.05). For example, Rnd 0.75 gives 1 +
        ' 0.5*0.05 = 1.025, which is 2050000. Left and right draw separately, so they usually
        ' differ.
        _airSusL.Response = CInt(2000000.0F * (1 + (Rnd() * 2 - 1) * 0.05F))
        _airSusR.SetSounds(_cabSounds.AirSusRight)
        _airSusR.Response = CInt(2000000.0F * (1 + (Rnd() * 2 - 1) * 0.05F))

        With _doorsL
            .Cars = Spec.Cars
            .OpenSound = _cabSounds.LeftDoorOpen
            .CloseSound = _cabSounds.LeftDoorClose
            .CloseDelay = 5000
        End With
        ' The panel takes each side's DoorLamp object directly from the door controller.
        m_Panel.LeftDoors = _doorsL.DoorLamp

        With _doorsR
            .Cars = Spec.Cars
            .OpenSound = _cabSounds.RightDoorOpen
            .CloseSound = _cabSounds.RightDoorClose
            .CloseDelay = 5000
        End With
        m_Panel.RightDoors = _doorsR.DoorLamp

        '車掌の性格
        _conductor.CloseDelay = 5000
        ' Int(Rnd()*3) yields 0, 1 or 2.
        _conductor.SetCharactor(CInt(Int(Rnd() * 3)))

        ' The panel is read last. If it fails, the function returns False with sounds, doors and
        ' ATS already set.
        If Not readPanel() Then Return False

        Return True
    End Function

#End Region

#Region " Create New Block "

    ''' <summary>
    ''' Returns a clone of the template with vertices 0 and 1, and also 4 and 5 when there are at
    ''' least 8, moved in x. Vertex 0 becomes pn.Bk minus vertex 3's x, and vertex 1 becomes pn.Fw
    ''' minus vertex 2's x (likewise 4 from 7 and 5 from 6). For example, pn.Bk 4 and vertex 3 at x
    ''' 1.5 put vertex 0 at x 2.5. A Nothing template gives Nothing.
    ''' </summary>
    Private Function transformPlatform(ByVal mb1 As Direct3DRMMeshBuilder3, ByVal pn As STwoPoints) As Direct3DRMMeshBuilder3
        If mb1 Is Nothing Then Return Nothing
        Dim v As D3DVECTOR
        Dim fX As Single
        ' The clone keeps the shared template unchanged, since the same template is reused for
        ' every block.
        transformPlatform = DirectCast(mb1.CloneObject(), Direct3DRMMeshBuilder3)
        With transformPlatform
            .SetPerspective(CONST_DBOOLFLAGS.D_TRUE)
            Dim m As Integer = .GetVertexCount()
            ' Exit Function still returns the clone assigned to the function name, so a mesh with
            ' fewer than 4 vertices comes back unstretched.
            If m < 4 Then Exit Function
            .GetVertex(3, v)
            fX = v.x
            .GetVertex(0, v)
            .SetVertex(0, pn.Bk - fX, v.y, v.z)
            .GetVertex(2, v)
            fX = v.x
            .GetVertex(1, v)
            .SetVertex(1, pn.Fw - fX, v.y, v.z)
            If m < 8 Then Exit Function
            .GetVertex(7, v)
            fX = v.x
            .GetVertex(4, v)
            .SetVertex(4, pn.Bk - fX, v.y, v.z)
            .GetVertex(6, v)
            fX = v.x
            .GetVertex(5, v)
            .SetVertex(5, pn.Fw - fX, v.y, v.z)
        End With
    End Function

    ''' <summary>
    ''' Block n covers distances n*25 to n*25+25, and Dst\25 maps a distance to its block (Dst 74 is
    ''' block 2). The block goes into slot n mod BlockCount, deleting whatever occupied it. With
    ''' BlockCount 10, block 23 replaces slot 3. Each list cursor is moved back while its entry lies
    ''' past this block, then forward while the next entry has started. It ends on the last entry at
    ''' or before the block, so blocks may be requested in either direction.
    ''' </summary>
    Private Sub createNewBlock(ByVal currentBlock As Integer)
        Dim i As Integer = currentBlock Mod m_Option.BlockCount
        Dim groundBlock As GroundBlocks = blockFrames(i)
        If Not (groundBlock Is Nothing) Then
            fmBase.DeleteChild(groundBlock.Base)
            groundBlock.Dispose()
        End If
        groundBlock = New GroundBlocks(m_rm, fmBase)
        blockFrames(i) = groundBlock
        groundBlock.Visible(0)
        ' The forward loop reads the entry after the cursor, so each list needs an entry beyond
        ' the last block requested.
        Do While MyRail(iMyRail).Dst \ 25 > currentBlock
            iMyRail -= 1
        Loop
        Do While MyRail(iMyRail + 1).Dst \ 25 <= currentBlock
            iMyRail += 1
        Loop
        ' Slot 0 of the block is the train's own track.
        groundBlock.AddMeshBuilder(0, mbRail(MyRail(iMyRail).lng))
        ' two(i) holds track i's lateral offset at the back (Bk) and front (Fw) of the block.
        ' Platforms and cracks later read it by Rw1 and Rw2. two(0) is never written, so the own
        ' track stays at offset 0.
        Dim two(15) As STwoPoints
        For i = 1 To 15
            With Rails(i)
                Do While .Rail(.Idx).Dst \ 25 > currentBlock
                    .Idx -= 1
                Loop
                Do While .Rail(.Idx + 1).Dst \ 25 <= currentBlock
                    .Idx += 1
                Loop
                If .Rail(.Idx).Flag Then
                    groundBlock.Visible(i)
                    groundBlock.AddMeshBuilder(i, mbRail(.Rail(.Idx).Typ))
                    '補正角度と，通過後傾き
                    Dim th0, th1 As Single
                    ' th0 is half the block's curve angle, and th1 adds the switch angle at this
                    ' block.
                    th0 = _ourTrack.GetAngle(currentBlock) / 2
                    th1 = th0 + _ourTrack.GetSwAngle(currentBlock)
                    '前端を底辺として延長している長辺線と，2つのレールと三角形を構成する接線の交点まで平行移動
                    Dim v0, u1 As PointF
                    With .Rail(.Idx)
                        v0.X = .x
                        v0.Y = .y
                    End With
                    ' The back offset is the track's x projected through th1.
                    Dim fBk As Single = CSng(v0.X * Math.Cos(th1))
                    two(i).Bk = fBk
                    ' When this track's next entry starts in the next block, the segment runs
                    ' straight from this offset to that one. Otherwise it stays parallel at a
                    ' constant offset.
                    If .Rail(.Idx + 1).Dst \ 25 = currentBlock + 1 Then
                        With .Rail(.Idx + 1)
                            u1.X = .x
                            u1.Y = .y
                        End With
                        Dim v1 As D3DVECTOR
                        ' v1 runs from the start point to the end point in block coordinates. Its
                        ' z is the 25-unit length shortened by both points' forward shifts along
                        ' the rotated axes.
                        v1.z = CSng(25 - v0.X * Math.Sin(th1) - u1.X * Math.Sin(th0))
                        v1.x = CSng(u1.X * Math.Cos(th0) - v0.X * Math.Cos(th1))
                        v1.y = u1.Y - v0.Y
                        Dim d As Single
                        ' The start point sits at z = v0.X*sin(th1). Stepping back d lengths of v1
                        ' brings it to z 0, the block's front edge, where the position is set.
                        d = CSng(v0.X * Math.Sin(th1) / v1.z)
                        groundBlock.SetTrackPosition(i, fBk - d * v1.x, v0.Y - d * v1.y, 0)
                        Dim up As D3DVECTOR
                        ' The up vector for the track segment. Its dot product with v1
                        ' is -x²y + y(x²+z²) - z²y = 0, so it stays perpendicular to v1 in the
                        ' plane of v1 and the vertical axis.
                        up.x = -v1.x * v1.y
                        up.y = CSng(v1.x ^ 2 + v1.z ^ 2)
                        up.z = -v1.z * v1.y
                        groundBlock.SetTrackOrientation(i, v1.x, v1.y, v1.z, up.x, up.y, up.z)
                        ' The front offset is the end point's x plus the slide along v1 that takes
                        ' its z shift back to the block end.
                        two(i).Fw = CSng(u1.X * Math.Cos(th0) + u1.X * Math.Sin(th0) * v1.x / v1.z)
                    Else
                        groundBlock.SetTrackPosition(i, fBk, v0.Y, 0)
                        groundBlock.SetTrackOrientation(i, 0, 0, 1, 0, 1, 0)
                        ' A parallel segment has the same offset at both ends.
                        two(i).Fw = two(i).Bk
                    End If
                End If
            End With
        Next
        '壁描画
        For i = 0 To 15
            With Walls(i)
                Do While .Wall(.Idx).Dst \ 25 > currentBlock
                    .Idx -= 1
                Loop
                Do While .Wall(.Idx + 1).Dst \ 25 <= currentBlock
                    .Idx += 1
                Loop
                With .Wall(.Idx)
                    If .Flag Then
                        If .Drc <= 0 Then groundBlock.AddMeshBuilder(i, mbWallL(.Typ))
                        If .Drc >= 0 Then groundBlock.AddMeshBuilder(i, mbWallR(.Typ))
                    End If
                End With
            End With
        Next
        '土手描画
        For i = 0 To 15
            With Dikes(i)
                Do While .Dike(.Idx).Dst \ 25 > currentBlock
                    .Idx -= 1
                Loop
                Do While .Dike(.Idx + 1).Dst \ 25 <= currentBlock
                    .Idx += 1
                Loop
                With .Dike(.Idx)
                    If .Flag Then
                        If .Drc <= 0 Then groundBlock.AddMeshBuilder(i, mbDikeL(.Typ))
                        If .Drc >= 0 Then groundBlock.AddMeshBuilder(i, mbDikeR(.Typ))
                    End If
                End With
            End With
        Next
        '架線柱描画
        For i = 0 To 15
            With Poles(i)
                Do While .Pole(.Idx).Dst \ 25 > currentBlock
                    .Idx -= 1
                Loop
                Do While .Pole(.Idx + 1).Dst \ 25 <= currentBlock
                    .Idx += 1
                Loop
                With .Pole(.Idx)
                    ' When Interval is False, a pole is placed only on even blocks.
                    If .Flag And (.Interval Or (currentBlock Mod 2 = 0)) Then
                        Dim mbPoleHold As Direct3DRMMeshBuilder3
                        Dim mbPole As Direct3DRMMeshBuilder3
                        ' Num 0 uses the single pole mesh, rotated half a turn about y when Locate
                        ' is positive. Other Num values shift their mesh by -3.8 per unit of
                        ' Locate.
                        If .Num = 0 Then
                            mbPoleHold = poleMesh(0)(.Typ)
                            If Not mbPoleHold Is Nothing Then
                                mbPole = DirectCast(mbPoleHold.CloneObject(), Direct3DRMMeshBuilder3)
                                If .Locate > 0 Then
                                    McD3dLib.Rotate(m_rm, mbPole, 0, 1, 0, CSng(Math.PI))
                                End If
                            End If
                        Else
                            mbPoleHold = poleMesh(.Num)(.Typ)
                            If Not mbPoleHold Is Nothing Then
                                mbPole = DirectCast(mbPoleHold.CloneObject(), Direct3DRMMeshBuilder3)
                                mbPole.Translate(-3.8F * .Locate, 0, 0)
                            End If
                        End If
                        groundBlock.AddMeshBuilder(i, mbPole)
                    End If
                End With
            End With
        Next
        '駅ホーム描画
        Do While Platform(iPlatform - 1).Dst \ 25 >= currentBlock
            iPlatform -= 1
        Loop
        Dim pn As STwoPoints
        Do While Platform(iPlatform).Dst \ 25 <= currentBlock
            With Platform(iPlatform)
                If .Dst \ 25 = currentBlock Then
                    Dim a As Integer
                    If .Rw2 >= 0 Then
                        ' pn is the lateral gap from Rw1 to Rw2 at back and front. Sign maps to a
                        ' as -1 and 0 give 0, and +1 gives 1. The stretched centre part goes on
                        ' Rw1, and the opposite side (b) goes on Rw2.
                        pn = New STwoPoints(two(.Rw2).Bk - two(.Rw1).Bk, two(.Rw2).Fw - two(.Rw1).Fw)
                        a = (Math.Sign(pn.Bk) + 1) \ 2
                        '中央部の描画
                        groundBlock.AddMeshBuilder(.Rw1, transformPlatform(centerPlatformMesh(a)(.Typ), pn))
                        groundBlock.AddMeshBuilder(.Rw1, transformPlatform(centerRoofMesh(a)(.Roof), pn))
                        '側線
                        Dim b As Integer = 1 - a
                        groundBlock.AddMeshBuilder(.Rw2, platformMesh(b)(.Typ))
                        groundBlock.AddMeshBuilder(.Rw2, roofMesh(b)(.Roof))
                    Else
                        ' A negative Rw2 selects the side directly: -1 gives a 0, and -2 gives a
                        ' 1.
                        a = -.Rw2 - 1
                        groundBlock.AddMeshBuilder(.Rw1, centerPlatformMesh(a)(.Typ))
                        groundBlock.AddMeshBuilder(.Rw1, centerRoofMesh(a)(.Roof))
                    End If
                    groundBlock.AddMeshBuilder(.Rw1, platformMesh(a)(.Typ))
                    '上屋
                    groundBlock.AddMeshBuilder(.Rw1, roofMesh(a)(.Roof))
                End If
            End With
            iPlatform += 1
        Loop

        'つまずき構造物の描画
        Do While Crack(iCrack - 1).Dst \ 25 >= currentBlock
            iCrack -= 1
        Loop
        Dim pn1 As STwoPoints
        Do While Crack(iCrack).Dst \ 25 <= currentBlock
            With Crack(iCrack)
                If .Dst \ 25 = currentBlock Then
                    pn1 = New STwoPoints(two(.Rw2).Bk - two(.Rw1).Bk, two(.Rw2).Fw - two(.Rw1).Fw)
                    groundBlock.AddMeshBuilder(.Rw1, transformPlatform(crackMesh((Math.Sign(pn1.Bk) + 1) \ 2)(.Typ), pn1))
                End If
            End With
            iCrack += 1
        Loop
        'ここから 0.40RC2 特殊信号機追加
        Dim l As Integer
        ' The scan starts at iSignaler and reads forward without moving it, stopping at the first
        ' signal beyond this block.
        i = iSignaler
        Do
            l = Signaler(i).Dst \ 25
            If currentBlock >= l Then
                If currentBlock = l Then
                    ' The distance within the block. For example, Dst 1030 in block 41 gives 5.
                    Dim fCrlFw As Single = CSng(Signaler(i).Dst - currentBlock * 25)
                    ' Signal objects come from a pool indexed by i mod SIGCNT, so an entry SIGCNT
                    ' positions later reuses the same object.
                    Dim t As Integer = i Mod SIGCNT
                    With m_sig(t)
                        .SetSignal(m_sigOrigin(Signaler(i).Idx))
                        Dim fY As Single = Signaler(i).y
                        ' A negative y both places the signal at height 4.8 and adds the extra
                        ' marker below.
                        If fY < 0 Then
                            fY = 4.8F
                        End If
                        .Translate(Signaler(i).x, fY, fCrlFw)
                        groundBlock.AddMeshBuilder(0, .mbSig)
                        If m_Option.EnableGlow Then groundBlock.AddMeshBuilder(0, .mbGlow)
                    End With
                    '架線の有無区間指標
                    If Signaler(i).y < 0 Then
                        Dim mb00 As Direct3DRMMeshBuilder3 = DirectCast(mbSignaler.CloneObject(), Direct3DRMMeshBuilder3)
                        mb00.Translate(Signaler(i).x, 0, fCrlFw)
                        groundBlock.AddMeshBuilder(0, mb00)
                    End If
                    _needToUpSig = True
                End If
            Else
                Exit Do
            End If
            i += 1
        Loop

        '制限速度標識
        i = iVlcLim
        Do
            Dim iDst As Integer = VlcLim(i).Dst \ 25
            If currentBlock >= iDst Then
                If (currentBlock = iDst) And VlcLim(i).Drc Then
                    Dim mb00 As Direct3DRMMeshBuilder3
                    ' The value 360 uses the separate unlimited mesh in place of digits.
                    If VlcLim(i).Vlc = 360 Then
                        mb00 = DirectCast(mbUnlimit.CloneObject(), Direct3DRMMeshBuilder3)
                    Else
                        mb00 = DirectCast(mbLimit(VlcLim(i).Pnt).CloneObject(), Direct3DRMMeshBuilder3)
                        Dim a As Integer = VlcLim(i).Vlc
                        ' b is the number of digits minus one, and the digits are added from most
                        ' significant, centred on x 0. For 85, b is 1: 8 goes at (0.5-1)*0.2 =
                        ' -0.1 and 5 goes at +0.1.
                        Dim b As Integer = CInt(Int(Math.Log10(a)))
                        Dim j As Integer
                        Dim c As Integer
                        Dim mb01 As Direct3DRMMeshBuilder3
                        For j = b To 0 Step -1
                            c = CInt(10 ^ j)
                            mb01 = DirectCast(mbLimitNum(a \ c).CloneObject, Direct3DRMMeshBuilder3)
                            mb01.Translate((CSng(b) / 2 - j) * 0.2F, 0, 0)
                            mb00.AddMeshBuilder(mb01, Nothing)
                            a = a Mod c
                        Next
                    End If
                    mb00.Translate(CSng(2.2 * VlcLim(i).Drc), 0, 0)
                    groundBlock.AddMeshBuilder(0, mb00)
                End If
            Else
                Exit Do
            End If
            i += 1
        Loop

        ' This scan starts at _beacon.Index and ends at the first beacon past this block. An
        ' exception while cloning or placing a beacon mesh is caught, and the block continues
        ' without that beacon.
        For i = _beacon.Index To _beacon.Count - 1
            Dim target As Beacon = _beacon(i)
            Dim iDst As Integer = target.Distance \ 25
            If currentBlock < iDst Then
                Exit For
            ElseIf currentBlock = iDst Then
                Try
                    Dim mb00 As Direct3DRMMeshBuilder3 = DirectCast(_mbBeacon(target.MeshType).CloneObject(), Direct3DRMMeshBuilder3)
                    mb00.Translate(0, 0, CSng(target.Distance - currentBlock * 25))
                    groundBlock.AddMeshBuilder(0, mb00)
                Catch ex As Exception
                End Try
            End If
        Next

        '駅停車
        i = PosStation
        Do
            Dim d As Integer = (currentBlock + 1) * 25
            Dim blk As Integer = _sta(i).Pos
            If d < blk Then Exit Do
            If (-Int(-blk / 25) = currentBlock + 1) And _sta(i).SignDir Then
                Dim mbStop0 As Direct3DRMMeshBuilder3 = DirectCast(mbStop.CloneObject(), Direct3DRMMeshBuilder3)
                mbStop0.Translate(CSng(1.8 * _sta(i).SignDir), 0, CSng(blk - currentBlock * 25))
                groundBlock.AddMeshBuilder(0, mbStop0)
            End If
            i += 1
        Loop

        '地面形状
        Do While Ground(iGround).Dst \ 25 > currentBlock
            iGround -= 1
        Loop
        Do While Ground(iGround + 1).Dst \ 25 <= currentBlock
            iGround += 1
        Loop
        Dim gndptn() As Integer = groundPattern(Ground(iGround).lng)
        groundBlock.SetGround(mbGround(gndptn(currentBlock Mod gndptn.Length)), RailHeight(currentBlock), _ourTrack.GetSlope(currentBlock))

        '自由オブジェクト
        Do While FreeObj(iFreeObj).Dst \ 25 >= currentBlock
            iFreeObj -= 1
        Loop
        Do While FreeObj(iFreeObj).Dst \ 25 <= currentBlock
            With FreeObj(iFreeObj)
                If .Dst \ 25 = currentBlock Then
                    Dim mbFreeObjHold0 As Direct3DRMMeshBuilder3 = mbFreeObj(.Idx)
                    If Not (mbFreeObjHold0 Is Nothing) Then
                        Dim mbFreeObj0 As Direct3DRMMeshBuilder3 = DirectCast(mbFreeObjHold0.CloneObject(), Direct3DRMMeshBuilder3)
                        McD3dLib.Rotate(m_rm, mbFreeObj0, 0, 1, 0, .Ang)
                        mbFreeObj0.Translate(.x, .y, CSng(.Dst - currentBlock * 25))
                        mbFreeObj0.SetPerspective(CONST_DBOOLFLAGS.D_TRUE)
                        groundBlock.AddMeshBuilder(.Rw, mbFreeObj0)
                    End If
                End If
            End With
            iFreeObj += 1
        Loop
    End Sub

    ''' <summary>
    ''' Rebuilds blocks according to _drawBlock: only the newest visible block for Forword, only the
    ''' oldest for Back, and every block after clearing all frames for All. None only repositions.
    ''' Every visible block is then placed end to end from the fmBase origin.
    ''' </summary>
    Private Sub changeBlock()
        Dim lightYaw As Single
        Dim gc1 As D3DVECTOR
        Dim v As D3DVECTOR
        Dim lp As D3DVECTOR
        '前方にブロックを追加，後方をブレイクイン
        Select Case _drawBlock
            Case EDrawBlock.All
                Dim l As Integer
                For l = 0 To BLOCKS - 1
                    If Not blockFrames(l) Is Nothing Then
                        fmBase.DeleteChild(blockFrames(l).Base)
                        blockFrames(l).Dispose()
                        blockFrames(l) = Nothing
                    End If
                Next
        End Select
        ' i is the last visible block, BlockCount - 1 past the vehicle's block.
        Dim i As Integer = _vehicleState.Block + m_Option.BlockCount - 1
        Dim j As Integer
        Dim th0 As Single
        Dim g As Integer
        For j = _vehicleState.Block To i
            If (j = i And _drawBlock = EDrawBlock.Forword) _
            Or (j = _vehicleState.Block And _drawBlock = EDrawBlock.Back) _
            Or (_drawBlock = EDrawBlock.All) Then createNewBlock(j)
            '方向変化
            Dim fRi As Single = _ourTrack.GetRadInv(j)
            ' The chord of a 25-length arc with inverse radius fRi. For example, fRi 0.001 gives x
            ' ≈ 0.3125 and z ≈ 24.997. A straight gives 0 and 25.
            If fRi = 0 Then
                lp.x = 0 : lp.z = 25
            Else
                lp.x = CSng((1 - Math.Cos(25 * fRi)) / fRi)
                lp.z = CSng(Math.Sin(25 * fRi) / fRi)
            End If
            ' The switch angle turns the heading before this block's chord, and the curve's 25*fRi
            ' turns it afterwards.
            th0 += _ourTrack.GetSwAngle(j)
            v.x = CSng(lp.x * Math.Cos(th0) + lp.z * Math.Sin(th0))
            v.z = CSng(-lp.x * Math.Sin(th0) + lp.z * Math.Cos(th0))
            th0 += 25 * fRi
            v.y = _ourTrack.GetSlope(j) * 25
            g = j Mod m_Option.BlockCount
            ' Every slot in the visible range must already hold a frame, which the None, Forword
            ' and Back cases rely on from earlier builds.
            blockFrames(g).Base.SetPosition(fmBase, gc1.x, gc1.y, gc1.z)
            ' The up vector stays near vertical, leaning against the slope rise v.y.
            blockFrames(g).Base.SetOrientation(fmBase, v.x, v.y, v.z, -v.y * v.x / 25, 25, -v.y * v.z / 25)
            gc1.x = gc1.x + v.x
            gc1.y = gc1.y + v.y
            gc1.z = gc1.z + v.z
        Next
        ' Light yaw subtracts the track compass heading, since fmBase turns with the track.
        lightYaw = _lightInitialYaw - _ourTrack.Compass
        Dim cosp As Single = CSng(Math.Cos(_lightPitch))
        fmLight.SetOrientation(fmBase, CSng(Math.Sin(lightYaw) * cosp), CSng(-(Math.Sin(_lightPitch))), CSng(Math.Cos(lightYaw) * cosp), 0, 1, 0)
        ' Resetting to None means later calls only reposition until a rebuild is requested again.
        _drawBlock = EDrawBlock.None
    End Sub

#End Region

#Region " Things for OpenFile "

    ''' <summary>
    ''' Builds the text panel, indicator, logo and input device, then the meshes. A requested path
    ''' opens directly; otherwise the train dialog is shown. The frame loop runs until something
    ''' clears _working.
    ''' </summary>
    Public Sub Run()

        Dim t, t0 As Integer

        _textPanel = New CTextPanel(CreateGraphics(), ddsBackBuffer)
        _textPanel.ScreenHeight = m_rc.Bottom
        _indicator = New CIndicator(_envi, lbNotch)
        bgLogo = New BackgroundLogo(m_rm, m_rootFrame)
        setSuperimposedLetter()
        drawLogo(BackgroundLogo.Images.Home)
        Dim sFile As String = System.Windows.Forms.Application.StartupPath & "\start.wav"
        ' The start sound plays only when no path was requested.
        If _reqestPath = "" Then
            If System.IO.File.Exists(sFile) Then
                SoundApi.Play(sFile, SoundApi.DwFlags.ASync)
            End If
        End If
        With m_Panel
            .SetD3drm(m_rm, m_rootFrame)
            .SetAspect(1.3333334F)
        End With

        joySettings.CreateDirectInput()

        ' Controller 1 starts the DirectInput device, and 2 opens the serial port given in the
        ' options.
        Select Case m_Option.Controller
            Case 1
                joySettings.StartDevice(Handle)
            Case 2
                AxMSComm1.CommPort = CShort(m_Option.Port)
                AxMSComm1.PortOpen = True
        End Select

        ' If mesh creation fails, Run returns before _working is set, so no loop runs.
        If Not createMeshBuilder() Then Exit Sub
        If Not createDefaultMesh() Then Exit Sub
        _working = True

        OpenFileDialog1.InitialDirectory = System.Windows.Forms.Application.StartupPath & "\railway\route"

        If _reqestPath <> "" Then
            openDoc(False, False)
        ElseIf selectTrain() Then
            openDoc(False, False)
        Else
            restore()
        End If

        _envi.SysTime = timeGetTime()
        Do While _working
            t = _envi.SysTime
            _envi.SysTime = timeGetTime()
            ' HiSpeed (outside viewer mode) skips the wait and fixes Delta at 200 per iteration.
            If HiSpeed And Not mnuViewer.Checked Then
                _envi.Delta = 200
            Else
                ' Each frame aims for 16: a 5-long frame sleeps 11, giving Delta ≈ 16. A 300-long
                ' frame skips the sleep and Delta is capped at 200.
                t0 = 16 - (_envi.SysTime - t)
                If t0 > 0 Then
                    System.Threading.Thread.Sleep(t0)
                    _envi.SysTime = timeGetTime()
                End If
                _envi.Delta = Math.Min(_envi.SysTime - t, 200)
            End If
            ' elapse runs only with a route open and the window not minimized. DoEvents keeps menu
            ' handlers running inside this loop.
            If _docOpened And WindowState <> System.Windows.Forms.FormWindowState.Minimized Then elapse()
            System.Windows.Forms.Application.DoEvents()
        Loop

    End Sub

#End Region

#Region " Running Noise "

    Private Sub runningNoise()
        Dim lngRem, Prs As Single
        ' Both values feed crossfades between the rail types behind and ahead: lngRem is the block
        ' fraction remaining, and Prs scales with speed.
        lngRem = _vehicleState.BlockRem / 25
        Prs = _vehicleState.Speed / 90
        _cabSounds.SetRoll(Prs, lngRem, RunSndTrack(MyRail(RailTypeBk).lng), RunSndTrack(MyRail(RailTypeFw).lng))
        _cabSounds.SetFlange(FlangePrs, lngRem, FlangeTrack(MyRail(RailTypeBk).lng), FlangeTrack(MyRail(RailTypeFw).lng))
        _cabSounds.SetSwitch(_vehicleState.Speed / 45.0F, 0)
        ' Tmp*(1-Tmp) peaks at 0.25 when Tmp is 0.5, at a speed of 11.54156*ln 2 ≈ 8. The shoe
        ' pitch factor is 1 at rest and falls toward 0.75 as speed rises, so with PrsBc 0 the rate
        ' starts at 22050.
        Dim Tmp As Single = CSng(Math.Exp(-_materSpeed / 11.54156F))
        _cabSounds.SetShoe(PrsBc(Spec.Head) / 5 * 4 * Tmp * (1 - Tmp) * Spec.Rub, CInt((10 + PrsBc(Spec.Head)) / 10 * 22050 * (1.05F ^ -_materSpeed * 0.25 + 0.75)))
    End Sub

    ''' <summary>
    ''' Passenger mass per car is Now*CarLen*0.07*55. ManWRate is 1 with no passengers and grows
    ''' with load.
    ''' </summary>
    Private Sub setBodyMass()
        Dim lngMnW As Single
        lngMnW = _passenger.Now * Spec.CarLen * 0.07F * 55.0F
        ManWRate = (Spec.Weight + lngMnW * Spec.Cars / 1000.0F) / Spec.Weight
        _dyn.m = Spec.Weight * 666.6667F / Spec.Cars + lngMnW
    End Sub

    ''' <summary>
    ''' In fullscreen, two renders run before sound resumes. The Doppler channel restarts only if it
    ''' was playing when suspended.
    ''' </summary>
    Private Sub restore()
        If m_Fullscreen Then
            render()
            render()
        End If
        If Not mnuViewer.Checked Then
            _cabSounds.Restore()
            If Not ChDoppler Is Nothing AndAlso ChDoppler.WasPlaying Then ChDoppler.PlayLooping()
        End If
    End Sub

    Private Sub suspendSound()
        If Not mnuViewer.Checked Then
            _cabSounds.Suspend()
            If Not ChDoppler Is Nothing Then ChDoppler.Suspend()
        End If
    End Sub

    ''' <summary>
    ''' Returns the shaking gain: 0 while the pilot lamp is on, twice _brownNoize until alighting
    ''' ends, once until boarding ends, and 0.32 times afterwards. Each call raises the body during
    ''' alighting and lowers it during boarding, so the total change depends on call count.
    ''' </summary>
    Private Function stirPassenger() As Single
        If _pilotlamp Then Return 0 '制御回路断
        Dim fGain As Single = _brownNoize
        If _envi.SimTime < _passenger.GetoffFinishTime Then
            _airSusL.UpBody(2.810248E-06F)
            _airSusR.UpBody(2.810248E-06F)
            Return fGain * 1 * 2
        ElseIf _envi.SimTime < _passenger.GetonFinishTime Then
            _airSusL.UpBody(-1.405124E-06F)
            _airSusR.UpBody(-1.405124E-06F)
            Return fGain * 1
        Else
            Return fGain * 0.32F
        End If
    End Function

    Private Sub setFlangeVol()
        Dim fNext As Single
        ' The target grows with front lateral force and curvature and is capped at 1. Values below
        ' 0.1, or speed under 5, silence it.
        fNext = Math.Min(Math.Abs(_dyn.FrontLateralSusForce) * 0.00002F * Spec.Rub + Math.Abs(_ourTrack.RadInvFront) * 10.0F, 1)
        If fNext < 0.1F Or _vehicleState.Speed < 5.0F Then fNext = 0
        If FlangePrs > fNext Then
            ' Rises jump straight to the target, while falls decay exponentially. For example,
            ' with Delta 16, a gap of 1 shrinks to 1/e^0.1 ≈ 0.905.
            FlangePrs = CSng(fNext + (FlangePrs - fNext) / Math.Exp(_envi.Delta / 160.0F))
        ElseIf FlangePrs < fNext Then
            FlangePrs = fNext
        End If
    End Sub

    ''' <summary>
    ''' Latches constant speed once, and only while power is on, the reverser is set and the device
    ''' exists. blnConstant blocks re-entry until cleared elsewhere.
    ''' </summary>
    Private Sub constantSpeed()
        If blnConstant Then Exit Sub
        If _mascon.ComPower <= 0 Then Exit Sub
        If _mascon.ComReverser = 0 Then Exit Sub
        ' Engagement needs at least 15 in the direction the reverser selects. The held value is
        ' rounded to an integer.
        If _vehicleState.Velocity * _mascon.ComReverser < 15.0F Then Exit Sub
        If Not Spec.ConstantDvc Then Exit Sub
        blnConstant = True
        ' The speed is held as a positive integer. For example, Velocity -20 with reverser -1
        ' gives 20.
        ConstantVlc = CInt(_vehicleState.Velocity * _mascon.ComReverser)
    End Sub

    ''' <summary>
    ''' Gain for sound index lngIdx1 between the back index lngIdx2 and the front index lngIdx3,
    ''' with square-root curves so power stays constant. fRate 0.25 gives back 0.5 and front ≈
    ''' 0.866. Below speed 5 it returns 0, and with equal back and front only a match gives 1.
    ''' </summary>
    Private Function crossfade(ByVal lngIdx1 As Integer, ByVal lngIdx2 As Integer, ByVal lngIdx3 As Integer) As Single
        If _vehicleState.Speed < 5.0F Then Return 0
        If lngIdx2 = lngIdx3 Then
            If lngIdx1 = lngIdx2 Then Return 1
            Return 0
        End If
        Dim fRate As Single = Math.Min(_vehicleState.BlockRem / Spec.CartDist, 1)
        If lngIdx1 = lngIdx2 Then
            Return CSng(Math.Sqrt(fRate))
        ElseIf lngIdx1 = lngIdx3 Then
            Return CSng(Math.Sqrt(1 - fRate))
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Sound and panel and viewer playback stop before the dialog. A cancel calls restore to
    ''' resume.
    ''' </summary>
    Private Sub mnuFileOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileOpen.Click
        suspendSound()
        m_Panel.StopAll()
        _viewer.StopAll()
        If selectTrain() Then
            openDoc(False, False)
        Else
            restore()
        End If
    End Sub

    ''' <summary>
    ''' Sound is suspended before initialize(False). No restore call follows here.
    ''' </summary>
    Private Sub mnuRestart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRestart.Click
        suspendSound()
        initialize(False)
    End Sub

    ''' <summary>
    ''' Old option values are saved before the modal dialog so changes can be detected afterwards.
    ''' </summary>
    Private Sub mnuOption_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOption.Click
        suspendSound()
        Dim i As Integer
        Dim j As Integer
        Dim m As Integer
        Dim flagDev As Boolean
        Dim oldGlow As Boolean
        With m_Option
            i = .BlockCount
            j = .Controller
            m = .Port
            oldGlow = .EnableGlow
            flagDev = .IsDevelopmentMode
            .TopMost = m_Fullscreen
            .ShowDialog()
            ' The old serial port closes only if it was in use (controller 2). Opening a new port
            ' with a route open shows the notch dialog, clears the input buffer and sends a space.
            If .Controller <> j Or .Port <> m Then
                If j = 2 Then AxMSComm1.PortOpen = False
                If .Controller = 2 Then
                    AxMSComm1.CommPort = CShort(.Port)
                    AxMSComm1.PortOpen = True
                    If _docOpened Then
                        tsNotch.TopMost = m_Fullscreen
                        tsNotch.ShowDialog()
                        AxMSComm1.InBufferCount = 0
                        AxMSComm1.Output = " "
                    End If
                End If
            End If

            'Developer's Mode
            If (.IsDevelopmentMode <> flagDev) Then
                setupMenuVisible()
                If Not .IsDevelopmentMode And mnuViewer.Checked Then changeViewerMode()
            End If

            'メニューの設定
            If (.BlockCount <> i) Or (.EnableGlow <> oldGlow) Then _drawBlock = EDrawBlock.All
        End With
        restore()
    End Sub

#End Region

End Class
