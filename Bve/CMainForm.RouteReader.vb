Imports System.IO
Imports DxVBLib

' Route reader and the unloading of a route or train.
Partial Public Class CMainForm

    ''' <summary>
    ''' Reads the route file at _reqestPath and builds every route table from it. Each
    ''' comma-separated piece of a line is one statement. A bare number moves the current position,
    ''' and any other statement is dispatched by its dotted key. Entries are gathered in lists, each
    ''' with a start sentinel at S. After parsing, an end sentinel at E is added to each list and
    ''' the lists are published as arrays. Returns False only when the file cannot be opened, or
    ''' when no train folder or station was given; a bad statement is logged and skipped.
    ''' </summary>
    Private Function readRoute() As Boolean
        Dim routeFile As String = _reqestPath
        ' Keeps the trailing separator so file arguments can simply be appended; for "C:\r\a.txt"
        ' dir is "C:\r\". With no separator LastIndexOfAny gives -1 and dir becomes empty.
        Dim dir As String = routeFile.Substring(0, routeFile.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1)
        ' 先頭の番兵の位置（どのブロックよりも前）
        Const S As Integer = -1000000
        Dim i, k As Integer
        Dim pos As Double
        Dim prefix As String = ""
        Dim sections As Integer
        ' real passes the whole Single range as bounds, so only the default matters. index allows
        ' any non-negative Integer and is used as a growable array slot.
        Dim real = Function(str As String, dflt As Single) param(str, dflt, Single.MinValue, Single.MaxValue)
        Dim index = Function(str As String) param(str, 0, 0, Integer.MaxValue)
        ' closeDoc clears the log after a refusal, so it is shown here.
        Dim refuse = Function(reason As String)
                         m_LogForm.Add(routeFile, 0, reason)
                         m_LogForm.TopMost = m_Fullscreen
                         m_LogForm.ShowDialog()
                         Return False
                     End Function

        ' Globals are reset before parsing so a route never inherits the previous route's
        ' settings. The gauge is in metres, matching route.gauge, which divides millimetres by
        ' 1000.
        trackGauge = 1.067F
        StartTerm = 0
        m_TrainFolder = ""
        m_TrainPath = ""
        ' π/3 is 60 degrees, the same default that route.lightdirection applies when its first
        ' argument is omitted.
        _lightPitch = CSng(Math.PI / 3)
        _lightInitialYaw = 0
        _ambientLight.SetColorRGB(0.625F, 0.625F, 0.625F)
        _directionalLight.SetColorRGB(0.625F, 0.625F, 0.625F)
        ' Each structure table is cut back to one slot. Later statements clamp their indices
        ' against the current UBound of these tables, so structures must be defined before the
        ' track statements that use them.
        ReDim mbRail(0), mbGround(0), mbWallL(0), mbWallR(0), mbDikeL(0), mbDikeR(0), mbFreeObj(0)
        ReDim groundPattern(0), RunSndTrack(0), FlangeTrack(0), _timetableTextures(0), _backImage(0)
        ' Repeat count 3 is the default for a background image; texture.background gives the same
        ' value to slots it adds.
        _backImage(0).x = 3
        ' Pole meshes have four groups (0..3) and the platform, roof and crack families have a
        ' left and right side (0, 1). Each inner array is cut to a single slot.
        For k = 0 To 3
            ReDim Preserve poleMesh(k)(0)
        Next
        For k = 0 To 1
            ReDim Preserve roofMesh(k)(0)
            ReDim Preserve centerRoofMesh(k)(0)
            ReDim platformMesh(k)(0)
            ReDim centerPlatformMesh(k)(0)
            ReDim crackMesh(k)(0)
        Next
        ' Slots 0..6 are kept because the signal statement only writes indices 7..255 and
        ' track.relay uses index 6; higher slots left from an earlier route are dropped.
        If UBound(m_sigOrigin) > 6 Then ReDim Preserve m_sigOrigin(6)

        ' 各リストの先頭は最初から有効な既定値（番兵を兼ねる）。位置は減らないので Dst 順に並ぶ。
        Dim stations As New List(Of SStation)
        ' stations and prc get no start sentinel here: stations gets sentinels when copied into
        ' _sta, and prc is completed after parsing.
        Dim myRails As New List(Of DstPlusLng)({New DstPlusLng With {.Dst = S}})
        Dim grounds As New List(Of DstPlusLng)({New DstPlusLng With {.Dst = S}})
        Dim backs As New List(Of DstPlusLng)({New DstPlusLng With {.Dst = S}})
        Dim prc As New List(Of DstPlusLng)
        Dim sigs As New List(Of Signaler_Type)({New Signaler_Type With {.Dst = S}})
        ' 360 is also what a zero track.limit becomes, so the sentinel means no restriction.
        Dim lims As New List(Of VlcLim_Type)({New VlcLim_Type With {.Dst = S, .Vlc = 360}})
        Dim forms As New List(Of Platform_Type)({New Platform_Type With {.Dst = S}})
        Dim cracks As New List(Of Crack_Type)({New Crack_Type With {.Dst = S}})
        Dim frees As New List(Of FreeObj_Type)({New FreeObj_Type With {.Dst = S}})
        Dim anns As New List(Of DstPlusStr)({New DstPlusStr With {.Dst = S, .str = ""}})
        Dim dops As New List(Of Doppler_Type)({New Doppler_Type With {.Dst = S, .File = ""}})
        Dim fogs As New List(Of Fog_Type)({New Fog_Type With {.Dst = S, .ZStart = VIEWDIST, .ZEnd = VIEWDIST}})
        Dim adhs As New List(Of DstPlusSng)({New DstPlusSng With {.Dst = S, .sng = 1}})
        Dim heights As New List(Of DstPlusSng)({New DstPlusSng With {.Dst = S}})
        ' Holds the distance of every point where a side rail starts or stops running.
        Dim points As New List(Of Integer)({S})
        ' Rail, wall, dike and pole lists are kept per rail index 0..15. track.rail clamps to
        ' 1..15, so rl(0) only ever holds sentinels; the own track's type goes to myRails instead.
        Dim rl(15) As List(Of Rail_Type)
        Dim wl(15), dl(15) As List(Of Wall_Type)
        Dim pl(15) As List(Of Pole_Type)
        ' The last x, y and type of each rail are remembered so an omitted argument repeats the
        ' previous value. railOn tells whether that rail is currently running.
        Dim curX(15), curY(15) As Single
        Dim curType(15) As Integer
        Dim railOn(15) As Boolean
        For k = 0 To 15
            rl(k) = New List(Of Rail_Type)({New Rail_Type With {.Dst = S}})
            wl(k) = New List(Of Wall_Type)({New Wall_Type With {.Dst = S}})
            dl(k) = New List(Of Wall_Type)({New Wall_Type With {.Dst = S}})
            pl(k) = New List(Of Pole_Type)({New Pole_Type With {.Dst = S}})
        Next

        Dim reader As StreamReader
        Try
            ' Code page 932 is used unless a byte-order mark says otherwise. An open failure is
            ' refused with the exception's message.
            reader = New StreamReader(routeFile, System.Text.Encoding.GetEncoding(932), True)
        Catch ex As Exception
            Return refuse(ex.Message)
        End Try
        Dim line As String = reader.ReadLine()
        Dim lineNo As Integer = 1
        Do While line IsNot Nothing
            For Each st As String In line.Split(","c)
                st = st.Trim()
                ' A piece starting with ";" ends the rest of the line, including any later pieces.
                If st.StartsWith(";") Then Exit For
                If st.Length = 0 Then Continue For
                Try
                    Dim d As Double
                    ' A number is a position, not a statement. Positions must not decrease, which
                    ' keeps every list in Dst order. After 100 a piece of 50 is logged as "Out of
                    ' range" and pos stays 100.
                    If Double.TryParse(st, d) Then
                        If d < pos Then Throw New Exception("Out of range")
                        pos = d
                        Continue For
                    End If
                    ' "With X" sets a prefix for later statements that begin with ".", so ".rail"
                    ' then reads as "X.rail".
                    If st.ToLower.StartsWith("with ") Then
                        prefix = st.Substring(5).Trim()
                        Continue For
                    End If
                    If st.StartsWith(".") Then st = prefix & st

                    ' The statement is parsed into a chain of methods, with the variable table
                    ' available for substitution. key joins the non-empty method names with dots.
                    ' ix takes the first non-empty parameter list of any method before the last,
                    ' and a holds the last method's parameters.
                    Dim mc As New MethodCollection(variable)
                    mc.Parse(st)
                    Dim key As String = ""
                    Dim ix As New ParamCollection(variable)
                    For k = 0 To mc.Count - 1
                        If mc(k).Method.Length <> 0 Then key &= "." & mc(k).Method
                        If k < mc.Count - 1 AndAlso ix.Count = 0 Then ix = mc(k).Params
                    Next
                    ' Drops the leading dot. If no method had a name, key is empty, Substring
                    ' throws, and the statement is logged as an error.
                    key = key.Substring(1)
                    Dim a As ParamCollection = mc(mc.Count - 1).Params
                    ' The first argument is resolved against the route folder for every statement,
                    ' whether or not it names a file.
                    Dim f As String = dir & removeQuot(a(0))
                    ' CInt rounds, and blk is the 25 m block index. A position of 1234.6 gives dst
                    ' 1235 and blk 49.
                    Dim dst As Integer = CInt(pos)
                    Dim blk As Integer = dst \ 25

                    Select Case key
                        Case "$sub.="
                            ' Stores a value in a variable slot so later statements parsed with
                            ' the same variable table can use it.
                            variable.Variable(param(ix(0), 0, 0, VariableReplacer.COUNT - 1)) = a(0)

                        Case "route.gauge"
                            ' The gauge is given in millimetres; the default 1067 becomes 1.067 m.
                            trackGauge = param(a(0), 1067.0F, 1.0F, Single.MaxValue) / 1000
                        Case "route.change"
                            StartTerm = param(a(0), 0, -1, 1)
                        Case "route.signal"
                            _section.SetSignalSpeed(param(ix(0), 0, 0, 255), param(a(0), 0.0F, 0.0F, Single.MaxValue))
                        Case "route.ambientlight"
                            ' Components run 0..255 and are scaled to 0..1; the default 160 gives
                            ' about 0.627.
                            _ambientLight.SetColorRGB(param(a(0), 160, 0, 255) / 255.0F, param(a(1), 160, 0, 255) / 255.0F, param(a(2), 160, 0, 255) / 255.0F)
                        Case "route.directionallight"
                            _directionalLight.SetColorRGB(param(a(0), 160, 0, 255) / 255.0F, param(a(1), 160, 0, 255) / 255.0F, param(a(2), 160, 0, 255) / 255.0F)
                        Case "route.lightdirection"
                            ' Angles are given in degrees and stored in radians.
                            _lightPitch = CSng(real(a(0), 60) * Math.PI / 180)
                            _lightInitialYaw = CSng(real(a(1), 0) * Math.PI / 180)

                        Case "train.folder"
                            m_TrainFolder = removeQuot(a(0))
                            ' Whether this path is non-empty is checked only after the whole file
                            ' has been read.
                            m_TrainPath = docDirectory & "train\" & m_TrainFolder & "\"
                        Case "train.run"
                            i = index(ix(0))
                            ' The table grows to fit the index; new slots keep the element
                            ' default.
                            If i > UBound(RunSndTrack) Then ReDim Preserve RunSndTrack(i)
                            RunSndTrack(i) = param(a(0), 0, 0, 7)
                        Case "train.flange"
                            i = index(ix(0))
                            If i > UBound(FlangeTrack) Then ReDim Preserve FlangeTrack(i)
                            FlangeTrack(i) = param(a(0), 0, 0, 7)
                        Case "train.timetable.day", "train.timetable.night"
                            i = index(ix(0))
                            ' The texture is loaded before the table grows, so a missing file
                            ' throws and leaves the table untouched.
                            Dim tx As Direct3DRMTexture3 = loadRouteTexture(f)
                            If i > UBound(_timetableTextures) Then ReDim Preserve _timetableTextures(i)
                            If key.EndsWith("day") Then _timetableTextures(i).Day = tx Else _timetableTextures(i).Night = tx

                        Case "structure.rail" : loadTo(mbRail, index(ix(0)), f)
                        Case "structure.ground" : loadTo(mbGround, index(ix(0)), f)
                        Case "structure.walll" : loadTo(mbWallL, index(ix(0)), f)
                        Case "structure.wallr" : loadTo(mbWallR, index(ix(0)), f)
                        Case "structure.dikel" : loadTo(mbDikeL, index(ix(0)), f)
                        Case "structure.diker" : loadTo(mbDikeR, index(ix(0)), f)
                        Case "structure.freeobj" : loadTo(mbFreeObj, index(ix(0)), f)
                        ' Beacon structures are limited to slots 0..4. Poles take their group
                        ' (0..3) from the first index and the slot within that group from the
                        ' second.
                        Case "structure.beacon" : loadTo(_mbBeacon, param(ix(0), 0, 0, 4), f)
                        Case "structure.forml" : loadTo(platformMesh(0), index(ix(0)), f)
                        Case "structure.formr" : loadTo(platformMesh(1), index(ix(0)), f)
                        Case "structure.formcl" : loadTo(centerPlatformMesh(0), index(ix(0)), f)
                        Case "structure.formcr" : loadTo(centerPlatformMesh(1), index(ix(0)), f)
                        Case "structure.roofl" : loadTo(roofMesh(0), index(ix(0)), f)
                        Case "structure.roofr" : loadTo(roofMesh(1), index(ix(0)), f)
                        Case "structure.roofcl" : loadTo(centerRoofMesh(0), index(ix(0)), f)
                        Case "structure.roofcr" : loadTo(centerRoofMesh(1), index(ix(0)), f)
                        Case "structure.crackl" : loadTo(crackMesh(0), index(ix(0)), f)
                        Case "structure.crackr" : loadTo(crackMesh(1), index(ix(0)), f)
                        Case "structure.pole" : loadTo(poleMesh(param(ix(0), 0, 0, 3)), index(ix(1)), f)

                        Case "texture.background", "texture.background.x"
                            i = index(ix(0))
                            ' Growing fills the new slots with repeat count 3 as well, so
                            ' unassigned images keep the default. From UBound 0 to index 3, slots
                            ' 1..3 get x = 3; k is reused as the loop start.
                            If i > UBound(_backImage) Then
                                k = UBound(_backImage) + 1
                                ReDim Preserve _backImage(i)
                                For k = k To i
                                    _backImage(k).x = 3
                                Next
                            End If
                            If key.EndsWith(".x") Then
                                _backImage(i).x = param(a(0), 3, 1, Integer.MaxValue)
                            Else
                                _backImage(i).texture = loadRouteTexture(f)
                            End If
                        Case "cycle.ground"
                            i = index(ix(0))
                            ' Each argument is a ground structure index clamped to the ground
                            ' structures defined so far.
                            Dim pat(a.Count - 1) As Integer
                            For k = 0 To a.Count - 1
                                pat(k) = param(a(k), 0, 0, UBound(mbGround))
                            Next
                            If i > UBound(groundPattern) Then ReDim Preserve groundPattern(i)
                            groundPattern(i) = pat
                        Case "signal"
                            ' Route signals can only use indices 7..255, so the slots kept at the
                            ' start are never replaced.
                            i = param(ix(0), 7, 7, 255)
                            Dim so As New CSignalOrigin(m_rm)
                            so.LoadSignal(f)
                            If i > UBound(m_sigOrigin) Then ReDim Preserve m_sigOrigin(i)
                            m_sigOrigin(i) = so

                        Case "track.railstart", "track.rail"
                            ' Side rails are 1..15. An omitted offset or type keeps the rail's
                            ' previous value. Only a change from stopped to running is recorded in
                            ' points.
                            i = param(a(0), 1, 1, 15)
                            curX(i) = real(a(1), curX(i))
                            curY(i) = real(a(2), curY(i))
                            curType(i) = param(a(3), curType(i), 0, UBound(mbRail))
                            rl(i).Add(New Rail_Type With {.Dst = dst, .x = curX(i), .y = curY(i), .Typ = curType(i), .Flag = True})
                            If Not railOn(i) Then points.Add(dst)
                            railOn(i) = True
                        Case "track.railend"
                            i = param(a(0), 1, 1, 15)
                            curX(i) = real(a(1), curX(i))
                            curY(i) = real(a(2), curY(i))
                            ' This entry keeps Flag False, which marks where the rail ends; the
                            ' type stays the current one.
                            rl(i).Add(New Rail_Type With {.Dst = dst, .x = curX(i), .y = curY(i), .Typ = curType(i)})
                            If railOn(i) Then points.Add(dst)
                            railOn(i) = False
                        Case "track.railtype"
                            ' Index 0 changes the own track's type. For a side rail the type is
                            ' remembered, and if the rail is running a new segment starts here at
                            ' its current offset.
                            i = param(a(0), 0, 0, 15)
                            k = param(a(1), 0, 0, UBound(mbRail))
                            If i = 0 Then
                                myRails.Add(New DstPlusLng With {.Dst = dst, .lng = k})
                            Else
                                curType(i) = k
                                If railOn(i) Then rl(i).Add(New Rail_Type With {.Dst = dst, .x = curX(i), .y = curY(i), .Typ = k, .Flag = True})
                            End If
                        Case "track.pitch"
                            ' Geometry and accuracy are stored per 25 m block, not per metre.
                            _ourTrack.SetPitch(blk, real(a(0), 0))
                        Case "track.curve"
                            _ourTrack.SetCurve(blk, real(a(0), 0), real(a(1), 0))
                        Case "track.turn"
                            _ourTrack.SetTurn(blk, real(a(0), 0))
                        Case "track.height"
                            heights.Add(New DstPlusSng With {.Dst = dst, .sng = real(a(0), 0)})
                        Case "track.accuracy"
                            _trWarp.SetAccuracy(blk, param(a(0), 2, 0, 4))
                        Case "track.adhesion"
                            adhs.Add(New DstPlusSng With {.Dst = dst, .sng = param(a(0), 1.0F, 0.0F, Single.MaxValue)})
                        Case "track.freeobj"
                            frees.Add(New FreeObj_Type With {.Dst = dst, .Rw = param(a(0), 0, 0, 15), .Idx = param(a(1), 0, 0, UBound(mbFreeObj)), _
                                .x = real(a(2), 0), .y = real(a(3), 0), .Ang = CSng(real(a(4), 0) * Math.PI / 180)})
                        Case "track.wall", "track.dike"
                            i = param(a(0), 0, 0, 15)
                            ' Drc is limited to -1..1. The type is clamped to the smaller of the
                            ' left and right tables, so it is valid on both sides.
                            Dim w As New Wall_Type With {.Dst = dst, .Drc = param(a(1), 0, -1, 1), .Flag = True}
                            If key = "track.wall" Then
                                w.Typ = param(a(2), 0, 0, Math.Min(UBound(mbWallL), UBound(mbWallR)))
                                wl(i).Add(w)
                            Else
                                w.Typ = param(a(2), 0, 0, Math.Min(UBound(mbDikeL), UBound(mbDikeR)))
                                dl(i).Add(w)
                            End If
                        ' The end entry repeats the last entry for that rail with Flag False. With
                        ' no wall or dike started, the last entry is the start sentinel.
                        Case "track.wallend", "track.dikeend"
                            i = param(a(0), 0, 0, 15)
                            Dim ws As List(Of Wall_Type) = dl(i)
                            If key = "track.wallend" Then ws = wl(i)
                            Dim w As Wall_Type = ws(ws.Count - 1)
                            w.Dst = dst
                            w.Flag = False
                            ws.Add(w)
                        Case "track.pole"
                            i = param(a(0), 0, 0, 15)
                            k = param(a(1), 0, 0, 3)
                            ' Num picks the pole group 0..3, and Typ is clamped within that
                            ' group's mesh table.
                            pl(i).Add(New Pole_Type With {.Dst = dst, .Num = k, .Locate = param(a(2), 0), .Interval = param(a(3), False), _
                                .Typ = param(a(4), 0, 0, UBound(poleMesh(k))), .Flag = True})
                        Case "track.poleend"
                            i = param(a(0), 0, 0, 15)
                            Dim p As Pole_Type = pl(i)(pl(i).Count - 1)
                            p.Dst = dst
                            p.Flag = False
                            pl(i).Add(p)
                        Case "track.crack"
                            cracks.Add(New Crack_Type With {.Dst = dst, .Rw1 = param(a(0), 0, 0, 15), .Rw2 = param(a(1), 0, 0, 15), _
                                .Typ = param(a(2), 0, 0, Math.Min(UBound(crackMesh(0)), UBound(crackMesh(1))))})
                        Case "track.form"
                            ' Rw2 allows -2..15 with default -1. Roof and Typ are clamped to the
                            ' smallest of the four related mesh tables, so any side or centre
                            ' variant exists.
                            forms.Add(New Platform_Type With {.Dst = dst, .Rw1 = param(a(0), 0, 0, 15), .Rw2 = param(a(1), -1, -2, 15), _
                                .Roof = param(a(2), 0, 0, Math.Min(Math.Min(UBound(roofMesh(0)), UBound(roofMesh(1))), Math.Min(UBound(centerRoofMesh(0)), UBound(centerRoofMesh(1))))), _
                                .Typ = param(a(3), 0, 0, Math.Min(Math.Min(UBound(platformMesh(0)), UBound(platformMesh(1))), Math.Min(UBound(centerPlatformMesh(0)), UBound(centerPlatformMesh(1)))))})
                        Case "track.ground"
                            ' A ground index may refer to a structure or to a cycle pattern,
                            ' whichever table is larger.
                            grounds.Add(New DstPlusLng With {.Dst = dst, .lng = param(a(0), 0, 0, Math.Max(UBound(mbGround), UBound(groundPattern)))})
                        Case "track.sta"
                            Dim sta As SStation
                            sta.Name = removeQuot(a(0))
                            ' An empty time becomes -1, and a station without a departure is a
                            ' terminal. Stoppage is given in seconds and stored in milliseconds,
                            ' so the default 15 gives 15000. The stop window is ±5 m until
                            ' track.stop changes it.
                            sta.Arrival = If(a(1).Length = 0, -1, millisec(a(1)))
                            sta.Departure = If(a(2).Length = 0, -1, millisec(a(2)))
                            sta.IsTerminal = sta.Departure < 0
                            sta.Door = param(a(3), 1, -1, 1)
                            sta.Principal = param(a(4), False)
                            sta.CrowdSta = param(a(5), 100, 0, Integer.MaxValue)
                            sta.Stoppage = CInt(param(a(6), 15.0F, 0.0F, 86400.0F) * 1000)
                            If a(7).Length <> 0 Then sta.Wave = dir & removeQuot(a(7))
                            If a(8).Length <> 0 Then sta.WaveArr = dir & removeQuot(a(8))
                            sta.TimetableIndex = param(a(9), 0, 0, UBound(_timetableTextures))
                            sta.Dst = dst
                            sta.Pos = dst
                            sta.PosBk = dst - 5
                            sta.PosFw = dst + 5
                            stations.Add(sta)
                        Case "track.stop"
                            ' Changes the most recently declared station and is an error before
                            ' any station. SStation is a structure, so the copy is edited and
                            ' written back into the list.
                            If stations.Count = 0 Then Throw New Exception("Out of range")
                            Dim sta As SStation = stations(stations.Count - 1)
                            sta.SignDir = param(a(0), 0, -1, 1)
                            sta.Pos = dst
                            sta.PosBk = dst - param(a(1), 5.0F, 0.0F, Single.MaxValue)
                            sta.PosFw = dst + param(a(2), 5.0F, 0.0F, Single.MaxValue)
                            stations(stations.Count - 1) = sta
                        Case "track.limit"
                            Dim v As New VlcLim_Type With {.Dst = dst, .Vlc = param(a(0), 0, 0, 360), .Drc = param(a(1), 0, -1, 1), .Pnt = param(a(2), 0, 0, 2)}
                            ' A zero limit is stored as 360, the same value the sentinels use.
                            If v.Vlc = 0 Then v.Vlc = 360
                            lims.Add(v)
                        Case "track.section"
                            ' Each argument is one signal aspect 0..255. sections counts the
                            ' sections added so far.
                            Dim pat(a.Count - 1) As Integer
                            For k = 0 To a.Count - 1
                                pat(k) = param(a(k), 0, 0, 255)
                            Next
                            Dim sec As New CSection(a.Count)
                            sec.SignPattern = pat
                            sec.Dist = dst
                            _section.Add(sec)
                            sections += 1
                        Case "track.sigf"
                            ' Section is relative to the latest section plus the offset. With 3
                            ' sections read and offset 0 it is 2; a result below 0 is logged as an
                            ' error.
                            Dim sg As New Signaler_Type With {.Dst = dst, .Idx = param(a(0), 0, 0, UBound(m_sigOrigin)), _
                                .Section = sections - 1 + param(a(1), 0), .X = real(a(2), -3), .Y = real(a(3), -1)}
                            If sg.Section < 0 Then Throw New Exception("Out of range")
                            sigs.Add(sg)
                        Case "track.relay"
                            ' A relay uses signal slot 6 and points at the section that the next
                            ' track.section will add.
                            sigs.Add(New Signaler_Type With {.Dst = dst, .Idx = 6, .Section = sections, .X = real(a(0), -3), .Y = real(a(1), -1)})
                        Case "track.beacon"
                            k = param(a(1), 5)
                            ' Beacon types outside 0..4 all become 5.
                            If k < 0 Or k > 4 Then k = 5
                            _beacon.Add(New Beacon(dst, param(a(0), 0), k, param(a(2), 0), param(a(3), 0)))
                        Case "track.back"
                            backs.Add(New DstPlusLng With {.Dst = dst, .lng = param(a(0), 0, 0, UBound(_backImage))})
                        Case "track.fog"
                            fogs.Add(New Fog_Type With {.Dst = dst, .ZStart = param(a(0), VIEWDIST), .ZEnd = param(a(1), VIEWDIST), _
                                .Col = Color.FromArgb(param(a(2), 128, 0, 255), param(a(3), 128, 0, 255), param(a(4), 128, 0, 255))})
                        Case "track.brightness"
                            ' Brightness is keyed by the exact position, not the rounded dst.
                            _brightness.Add(pos, param(a(0), 255.0F, 0.0F, 255.0F))
                        Case "track.pretrain"
                            prc.Add(New DstPlusLng With {.Dst = dst, .lng = millisec(a(0))})
                        Case "track.announce"
                            anns.Add(New DstPlusStr With {.Dst = dst, .str = f})
                        Case "track.doppler"
                            dops.Add(New Doppler_Type With {.Dst = dst, .File = f, .x = real(a(1), 0), .y = real(a(2), 0)})
                        Case Else
                            ' Unknown keys are logged with the line number and skipped; parsing
                            ' continues.
                            m_LogForm.Add(routeFile, lineNo, "Syntax error: " & st)
                    End Select
                Catch ex As Exception
                    ' Any failure inside one statement loses only that statement.
                    m_LogForm.Add(routeFile, lineNo, ex.Message & ": " & st)
                End Try
            Next
            line = reader.ReadLine()
            lineNo += 1
        Loop
        reader.Close()

        ' Terminal counts only declared stations; sentinels are not included.
        Terminal = stations.Count
        Dim refusal As String = Nothing
        If m_TrainPath.Length = 0 Then
            refusal = "Train.Folder is not specified."
        ElseIf Terminal = 0 Then
            refusal = "No station is specified."
        End If
        If refusal IsNot Nothing Then Return refuse(refusal)

        ' 末尾の番兵の位置（到達できる最後のブロックより先）
        Dim last As Integer = CInt(pos)
        ' The end sentinel lies 100 blocks past the block of the last position. For last = 1234:
        ' 1234 \ 25 = 49, then (49 + 100) × 25 = 3725.
        Dim E As Integer = (last \ 25 + 100) * 25

        Dim sen As SStation
        sen.Name = ""
        sen.Arrival = -1
        sen.Departure = -1
        sen.Dst = S : sen.Pos = S : sen.PosBk = S : sen.PosFw = S
        ' _sta has Terminal + 3 entries: a start sentinel, the stations at 1..Terminal, and two
        ' principal terminal sentinels at E. Two stations give five entries.
        ReDim _sta(Terminal + 2)
        _sta(0) = sen
        stations.CopyTo(_sta, 1)
        sen.Dst = E : sen.Pos = E : sen.PosBk = E : sen.PosFw = E
        sen.Principal = True
        sen.IsTerminal = True
        _sta(Terminal + 1) = sen
        _sta(Terminal + 2) = sen
        _passenger.Station = _sta
        _vehicleState.Limit = last
        ' A closing section one block beyond E lets signals past the last real section find a
        ' following section.
        Dim endSection As New CSection(1)
        endSection.Dist = E + 25
        _section.Add(endSection)

        ' Each list gets an end sentinel at E, so each published array has at least two entries
        ' and any reachable distance lies between two of them.
        myRails.Add(New DstPlusLng With {.Dst = E}) : MyRail = myRails.ToArray()
        grounds.Add(New DstPlusLng With {.Dst = E}) : Ground = grounds.ToArray()
        backs.Add(New DstPlusLng With {.Dst = E}) : Back = backs.ToArray()
        sigs.Add(New Signaler_Type With {.Dst = E}) : Signaler = sigs.ToArray()
        lims.Add(New VlcLim_Type With {.Dst = E, .Vlc = 360}) : VlcLim = lims.ToArray()
        forms.Add(New Platform_Type With {.Dst = E}) : Platform = forms.ToArray()
        cracks.Add(New Crack_Type With {.Dst = E}) : Crack = cracks.ToArray()
        frees.Add(New FreeObj_Type With {.Dst = E}) : FreeObj = frees.ToArray()
        anns.Add(New DstPlusStr With {.Dst = E, .str = ""}) : Announce = anns.ToArray()
        dops.Add(New Doppler_Type With {.Dst = E, .File = ""}) : Doppler = dops.ToArray()
        fogs.Add(New Fog_Type With {.Dst = E, .ZStart = VIEWDIST, .ZEnd = VIEWDIST}) : Fog = fogs.ToArray()
        adhs.Add(New DstPlusSng With {.Dst = E, .sng = 1}) : RailAdhesion = adhs.ToArray()
        points.Add(E) : PointSnd = points.ToArray()
        ReDim Rails(15), Walls(15), Dikes(15), Poles(15)
        For k = 0 To 15
            rl(k).Add(New Rail_Type With {.Dst = E}) : Rails(k).Rail = rl(k).ToArray()
            wl(k).Add(New Wall_Type With {.Dst = E}) : Walls(k).Wall = wl(k).ToArray()
            dl(k).Add(New Wall_Type With {.Dst = E}) : Dikes(k).Dike = dl(k).ToArray()
            pl(k).Add(New Pole_Type With {.Dst = E}) : Poles(k).Pole = pl(k).ToArray()
        Next

        ' 先行列車: 最初の時刻まではその位置で待ち、lng = -1 で終わる
        If prc.Count = 0 Then prc.Add(New DstPlusLng With {.Dst = E})
        ' The first entry repeats the first Dst with time 0 and the last repeats the final Dst
        ' with time -1. With no pretrain statements the result is (E, 0), (E, 0), (E, -1).
        prc.Insert(0, New DstPlusLng With {.Dst = prc(0).Dst})
        prc.Add(New DstPlusLng With {.Dst = prc(prc.Count - 1).Dst, .lng = -1})
        PrcTrainPoint = prc.ToArray()

        ' One height per block up to E \ 25. k advances while the next height starts at or before
        ' block i, so blocks before the first height get the sentinel's 0. A height of 2 at 60 m
        ' applies from block 2 on.
        ReDim RailHeight(E \ 25)
        k = 0
        For i = 0 To E \ 25
            While k + 1 < heights.Count AndAlso heights(k + 1).Dst \ 25 <= i
                k += 1
            End While
            RailHeight(i) = heights(k).sng
        Next

        ' Every ground structure gets a pattern. A missing pattern i becomes just {i}, capped at
        ' the last structure: with one ground structure defined, pattern 3 becomes {0}.
        If UBound(groundPattern) < UBound(mbGround) Then ReDim Preserve groundPattern(UBound(mbGround))
        For i = 0 To UBound(groundPattern)
            If groundPattern(i) Is Nothing Then groundPattern(i) = New Integer() {Math.Min(i, UBound(mbGround))}
        Next
        ' The sound tables are padded so every rail type has an entry; padded entries keep the
        ' element default.
        If UBound(RunSndTrack) < UBound(mbRail) Then ReDim Preserve RunSndTrack(UBound(mbRail))
        If UBound(FlangeTrack) < UBound(mbRail) Then ReDim Preserve FlangeTrack(UBound(mbRail))
        Return True
    End Function

    ''' <summary>
    ''' mb is ByRef so the resize reaches the caller's table; the structure file is then loaded into
    ''' the slot.
    ''' </summary>
    Private Sub loadTo(ByRef mb() As Direct3DRMMeshBuilder3, ByVal i As Integer, ByVal filename As String)
        If i > UBound(mb) Then ReDim Preserve mb(i)
        loadStructure(filename, mb(i))
    End Sub

    Private Function loadRouteTexture(ByVal filename As String) As Direct3DRMTexture3
        ' A missing texture throws with the standard message plus the path, so the route statement
        ' is logged and skipped.
        If Not File.Exists(filename) Then Throw New FileNotFoundException(String.Format("{0}: {1}", New FileNotFoundException().Message, filename))
        Dim tx As Direct3DRMTexture3 = Nothing
        loadTextureSafe(tx, filename)
        Return tx
    End Function

    ''' <summary>
    ''' Closes the current document. With onlyVehicle the route data is kept and only the menus,
    ''' log, cab sounds and panel are reset; otherwise all route state built by readRoute is also
    ''' cleared.
    ''' </summary>
    Private Sub disposeDoc(ByVal onlyVehicle As Boolean)
        _docOpened = False
        ' openDoc の駅メニューは空の mnuJump に追加する
        mnuJump.MenuItems.Clear()
        mnuJump.Enabled = False
        mnuRestart.Enabled = False
        mnuFileColse.Enabled = False
        m_LogForm.ClearLog()
        _cabSounds.Clear()
        m_Panel.Dispose()

        If Not onlyVehicle Then
            ' The Doppler channel is stopped before its reference is dropped.
            If ChDoppler IsNot Nothing Then ChDoppler.StopA()
            ChDoppler = Nothing
            For i As Integer = 0 To UBound(blockFrames)
                If blockFrames(i) IsNot Nothing Then
                    ' Each block frame is detached from fmBase before it is disposed, and its slot
                    ' is cleared so a later close skips it.
                    fmBase.DeleteChild(blockFrames(i).Base)
                    blockFrames(i).Dispose()
                    blockFrames(i) = Nothing
                End If
            Next
            _ourTrack.Clear()
            _trWarp.Clear()
            _section.Clear()
            _beacon.Clear()
            _brightness.Clear()
            _passenger.Clear()
            Terminal = 0
            ' Erase leaves these arrays as Nothing; readRoute rebuilds them before any use.
            Erase _sta, MyRail, Rails, Walls, Dikes, Poles, Signaler, VlcLim, Platform, Crack, Ground, FreeObj, _
                Announce, Doppler, Back, Fog, RailAdhesion, PointSnd, PrcTrainPoint, RailHeight, groundPattern, _
                mbRail, mbGround, mbWallL, mbWallR, mbDikeL, mbDikeR, mbFreeObj
        End If
        ' After closing, the overlay text is reset and the home logo is drawn again.
        setSuperimposedLetter()
        drawLogo(BackgroundLogo.Images.Home)
    End Sub

End Class
