''' <summary>
''' Tracks a vehicle's position and velocity along a line. Every position change goes through
''' changeDist, which clamps the location to 0..Limit and splits it into a 25-unit block index and
''' the remainder within that block. It then raises BlockChanged with the block delta and
''' LocationChanged with whether the move was a jump. SetLocation and Repair move absolutely as
''' jumps and AddDistance moves relatively, so Limit must be set before moving. Initialize sets
''' Limit to 0, which pins every later location to 0.
''' </summary>
Public Class CVehicleState


#Region " 変数 "
    Private _velocity As Single
    Private _location As Double
    Private _locationOld As Double
    Private _spped As Single
    Private _direction As Integer
    Private _block As Integer
    Private _blockRem As Single
    Private _limit As Integer
#End Region

#Region " 定数 "
    Public Const MAXSPEED As Integer = 360
#End Region

#Region " Event(制御されたイベント) "
    Public Event BlockChanged(ByVal sender As Object, ByVal e As BlockEventArgs)
    Public Event LocationChanged(ByVal sender As Object, ByVal e As LocationEventArgs)
#End Region

#Region " Event(自作イベント) "
#End Region

#Region " コンストラクタ "
#End Region

#Region " メソッド(パブリック) "
    ''' <summary>
    ''' Fields are written directly rather than through changeDist, so no events are raised and
    ''' _locationOld keeps its previous value.
    ''' </summary>
    Public Sub Initialize()
        ' 変数
        Me._velocity = 0
        Me._location = -50
        Me._block = -2
        Me._blockRem = 0
        Me._spped = 0
        Me._direction = 0
        Me._limit = 0
    End Sub

    '　保存された位置に戻す
    Public Sub Repair()
        ' Because changeDist stores the final location in _locationOld, this re-applies the most
        ' recent position as a jump and raises both events again.
        Me.SetLocation(Me._locationOld)
    End Sub

#End Region

#Region " プロパティ(パブリック) "
    Public Property Limit() As Integer
        Get
            Return Me._limit
        End Get
        Set(ByVal Value As Integer)
            Me._limit = Value
        End Set
    End Property
    Public ReadOnly Property Location() As Double
        Get
            Return Me._location
        End Get
    End Property
    '　位置設定
    Public Sub SetLocation(ByVal value As Double)
        ' Resetting the previous values makes the next changeDist raise BlockChanged and
        ' LocationChanged even when the position is unchanged.
        Me._locationOld = -50
        Me._block = -2
        '　距離の変更
        Me.changeDist(value, True)
    End Sub
    ''' <summary>
    ''' Math.Max runs before Math.Min, so a negative Limit wins and the location equals Limit.
    ''' Example: location 130.7 gives Int 130, so the block is 5 and the remainder is 5.7; coming
    ''' from block -2 after SetLocation, the shift is 7.
    ''' </summary>
    Private Sub changeDist(ByVal dist As Double, ByVal Jump As Boolean)
        ' 現在の位置を修正
        Me._location = Math.Min(Math.Max(dist, 0), Me._limit)
        ' 正しいブロックを算出する
        Dim oldBlock As Integer = Me._block
        Me._block = CInt(Int(Me._location) \ 25)
        ' ブロック内をの位置求める
        Me._blockRem = CSng(Me._location - (25 * Me._block))
        ' ブロックの更新通知
        If Me._block <> oldBlock Then
            ' ブロックシフト数を通知
            RaiseEvent BlockChanged(Me, New BlockEventArgs(Me._block - oldBlock))
        End If
        ' 位置の更新通知
        If Me._location <> Me._locationOld Then
            ' スリップかを通知
            RaiseEvent LocationChanged(Me, New LocationEventArgs(Jump))
        End If
        ' 移動前の位置を記録
        Me._locationOld = Me._location
    End Sub

    Public Sub AddDistance(ByVal value As Double)
        Me.changeDist(Me._location + value, False)
    End Sub
    '　速度
    Public Property Velocity() As Single
        Get
            Return Me._velocity
        End Get
        Set(ByVal value As Single)
            ' Speed is the magnitude and Direction is -1, 0 or 1; setting 400 stores 360 with
            ' direction 1, and -5 gives speed 5 with direction -1.
            Me._velocity = Math.Min(Math.Max(value, -MAXSPEED), MAXSPEED)
            Me._spped = Math.Abs(Me._velocity)
            Me._direction = Math.Sign(Me._velocity)
        End Set
    End Property
    Public ReadOnly Property BlockRem() As Single
        Get
            Return Me._blockRem
        End Get
    End Property
    Public ReadOnly Property Direction() As Integer
        Get
            Return Me._direction
        End Get
    End Property
    Public ReadOnly Property Speed() As Single
        Get
            Return Me._spped
        End Get
    End Property
    Public ReadOnly Property Block() As Integer
        Get
            Return Me._block
        End Get
    End Property

#End Region

#Region " メソッド(プライベート) "
#End Region

#Region " メソッド(プロテクト) "
#End Region

#Region " イベントハンドラ "
#End Region

#Region " イベント引数 "
    '　ブロックの更新通知
    Public Class BlockEventArgs
        Inherits EventArgs

        Private _shift As Integer

        Public Sub New(ByVal shift As Integer)
            Me._shift = shift
        End Sub

        ''' <summary>
        ''' New block minus old block, so it is negative when moving backward.
        ''' </summary>
        Public ReadOnly Property Shift() As Integer
            Get
                Return Me._shift
            End Get
        End Property
    End Class
    '　位置の更新通知
    Public Class LocationEventArgs
        Inherits EventArgs

        Private _jump As Boolean

        Public Sub New(ByVal jump As Boolean)
            Me._jump = jump
        End Sub

        ''' <summary>
        ''' True from SetLocation and Repair, False from AddDistance.
        ''' </summary>
        Public ReadOnly Property Jump() As Boolean
            Get
                Return Me._jump
            End Get
        End Property

    End Class
#End Region


#Region "monitoring"
#End Region
#Region "public"
#End Region
End Class
