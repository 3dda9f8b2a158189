' Handles keyboard and menu input for the main simulator window, plus the steps that follow from
' it: jumping to a station, loading the ATS plugin, brake and power sounds, doors and fog. KeyDown
' and KeyUp go to a viewer handler or a driving handler, chosen by whether mnuViewer is checked.
' Driving keys change _mascon notches. Its BrakeChanged, PowerChanged and ReverserChanged events
' come back here and are passed on to _ats and _cabSounds. Dialogs and station jumps call
' suspendSound first and restore last, so a modal pause always ends with sound resumed.
Imports DxVBLib.CONST_D3DRMPROJECTIONTYPE
Imports DxVBLib.CONST_DBOOLFLAGS
Imports DxVBLib.CONST_D3DRMRENDERQUALITY
Imports System.Math

Partial Public Class CMainForm
    Inherits CD3dForm

#Region "フィールド変数"

    '3Dコントロールパネル　用

    'その他

#End Region


    ''' <summary>
    ''' Blends the current fog entry iFog with the previous entry iFogBk, weighted by weight =
    ''' BlockRem / 25. For example, with BlockRem 5 the weight is 0.2, so a current ZStart of 100
    ''' and a previous ZStart of 300 give 0.2*100 + 0.8*300 = 260. Colour channels and ZEnd are
    ''' blended the same way.
    ''' </summary>
    Private Sub setFog() '霧設定
        Dim weight As Single
        Dim weightBk As Single

        With Fog(iFog)
            ' Fog is switched off when the option is disabled or when the current entry's ZStart
            ' equals VIEWDIST.
            If .ZStart <> VIEWDIST And m_Option.EnableFog Then
                weight = _vehicleState.BlockRem / 25
                weightBk = 1 - weight
                '霧開始
                m_trainFrame.SetSceneFogParams(weight * .ZStart + weightBk * Fog(iFogBk).ZStart, _
                weight * .ZEnd + weightBk * Fog(iFogBk).ZEnd, _
                0)
                ' Each channel is blended in Single and then rounded by CInt before the ARGB
                ' colour is built.
                m_trainFrame.SetSceneFogColor(McD3dLib.CreateColorArgb( _
                CInt(weight * .Col.R + weightBk * Fog(iFogBk).Col.R), _
                CInt(weight * .Col.G + weightBk * Fog(iFogBk).Col.G), _
                CInt(weight * .Col.B + weightBk * Fog(iFogBk).Col.B)))
                m_trainFrame.SetSceneFogEnable(D_TRUE)
            Else
                m_trainFrame.SetSceneFogEnable(D_FALSE)
            End If
        End With
    End Sub

    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        suspendSound()
        ' Matching TopMost to the fullscreen flag keeps the dialog above the fullscreen window.
        ' The same pattern is used for the Pause key and the display config dialog.
        frmAbout.TopMost = m_Fullscreen
        frmAbout.ShowDialog()
        restore()
    End Sub

    Private Sub mnuConfigDisplay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuConfigDisplay.Click
        suspendSound()
        With SharedForm.DisplayConfig
            ' Cleared before showing, so the restart notice below reflects only changes made in
            ' this session of the dialog.
            .IsChanged = False
            .TopMost = m_Fullscreen
            .StartPosition = FormStartPosition.CenterParent
            .ShowDialog()
            If .IsChanged Then
                ' The message text comes from the lbErrors list at the DialogTexts.Restart index,
                ' with APPTITLE filled into its placeholder.
                MessageBox.Show(String.Format(lbErrors.Items(DialogTexts.Restart), APPTITLE), APPTITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End With
        restore()
    End Sub

    ''' <summary>
    ''' Asks for a train CSV. Returns True only when the user confirmed a path different from
    ''' _reqestPath, and then stores that path in _reqestPath. Re-picking the current train returns
    ''' False.
    ''' </summary>
    Private Function selectTrain() As Boolean
        Dim nam As String
        Dim res As DialogResult

        With OpenFileDialog1
            .Filter = "CSVファイル (*.csv)|*.csv|すべてのファイル|*.*"
            res = .ShowDialog
            nam = .FileName
        End With

        If nam = _reqestPath Or res = Windows.Forms.DialogResult.Cancel Then
            Return False
        Else
            _reqestPath = nam
            Return True
        End If
    End Function

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        'BVEの終了
        Me.Close()
    End Sub

    ''' <summary>
    ''' Input is ignored entirely until a document is open. After the mode-specific handler runs, F5
    ''' and Pause are checked in both viewer and driving mode.
    ''' </summary>
    Private Sub CMainForm_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If Not _docOpened Then Exit Sub
        If mnuViewer.Checked Then
            viewerKeyDown(e)
        Else
            drivingKeyDown(e)
        End If
        Select Case e.KeyCode
            Case Keys.F5
                If m_Option.IsDevelopmentMode Then
                    suspendSound()
                    ' Development-mode reload. Shift is passed as the first argument to openDoc,
                    ' so Shift+F5 and plain F5 reload differently.
                    openDoc(e.Shift, True) 'ファイル読み込み
                End If
            Case Keys.Pause
                ' Pause works like the About menu, but it also halts panel and viewer motion
                ' first, because the KeyUp that would zero it may not reach this form while the
                ' dialog is open.
                suspendSound()
                m_Panel.StopAll()
                _viewer.StopAll()
                frmAbout.TopMost = m_Fullscreen
                frmAbout.ShowDialog()
                restore()
        End Select
    End Sub

    ''' <summary>
    ''' Sets continuous motion rates on _viewer; viewerKeyUp zeroes them. The forward and back keys
    ''' reuse the reverser key assignments. Holding Control turns the arrow keys into rotation
    ''' instead of translation.
    ''' </summary>
    Private Sub viewerKeyDown(ByVal e As KeyEventArgs)
        With _keyAssign
            Select Case e.KeyCode
                Case .Item(CKeyAssign.EKeyIndex.r_f) '前進
                    _viewer.AccelerateZ = 1
                Case .Item(CKeyAssign.EKeyIndex.r_b) '後退
                    _viewer.AccelerateZ = -1
                Case .Item(CKeyAssign.EKeyIndex.up) '上昇
                    If e.Control Then
                        _viewer.RotateX = 1
                    Else
                        _viewer.AccelerateY = 1
                    End If
                Case .Item(CKeyAssign.EKeyIndex.down) '降下
                    If e.Control Then
                        _viewer.RotateX = -1
                    Else
                        _viewer.AccelerateY = -1
                    End If
                Case .Item(CKeyAssign.EKeyIndex.left) '左に
                    If e.Control Then
                        _viewer.RotateY = -1
                    Else
                        _viewer.AccelerateX = -1
                    End If
                Case .Item(CKeyAssign.EKeyIndex.right) '移動
                    If e.Control Then
                        _viewer.RotateY = 1
                    Else
                        _viewer.AccelerateX = 1
                    End If
                Case .Item(CKeyAssign.EKeyIndex.home)
                    _viewer.ReturnHomeSmoothly()
                Case .Item(CKeyAssign.EKeyIndex.zoomin) '　ズーム
                    _viewer.Zoom = 1
                Case .Item(CKeyAssign.EKeyIndex.zoomout) '　ズーム
                    _viewer.Zoom = -1
                Case Keys.F3
                    _viewPoint.ChangeLines()
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Applies one notch change per KeyDown, so key auto-repeat steps the lever repeatedly. The
    ''' lever block is chosen by Spec.LeverType, and the reverser, ATS, horn, panel and timetable
    ''' keys are checked afterwards in every lever type.
    ''' </summary>
    Private Sub drivingKeyDown(ByVal e As KeyEventArgs)
        With _keyAssign
            If Spec.LeverType = ELeverType.doubl Then
                Select Case e.KeyCode
                    Case .Item(CKeyAssign.EKeyIndex.p_p) 'P投入
                        ' When the autoret entry is set, power-up first releases brake notches one
                        ' at a time, and only raises power once the brake is at 0.
                        If (.Item(CKeyAssign.EKeyIndex.autoret) And (_mascon.Brake > 0)) Then
                            _mascon.Brake -= 1
                        ElseIf _mascon.Power < _mascon.MaxPower Then
                            _mascon.Power += 1
                        End If
                    Case .Item(CKeyAssign.EKeyIndex.p_n)
                        ' When the p_j entry is set, neutral jumps power straight to 0, and also
                        ' the brake when autoret is set. Otherwise it lowers power one notch,
                        ' stopping at 0.
                        If .Item(CKeyAssign.EKeyIndex.p_j) Then
                            _mascon.Power = 0
                            If .Item(CKeyAssign.EKeyIndex.autoret) Then
                                _mascon.Brake = 0
                            End If
                        ElseIf _mascon.Power > 0 Then
                            _mascon.Power -= 1
                        End If
                    Case .Item(CKeyAssign.EKeyIndex.b_r) 'BR
                        If _mascon.Brake > 0 Then _mascon.Brake -= 1
                    Case .Item(CKeyAssign.EKeyIndex.b_a)
                        ' Mirror of the power-up rule: with autoret set, braking first removes
                        ' power notches, then adds brake notches up to MaxBrake.
                        If (.Item(CKeyAssign.EKeyIndex.autoret) And (_mascon.Power > 0)) Then
                            _mascon.Power -= 1
                        ElseIf _mascon.Brake < _mascon.MaxBrake Then
                            _mascon.Brake += 1
                        End If
                    Case .Item(CKeyAssign.EKeyIndex.b_e)
                        _mascon.Brake = _mascon.EmgBrake
                        If .Item(CKeyAssign.EKeyIndex.autoret) Then
                            _mascon.Power = 0
                        End If
                End Select
            Else
                ' A single lever uses positive values for power and negative values for brake.
                ' Service braking stops at -MaxBrake, and emergency is one step beyond it.
                Select Case e.KeyCode
                    Case .Item(CKeyAssign.EKeyIndex.s_p) 'up
                        If _mascon.SingleLever < _mascon.MaxPower Then
                            _mascon.SingleLever += 1
                        End If
                    Case .Item(CKeyAssign.EKeyIndex.s_n)
                        If .Item(CKeyAssign.EKeyIndex.s_j) Then
                            _mascon.SingleLever = 0
                        Else
                            ' Moves one notch toward zero from either side. For example, -3
                            ' becomes -2, 2 becomes 1, and 0 stays 0.
                            _mascon.SingleLever -= Sign(_mascon.SingleLever)
                        End If
                    Case .Item(CKeyAssign.EKeyIndex.s_s)
                        If _mascon.SingleLever > -_mascon.MaxBrake Then
                            _mascon.SingleLever -= 1
                        End If
                    Case .Item(CKeyAssign.EKeyIndex.s_e)
                        ' With MaxBrake 8, service braking bottoms out at -8 and this sets -9.
                        _mascon.SingleLever = -_mascon.MaxBrake - 1
                End Select
            End If


            ' The reverser stays within -1 to 1. With r_j set, a key jumps straight to forward or
            ' reverse; otherwise each press moves one step. For example, from -1, pressing r_f
            ' gives 0, and a second press gives 1.
            Select Case e.KeyCode
                Case .Item(CKeyAssign.EKeyIndex.r_f)
                    If _mascon.Reverser < 1 Then
                        If .Item(CKeyAssign.EKeyIndex.r_j) Then
                            _mascon.Reverser = 1
                        Else
                            _mascon.Reverser += 1
                        End If
                    End If
                Case .Item(CKeyAssign.EKeyIndex.r_n) 'Nにする
                    If _mascon.Reverser <> 0 Then _mascon.Reverser = 0
                Case .Item(CKeyAssign.EKeyIndex.r_b) '後退にする
                    If _mascon.Reverser > -1 Then
                        If .Item(CKeyAssign.EKeyIndex.r_j) Then
                            _mascon.Reverser = -1
                        Else
                            _mascon.Reverser -= 1
                        End If
                    End If
            End Select
            Select Case e.KeyCode
                ' ATS keys pass their index 0 to 15 to the plugin; drivingKeyUp sends the matching
                ' KeyUp.
                Case .Item(CKeyAssign.EKeyIndex.atp0)
                    _ats.KeyDown(0)
                Case .Item(CKeyAssign.EKeyIndex.atp1)
                    _ats.KeyDown(1)
                Case .Item(CKeyAssign.EKeyIndex.atp2)
                    _ats.KeyDown(2)
                Case .Item(CKeyAssign.EKeyIndex.atp3)
                    _ats.KeyDown(3)
                Case .Item(CKeyAssign.EKeyIndex.atp4)
                    _ats.KeyDown(4)
                Case .Item(CKeyAssign.EKeyIndex.atp5)
                    _ats.KeyDown(5)
                Case .Item(CKeyAssign.EKeyIndex.atp6)
                    _ats.KeyDown(6)
                Case .Item(CKeyAssign.EKeyIndex.atp7)
                    _ats.KeyDown(7)
                Case .Item(CKeyAssign.EKeyIndex.atp8)
                    _ats.KeyDown(8)
                Case .Item(CKeyAssign.EKeyIndex.atp9)
                    _ats.KeyDown(9)
                Case .Item(CKeyAssign.EKeyIndex.atp10)
                    _ats.KeyDown(10)
                Case .Item(CKeyAssign.EKeyIndex.atp11)
                    _ats.KeyDown(11)
                Case .Item(CKeyAssign.EKeyIndex.atp12)
                    _ats.KeyDown(12)
                Case .Item(CKeyAssign.EKeyIndex.atp13)
                    _ats.KeyDown(13)
                Case .Item(CKeyAssign.EKeyIndex.atp14)
                    _ats.KeyDown(14)
                Case .Item(CKeyAssign.EKeyIndex.atp15)
                    _ats.KeyDown(15)
                Case .Item(CKeyAssign.EKeyIndex.horn0)
                    ' Each horn plays its cab sound and also reports its index (0, 1 or 2) to the
                    ' ATS plugin.
                    _cabSounds.PrimaryHorn()
                    _ats.HornBlow(0)
                Case .Item(CKeyAssign.EKeyIndex.horn1) '警笛
                    _cabSounds.SecondaryHorn()
                    _ats.HornBlow(1)
                Case .Item(CKeyAssign.EKeyIndex.horn2)
                    _cabSounds.MusicHorn()
                    _ats.HornBlow(2)
                Case .Item(CKeyAssign.EKeyIndex.constspd)
                    constantSpeed()
                ' In driving mode, the viewer's movement keys instead pan and zoom the cab panel.
                ' The signs are inverted relative to the key direction, and drivingKeyUp zeroes
                ' them.
                Case .Item(CKeyAssign.EKeyIndex.up) 'パネルを下に移動（逆
                    m_Panel.ShiftY = 1
                Case .Item(CKeyAssign.EKeyIndex.down) 'パネルを上に移動（逆
                    m_Panel.ShiftY = -1
                Case .Item(CKeyAssign.EKeyIndex.left) 'パネルを右に移動（逆
                    m_Panel.ShiftX = -1
                Case .Item(CKeyAssign.EKeyIndex.right) 'パネルを左に移動（逆
                    m_Panel.ShiftX = 1
                Case .Item(CKeyAssign.EKeyIndex.home) 'パネルを元に戻す
                    m_Panel.ReturnHomeSmoothly()
                Case .Item(CKeyAssign.EKeyIndex.zoomin)
                    m_Panel.Zoom = 1
                Case .Item(CKeyAssign.EKeyIndex.zoomout)
                    m_Panel.Zoom = -1
                Case .Item(CKeyAssign.EKeyIndex.num)
                    _indicator.ChangeLines()
                Case .Item(CKeyAssign.EKeyIndex.hidetable) '時刻表を消す
                    m_Panel.Timetable.SetVisible(Not m_Panel.Timetable.Visible)
                Case .Item(CKeyAssign.EKeyIndex.looktable) '時刻表をアップで見る
                    ' The timetable is forced visible before zooming. Releasing the key calls
                    ' m_Panel.ReturnOld to restore the previous panel view.
                    m_Panel.Timetable.SetVisible(True)
                    m_Panel.ZoominTimetable()
            End Select
            If m_Option.IsDevelopmentMode Then
                Select Case e.KeyCode
                    Case Keys.F6 'ドアスイッチ
                        ' A nonzero _doosSw makes repeated KeyDown events from a held F6 do
                        ' nothing until KeyUp resets it to 0.
                        If _doosSw Then Exit Select
                        ' If either door set is not closing, both are closed (state 1). Otherwise,
                        ' if any doors are still open, both reopen (state 3, which closes them
                        ' again on key release). Otherwise the side given by the station's Door
                        ' sign opens (state 2).
                        If Not _doorsL.IsClosing Or Not _doorsR.IsClosing Then
                            _doosSw = 1
                            _doorsL.Close()
                            _doorsR.Close()
                        ElseIf _doorsL.NumOfOpen Or _doorsR.NumOfOpen Then
                            _doosSw = 3
                            _doorsL.ReOpen()
                            _doorsR.ReOpen()
                        Else
                            _doosSw = 2
                            ' Door >= 0 selects the right side and a negative value selects the
                            ' left, the same rule setupGetonoffTime uses.
                            If _sta(PosStation).Door >= 0 Then
                                _doorsR.Open()
                            Else
                                _doorsL.Open()
                            End If
                        End If
                    Case Keys.F7
                        ' Development speed override: Shift adds 5, Control subtracts 5, and plain
                        ' F7 stops the train.
                        If e.Shift Then
                            _vehicleState.Velocity += 5.0
                        ElseIf e.Control Then
                            _vehicleState.Velocity -= 5.0
                        Else
                            _vehicleState.Velocity = 0
                        End If
                    Case Keys.F8
                        HiSpeed = Not HiSpeed
                End Select
            End If
        End With
    End Sub

    Private Sub AxMSComm1_OnComm(ByVal sender As Object, ByVal e As System.EventArgs) Handles AxMSComm1.OnComm
        '   Comm1イベントプロシージャ
        Const comEvReceive As Integer = 2

        ' Only the receive event, matched by the local constant, reacts, by sounding a beep; other
        ' comm events are ignored.
        Select Case AxMSComm1.CommEvent
            Case comEvReceive
                Beep()
        End Select
    End Sub

    Private Sub mnuFileColse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileColse.Click
        '列車を閉じる
        suspendSound()
        closeDoc()
    End Sub

    Private Sub closeDoc()
        ' Clearing the requested path means a later reload has nothing to reopen and a later
        ' selection of the same file counts as new.
        _reqestPath = "" 'リロード叩く事無し
        disposeDoc(False)
    End Sub

    '実際の描画
    Protected Overrides Sub renderFrame()
        ' With a document open, the 3D scene is rendered in perspective first, then the cab panel
        ' is rendered second in orthographic projection, except in viewer mode. Without a
        ' document, only the background logo is drawn.
        With m_rmViewport
            If _docOpened Then
                .SetProjection(D3DRMPROJECT_PERSPECTIVE)
                .Render(m_trainFrame)
                If mnuViewer.Checked = False Then
                    .SetProjection(D3DRMPROJECT_ORTHOGRAPHIC)
                    .Render(m_Panel.Frame)
                End If
            Else
                .SetProjection(D3DRMPROJECT_ORTHOGRAPHIC)
                .Render(bgLogo.Frame)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Menu handler that resets the run to a chosen station. The station number is the sender's
    ''' Index + 1, so menu item 0 is station 1. It resets ATS, announcements, time, speed and
    ''' position, replays beacons from the previous station, rebuilds doors and the timetable, and
    ''' then requests a full redraw.
    ''' </summary>
    Private Sub jumpStation(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim num As Integer '駅番号
        Dim j As Integer

        suspendSound()

        num = sender.Index + 1
        _ats.Initialize(StartTerm)
        iAnnounce = 0 '放送初期化
        iPrcTrainPoint = 0  '列車位置

        '時刻
        With _sta(num)
            ' Uses the arrival time when one is set (>= 0). Otherwise it uses departure minus
            ' stoppage. If neither is set, the simulation time is left unchanged.
            If .Arrival >= 0 Then
                _envi.SimTime = .Arrival
            ElseIf .Departure >= 0 Then
                _envi.SimTime = .Departure - .Stoppage
            End If
        End With
        blnConstant = False
        ' Constant-speed mode is switched off here, and its target speed is reset to 360.
        ConstantVlc = 360
        _vehicleState.Velocity = 0
        Velocity(0) = 0
        Velocity(1) = 0
        _materSpeed = 0

        PosStation = num
        ' Must run before the CurrentStation reads below, since the timetable index and door setup
        ' come from the passenger object's current station.
        _passenger.SetCurretStation(num)

        _vehicleState.SetLocation(_sta(num).Pos)

        Limit = num - 1
        ' Beacon processing restarts at the previous station's position, clamped to at least 0,
        ' and simulateBeacon replays beacons from there up to the new location.
        _beacon.SetLocation(Max(_sta(num - 1).Pos, 0))
        simulateBeacon()

        ' Passes whether the passenger object's current station index matches the chosen station.
        initDoors(_passenger.CurrentStationIndex = num)

        m_Panel.SetPilotlamp(_pilotlamp)

        j = _passenger.CurrentStation.TimetableIndex
        m_Panel.Timetable.SetTextures(_timetableTextures(j).Day, _timetableTextures(j).Night)
        _advice.Clear()

        _drawBlock = CMainForm.EDrawBlock.All

        restore()
    End Sub

    ''' <summary>
    ''' Halts panel and viewer motion started by held keys before the menu opens, then switches the
    ''' display to GDI.
    ''' </summary>
    Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup
        m_Panel.StopAll()
        _viewer.StopAll()
        flipToGdi()
    End Sub

    Protected Overrides Sub drawText()
        _textPanel.Draw(True)
    End Sub

    Private Sub CMainForm_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        If mnuViewer.Checked Then
            viewerKeyUp(e)
        Else
            drivingKeyUp(e)
        End If
    End Sub


    ''' <summary>
    ''' Up and down clear both rotation and vertical acceleration, and left and right clear both
    ''' rotation and sideways acceleration, because Control may have changed between press and
    ''' release.
    ''' </summary>
    Private Sub viewerKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        With _keyAssign
            Select Case e.KeyCode
                Case .Item(CKeyAssign.EKeyIndex.r_f) '前進
                    _viewer.AccelerateZ = 0
                Case .Item(CKeyAssign.EKeyIndex.r_b) '後退
                    _viewer.AccelerateZ = 0
                Case .Item(CKeyAssign.EKeyIndex.up) '上昇
                    _viewer.RotateX = 0
                    _viewer.AccelerateY = 0
                Case .Item(CKeyAssign.EKeyIndex.down) '降下
                    _viewer.RotateX = 0
                    _viewer.AccelerateY = 0
                Case .Item(CKeyAssign.EKeyIndex.left) '左に
                    _viewer.RotateY = 0
                    _viewer.AccelerateX = 0
                Case .Item(CKeyAssign.EKeyIndex.right) '移動
                    _viewer.RotateY = 0
                    _viewer.AccelerateX = 0
                Case .Item(CKeyAssign.EKeyIndex.zoomin) '　ズーム
                    _viewer.Zoom = 0
                Case .Item(CKeyAssign.EKeyIndex.zoomout) '　ズーム
                    _viewer.Zoom = 0
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Zeroes the panel pan and zoom rates set in drivingKeyDown, restores the panel after the
    ''' timetable close-up, and sends ATS key releases.
    ''' </summary>
    Private Sub drivingKeyUp(ByVal e As KeyEventArgs)
        With _keyAssign
            Select Case e.KeyCode
                Case .Item(CKeyAssign.EKeyIndex.up) '上移動（逆
                    m_Panel.ShiftY = 0
                Case .Item(CKeyAssign.EKeyIndex.down) '下移動（逆
                    m_Panel.ShiftY = 0
                Case .Item(CKeyAssign.EKeyIndex.left) '左移動（逆
                    m_Panel.ShiftX = 0
                Case .Item(CKeyAssign.EKeyIndex.right) '右移動（逆
                    m_Panel.ShiftX = 0
                Case .Item(CKeyAssign.EKeyIndex.zoomin)
                    m_Panel.Zoom = 0
                Case .Item(CKeyAssign.EKeyIndex.zoomout)
                    m_Panel.Zoom = 0
                Case .Item(CKeyAssign.EKeyIndex.looktable)
                    m_Panel.ReturnOld()
                Case .Item(CKeyAssign.EKeyIndex.atp0)
                    _ats.KeyUp(0)
                Case .Item(CKeyAssign.EKeyIndex.atp1)
                    _ats.KeyUp(1)
                Case .Item(CKeyAssign.EKeyIndex.atp2)
                    _ats.KeyUp(2)
                Case .Item(CKeyAssign.EKeyIndex.atp3)
                    _ats.KeyUp(3)
                Case .Item(CKeyAssign.EKeyIndex.atp4)
                    _ats.KeyUp(4)
                Case .Item(CKeyAssign.EKeyIndex.atp5)
                    _ats.KeyUp(5)
                Case .Item(CKeyAssign.EKeyIndex.atp6)
                    _ats.KeyUp(6)
                Case .Item(CKeyAssign.EKeyIndex.atp7)
                    _ats.KeyUp(7)
                Case .Item(CKeyAssign.EKeyIndex.atp8)
                    _ats.KeyUp(8)
                Case .Item(CKeyAssign.EKeyIndex.atp9)
                    _ats.KeyUp(9)
                Case .Item(CKeyAssign.EKeyIndex.atp10)
                    _ats.KeyUp(10)
                Case .Item(CKeyAssign.EKeyIndex.atp11)
                    _ats.KeyUp(11)
                Case .Item(CKeyAssign.EKeyIndex.atp12)
                    _ats.KeyUp(12)
                Case .Item(CKeyAssign.EKeyIndex.atp13)
                    _ats.KeyUp(13)
                Case .Item(CKeyAssign.EKeyIndex.atp14)
                    _ats.KeyUp(14)
                Case .Item(CKeyAssign.EKeyIndex.atp15)
                    _ats.KeyUp(15)
                Case Keys.F6 'ドアスイッチ
                    ' State 3 means F6 reopened the doors, so releasing the key closes them again.
                    ' Every release resets the switch so the next press is accepted.
                    If _doosSw = 3 Then
                        _doorsR.Close()
                        _doorsL.Close()
                    End If
                    _doosSw = 0
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Runs on every brake notch change with the previous value in def. It forwards the new notch
    ''' to ATS and, for the Aa brake type, drives the decompression sound.
    ''' </summary>
    Private Sub _mascon_BrakeChanged(ByVal def As Integer) Handles _mascon.BrakeChanged
        Dim val As Integer

        val = _mascon.Brake
        _ats.BrakeChanged(val)
        If Spec.Brake = EBrakeType.Aa Then
            If val = 2 Then
                ' The sound starts only at notch 2, only when prsEr is positive, and only once;
                ' blnBrakeSnd remembers that it is playing so any other notch stops it exactly
                ' once.
                If Not (blnBrakeSnd) And prsEr > 0 Then
                    blnBrakeSnd = True
                    _cabSounds.DecompStart()
                End If
            Else
                If blnBrakeSnd Then
                    blnBrakeSnd = False
                    _cabSounds.DecompStop()
                End If
            End If
        End If
        ' The second argument is True when the new notch is an end position, either emergency or
        ' released (0).
        _cabSounds.BrakeChangeed(def, val = _mascon.EmgBrake Or val = 0)
    End Sub

    Private Sub _mascon_PowerChanged(ByVal def As Integer) Handles _mascon.PowerChanged
        Dim val As Integer

        val = _mascon.Power
        ' ATS receives the signed notch. Abs is applied only for the end-position test passed to
        ' the cab sounds.
        _ats.MasconChanged(val)
        val = Abs(val)
        _cabSounds.PowerChangeed(def, val = _mascon.MaxPower Or val = 0)
        ' Any power change with a positive def cancels constant-speed mode.
        If def > 0 Then blnConstant = False
    End Sub

    ''' <summary>
    ''' Finds and loads the ATS plugin DLL. Returns False only when the DLL exists but fails to
    ''' load. A missing DLL is logged as a train error but still returns True.
    ''' </summary>
    Private Function loadAts() As Boolean
        Dim cfg As String
        Dim dll As String

        'CONFIGファイル
        cfg = m_TrainPath & "ats.cfg"
        If System.IO.File.Exists(cfg) Then
            drawLogo(BackgroundLogo.Images.Loading, cfg)
            Try
                ' Only the first line of ats.cfg is read, and it is taken as the DLL path.
                With System.IO.File.OpenText(cfg)
                    dll = .ReadLine
                    .Close()
                End With
            Catch e As Exception
                ' If reading fails, dll stays Nothing. InStr then returns 0, so dll becomes
                ' m_TrainPath alone, File.Exists on it is false, and the missing-file error is
                ' logged.
                m_LogForm.Add("", CErrorForm.ErrorLevel.Warning, String.Format("{0}: {1}", e.Message, cfg))
            End Try
            ' A path without a colon is treated as relative to the train folder; one with a colon,
            ' such as a drive letter, is used as is.
            If InStr(dll, ":") = 0 Then
                dll = m_TrainPath & dll
            End If
        Else
            cfg = String.Empty
            dll = Application.StartupPath & "\Default\"
            ' Without a config file, a default DLL from the Default folder under the startup path
            ' is used, chosen by Spec.PassageAlarm being 2 or not.
            If Spec.PassageAlarm = 2 Then
                dll &= "ats1.dll"
            Else
                dll &= "ats2.dll"
            End If
        End If

        drawLogo(BackgroundLogo.Images.Loading, dll)
        If System.IO.File.Exists(dll) Then
            If _ats.Load(dll) = False Then
                m_LogForm.Add(cfg, _
                   CErrorForm.ErrorLevel.Err_TrainError, _
                            String.Format("{0}: {1}", _
                        New System.IO.FileLoadException().Message, _
                        dll))

                Return False
            End If
            ' An unsupported version is only logged as a warning; the loaded plugin is still used.
            If Not _ats.IsSupportedVersion Then
                m_LogForm.Add(dll, CErrorForm.ErrorLevel.Warning, "This version is not supported")
            End If
        Else
            m_LogForm.Add(cfg, _
              CErrorForm.ErrorLevel.Err_TrainError, _
                  String.Format("{0}: {1}", _
                          New System.IO.FileNotFoundException().Message, _
                          dll))
        End If

        Return True
    End Function

    Private Sub _mascon_ReverserChanged() Handles _mascon.ReverserChanged
        Dim val As Integer

        val = _mascon.Reverser
        ' Both ATS and the cab sounds receive the new reverser value, in the range -1 to 1.
        _ats.ReverserChanged(val)
        _cabSounds.ReverserChanged(val)
    End Sub

    Private Sub _lineBreaker_Change(ByVal bef As CLineBreaker.ECircuit) Handles _lineBreaker.Change
        ' bef is the circuit state before the change. The off sound plays when leaving a non-Open
        ' state and the on sound plays when entering one, so a change between two non-Open states
        ' plays both.
        If bef <> CLineBreaker.ECircuit.Open Then _cabSounds.BreakerOff()
        If _lineBreaker.Circuit <> CLineBreaker.ECircuit.Open Then _cabSounds.BreakerOn()
    End Sub

    ''' <summary>
    ''' Acts only while the doors are closing: it reopens them if some are still open, otherwise it
    ''' opens them fully. Doors that are already open are left alone.
    ''' </summary>
    Private Sub openDoor(ByVal doors As CDoors)
        With doors
            If .IsClosing Then
                If .NumOfOpen Then
                    .ReOpen()
                Else
                    .Open()
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Runs when doors open. It does nothing unless the train lies within the current station's
    ''' PosBk to PosFw range. Otherwise it schedules boarding, plays the station announcement and
    ''' records the stop position.
    ''' </summary>
    Private Sub doorOpend(ByVal errorPrintFlag As Boolean)
        '扉が開いた瞬間呼
        If _vehicleState.Location < _passenger.CurrentStation.PosBk Or _vehicleState.Location > _passenger.CurrentStation.PosFw Then Exit Sub
        Call setupGetonoffTime()

        If _passenger.CurrentStation.WaveArr IsNot Nothing Then
            ' Failures creating or playing the announcement are swallowed, so a bad sound file
            ' does not stop the door sequence.
            Try
                _cabSounds.StationAnnounce = New CDsWave(_passenger.CurrentStation.WaveArr)
                _cabSounds.StationAnnounce.PlayNew(0, 0, 0)
            Catch
            End Try
        End If

        _stopedPos = _vehicleState.Location

        If errorPrintFlag Then
            ' Overrun is the stop position minus the station position, so it is positive when the
            ' train stopped past the mark. The score then appears 5000 simulation-time units later
            ' through timerShowScore.
            _advice.Overrun = _stopedPos - _sta(PosStation).Pos
            _showScoreTimer = _envi.SimTime + 5000
        End If
    End Sub

    ''' <summary>
    ''' Starts boarding timing at the current simulation time, on the door side chosen by the
    ''' station's Door sign: &gt;= 0 for right, negative for left.
    ''' </summary>
    Private Sub setupGetonoffTime()

        _passenger.SetGetoffStart(_envi.SimTime)
        If _passenger.CurrentStation.Door >= 0 Then
            _doorsR.GetsonPassenger(_passenger.TimeGetonoff, _passenger.NextA)
        Else
            _doorsL.GetsonPassenger(_passenger.TimeGetonoff, _passenger.NextA)
        End If

    End Sub

    ''' <summary>
    ''' Polled timer: 0 means no score is pending. Once the simulation time reaches the stored time,
    ''' the timer fires once, resets to 0, refreshes the timetable textures for the current station
    ''' and records the stop. The flag passed says whether the station has an arrival time.
    ''' </summary>
    Private Sub timerShowScore()
        Dim i As Integer
        If _showScoreTimer = 0 OrElse _envi.SimTime < _showScoreTimer Then Exit Sub
        _showScoreTimer = 0
        i = _passenger.CurrentStation.TimetableIndex
        m_Panel.Timetable.SetTextures(_timetableTextures(i).Day, _timetableTextures(i).Night)
        _advice.AddStopInfo(_passenger.CurrentStation.Arrival >= 0)
    End Sub

End Class
