' Holds the main simulator form's state: its controls, the simulation subsystem objects, route and
' vehicle arrays, and the Direct3D retained-mode mesh builders, frames and lights. The constructor
' creates the subsystem objects and wires the shared ones together. A single CEnvironment goes to
' the doors, conductor, compressor, panel, viewer and advice objects. A single CVehicleState goes
' to the track, brightness, conductor and viewer objects. The constructor then sizes the
' fixed-length arrays and creates a per-process temporary directory, so all of these fields are
' ready before any other code of the form uses them.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports DxVBLib

Partial Public Class CMainForm
    Inherits CD3dForm

    ''' <summary>
    ''' The DllImport attribute supplies the body of this empty function, which calls the Windows
    ''' multimedia timer for milliseconds since system start; declared as a signed Integer, values
    ''' past Integer.MaxValue come back negative.
    ''' </summary>
    <DllImport("winmm.dll", EntryPoint:="timeGetTime", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)> _
    Private Shared Function timeGetTime() As Integer

    End Function

    ''' <summary>
    ''' WithEvents lets methods elsewhere in the partial class bind to these controls' events with
    ''' Handles clauses.
    ''' </summary>
    Friend WithEvents lbErrors As System.Windows.Forms.ListBox
    Friend WithEvents lbNotch As System.Windows.Forms.ListBox
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuViewer As System.Windows.Forms.MenuItem
    Friend WithEvents AxMSComm1 As AxMSCommLib.AxMSComm
    Friend WithEvents mnuOption As System.Windows.Forms.MenuItem
    Friend WithEvents mnuJump As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileColse As System.Windows.Forms.MenuItem
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents mnuConfigDisplay As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRestart As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileOpen As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem15 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu

    Private components As System.ComponentModel.IContainer

#Region "airSusL"
    ''' <summary>
    ''' Only the fields declared WithEvents below can have their events handled through Handles
    ''' clauses; the first four are plain references.
    ''' </summary>
    Private _airSusL As CAirSusSound
    Private _airSusR As CAirSusSound
    Private _ats As CAtsAgent
    Private _ourTrack As COurTrack
    Private _dyn As CDynamics
    Private WithEvents _beacon As BeaconCollection
    Private WithEvents _lineBreaker As CLineBreaker
    Private WithEvents _vehicleState As CVehicleState
    Private WithEvents _mascon As CMascon
    Private WithEvents _section As CSectionManage
    Private WithEvents _doorsL As CDoors
    Private WithEvents _doorsR As CDoors
    Private WithEvents _envi As CEnvironment

#End Region

#Region "    コンストラクタとデストラクタ    "
    ''' <summary>
    ''' The same instance is handed to m_Option in the constructor, so changes made through the
    ''' options object affect this object directly.
    ''' </summary>
    Private joySettings As Joystick

    Public Sub New()
        ' The base form is constructed and the designer controls are created before any simulation
        ' object is built.
        MyBase.New()
        InitializeComponent()

        ' Created first because both door objects, the conductor, compressor, panel, viewer and
        ' advice objects all receive this same instance.
        _envi = New CEnvironment
        ' Must exist before COurTrack, BrightnessNode, the conductor and the viewer, which all
        ' take this shared vehicle state.
        _vehicleState = New CVehicleState
        _mascon = New CMascon
        ' The line breaker is given the master controller instance, so _mascon has to be created
        ' on the line above.
        _lineBreaker = New CLineBreaker(_mascon)
        _section = New CSectionManage
        _beacon = New BeaconCollection
        _ats = New CAtsAgent
        _ourTrack = New COurTrack(_vehicleState)
        _trWarp = New CTrackWarp
        _brightness = New BrightnessNode(_vehicleState)
        _dyn = New CDynamics
        _airSusL = New CAirSusSound
        _airSusR = New CAirSusSound
        _doorsL = New CDoors(_envi)
        _doorsR = New CDoors(_envi)
        ' The cab sound set is cleared here before the conductor and compressor are given
        ' references to it.
        _cabSounds = New CCabSounds
        _cabSounds.Clear()
        _passenger = New CPassenger
        _conductor = New CConductor(_envi)
        ' The conductor is handed the same cab sounds, door pair, passenger and vehicle state held
        ' by the form, so all of them must already be constructed at this point.
        With _conductor
            .CabSound = _cabSounds
            .SetDoorSound(_doorsL, _doorsR)
            .Passenger = _passenger
            .VehicleState = _vehicleState
        End With
        _compressor = New CCompressor(_envi)
        _compressor.CabSound = _cabSounds
        m_Panel = New CPanel(_envi)
        _viewer = New CViewer(_envi)
        _viewer.SetVehicleState(_vehicleState)
        _advice = New CAdvice(_envi)
        _viewPoint = New ViewPoint
        m_LogForm = New CErrorForm
        _keyAssign = New CKeyAssign
        joySettings = New Joystick
        ' The options object receives the form's key assignment and joystick instances rather than
        ' copies of its own, so both sides see one set of settings.
        m_Option = New COption
        m_Option.KeyAssign = _keyAssign
        m_Option.JoystickSettings = joySettings
        tsNotch = New TsNotchForm
        frmAbout = New CAboutForm
        variable = New VariableReplacer

        Spec.Initialize()
        Psgr.Initialize()
        ' VB ReDim takes upper bounds, not lengths: SIGCNT - 1 gives 16 signals (0 to 15),
        ' m_sigOrigin gets 7 slots, mbLimit 3, mbLimitNum 10, _mbBeacon 6, and BLOCKS - 1 gives 24
        ' block frames.
        ReDim m_sig(SIGCNT - 1), m_sigOrigin(6), mbLimit(2), mbLimitNum(9), _mbBeacon(5), blockFrames(BLOCKS - 1)
        ' These are jagged arrays, so the outer level (4 pole slots, 2 slots for each of the
        ' others) is sized here and each inner array is sized in the loops below.
        ReDim poleMesh(3), roofMesh(1), centerRoofMesh(1), platformMesh(1), centerPlatformMesh(1), crackMesh(1)
        ' Each inner pole array gets one element (index 0); without this the inner arrays stay
        ' Nothing and indexing them throws.
        For i As Integer = 0 To 3
            ReDim poleMesh(i)(0)
        Next
        For i As Integer = 0 To 1
            ReDim roofMesh(i)(0), centerRoofMesh(i)(0), platformMesh(i)(0), centerPlatformMesh(i)(0), crackMesh(i)(0)
        Next
        ' Two-element arrays indexed 0 and 1; for iChMotor the field comment maps 0 to CH1 and 1
        ' to CH2.
        ReDim Velocity(1), Current(1), PrsBc(1), BcPos(1), PrsDrc(1), blnSlip(1), PreSlip(1), reAdhesionNr(1), iChMotor(1)
        ' The ATS arrays each get 255 entries (0 to 254), NotchPwr gets 9, and Vvvf becomes a 4 by
        ' 800 table.
        ReDim _atsGauge(254), _atsAlarm(254), _atsAlarmBf(254), NotchPwr(8), Vvvf(3, 799), _delayBrake(1)

        ' The name is the temp path plus APPTITLE, an underscore and the process id, for example
        ' BVE_1234 for process 1234. The separator is appended so file names can simply be
        ' concatenated, and two running instances never share a folder.
        _bveTempDir = System.IO.Path.Combine(System.IO.Path.GetTempPath(), APPTITLE & "_" & Process.GetCurrentProcess().Id) & System.IO.Path.DirectorySeparatorChar
        ' CreateDirectory does nothing if the folder already exists, so a reused process id does
        ' not fail here.
        System.IO.Directory.CreateDirectory(_bveTempDir)
    End Sub
#End Region

#Region "    定数    "

    '======================================================================
    '    定数
    '======================================================================

    Private Const GRAVITY As Single = 9.80665F
    Private Const BPTOBC As Single = 2.5F
    ''' <summary>
    ''' Sets the number of block frames allocated in the constructor.
    ''' </summary>
    Private Const BLOCKS As Integer = 24
    Private Const MOTORTRACKS As Integer = 2
    ''' <summary>
    ''' Also forms the prefix of the per-process temporary folder name.
    ''' </summary>
    Public Const APPTITLE As String = "BVE"
    Private Const CURRENTMAX As Single = 500.0F
    ''' <summary>
    ''' Sets the length of m_sig in the constructor.
    ''' </summary>
    Private Const SIGCNT As Integer = 16
    Private Const VIEWDIST As Integer = 600

	''' <summary>
	''' With no access modifier, a class-level Const defaults to Private.
	''' </summary>
	Const SECTIONS As Integer = 16
#End Region

#Region "    プロパティ    "


#Region "    スタック    "

    Private m_Panel As CPanel
    Private m_trainFrame As Direct3DRMFrame3 'フレーム
    Private m_LogForm As CErrorForm
    Private m_Option As COption
#End Region

#End Region


    Private previewFrame As FrameOperator
    Private tsNotch As TsNotchForm

    Private Spec As Spec_Type
    Private Convert As Convert_Type
    Private Rails() As SRails
    Private MyRail() As DstPlusLng
    Private iMyRail As Integer

    '●壁
    Private Walls() As SWalls

    '●土手
    Private Dikes() As SDikes

    '●信号機
    Private Signaler() As Signaler_Type
    Private iSignaler As Integer

    '●プラットホーム
    Private Platform() As Platform_Type
    Private iPlatform As Integer

    '###########################
    Private Crack() As Crack_Type
    Private iCrack As Integer
    '###########################

    '●速度制限標識
    Private VlcLim() As VlcLim_Type
    Private iVlcLim As Integer

    '●架線柱
    Private Poles() As SPoles

    '●地表
    Private Ground() As DstPlusLng
    Private iGround As Integer

    '●背景
    '####################
    Private FreeObj() As FreeObj_Type
    Private iFreeObj As Integer
    '####################

    '●アナウンス
    Private Announce() As DstPlusStr
    Private iAnnounce As Integer

    '●ドップラー
    Private Doppler() As Doppler_Type
    Private iDoppler As Integer

    '●駅
    Private _sta() As SStation

    '●背景画像
    Private Back() As DstPlusLng
    Private iBack As Integer
    Private RailHeight() As Single

    '●処理用　列車配置
    Private PrcTrainPoint() As DstPlusLng
    Private iPrcTrainPoint As Integer

    '●霧
    Private Fog() As Fog_Type
    Private iFog As Integer
    Private iFogBk As Integer

    'ブロックの接触抵抗
    Private RailAdhesion() As DstPlusSng
    Private iRailAdhesion As Integer

    '踏み切り音用座標
    Private PointSnd() As Integer
    Private iPointSnd As Integer

#Region "    車種設定    "

    Private trackGauge As Single             'レールの幅

    Private Vvvf(,) As Vvvf_Type            'VVVF
    Private NotchPwr() As NotchPull_Type    'ノッチ引き出し

    Private _working As Boolean     '動いているか

    Private m_TrainPath As String
    Private m_TrainFolder As String

    ''' <summary>
    ''' Sized to two elements in the constructor, matching the two channels named in this comment.
    ''' </summary>
    Private iChMotor() As Integer '０=CH1 １=CH2
    Private ChDoppler As CDsWave    'ドップラー用ローパス・ハイパスフィルター

    Private RailTypeFw As Integer   '前方レール
    Private RailTypeBk As Integer   '後方レール

    Private RunSndTrack() As Integer    'ブレーキシュー摩擦音

    Private FlangePrs As Single     'フランジ音
    Private FlangeTrack() As Integer

    Private MotorFrq() As Integer      'モーター音用　周波数 (最大音程になる速度)
    Private MotorVol() As Integer      'モーター音用　ボリューム（最大音量になる速度）
    Private RubFrq As Integer           'モーター音用　摺動音用周波数（進む速度）
    Private RubVol As Integer           'モーター音用　摺動音最大音量（進む速度）

    Private blnAirSnd As Boolean        'エアーサウンド
    Private blnAirZeroSnd As Boolean    'エアーサウンド
    Private blnScGuide As Boolean       'ブレーキサウンド
	Private blnBrakeSnd As Boolean      'ブレーキサウンド

#End Region

#Region "シミュレーションモード用フィールド & プロパティ"

    Private HiSpeed As Boolean

    Private TtClickY As Integer
    Private TtTextWidth() As Integer
    Private TtTextHeight() As Integer
    Private AdviceText() As String
    Private AtspLamp() As String
    Private AtcLamp() As String
    Private LampText() As String
    Private HandleAabStr() As String
    Private HandleStr() As String
    Private SysLabel() As String
    Private TtLabel() As String
    Private Psgr As Psgr_Type
    Private _stopedPos As Double
    Private PosStation As Integer
    Private PrcTrain As Single
    Private Terminal As Integer
    Private StartTerm As Integer
    Private _delayBrake() As Integer
    Private iHandleDly As Integer
    Private ButtonC As Boolean

#End Region

#Region "　信号配置 & 座標配置計算"

    Private SignIdx(,) As Integer      '表10　'表10-(1〜2)
    Private _needToUpSig As Boolean

#End Region

#Region "    基本定数    "


#Region "    信号定数    "

    Private Limit As Integer        '6.2.1.5 青トラックにいて制限を受ける
    Private LimitDst As Integer     '6.2.1.5-4 制限を受ける開始番号
    Private CarLimVlc As Integer    '6.2.1.5-5 ブロックが途中で切れる際の制限速度

#End Region

#End Region

    ''' <summary>
    ''' Sized to two elements in the constructor, like the other per-index arrays declared next to
    ''' it.
    ''' </summary>
    Private Velocity() As Single   '現在の速度
    Private _materSpeed As Single   '現在の速度
    Private Acceleration As Single  '加速度
    Private blnSlip() As Boolean    'スリップ検知
    Private reAdhesionNr() As Single    '補正したレール摩擦係数の逆数

    Private CurrentOld As Integer

    Private blnConstant As Boolean  '定速運転が指令されているか
    Private ConstantVlc As Integer  '定速運転速度

    Private blnCnsBrake As Boolean  '定速ブレーキが指令されているか
    Private CnsBrakeVlc As Integer  '定速ブレーキ開始速度
    Private PreSlip() As Boolean
    Private Current() As Integer    '電流値
    Private AcceleAim As Integer    '選択中の加速力

    Private AcceleAim2 As Integer   '＜二段引き７＞
    Private PrsBc() As Single       'ブレーキシリンダー圧力
    Private prsSap As Single        '自動ブレーキ指令圧力
    Private prsBp As Single         'ブレーキ弁通過後のブレーキ管圧力
    Private PrsDrc() As Integer     '運転状態によるブレーキ指令圧力（表1～3）
    Private BcPos() As Integer      'ブレーキシリンダーの状態
    Private prsEr As Single         '釣り合い管圧力
    Private sngAngleAcc As Single   '加速度の移動平均

    '＜ATS-P,SNを使用する場合＞（表1〜3）

    Private ManWRate As Single
    Private AdaptLRatio As Single
    Private RailWave() As Single        'レール波打ち
    Private AccuracyBack As Integer     '後方補正式種類 0=Nomal 1=前のブロック優先 2=Tunnel
    Private groundPattern()() As Integer    '接地方式 0=単接地 1=両接地
    Private StaNameIdx As Integer           '駅名表示の配列番号

    Private fmBase As Direct3DRMFrame3   '背景回転用フレーム


    '線路設置　変数定義

    Private blockFrames() As GroundBlocks    'ブロックフレーム
    Private fmLight As Direct3DRMFrame3  '照明用フレーム
    Private mbRail() As Direct3DRMMeshBuilder3   '左右レール用のメッシュビルダー（2002/7/30）
    Private poleMesh()() As Direct3DRMMeshBuilder3   '架線柱のメッシュビルダー（2002/7/30）
    Private mbSignaler As Direct3DRMMeshBuilder3     '信号のメッシュビルダー
    Private m_sigOrigin() As CSignalOrigin
    Private m_sig() As CSignal

    Private mbLimit() As Direct3DRMMeshBuilder3      '速度制限のメッシュビルダー
    Private mbUnlimit As Direct3DRMMeshBuilder3
    Private mbStop As Direct3DRMMeshBuilder3         '停止位置のメッシュビルダー
    Private _mbBeacon() As Direct3DRMMeshBuilder3    'ビーコンのメッシュビルダー
    ''' <summary>
    ''' Both names share the single As clause, so each is an array of Direct3DRMMeshBuilder3.
    ''' </summary>
    Private mbWallL(), mbWallR() As Direct3DRMMeshBuilder3  '壁のメッシュビルダー
    Private mbDikeL(), mbDikeR() As Direct3DRMMeshBuilder3  '土手のメッシュビルダー

    Private platformMesh()() As Direct3DRMMeshBuilder3
    Private centerPlatformMesh()() As Direct3DRMMeshBuilder3
    Private roofMesh()() As Direct3DRMMeshBuilder3
    Private centerRoofMesh()() As Direct3DRMMeshBuilder3
    ''' <summary>
    ''' crackMesh is jagged and sized two-by-one in the constructor; mbGround shares the As clause
    ''' and is a plain one-dimensional array of mesh builders.
    ''' </summary>
    Private crackMesh()(), mbGround() As Direct3DRMMeshBuilder3 '地面のメッシュビルダー
    Private _mbBack As Direct3DRMMeshBuilder3   '背景のメッシュビルダー
    Private mbFreeObj() As Direct3DRMMeshBuilder3
    Private mbLimitNum() As Direct3DRMMeshBuilder3

    Private _backImage() As SBackImage

    Private frmAbout As CAboutForm
    Private docDirectory As String
    Private _reqestPath As String   'ファイルをリクエストされた時にセット
    Private _textPanel As CTextPanel
    Private _brownNoize As Single
    Private _trWarp As CTrackWarp  '右レールを中心とした緯度経度

    Private _pilotlamp As Boolean   '確認表示灯

    ''' <summary>
    ''' Int32 is the same type as Integer; this array and the two after it are each allocated 255
    ''' entries in the constructor.
    ''' </summary>
    Private _atsGauge() As Int32 '力行を許可する速度
    Private _atsAlarm() As Int32 '車内警報灯
    Private _atsAlarmBf() As Int32
    Private _atsLoaded As Boolean   'ATSパターンがファイルからロードされたときtrue

    Private _cabSounds As CCabSounds
    Private _keyAssign As CKeyAssign
    Private _passenger As CPassenger
    Private _doosSw As Integer      '前後扉閉鎖

    Private _drawBlock As EDrawBlock
    Private _conductor As CConductor
    Private _compressor As CCompressor
    Private _clickPoint As Point
    Private _viewer As CViewer
    Private bgLogo As BackgroundLogo
    Private _advice As CAdvice
    Private _indicator As CIndicator

    Private _viewPoint As ViewPoint

    Private _lightPitch As Single

    Private _lightInitialYaw As Single
    Private _directionalLight As Direct3DRMLight
    Private _ambientLight As Direct3DRMLight

    Private _brightness As BrightnessNode

    Private Const OVERRUNMAX As Integer = 300
    ''' <summary>
    ''' Set once in the constructor to a per-process folder path that always ends in a directory
    ''' separator.
    ''' </summary>
    Private _bveTempDir As String

    'タイムテーブル
    Private _timetableTextures() As TimetableTexture
    'スコア
    Private _showScoreTimer As Integer

    Private _docOpened As Boolean

    ''' <summary>
    ''' Created in the constructor together with the other helper objects.
    ''' </summary>
    Private variable As VariableReplacer

End Class
