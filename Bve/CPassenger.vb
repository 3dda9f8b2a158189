' Tracks the train's passenger load across its stops. SetCurretStation picks the next stop that
' has doors and draws a randomized target load. From the current load it then derives the boarding
' window, the minimum load and the alighting time. SetGetoffStart turns those durations into
' absolute end times, and UpdateCrowd copies the target into the current load. Station must be
' assigned before either station call.
Option Strict On

Public Class CPassenger
	Private _onoffTime As Integer '乗降時間[ms]　速さ線
	Private _before As Integer
	Private _after As Integer
	Private _minimum As Integer '東西線の場合の最小人数
	Private _offTime As Integer '現在の降車人数が降り終わる時間[ms]　速さ線
	Private _sta() As SStation
	Private _staIndex As Integer
	Private _timeOffEnd As Integer
	Private _timeOnEnd As Integer
	Public Sub New()
	End Sub

	Public Sub Clear()
		_Sta = Nothing
	End Sub
	'停車駅（SStation=(駅名, 停車時間, 混雑度, ドア側, ホームのX座標.. )
	Public Property Station() As SStation()
		Get
			Return _Sta
		End Get
		Set(ByVal Value() As SStation)
			_Sta = Value
		End Set
	End Property
	'現在の停車している（またはこれから）停車駅のインデックス
	Public Property CurrentStationIndex() As Integer
		Get
			Return _staIndex
		End Get
		Set(ByVal Value As Integer)
			_staIndex = Value
		End Set
	End Property
	'現在停車中（またはこれから停車）の駅
	Public ReadOnly Property CurrentStation() As SStation
		Get
			Return _sta(_staIndex)
		End Get
	End Property
	'現在の外的要因上の乗客[人]
	Public Property Minimum() As Integer
		Get
			Return _minimum
		End Get
		Set(ByVal Value As Integer)
			_minimum = Value
		End Set
	End Property
	'旅客が降りきる時間[ms]
	Public Property TimeGetoff() As Integer
		Get
			Return _offTime
		End Get
		Set(ByVal Value As Integer)
			_offTime = Value
		End Set
	End Property
	'現在の乗客
	Public Property Now() As Integer
		Get
			Return _before
		End Get
		Set(ByVal Value As Integer)
			_before = Value
		End Set
	End Property

	'目標の乗客（12秒かけてここへ収束する）
	Public Property NextA() As Integer
		Get
			Return _after
		End Get
		Set(ByVal Value As Integer)
			_after = Value
		End Set
	End Property
	'乗り降り終わるまでの時間[ms]　速さ線の描画用
	Public ReadOnly Property TimeGetonoff() As Integer
		Get
			Return _onoffTime
		End Get
	End Property
	'「現在の乗客数」を「目標の乗客数」に一瞬で変える
	Public Sub UpdateCrowd()
		_before = _after
	End Sub
	'乗降が終わる絶対時間
	Public Sub SetGetoffStart(ByVal time As Integer)
		_timeOffEnd = time + _offTime
		_timeOnEnd = time + _onoffTime
	End Sub
	Public ReadOnly Property GetoffFinishTime() As Integer
		Get
			Return _timeOffEnd
		End Get
	End Property
	Public ReadOnly Property GetonFinishTime() As Integer
		Get
			Return _timeOnEnd
		End Get
	End Property
	'通過・停車駅を含めた停車駅
	Public Sub SetCurretStation(ByVal Value As Integer)
		Dim i As Integer = Value
		' Skips stops whose Door is 0, but never past the last entry, so the last station is
		' chosen even if its Door is 0.
		Do While _sta(i).Door = 0 AndAlso i < _sta.Length - 1
			i += 1
		Loop
		_staIndex = i
		' The target varies by up to 5% either side of the station's crowd value, because Rnd()
		' lies in [0, 1).
		_after = CInt(_sta(_staIndex).CrowdSta * (1.0F + (Rnd() - 0.5F) * 0.1F))
		_onoffTime = Math.Max(_sta(_staIndex).Stoppage - 10000, 0)
		' Example: a Stoppage of 30000 gives a 20000 ms window, in which 50 people can board. With
		' 150 now and a target of 100, minimum = (150 + 2 × 50) / 3 ≈ 83, then clamped into
		' 0..target.
		_minimum = CInt(Math.Min(Math.Max((_before + 2.0F * (_after - GETONSPEED * _onoffTime)) / 3.0F, 0.0F), _after))
		' Same example: ((150 − 100) / 0.0025 + 20000) / 3 ≈ 13333 ms to alight, clamped into
		' 0..the boarding window.
		_offTime = CInt(Math.Max(Math.Min(((_before - _after) / GETONSPEED + _onoffTime) / 3.0F, _onoffTime), 0.0F))
	End Sub
	Private Const GETONSPEED As Single = 0.0025F '[人/ms]
End Class
