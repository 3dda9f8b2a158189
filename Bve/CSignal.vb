' Loads a signal mesh and a glow mesh, each with its numbered texture set, and hands per-signal
' copies to placed signals. For each set, CSignalOrigin reads name.x plus name0.bmp to
' name255.bmp. CSignal.SetSignal clones the meshes but shares the texture arrays, so all placed
' signals switch among the same textures by index. SetDist fades the glow with distance, and
' Translate moves both meshes together. SharedForm holds the shared display-config and watch
' objects.
Option Strict On

Imports DxVBLib

Public Class SharedForm
	Public Shared DisplayConfig As CDisplayConfig
	Public Shared Watch As CWatch
End Class
Public Class CSignalOrigin
	Private m_txSig() As Direct3DRMTexture3
	Private m_mbSig As Direct3DRMMeshBuilder3
	Private m_txGlow() As Direct3DRMTexture3
	Private m_mbGlow As Direct3DRMMeshBuilder3
	Private m_rm As Direct3DRM3
	Private _count As Integer 'signal count

	Public ReadOnly Property Count() As Integer
		Get
			Return _count
		End Get
	End Property
	Public ReadOnly Property mbSig() As Direct3DRMMeshBuilder3
		Get
			Return m_mbSig
		End Get
	End Property
	Public ReadOnly Property mbGlow() As Direct3DRMMeshBuilder3
		Get
			Return m_mbGlow
		End Get
	End Property
	Public ReadOnly Property txSig() As Direct3DRMTexture3()
		Get
			Return m_txSig
		End Get
	End Property
	Public ReadOnly Property txGlow() As Direct3DRMTexture3()
		Get
			Return m_txGlow
		End Get
	End Property
	'ファイルから読む(signal0.bmp)
	Public Sub LoadSignal(ByVal filename As String)
		loadFromFile(m_mbSig, m_txSig, filename)
	End Sub
	Public Sub LoadGlow(ByVal filename As String)
		loadFromFile(m_mbGlow, m_txGlow, filename)
	End Sub

	''' <summary>
	''' mb and tx are ByRef, so the caller's fields are replaced. Count is overwritten by each load,
	''' so it reflects whichever of LoadSignal or LoadGlow ran last.
	''' </summary>
	Private Sub loadFromFile(ByRef mb As Direct3DRMMeshBuilder3, ByRef tx() As Direct3DRMTexture3, ByVal filename As String)
		Dim i As Integer
		Dim max_tx As Integer = -1
		Dim exist_tx(255) As Boolean

		mb = m_rm.CreateMeshBuilder

		If System.IO.File.Exists(filename & ".x") = False Then Throw New System.IO.FileNotFoundException
		mb.LoadFromFile(filename & ".x", Nothing, CONST_D3DRMLOADFLAGS.D3DRMLOAD_FIRST, Nothing, Nothing)
		mb.SetPerspective(CONST_DBOOLFLAGS.D_TRUE)

		'テクスチャの数え上げ
		For i = 0 To 255
			exist_tx(i) = System.IO.File.Exists(filename & CStr(i) & ".bmp")
			If exist_tx(i) Then
				max_tx = i
			End If
		Next
		' Count is the highest index found plus one. For example, files 0, 1 and 3 give 4, and
		' slot 2 stays Nothing.
		_count = max_tx + 1
		If max_tx = -1 Then Exit Sub
		'テクスチャ枚数が同じであることを前提にしている
		'テクスチャファイル名の枝番が連番であることを前提にしている
		ReDim tx(max_tx)
		For i = 0 To max_tx
			If exist_tx(i) Then
				Try
					tx(i) = m_rm.LoadTexture(filename & CStr(i) & ".bmp")
					With tx(i)
						' Black texels become transparent on the decal.
						.SetDecalTransparency(CONST_DBOOLFLAGS.D_TRUE)
						.SetDecalTransparentColor(CreateColorArgb(System.Drawing.Color.Black))
					End With
				Catch ex As Exception
					'ここに来るということは、無いはず
				End Try
			End If
		Next
	End Sub

	Public Sub New(ByVal rm As Direct3DRM3)

		m_rm = rm
	End Sub
End Class
Public Class CSignal
	Private m_txSig() As Direct3DRMTexture3
	Private m_mbSig As Direct3DRMMeshBuilder3
	Private m_txGlow() As Direct3DRMTexture3
	Private m_mbGlow As Direct3DRMMeshBuilder3

	Public Sub SetSignal(ByVal sig As CSignalOrigin)
		If Not sig.mbSig Is Nothing Then
			' Each signal gets its own mesh copy, so texture choice and translation can differ per
			' signal, while the texture objects themselves are shared references.
			m_mbSig = CType(sig.mbSig.CloneObject, Direct3DRMMeshBuilder3)
			m_txSig = sig.txSig
		End If
		If Not sig.mbGlow Is Nothing Then
			m_mbGlow = CType(sig.mbGlow.CloneObject, Direct3DRMMeshBuilder3)
			m_txGlow = sig.txGlow
		End If
	End Sub
	Public Sub ChangeSignal(ByVal Index As Integer)
		If Not m_txSig Is Nothing Then
			' Index must lie within the loaded array; a gap slot passes Nothing to SetTexture.
			m_mbSig.SetTexture(m_txSig(Index))
		End If
		If Not m_txGlow Is Nothing Then
			m_mbGlow.SetTexture(m_txGlow(Index))
		End If
	End Sub
	'距離によって輝度を変更する
	Public Sub SetDist(ByVal dist As Single)
		If Not m_mbGlow Is Nothing Then
			' Alpha = (min(dist / 600, 1))² × 255. A distance of 300 gives 0.25 × 255 ≈ 64, and
			' 600 or more gives the full 255.
			m_mbGlow.SetColor(CreateColorArgb(CInt((Math.Min(dist / 600.0F, 1.0F) ^ 2) * 255), 255, 255, 255)) 'ARGB
		End If
	End Sub
	Public Sub Translate(ByVal tx As Single, ByVal ty As Single, ByVal tz As Single)
		If Not m_mbSig Is Nothing Then
			m_mbSig.Translate(tx, ty, tz)
		End If
		If Not m_mbGlow Is Nothing Then
			m_mbGlow.Translate(tx, ty, tz)
		End If
	End Sub
	Public ReadOnly Property mbSig() As Direct3DRMMeshBuilder3
		Get
			Return m_mbSig
		End Get
	End Property
	Public ReadOnly Property mbGlow() As Direct3DRMMeshBuilder3
		Get
			Return m_mbGlow
		End Get
	End Property

End Class
