' Loads a route and train and keeps the simulation's per-frame effects running: it maps controller
' command strings to notch, reverser, key and horn actions, opens a document, moves the Doppler
' sound source, runs the passenger-sway model, reads the panel configuration and builds 3D
' structures from .x, .csv or .b3d files. openDoc calls disposeDoc, then readRoute (unless only
' the vehicle is reloaded) and loadRollingstock, then shows the error log, fills the station jump
' menu and calls initialize. Errors found while reading are collected in m_LogForm, and openDoc
' shows that log before the document counts as open. loadStructure renders each mesh through
' blockFrames(0), which openDoc creates before reading the route.
Imports System.IO
Imports System.Math
Imports System.Windows.Forms
Imports System.Drawing

Partial Public Class CMainForm

	Inherits CD3dForm

#Region "再生・時間"


#Region "笛関連"

#End Region

#Region "ドップラー関連"

#End Region

#Region "停車・密度"

#Region "乗客"
#End Region

#End Region

#Region "上下位置・場所"

#End Region

#Region "Direct3D"

#Region "3D"

#End Region

#End Region

#End Region

#Region "各種プロパティ"

#End Region

	' サイドメニューリスト

	Private Sub onComm(ByVal strDatam As String)

		' 9 means that no notch command arrived; only the notch codes below overwrite it, from -9
		' (emergency) up to 8 (P8), and the block at the end acts only when the value changed.
		Dim iPowerBrake As Integer = 9		'	10段構成対応

		' Codes must match exactly, and any unknown string changes nothing; reverser, key and horn
		' codes act at once and leave iPowerBrake at 9.
		Select Case strDatam
			Case "TSB20"	'非常　　　　				'	10段構成対応
				iPowerBrake = -9
			Case "TSB30"	'常用(最大)　				'	10段構成対応
				iPowerBrake = -8
			Case "TSB40"	'常用(2段目)　				'	10段構成対応
				iPowerBrake = -7
			Case "TSE99"	'抑速					'	10段構成対応
				iPowerBrake = -6
			Case "TSA05"	'ブレーキ 0		'電制　		'	10段構成対応
				iPowerBrake = -5
			Case "TSA15"	'ブレーキ 1				'	10段構成対応
				iPowerBrake = -4
			Case "TSA25"	'ブレーキ 2				'	10段構成対応
				iPowerBrake = -3
			Case "TSA35"	'ブレーキ 3				'	10段構成対応
				iPowerBrake = -2
			Case "TSA45"	'ブレーキ 4				'	10段構成対応
				iPowerBrake = -1
			Case "TSA50"	'ブレーキ 5(デフォルト)　	'	10段構成対応
				iPowerBrake = 0
			Case "TSA55"	'P 1					'	10段構成対応
				iPowerBrake = 1
			Case "TSA65"	'P 2					'	10段構成対応
				iPowerBrake = 2
			Case "TSA75"	'P 3					'	10段構成対応
				iPowerBrake = 3	'シリアル制御では3
			Case "TSA85"	'P 4					'	10段構成対応
				iPowerBrake = 4
			Case "TSA95"	'P 5					'	10段構成対応
				iPowerBrake = 5
			Case "TSB60"	'P 6					'	10段構成対応
				iPowerBrake = 6
			Case "TSB70"	'P 7					'	10段構成対応
				iPowerBrake = 7
			Case "TSB80"	'P 8					'	10段構成対応
				iPowerBrake = 8

			Case "TSG99"	'前進					'	10段構成対応
				_mascon.Reverser = 1	  '前
			Case "TSG50"	'中立				'	10段構成対応
				_mascon.Reverser = 0
			Case "TSG00"	'後進				'	10段構成対応
				_mascon.Reverser = -1	  '後

			Case "TSK99"	'キープレス				'	10段構成対応
				_ats.KeyDown(0)				'キーボードリピート禁止
			Case "TSK00"	'キーアップ				'	10段構成対応
				_ats.KeyUp(0)				'キーボードリピート禁止

			Case "TSX99"	'りょう笛(1)					'	10段構成対応
				_cabSounds.PrimaryHorn()
			Case "TSY99" '警笛(C) On			 '	10段構成対応
				ButtonC = True						 'r3bv－v219
			Case "TSY00" 'OFF				 '	10段構成対応
				ButtonC = False						 'r3bv－v219
			Case "TSZ99"	'ドア開閉				'	10段構成対応
		End Select

		' Skipped for reverser, key, horn and unknown codes, so those never move the handles.
		If iPowerBrake <> 9 Then
			' The Aa brake type has separate handles: -1 and 0 give brakes 1 and 0, and lower
			' codes give Min(code + 3, -1), so -4 to -2 all give brake 1, -5 gives 2 and -9 gives
			' 6, capped at MaxBrake + 1. Other types clamp one lever value between -MaxBrake - 1
			' and MaxPower.
			If Spec.Brake = EBrakeType.Aa Then	'	10段構成対応
				'P + E - B
				If iPowerBrake >= -1 Then
					_mascon.Brake = -Min(iPowerBrake, 0)
				Else								'r4.0 notchoffset-r12g off
					_mascon.Brake = -Max(Min(iPowerBrake + 3, -1), -_mascon.MaxBrake - 1)
				End If
				' Power is the code clamped to 0..MaxPower: brake codes give 0, and P8 with
				' MaxPower 5 gives 5.
				_mascon.Power = Min(Max(iPowerBrake, 0), _mascon.MaxPower)
			Else
				'SingleLever = iPowerBrake = (P - (EBEG - NOTCHOFFSET) - B)
				_mascon.SingleLever = Max(Min(iPowerBrake, _mascon.MaxPower), -_mascon.MaxBrake - 1)

			End If
		End If
	End Sub

	''' <summary>
	''' Resets the viewport plane to the unit square so the logo fills the view, then renders at
	''' once; in fullscreen it pumps messages and renders a second time.
	''' </summary>
	Private Sub drawLogo(ByVal [index] As BackgroundLogo.Images, ByVal [text] As String)
		bgLogo.StatusBar.SetMessage([text])
		bgLogo.ChangeImage([index])
		m_rmViewport.SetPlane(-0.5F, 0.5F, -0.5F, 0.5F)
		render()
		If m_Fullscreen Then
			Application.DoEvents()
			render()
		End If
	End Sub

	''' <summary>
	''' Same as above with an empty status message.
	''' </summary>
	Private Sub drawLogo(ByVal [index] As BackgroundLogo.Images)
		drawLogo([index], String.Empty)
	End Sub

	''' <summary>
	''' Returns False after closing the document if the route fails to read, the rolling stock is
	''' missing or the error log dialog is aborted. onlyVehicle keeps the route and skips ground
	''' blocks, and reload is passed on to initialize.
	''' </summary>
	Private Function openDoc(ByVal onlyVehicle As Boolean, ByVal reload As Boolean) As Boolean

		disposeDoc(onlyVehicle)

		' Forward slashes become backslashes before the path is split at "\railway\", and a
		' trailing backslash is added.
		docDirectory = Parse.Parse.LastSplitLeft(_reqestPath.Replace("/"c, "\"c), "\railway\") + "\"
		If Not onlyVehicle Then
			blockFrames(0) = New GroundBlocks(m_rm, fmBase)
			blockFrames(0).Visible(0)
			blockFrames(0).SetTrackPosition(0, 0, 0, 600.0F)
			m_rmViewport.SetProjection(DxVBLib.CONST_D3DRMPROJECTIONTYPE.D3DRMPROJECT_PERSPECTIVE)
			If Not readRoute() Then
				closeDoc()
				Return False
			End If
		End If

		If Not loadRollingstock() Then
			' The message text comes from the lbErrors list item at index
			' DialogTexts.TrainNotFound.
			MessageBox.Show(CStr(lbErrors.Items(DialogTexts.TrainNotFound)), APPTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			closeDoc()
			Return False
		End If
		drawLogo(BackgroundLogo.Images.Loading)

		Dim i As Integer
		' Any nonzero error count opens the log; TopMost follows fullscreen so the dialog is not
		' hidden behind the window.
		If m_LogForm.ErrorCount Then
			m_LogForm.TopMost = m_Fullscreen
			If m_LogForm.ShowDialog() = DialogResult.Abort Then
				closeDoc()
				Return False
			End If
		End If

		'クリックイベント
		For i = 1 To Terminal
			' The handler is attached by index i - 1, so station i lines up with its item only if
			' mnuJump has no items beforehand.
			mnuJump.MenuItems.Add(_sta(i).Name)
			AddHandler mnuJump.MenuItems(i - 1).Click, AddressOf jumpStation
		Next

		'列車諸元
		setupMenuVisible()

		mnuJump.Enabled = True			 'r4.0
		mnuRestart.Enabled = Not mnuViewer.Checked
		mnuFileColse.Enabled = True

		' With controller option 2 the notch dialog is shown modally before the document counts as
		' open.
		If m_Option.Controller = 2 Then
			tsNotch.TopMost = m_Fullscreen
			tsNotch.ShowDialog()
		End If
		' Set only after every dialog has closed, just before setSuperimposedLetter and initialize
		' run.
		_docOpened = True
		setSuperimposedLetter()

		'再起動・終了
		initialize(reload)
		Return True
	End Function




#Region "    "

	''' <summary>
	''' Runs per frame: it moves iDoppler to the last entry whose Dst lies at or before Location +
	''' 50 m, switches the sound file when the entry's file differs, then sets volume, pitch and pan
	''' from the speaker's offset to the source.
	''' </summary>
	Private Sub dopplerEffect()

		With _vehicleState

			' The starting index is kept so that a change of file can be detected after both loops
			' have moved iDoppler.
			Dim iDopplerPre As Integer = iDoppler

			'一つ先のドップラー音を越えた(上り)
			Do While Doppler(iDoppler).Dst > .Location + 50
				iDoppler -= 1
			Loop

			'一つ前のドップラー音に戻った(下り)
			Do While Doppler(iDoppler + 1).Dst <= .Location + 50
				iDoppler += 1
			Loop

			'再生するファイルが変わった
			If Not (StrComp(Doppler(iDoppler).File, Doppler(iDopplerPre).File) = 0) And Not (Len(Doppler(iDoppler).File) = 0) Then
				' If the new file fails to load, no sound plays until the next file.
				If ChDoppler Is Nothing = False Then ChDoppler.StopA()
				'エラーは全て無視する。
				Try
					' An empty file name keeps the previous channel, and a load failure leaves
					' ChDoppler Nothing so that later frames skip playback.
					ChDoppler = New CDsWave(Doppler(iDoppler).File)
				Catch
					ChDoppler = Nothing
				End Try
			End If

			Dim dblX, dblR As Single
			Dim dblVol, dblFreq As Double

			'音源とスピーカの距離[m]
			dblX = Doppler(iDoppler).x - Spec.x
			' The distance is floored at 0.1 m because the pitch and pan below divide by it.
			dblR = Max(Sqrt((dblX ^ 2) +
					(Doppler(iDoppler).y - Spec.y) ^ 2 +
					(Doppler(iDoppler).Dst - .Location - Spec.z) ^ 2), 0.1F)
			If ChDoppler Is Nothing = False Then
				'ボリューム調節 - 距離で設定。右スピーカーノンミュートの場合アッテネーターは0でMAXである

				If dblR > 25 Then
					' Sources farther than 25 m are silenced.
					ChDoppler.StopA()
				Else

					'アッテネーター[cb];Volume:[db]*100
					dblVol = -dblR * 100
					'周波数[Hz];Frequency:22050[Hz]
					dblFreq = (1 + (.Velocity * (Doppler(iDoppler).Dst - .Location - Spec.z) / dblR / 1224)) * 22050
					'パン[db];Pan:(-1*sign(dblX))*100db*(1-|dblX|)
					Dim pan As Integer = -Math.Sign(dblX) * CDsWave.ToDb(1 - Math.Abs(dblX) / dblR)
					' At dblR 10 the attenuation is -1000 (-10 dB in hundredths). The pitch uses
					' 1224 km/h as the speed of sound: at 122.4 with the source straight ahead, (1
					' + 0.1) * 22050 gives 24255 Hz. A source straight ahead, with dblX 0, gives a
					' pan of 0.
					ChDoppler.PlayLoopingNew(CInt(dblVol), pan, CInt(dblFreq))
				End If
			End If

		End With
	End Sub

	''' <summary>
	''' Passenger sway model: slope is interpolated linearly across the 25 m block, so slopes 0.01
	''' and 0.02 with BlockRem 10 give 0.014. Dividing Acceleration by 35.30394 (3.6 times 9.80665)
	''' turns km/h/s into g, which is added to the slope as a tilt.
	''' </summary>
	Private Sub impulseGauge()

		'勾配
		Dim sngSkew As Single = _
			_ourTrack.GetSlope(_vehicleState.Block - 1) +
			(_ourTrack.GetSlope(_vehicleState.Block) - _ourTrack.GetSlope(_vehicleState.Block - 1)) * (_vehicleState.BlockRem / 25.0F)

		'加速度[m/s/s]
		Dim dblAccCoef As Single = -Acceleration / 3.6F

		'加速度の傾き
		sngAngleAcc = (Acceleration / 35.30394F) + sngSkew

		Dim iLoop As Integer
		' Each pass is one 1/60 s step (velocity grows by Acc / 60) over 60-entry ring buffers
		' whose newest entry is at Psgr.Idx; (Idx + 12) Mod 60 is the entry 12 steps older.
		For iLoop = 1 To _envi.Steps
			'加速度，速度，変位: 0.25sec 前
			Dim iIdxP25 As Integer = (Psgr.Idx + 12) Mod 60
			' Extrapolates velocity and angle 0.2 s ahead from that older entry.
			Dim sngVlcP25 As Single = Psgr.VlcOld(iIdxP25) + 0.2F * Psgr.AccOld(iIdxP25)
			'速度，変位: 0.2sec 前の推定値
			Dim dblAglP20 As Single = Psgr.AglOld(iIdxP25) + 0.2F * Psgr.VlcOld(iIdxP25) + 0.2F ^ 2 * Psgr.AccOld(iIdxP25) / 2
			'Gの力 現在の変位,20m前の変位: g*sin(a)
			Dim sngG As Single = GRAVITY * Sin(Psgr.AglOld(Psgr.Idx) - sngSkew)
			Dim sngG20 As Single = GRAVITY * Sin(dblAglP20 - sngSkew)

			'乗客的設定値: 勾配 - 乗客の足にかかる力
			Dim sngAglVirt As Single = 0.5F * (sngSkew - Psgr.ForceAccOld(iIdxP25) / GRAVITY)

			'KP(sa-sga)
			Dim sngForceVirt As Single = 4.0F * (sngAglVirt - dblAglP20)

			'制限
			'f = 2T - { G + (V/T)*( KP(sa-sga) - G(t-T) )}
			Psgr.ForceOut = 2 * (sngForceVirt - sngVlcP25) -
				(Psgr.ForceAccOld(iIdxP25) + sngG20)
			' The output force is clamped to ±1.3.
			Psgr.ForceOut = Max(Psgr.ForceOut, -1.3F)
			Psgr.ForceOut = Min(Psgr.ForceOut, 1.3F)

			'算入
			iIdxP25 = Psgr.Idx
			' The index moves backwards, so 0 wraps to 59; iIdxP25 now holds the previous newest
			' entry, from which the new one is integrated.
			Psgr.Idx = (Psgr.Idx + 60 - 1) Mod 60
			Psgr.ForceAccOld(Psgr.Idx) = dblAccCoef
			'(f+(a)) * cos (a) + G - (m/T25)*(V/T)
			Psgr.AccOld(Psgr.Idx) = ((Psgr.ForceOut + dblAccCoef) * Cos(Psgr.AglOld(iIdxP25)) + sngG - (1 / 1) * Psgr.VlcOld(iIdxP25) / 1) / 1
			Psgr.VlcOld(Psgr.Idx) = Psgr.VlcOld(iIdxP25) + Psgr.AccOld(Psgr.Idx) / 60
			Psgr.AglOld(Psgr.Idx) = Psgr.AglOld(iIdxP25) + Psgr.VlcOld(Psgr.Idx) / 60
			' A swing of 10 degrees or more resets the whole history to sngAglVirt with zero
			' velocity and acceleration.
			If Abs(Psgr.AglOld(Psgr.Idx)) < 10 * Math.PI / 180 Then Continue For

			Dim iCnt As Integer
			For iCnt = 0 To 60 - 1
				Psgr.AglOld(iCnt) = sngAglVirt
				Psgr.VlcOld(iCnt) = 0
				Psgr.AccOld(iCnt) = 0
				Psgr.ForceAccOld(iCnt) = dblAccCoef
			Next
		Next
	End Sub

#End Region

#Region "パネル／座席の読み込み"

	Private Function readPanel() As Boolean
		Dim cfgFile As String = m_TrainPath + "panel2.cfg"
		' panel2.cfg is preferred; an old panel.cfg is upgraded into the temp directory and that
		' copy is loaded. With neither file, or a file whose format is refused, the error is logged
		' and False is returned.
		If Not File.Exists(cfgFile) Then
			Dim oldCfgFile As String = m_TrainPath + "panel.cfg"
			If Not File.Exists(oldCfgFile) Then
				m_LogForm.Add("", 0, String.Format("{0}; {1}", New System.IO.FileNotFoundException().Message, oldCfgFile))
				Return False
			Else
				'旧形式の            場合
				drawLogo(BackgroundLogo.Images.Loading, oldCfgFile)

				Dim oldPanel As New CPanelCfg()
				oldPanel.ReadFromFile(oldCfgFile)

				'旧形式ファイルで，かつ要素が十分でないが，起動するには支障ない場合
				oldPanel.Path = Application.StartupPath + "\default\"	 '代替素材の参照先パス
				' PowerCount is taken from _mascon, so the train's notch counts must be loaded
				' before readPanel runs.
				oldPanel.PowerCount = _mascon.MaxPower	'ノッチ数を代入


				' The upgraded file is written to the temp directory, so any earlier copy there is
				' replaced and the train folder is left unchanged.
				cfgFile = _bveTempDir + "panel2.cfg"
				oldPanel.Upgrade(cfgFile)
				oldPanel.Dispose()
			End If
		End If

		drawLogo(BackgroundLogo.Images.Loading, cfgFile)

		'新形式の               Direct3D が使える場合
		m_LogForm.Add(m_Panel.LoadFromFile(cfgFile))
		' LoadFromFile's messages are logged first; a missing preview then counts as failure.
		If m_Panel.Preview Is Nothing Then Return False
		m_rmViewport.SetProjection(DxVBLib.CONST_D3DRMPROJECTIONTYPE.D3DRMPROJECT_PERSPECTIVE)
		m_rmViewport.Render(m_Panel.Preview.Frame)
		Return True
	End Function

	'param(): 文字列を数値に変換する．
	' str: 代入したい数値の文字列表現
	' dflt: str が "" の場合に返す値
	'返値：(strの数値), (str = "" の場合))
	Private Function param(ByVal str As String, ByVal dflt As Single, ByVal min As Single, ByVal max As Single) As Single

		' An empty string returns dflt, text that does not parse throws from Single.Parse, and a
		' value outside min..max throws, so param("5", 1, 0, 3) throws.
		If str.Length Then
			Dim sngRet As Single = Single.Parse(str)
			If (sngRet > max) OrElse (sngRet < min) Then
				Throw New Exception("Out of range") '範囲内違反      例外
			Else
				Return sngRet
			End If
		Else
			Return dflt
		End If
	End Function

	Private Function param(ByVal str As String, ByVal dflt As Integer, ByVal min As Integer, ByVal max As Integer) As Integer

		If str.Length Then
			Dim iRet As Integer = Integer.Parse(str)
			If (iRet > max) OrElse (iRet < min) Then
				Throw New Exception("Out of range") '範囲内外       例外
			Else
				Return iRet
			End If
		Else
			Return dflt
		End If
	End Function

	''' <summary>
	''' No range check here; only an empty string falls back to dflt.
	''' </summary>
	Private Function param(ByVal str As String, ByVal dflt As Integer) As Integer
		If str.Length Then
			Return Integer.Parse(str)
		Else
			Return dflt
		End If
	End Function

	''' <summary>
	''' The text is parsed as an integer and then converted: "0" gives False, any other integer
	''' True, and "true" as text throws.
	''' </summary>
	Private Function param(ByVal str As String, ByVal dflt As Boolean) As Boolean
		If str.Length Then
			Return Integer.Parse(str)
		Else
			Return dflt
		End If
	End Function

	''' <summary>
	''' Strips one pair of quotes, only when both ends have one; a lone quote character is returned
	''' unchanged.
	''' </summary>
	Private Function removeQuot(ByVal str As String) As String
		Dim L As Integer = str.Length

		If (L >= 2) AndAlso (str.Substring(0, 1) = """") AndAlso (str.Substring(L - 1, 1) = """") Then
			Return str.Substring(1, L - 2)
		Else
			Return str
		End If
	End Function

#End Region

	''' <summary>
	''' Reads "h.mmss": "10.3045" gives 10 * 3600000 + 30 * 60000 + 45 * 1000 = 37845000, and
	''' "10.30", without seconds, gives 37800000. Any parse failure returns 0, the same value as
	''' midnight.
	''' </summary>
	Private Function millisec(ByVal str As String) As Integer
		Try
			Dim h As Integer = CInt(Parse.Parse.SplitLeft(str, "."))
			Dim strNoHour As String = Parse.Parse.SplitRight(str, ".")
			' If fewer than two characters follow the point, Substring throws and the Catch
			' returns 0.
			Dim m As Integer = CInt(strNoHour.Substring(0, 2))
			Dim s As Integer
			If strNoHour.Length > 2 Then s = CInt(strNoHour.Substring(2))
			Return h * 3600000 + m * 60000 + s * 1000
		Catch
			Return 0
		End Try
	End Function

#Region "構造物の読み込み"

	''' <summary>
	''' The extension is compared in lower case, so ".X" and ".B3D" are accepted. The mesh is added
	''' to blockFrames(0)(0), rendered once and that block is disposed, so blockFrames(0) must
	''' already exist.
	''' </summary>
	Private Sub loadStructure(ByVal filename As String, ByRef mbStruct As DxVBLib.Direct3DRMMeshBuilder3)

		mbStruct = Nothing
		Dim ext As String = Path.GetExtension(filename).ToLower

		If ext = ".x" Then
			loadX(filename, mbStruct)
		ElseIf ext = ".csv" OrElse ext = ".b3d" Then
			loadD3dCsv(filename, mbStruct)
		Else
			Throw New Exception("Format is not supported")
		End If

		blockFrames(0).AddMeshBuilder(0, mbStruct)
		m_rmViewport.Render(blockFrames(0)(0).Frame)
		blockFrames(0)(0).Dispose()
	End Sub

	Private Sub loadX(ByVal filename As String, ByRef mbStruct As DxVBLib.Direct3DRMMeshBuilder3)

		If Not File.Exists(filename) Then
			Throw New FileNotFoundException
		End If

		' The Direct3D RM search path is set to the model's folder so that texture names inside
		' the .x file resolve from there.
		m_rm.SetSearchPath(IO.Path.GetDirectoryName(filename))

		mbStruct = m_rm.CreateMeshBuilder
		mbStruct.LoadFromFile(filename, 1, DxVBLib.CONST_D3DRMLOADFLAGS.D3DRMLOAD_FROMFILE, Nothing, Nothing)

		With mbStruct
			Dim i As Integer
			' Black becomes transparent on each face's texture; faces without a texture throw, and
			' that is ignored.
			For i = 0 To .GetFaceCount - 1
				Try
					With .GetFace(i).GetTexture
						.SetDecalTransparency(1)
						.SetDecalTransparentColor(McD3dLib.CreateColorArgb(Color.Black))
					End With
				Catch ex As NullReferenceException
				Catch ex As Exception
				End Try
			Next
		End With
	End Sub

	Private Sub loadD3dCsv(ByVal sPath As String, ByRef mbStruct As DxVBLib.Direct3DRMMeshBuilder3)

		Dim bHasPoly As Boolean

		Dim sDir As String = Path.GetDirectoryName(sPath) + "\"
		' The final True enables byte-order-mark detection, so files with a BOM are read in that
		' encoding instead of code page 932.
		Dim sReader As New StreamReader(sPath, System.Text.Encoding.GetEncoding(932), True)

		'Shift-JIS を指定する．
		Dim sDelimiter As String					 'デリミタ
		Dim l0 As Integer, l As Integer
		Dim str As String, tmp As String							 '行文字列，結果を一時保持
		Dim inp As String, cmd As String							 '入力，命令
		Dim mb As DxVBLib.Direct3DRMMeshBuilder3						'メッシュビルダー
		Dim tx As DxVBLib.Direct3DRMTexture3
		Dim opp(16) As Single
		Dim bopp() As Integer
		Dim sPath2 As String

		drawLogo(BackgroundLogo.Images.Loading, sPath)

		' .b3d files separate the command from its arguments with a space; every other file uses a
		' comma.
		If Path.GetExtension(sPath).ToLower = ".b3d" Then
			sDelimiter = " "
		Else
			sDelimiter = ","
		End If

		l0 = 0
		' For .csv the first line is not skipped: it is parsed as a command below. For .b3d, lines
		' are skipped up to the first one starting with "[", and l0 counts them for error
		' messages.
		If sDelimiter = "," Then
			l0 += 1
			str = sReader.ReadLine									   '見出し(名前)
		Else
			Do
				l0 += 1
				str = sReader.ReadLine								   '見出し(名前)
			Loop While str IsNot Nothing AndAlso Strings.Left(str.TrimStart(New Char() {}), 1) <> "["
		End If

		While str IsNot Nothing
			' Text after ";" is dropped; TrimStart with an empty array trims whitespace.
			str = Parse.Parse.SplitLeft(str.TrimStart(New Char() {}), ";").TrimStart(New Char() {})
			cmd = RTrim(Parse.Parse.SplitLeft(str, sDelimiter))
			cmd = removeQuot(cmd)
			inp = Parse.Parse.SplitRight(str, sDelimiter).TrimStart(New Char() {})
			' Only .b3d regenerates normals automatically, when a run of face lines ends; .csv
			' needs an explicit GenerateNormals.
			If bHasPoly And (sDelimiter <> ",") _
					And (LCase(cmd) <> "face") And (LCase(cmd) <> "face2") Then
				'違うケースに移るときは法線再計算
				mb.GenerateNormals(0, 0)
				bHasPoly = False
			End If
			Try
				Select Case LCase(cmd)
					' Each new builder first merges the previous one: the first becomes mbStruct
					' itself, and later ones are added into it.
					Case "[meshbuilder]", "createmeshbuilder"
						'ビルダー作成
						If mb Is Nothing = False Then
							If mbStruct Is Nothing Then mbStruct = mb								'参照コピー
							If mbStruct Is mb = False Then mbStruct.AddMeshBuilder(mb, 0)
						End If
						mb = m_rm.CreateMeshBuilder()
					Case "vertex", "addvertex"
						'頂点追加
						l = 0
						Do
							' Exactly three values are read; missing ones become 0 through Val, so
							' "1" gives vertex (1, 0, 0).
							opp(l) = Val(RTrim(Parse.Parse.SplitLeft(inp, ",")))
							inp = (Parse.Parse.SplitRight(inp, ",")).TrimStart(New Char() {})
							l += 1
						Loop While l <= 2
						mb.AddVertex(opp(0), opp(1), opp(2))
					' Indices are read until an empty field. An index at or beyond the vertex
					' count is logged and replaced by 0, and more than 17 indices overflow opp,
					' which the Catch logs.
					Case "face", "addface"
						bHasPoly = True
						'面追加(古)
						l = 0
						tmp = RTrim(Parse.Parse.SplitLeft(inp, ","))
						Do
							opp(l) = Val(tmp)
							inp = (Parse.Parse.SplitRight(inp, ",")).TrimStart(New Char() {})
							l += 1
							tmp = RTrim(Parse.Parse.SplitLeft(inp, ","))
						Loop While Len(tmp)
						ReDim bopp(l - 1)
						For idx As Integer = 0 To l - 1
							If opp(idx) >= mb.GetVertexCount Then
								m_LogForm.Add(sPath, l0, "Vertex reference is not defined: " & opp(idx))
								bopp(idx) = 0
							Else
								bopp(idx) = CInt(opp(idx))
							End If
						Next
						McD3dLib.AddFace(mb, bopp)
					Case "face2", "addface2"
						bHasPoly = True
						'面追加(新)
						l = 0
						' Unlike "face", this loop stops only when no input is left, so an empty
						' field in the middle still reads as index 0.
						Do
							opp(l) = Val(RTrim(Parse.Parse.SplitLeft(inp, ",")))
							inp = (Parse.Parse.SplitRight(inp, ",")).TrimStart(New Char() {})
							l += 1
						Loop While Len(inp)
						ReDim bopp(l - 1)
						For idx As Integer = 0 To l - 1
							If opp(idx) >= mb.GetVertexCount Then
								m_LogForm.Add(sPath, l0, "Vertex reference is not defined: " & opp(idx))
								bopp(idx) = 0
							Else
								bopp(idx) = CInt(opp(idx))
							End If
						Next
						McD3dLib.AddFace2(mb, bopp)
					Case "color", "setcolor"
						'色設定
						l = 0
						Do
							opp(l) = Val(RTrim(Parse.Parse.SplitLeft(inp, ",")))
							inp = (Parse.Parse.SplitRight(inp, ",")).TrimStart(New Char() {})
							l += 1
						Loop While l <= 3
						' A fourth value of 0, or none, gives an opaque RGB color; otherwise it is
						' used as alpha, so "255,0,0,128" gives alpha 128.
						If opp(3) = 0 Then
							mb.SetColor(McD3dLib.CreateColorArgb(CInt(opp(0)), CInt(opp(1)), CInt(opp(2))))
						Else
							mb.SetColor(McD3dLib.CreateColorArgb(CInt(opp(3)), CInt(opp(0)), CInt(opp(1)), CInt(opp(2))))
						End If

					Case "cube"
						'直方体
						l = 0
						Do
							opp(l) = Val(RTrim(Parse.Parse.SplitLeft(inp, ",")))
							inp = (Parse.Parse.SplitRight(inp, ",")).TrimStart(New Char() {})
							l += 1
						Loop While l <= 2
						McD3dLib.Cube(mb, opp(0), opp(1), opp(2))
					Case "cylinder"
						'円筒
						l = 0
						Do
							opp(l) = Val(RTrim(Parse.Parse.SplitLeft(inp, ",")))
							inp = (Parse.Parse.SplitRight(inp, ",")).TrimStart(New Char() {})
							l += 1
						Loop While l <= 3
						McD3dLib.Cylinder(mb, opp(0), opp(1), opp(2), opp(3))
					Case "translate"
						'移動
						l = 0
						Do
							opp(l) = Val(RTrim(Parse.Parse.SplitLeft(inp, ",")))
							inp = (Parse.Parse.SplitRight(inp, ",")).TrimStart(New Char() {})
							l += 1
						Loop While l <= 3
						mb.Translate(opp(0), opp(1), opp(2))
					Case "rotate"
						'回転
						l = 0
						Do
							opp(l) = Val(RTrim(Parse.Parse.SplitLeft(inp, ",")))
							inp = (Parse.Parse.SplitRight(inp, ",")).TrimStart(New Char() {})
							l += 1
						Loop While l <= 3
						' The fourth value is an angle in degrees, converted to radians.
						McD3dLib.Rotate(m_rm, mb, opp(0), opp(1), opp(2), opp(3) * McD3dLib.DEG2RAD)
					Case "generatenormals"
						'法線生成
						mb.GenerateNormals(0, 0)
					Case "load", "loadtexture"
						'テクスチャー
						sPath2 = sDir + RTrim(Parse.Parse.SplitLeft(inp, ","))
						If File.Exists(sPath2) Then
							tx = m_rm.LoadTexture(sPath2)
							If tx Is Nothing Then
								m_LogForm.Add(sPath, l0, String.Format("{0}: {1}", New FileLoadException().Message, sPath2))
							Else
								mb.SetTexture(tx)
							End If
						Else
							m_LogForm.Add(sPath, l0, String.Format("{0}: {1}", New FileNotFoundException().Message, sPath2))
						End If
					Case "coordinates", "settexturecoordinates"
						'テクスチャー座標
						l = 0
						Do
							opp(l) = Val(RTrim(Parse.Parse.SplitLeft(inp, ",")))
							inp = (Parse.Parse.SplitRight(inp, ",")).TrimStart(New Char() {})
							l += 1
						Loop While l <= 2
						If opp(0) >= mb.GetVertexCount Then
							m_LogForm.Add(sPath, l0, "Vertex reference is not defined: " & opp(0))
						Else
							mb.SetTextureCoordinates(CInt(opp(0)), opp(1), opp(2))
						End If
					Case "transparent", "setdecaltransparentcolor"
						'黒指定
						If Not tx Is Nothing Then
							l = 0
							Do
								opp(l) = Val(RTrim(Parse.Parse.SplitLeft(inp, ",")))
								inp = (Parse.Parse.SplitRight(inp, ",")).TrimStart(New Char() {})
								l += 1
							Loop While l <= 2
							tx.SetDecalTransparency(1)
							tx.SetDecalTransparentColor(McD3dLib.CreateColorArgb(CInt(opp(0)), CInt(opp(1)), CInt(opp(2))))
						End If
					Case Else

						' Empty commands and "[texture]" headers are accepted silently.
						If cmd.Length <> 0 And cmd.ToLower <> "[texture]" Then
							m_LogForm.Add(sPath, l0, "Syntax error: " & cmd)
						End If

				End Select
			Catch ex As Exception
				' Any error on a line is logged with its line count, and reading continues with
				' the next line.
				m_LogForm.Add(sPath, l0, ex.Message)
			End Try
			l0 += 1
			str = sReader.ReadLine
		End While
		sReader.Close()
		' The last builder is merged the same way as in "[meshbuilder]".
		If bHasPoly And (sDelimiter <> ",") Then mb.GenerateNormals(0, 0)
		If mbStruct Is Nothing Then
			mbStruct = mb											  '参照コピー
		Else
			mbStruct.AddMeshBuilder(mb, 0)
		End If
		' Enables perspective-correct texture mapping on the merged mesh.
		mbStruct.SetPerspective(1)
	End Sub

#End Region

End Class
