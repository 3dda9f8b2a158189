' Declares the record types and enums that hold the vehicle specification, passenger motion
' history and distance-keyed route entries, and adds the main form's event handlers and entry
' point. When the vehicle enters a new block, updateIndexes moves a set of cursor indexes through
' the distance-sorted route arrays so later code reads the entry in force at the train's block.
' Door, beacon, location, signal and simulation-time events pass state on to the ATS agent,
' passenger model, sounds and advice panel. Mouse handlers turn the camera only while the viewer
' menu item is checked, and Main starts the form after a single-instance check and an optional
' display dialog.
Option Explicit On 
Partial Public Class CMainForm
    Inherits CD3dForm

#Region "DECLARE"

#Region "STRUCTURE"

    Private Structure Spec_Type
        Public Accele As Single
        Public Decelerate As Single
        Public Adhesion As Single
        Public AdhesionRnd() As Single
        Public ReAdhesion As Integer
        Public Head As Integer
        Public Brake As EBrakeType
        Public ElcAir As Integer
        Public PrsOrd As Single
        Public PrsEmr As Single
        Public PrsMoveUp As Single
        Public PrsMoveDown As Single
        Public CrntPUp As Integer
        Public CrntPDown As Integer
        Public CrntBUp As Integer
        Public CrntBDown As Integer
        Public ConstantDvc As Boolean
        Public CnsBrake As Boolean
        Public AdaptLoad As Integer
        Public Atsp As Boolean
        Public Atc As Boolean
        Public AutoSc As Boolean
        Public Eb As Boolean
        Public PassageAlarm As Integer
        Public Weight As Integer
        Public Cars As Integer
        Public MRate As Single
        Public CarLen As Single
        Public CartDist As Single
        Public ResistRa As Single
        Public ResistRb As Single
        Public ResistRc As Single
        Public ResistC As Single
        Public ResistG As Single
        Public ReplyEmr As Integer
        Public LeverType As ELeverType
        Public Rub As Single

        Public x As Single
        Public y As Single
        Public z As Single

        ''' <summary>
        ''' Array fields of a Structure start as Nothing, so this must run before AdhesionRnd is
        ''' indexed; ReDim (1) gives two elements, 0 and 1.
        ''' </summary>
        Public Sub Initialize()
            ReDim AdhesionRnd(1)
        End Sub
    End Structure

    Private Structure Psgr_Type
        Public AglOld() As Single
        Public VlcOld() As Single
        Public AccOld() As Single
        Public ForceAccOld() As Single
        Public Idx As Integer
        Public ForceOut As Single

        ''' <summary>
        ''' Gives each history array 60 elements, indexes 0 to 59; until then they are Nothing.
        ''' </summary>
        Public Sub Initialize()
            ReDim AglOld(59)
            ReDim VlcOld(59)
            ReDim AccOld(59)
            ReDim ForceAccOld(59)
        End Sub
    End Structure

    Private Structure CarTurn_Type
        Public CarAngle() As Single
        Public CarX() As Single
        Public Brdr() As Single
        Public BgX() As Single
        Public BgY, PitchPos, OriTrack As Single
        ''' <summary>
        ''' Allocates four elements for CarAngle, CarX and Brdr and two for BgX; until then these
        ''' arrays are Nothing.
        ''' </summary>
        Public Sub Initialize()
            ReDim CarAngle(3)
            ReDim CarX(3)
            ReDim Brdr(3)
            ReDim BgX(1)
        End Sub
    End Structure

    Private Structure STwoPoints
        Public Fw As Single
        Public Bk As Single
        ''' <summary>
        ''' Arguments arrive back first, then forward, the reverse of the field declaration order.
        ''' </summary>
        Public Sub New(ByVal b As Single, ByVal f As Single)
            Bk = b
            Fw = f
        End Sub
    End Structure

    Private Structure Convert_Type
        Public Resist As Single
        Public Pressure As Single
        Public Current As Single
        Public ManWeight As Single
    End Structure

    Private Structure Doppler_Type
        Public Dst As Integer
        Public x, y As Single
        Public File As String
    End Structure

    Private Structure VlcLim_Type
        ''' <summary>
        ''' As with the other Dst fields, updateIndexes turns this into a block number by integer
        ''' division by 25, so 130 falls in block 5.
        ''' </summary>
        Public Dst As Integer
        Public Vlc As Integer
        Public Drc As Integer
        Public Pnt As Integer
    End Structure

    Private Structure DstPlusLng
        Public Dst As Integer
        Public lng As Integer
    End Structure

    Private Structure DstPlusSng
        Public Dst As Integer
        Public sng As Single
    End Structure

    Private Structure DstPlusStr
        Public Dst As Integer
        Public str As String
    End Structure

    Private Structure Vvvf_Type
        Public frq As Integer
        Public Wav As Integer
        Public vol As Integer
    End Structure

    Private Structure Crack_Type
        Public Dst As Integer
        Public Rw1 As Integer
        Public Rw2 As Integer
        Public Typ As Integer
    End Structure

    Private Structure Fog_Type
        Public Dst As Integer
        Public ZStart As Integer
        Public ZEnd As Integer
        Public Col As Color
    End Structure

    Private Structure FreeObj_Type
        Public Dst As Integer
        Public Rw As Integer
        Public Idx As Integer
        Public x, y, Ang As Single
    End Structure

    Private Structure NotchPull_Type
        Public CM0 As Single
        Public CB As Single
        Public cm1 As Single
        Public cm2 As Single
        Public CExp As Single
        Public Vlc1 As Integer
        Public Vlc2 As Integer
    End Structure

    Private Structure Platform_Type
        Public Dst As Integer
        Public Rw1 As Integer
        Public Rw2 As Integer
        Public Roof As Integer
        Public Typ As Integer
    End Structure

    Private Structure Pole_Type
        Public Dst As Integer
        Public Num As Integer
        Public Typ As Integer
        Public Locate As Integer
        Public Interval As Boolean
        Public Flag As Boolean
    End Structure

    Private Structure Rail_Type
        Public Dst As Integer
        Public x, y As Single
        Public Typ As Integer
        Public Flag As Boolean
    End Structure

    Private Structure Relay_Type
        Public Dst As Integer
        Public Typ As Integer
        Public x, y As Single
    End Structure

    Private Structure SBackImage
        Public x As Integer
        Public texture As DxVBLib.Direct3DRMTexture3
    End Structure

    Private Structure SBeacon
        Public Dist As Integer
        Public TypeOfX As Integer
        Public TypeOfB As Integer
        Public Value As Integer
        Public CoupleSig As Integer
    End Structure

    Private Structure SPoles
        Public Pole() As Pole_Type
        Public Idx As Integer
    End Structure

    Private Structure Signaler_Type
        Public Dst As Integer
        Public X, Y As Single
        Public Idx As Integer
        Public Section As Integer
    End Structure

    Private Structure TimetableTexture
        Public Day As DxVBLib.Direct3DRMTexture3
        Public Night As DxVBLib.Direct3DRMTexture3
    End Structure

    Private Structure Wall_Type
        Public Dst As Integer
        Public Typ As Integer
        Public Drc As Integer
        Public Flag As Boolean
    End Structure

    Private Structure SWalls
        Public Wall() As Wall_Type
        Public Idx As Integer
    End Structure

    Private Structure SDikes
        Public Dike() As Wall_Type
        Public Idx As Integer
    End Structure

    Private Structure SRails
        Public Rail() As Rail_Type
        Public Idx As Integer
    End Structure

#End Region

#Region "ENUM"

    Private Enum DialogTexts
        Quit
        Restart
        D3drmError
        DsoundError
        TrainNotFound
        InvalidResolution
    End Enum

    Public Enum EBrakeType
        Hsc
        Ec
        Aa
    End Enum

    Private Enum ELeverType
        doubl
        singl
    End Enum

#End Region

#End Region

#Region "DECLARE"

    Public Enum EDrawBlock
        None
        Back
        Forword
        All
    End Enum

#End Region

    ''' <summary>
    ''' Moves each route cursor to match _vehicleState.Block. For most arrays a back-then-forward
    ''' pair of loops leaves the cursor on the last entry whose Dst \ 25 is at or before the block,
    ''' which needs each array sorted by Dst. The loops read index - 1 or index + 1 with no bounds
    ''' check, so each array must hold entries beyond the farthest block the cursor can reach.
    ''' </summary>
    Private Sub updateIndexes()
        _trWarp.CreateWarp(_vehicleState.Block, _vehicleState.Direction)

        ' Example: entries at Dst 0, 100 and 300 with Block 5: the cursor settles on Dst 100,
        ' block 4, because the next entry is in block 12.
        While RailAdhesion(iRailAdhesion).Dst \ 25 > _vehicleState.Block
            iRailAdhesion -= 1
        End While
        While RailAdhesion(iRailAdhesion + 1).Dst \ 25 <= _vehicleState.Block
            iRailAdhesion += 1
        End While

        _section.UpdateHiddenSection(_vehicleState.Block + m_Option.BlockCount)

        ' Unlike the other cursors, this pair leaves iSignaler on the first signaler at or ahead
        ' of the current block: with signalers in blocks 3, 7 and 10 and Block 8, it stops on
        ' block 10.
        While Signaler(iSignaler - 1).Dst \ 25 >= _vehicleState.Block
            iSignaler -= 1
        End While
        While Signaler(iSignaler).Dst \ 25 < _vehicleState.Block
            iSignaler += 1
        End While

        While VlcLim(iVlcLim).Dst \ 25 > _vehicleState.Block
            iVlcLim -= 1
        End While
        While VlcLim(iVlcLim + 1).Dst \ 25 <= _vehicleState.Block
            iVlcLim += 1
        End While
        ' Starts at 360 and takes the lowest limit among entries from the current one back to the
        ' first entry at or behind the train's rear, so the strictest limit anywhere under the
        ' train applies.
        CarLimVlc = 360
        Dim i As Integer = iVlcLim
        Do
            CarLimVlc = Math.Min(VlcLim(i).Vlc, CarLimVlc)
            ' Train length in blocks: 6 cars of 20 give 120 \ 25 = 4, so with Block 100 the walk
            ' stops at the first entry in block 96 or earlier, or at index 0.
            If (VlcLim(i).Dst \ 25 <= _vehicleState.Block - _
                CLng(Spec.Cars * Spec.CarLen) \ 25) Or i <= 0 Then Exit Do
            i = i - 1
        Loop

        ' The old background index is kept so the texture is swapped only when the background
        ' entry actually changes.
        Dim b As Integer = Back(iBack).lng
        While Back(iBack).Dst \ 25 > _vehicleState.Block : iBack -= 1 : End While
        While Back(iBack + 1).Dst \ 25 <= _vehicleState.Block : iBack += 1 : End While
        If Back(iBack).lng <> b Then _mbBack.SetTexture(_backImage(Back(iBack).lng).texture)

        While Fog(iFog).Dst \ 25 > _vehicleState.Block : iFog -= 1 : End While
        While Fog(iFog + 1).Dst \ 25 <= _vehicleState.Block : iFog += 1 : End While
        ' iFogBk tracks the entry in force for the block behind, one less than the current block.
        While Fog(iFogBk).Dst \ 25 > _vehicleState.Block - 1 : iFogBk -= 1 : End While
        While Fog(iFogBk + 1).Dst \ 25 <= _vehicleState.Block - 1 : iFogBk += 1 : End While

        ' This cursor only moves forward; an announcement plays when its entry's block equals the
        ' current block outside viewer mode, and the index then advances so it is not played
        ' again.
        While Announce(iAnnounce).Dst \ 25 < _vehicleState.Block : iAnnounce += 1 : End While
        If Announce(iAnnounce).Dst \ 25 = _vehicleState.Block And Not mnuViewer.Checked Then
            If _cabSounds.Conductor IsNot Nothing Then _cabSounds.Conductor.StopA()
            ' Any exception from loading or playing the sound is ignored, so a bad sound entry
            ' does not stop the rest of the index update.
            Try
                _cabSounds.Conductor = New CDsWave(Announce(iAnnounce).str)
                _cabSounds.Conductor.PlayNew(0, 0, 0)
            Catch ex As Exception
            End Try
            iAnnounce += 1
        End If

        ' PointSnd holds plain distances rather than records; the switch sound plays only on the
        ' exact block and at speed 5 or more.
        Do While PointSnd(iPointSnd) \ 25 > _vehicleState.Block
            iPointSnd -= 1
        Loop
        Do While PointSnd(iPointSnd + 1) \ 25 <= _vehicleState.Block
            iPointSnd += 1
        Loop
        If PointSnd(iPointSnd) \ 25 = _vehicleState.Block And _vehicleState.Speed >= 5 And Not mnuViewer.Checked Then _cabSounds.PlaySwitch(0)

        While MyRail(RailTypeFw).Dst \ 25 > _vehicleState.Block : RailTypeFw -= 1 : End While
        While MyRail(RailTypeFw + 1).Dst \ 25 <= _vehicleState.Block : RailTypeFw += 1 : End While
        ' RailTypeBk starts from the forward cursor and only moves back, ending on the entry in
        ' force for the block behind.
        RailTypeBk = RailTypeFw
        While MyRail(RailTypeBk).Dst \ 25 > _vehicleState.Block - 1 : RailTypeBk -= 1 : End While
    End Sub

    Private Sub doors_Change() Handles _doorsL.Opened, _doorsL.Closed, _doorsR.Opened, _doorsR.Closed
        ' True only when neither door side has any door open.
        Dim p As Boolean = _doorsL.NumOfOpen = 0 And _doorsR.NumOfOpen = 0

        ' Open and close events fire for each side, so this guard acts only when the combined
        ' closed state actually flips.
        If p = _pilotlamp Then Exit Sub
        _pilotlamp = p
        If (_pilotlamp) Then
            _ats.DoorClosed()
            _cabSounds.PilotLampOn()
            ' When doors close with the train at or past the current station's Dst, the passenger
            ' model counts the crowd and moves to the next station, and the body mass is
            ' recomputed.
            If _vehicleState.Location >= _passenger.CurrentStation.Dst Then
                _passenger.UpdateCrowd()
                _passenger.SetCurretStation(_passenger.CurrentStationIndex + 1)
                setBodyMass()
            End If
            ' The ratio is 1 plus the passenger load, capped at AdaptLoad, times cars over weight:
            ' 100 people at ManWeight 0.06 give 6, under a cap of 10, and with 6 cars and Weight
            ' 180 the ratio is 1 + 36 / 180 = 1.2.
            AdaptLRatio = 1.0! + Math.Min(_passenger.Now * Convert.ManWeight, Spec.AdaptLoad) * Spec.Cars / Spec.Weight
        Else
            _ats.DoorOpened()
            doorOpend(True)
            _cabSounds.PilotLampOff()
        End If
    End Sub

#Region "menu proc"

    Private Sub mnuViewer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuViewer.Click
        suspendSound()
        changeViewerMode()
        restore()
    End Sub

#End Region

    Private Sub changeViewerMode()
        ' Computed from Checked before it is toggled: Restart is enabled when leaving viewer mode
        ' with a document open, and disabled on entering it.
        mnuRestart.Enabled = mnuViewer.Checked And _docOpened
        mnuViewer.Checked = Not mnuViewer.Checked
        _viewer.ReturnHome()
        setSuperimposedLetter()
        setCarLength()
    End Sub

    ''' <summary>
    ''' Chooses the panel texts: the logo status bar when no document is open, only the viewpoint in
    ''' viewer mode, otherwise advice on top and indicators below.
    ''' </summary>
    Private Sub setSuperimposedLetter()
        If Not _docOpened Then
            _textPanel.TopTexts = Nothing
            _textPanel.BottomTexts = bgLogo.StatusBar
            Exit Sub
        Else
            If mnuViewer.Checked Then
                _textPanel.TopTexts = Nothing
                _textPanel.BottomTexts = _viewPoint
            Else
                _textPanel.TopTexts = _advice
                _textPanel.BottomTexts = _indicator
            End If
        End If
    End Sub

    Private Sub CMainForm_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        If Not mnuViewer.Checked Or Not _viewer.Drag Then Exit Sub

        With _viewer
            ' Turn angles scale with the mouse movement in pixels divided by the client width
            ' times _viewer.Z, so a larger Z gives a smaller turn for the same drag.
            .Yaw -= 0.9272952! * (e.X - _clickPoint.X) / (m_rc.Right * .Z)
            .Pitch += 0.9272952! * (e.Y - _clickPoint.Y) / (m_rc.Right * .Z)
        End With
        ' Storing the new point makes each move apply only the movement since the previous event.
        _clickPoint.X = e.X
        _clickPoint.Y = e.Y
    End Sub

    Private Sub CMainForm_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        If Not mnuViewer.Checked Then Exit Sub
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
        ' Dragging starts only with the left button in viewer mode, and MouseUp ends it under the
        ' same two conditions.
        _viewer.Drag = True
        _clickPoint.X = e.X
        _clickPoint.Y = e.Y
    End Sub

    Private Sub CMainForm_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        If Not mnuViewer.Checked Then Exit Sub
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
        _viewer.Drag = False
    End Sub

    Private Sub CMainForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' Paint events redraw only in windowed mode; in full screen they are ignored.
        If m_Fullscreen Then Exit Sub
        render()
    End Sub

    Private Sub setupMenuVisible()
        mnuViewer.Visible = m_Option.IsDevelopmentMode
        MenuItem5.Visible = m_Option.IsDevelopmentMode

        ' The first jump item is enabled only in development mode.
        If mnuJump.MenuItems.Count <> 0 Then mnuJump.MenuItems(0).Enabled = m_Option.IsDevelopmentMode
        Dim i As Integer
        ' Jump item i - 1 belongs to station i and is enabled when that station has a nonzero Door
        ' value or in development mode, so mnuJump must hold at least Terminal - 1 items.
        For i = 2 To Terminal
            mnuJump.MenuItems(i - 1).Enabled = _sta(i).Door <> 0 Or m_Option.IsDevelopmentMode
        Next
    End Sub

    Private Sub _vehicleState_BlockChanged(ByVal sender As Object, ByVal e As CVehicleState.BlockEventArgs) Handles _vehicleState.BlockChanged
        ' Cursor indexes are refreshed before the draw mode is decided.
        updateIndexes()
        ' Once All is set it stays, and later single-block shifts do not narrow it. A shift of +1
        ' or -1 selects one-direction drawing; any other shift, such as a multi-block jump,
        ' selects All.
        If _drawBlock = EDrawBlock.All Then Return
        Select Case e.Shift
            Case 1
                _drawBlock = EDrawBlock.Forword
            Case -1
                _drawBlock = EDrawBlock.Back
            Case Else
                _drawBlock = EDrawBlock.All
        End Select
    End Sub

    Private Sub _beacon_Passed(ByVal sender As Object, ByVal e As BeaconCollection.BeaconEventArgs) Handles _beacon.Passed
        Dim tmp As CAtsAgent.ATS_BEACONDATA
        Dim sec As CSection
        ' A LinkSignal of -1 selects _section.PreTrainSection; any other value is an offset from
        ' the current section index.
        If e.Beacon.LinkSignal = -1 Then
            sec = _section.PreTrainSection
        Else
            sec = _section(_section.CurrentIndex + e.Beacon.LinkSignal)
        End If
        tmp.OptionalValue = e.Beacon.OptionalValue
        ' Distance from the train to the linked section: Dist 500 and Location 420 give 80.5.
        tmp.Distance = CSng(sec.Dist - _vehicleState.Location + 0.5)
        tmp.Signal = sec.Sign
        tmp.Type = e.Beacon.BeaconType
        _ats.TrPassed(tmp)
    End Sub

    Private Sub _vehicleState_LocationChanged(ByVal sender As Object, ByVal e As CVehicleState.LocationEventArgs) Handles _vehicleState.LocationChanged
        If _pilotlamp Then
            ' While the pilot lamp is lit, meaning all doors are closed, the delay is the
            ' simulation time minus the current station's arrival time.
            _advice.Delayed = _envi.SimTime - _passenger.CurrentStation.Arrival
        End If

        With _vehicleState
            ' PosStation moves back while the train is within OVERRUNMAX past the previous
            ' station's Pos and short of the current station's PosBk, and forward while it is more
            ' than OVERRUNMAX past the current Pos or has reached the next station's PosBk.
            While .Location <= _sta(PosStation - 1).Pos + OVERRUNMAX And .Location < _sta(PosStation).PosBk
                PosStation -= 1
            End While
            While .Location > _sta(PosStation).Pos + OVERRUNMAX Or .Location >= _sta(PosStation + 1).PosBk
                PosStation += 1
            End While


            ' If the train has moved past stations the passenger model still expects, the model
            ' skips ahead; a normal run also adds a passing-failure advice with 5000, but a jump
            ' does not.
            If _passenger.CurrentStationIndex < PosStation Then
                _passenger.SetCurretStation(PosStation)
                If Not e.Jump Then _advice.Add(CAdvice.EAdvice.StationPassingFailure, 5000)
            End If
        End With
    End Sub


    Private Sub _envi_SimTimeChaged(ByVal sender As Object, ByVal e As EventArgs) Handles _envi.SimTimeChaged
        Dim i As Integer
        Dim x As Single
        ' One noise update per elapsed step: each draws x between -0.5 and 0.5 and moves the value
        ' toward it, keeping exp(-0.05), about 0.951, of the old difference, so the value drifts
        ' rather than jumps.
        For i = 1 To _envi.Steps
            x = Rnd() - 0.5!
            _brownNoize = x + (_brownNoize - x) / Math.Exp(0.05!)
        Next
        ' Train control and the score display run after the noise is updated for this time change.
        ctrlPrcTrain()
        timerShowScore()
    End Sub

    Private Sub _section_SignalChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _section.SignalChanged
        _ats.SignalChanged(_section.Current.Sign)
    End Sub

    Private Sub CMainForm_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragEnter
        ' Only file drops are accepted, as a copy; any other data keeps the default effect.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
            Return
        End If
    End Sub

    Private Sub CMainForm_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragDrop
        Dim files() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())
        suspendSound()
        m_Panel.StopAll()
        _viewer.StopAll()
        ' Only the first dropped path is used; sound, panel and viewer playback are stopped before
        ' the route is opened.
        _reqestPath = files(0)
        openDoc(False, False)
    End Sub

#Region "SUB,FUNCTION"

    <STAThread()> Public Shared Sub Main(ByVal commandArgs() As String)
        ' The count includes this process, so 2 or more means another process with the same name
        ' is running.
        If ProcessCount.ByName(Process.GetCurrentProcess.ProcessName) >= 2 Then
            MessageBox.Show(String.Format("{0} has already started.", APPTITLE), APPTITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        StateInfo.SetKeyName("evtarel", "bve")
        SharedForm.DisplayConfig = New CDisplayConfig()
        With SharedForm.DisplayConfig
            If .ShowWhenStart Then
                .StartPosition = FormStartPosition.CenterScreen
                ' Cancelling the display dialog ends the program before DirectX or the form is
                ' created.
                If .ShowDialog() = DialogResult.Cancel Then Return
            End If
        End With
        Dx7 = New DxVBLib.DirectX7Class


        Dim tmp As New CMainForm
        ' The first command-line argument, if any, is taken as the route path.
        If commandArgs.Length <> 0 Then
            tmp.RoutePath = commandArgs(0)
        End If
        tmp.Show()
        tmp.Run()
    End Sub

    Protected Overrides Function render() As Boolean
        MyBase.render()
        ' The text panel is drawn over the scene only in windowed mode.
        If Not m_Fullscreen Then
            _textPanel.Draw(False)
        End If
    End Function

#End Region

End Class
