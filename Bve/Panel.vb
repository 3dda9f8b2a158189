' Builds three scene objects for Direct3D retained mode: a startup backdrop with a swappable
' image, a timetable quad placed inside a panel, and a gauge that fills a polygon along a square
' outline according to a value. BackgroundLogo owns its own frame under the root frame and
' switches between two textures loaded once in its constructor. Timetable and CDigiGauge derive
' from CPanelControl and use the panel's frame, scale and origin. The gauge's SetValue relies on
' the mesh and angle mapping that its CreateMeshBuilder sets up, so CreateMeshBuilder must run
' first.
Imports System.Drawing
Imports System.Windows.Forms
Imports DxVBLib

Public Class BackgroundLogo
	Implements IDisposable

	Private frameOpe As FrameOperator
	''' <summary>
	''' Two slots, indexed by the Images enum values (Home = 0, Loading = 1).
	''' </summary>
	Private txs() As Direct3DRMTexture3 = New Direct3DRMTexture3(1) {}
	Private currentImg As Images
	Private label As StatusLabel = New StatusLabel

	Public Sub New(ByVal rm As Direct3DRM3, ByVal rootFrame As Direct3DRMFrame3)
		' The backdrop quad sits at z = 2 and the smaller logo quad at z = 1, so the logo lies
		' nearer the frame origin than the backdrop.
		Me.baseMesh = rm.CreateMeshBuilder
		With Me.baseMesh
			.AddVertex(-0.5!, 0.5!, 2.0!)
			.AddVertex(0.5!, 0.5!, 2.0!)
			.AddVertex(-0.5!, -0.5!, 2.0!)
			.AddVertex(0.5!, -0.5!, 2.0!)
			McD3dLib.AddFace(Me.baseMesh, 0, 1, 3, 2)
			.GenerateNormals(0.0!, 0)
		End With

		Me.logoMesh = rm.CreateMeshBuilder
		With Me.logoMesh
			.AddVertex(-0.4!, 0.2!, 1.0!)
			.AddVertex(0.4!, 0.2!, 1.0!)
			.AddVertex(-0.4!, -0.2!, 1.0!)
			.AddVertex(0.4!, -0.2!, 1.0!)
			McD3dLib.AddFace(Me.logoMesh, 0, 1, 3, 2)
			.GenerateNormals(0.0!, 0)
		End With

		' A failed load is swallowed and leaves the slot Nothing, so construction still completes
		' when the bitmap is absent.
		Try
			Me.txs(0) = rm.LoadTexture(Application.StartupPath & "\logo.bmp")
		Catch
		End Try

		Try
			Me.txs(1) = rm.LoadTexture(Application.StartupPath & "\loading.bmp")
		Catch
		End Try

		' This is called directly rather than through ChangeImage: currentImg already defaults to
		' Home, so ChangeImage would return without applying any texture.
		Me.setTexture(Images.Home)

		Dim mt As Direct3DRMMaterial2 = rm.CreateMaterial(0)
		' A white emissive material makes both quads show their texture at full brightness
		' whatever the scene lighting.
		mt.SetEmissive(1.0!, 1.0!, 1.0!)
		Me.baseMesh.SetMaterial(mt)
		Me.logoMesh.SetMaterial(mt)

		Me.frameOpe = New FrameOperator(rm.CreateFrame(rootFrame))
		Me.frameOpe.Frame.SetPosition(Nothing, 0.0!, 0.0!, 0.0!)
		Me.frameOpe.Add(Me.baseMesh)
		Me.frameOpe.Add(Me.logoMesh)
	End Sub

	Public ReadOnly Property StatusBar() As StatusLabel
		Get
			Return Me.label
		End Get
	End Property

	Public Sub ChangeImage(ByVal index As Images)
		If Me.currentImg = index Then Return
		Me.setTexture(index)
	End Sub

	Private Sub setTexture(ByVal index As Images)
		With Me.baseMesh
			.SetTexture(Me.txs(index))
			.SetTextureCoordinates(0, 0.0!, 0.0!)
			' The backdrop samples only the texture's top-left corner, 1/512 wide and 1/256 tall,
			' so it stretches those few texels over the whole quad. The logo quad below shows the
			' full image.
			.SetTextureCoordinates(1, 0.001953125!, 0.0!)
			.SetTextureCoordinates(2, 0.0!, 0.00390625!)
			.SetTextureCoordinates(3, 0.001953125!, 0.00390625!)
		End With

		With Me.logoMesh
			.SetTexture(Me.txs(index))
			.SetTextureCoordinates(0, 0.0!, 0.0!)
			.SetTextureCoordinates(1, 1.0!, 0.0!)
			.SetTextureCoordinates(2, 0.0!, 1.0!)
			.SetTextureCoordinates(3, 1.0!, 1.0!)
		End With

		Me.currentImg = index
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		Me.frameOpe.Dispose()
	End Sub

	Public ReadOnly Property Frame() As Direct3DRMFrame3
		Get
			Return Me.frameOpe.Frame
		End Get
	End Property

	Private baseMesh, logoMesh As Direct3DRMMeshBuilder3

	Public Enum Images
		Home
		Loading
	End Enum

End Class


Public Class Timetable
	Inherits CPanelControl

	Private m_visible As Boolean = False
	Private _width As Integer = 0
	Private _height As Integer = 0
	Private tableShift As D3DVECTOR

	Public Sub SetTextures(ByVal txDay As Direct3DRMTexture3, ByVal txNight As Direct3DRMTexture3)
		' Returns early only when both textures are the same objects already held.
		If (Me.m_txDay Is txDay AndAlso Me.m_txNight Is txNight) Then Return
		Me.m_txDay = txDay
		Me.m_txNight = txNight
		Me.setTexture(Me.m_mbDay, Me.m_txDay)
		Me.setTexture(Me.m_mbNight, Me.m_txNight)
		Me.SetVisible(True)
	End Sub

	Private Sub setTexture(ByVal mb As Direct3DRMMeshBuilder3, ByVal tx As Direct3DRMTexture3)
		If tx Is Nothing OrElse mb Is Nothing Then Return
		With mb
			.SetTexture(tx)
			.SetTextureCoordinates(0, 0.0!, 0.0!)
			.SetTextureCoordinates(1, 1.0!, 0.0!)
			.SetTextureCoordinates(2, 0.0!, 1.0!)
			.SetTextureCoordinates(3, 1.0!, 1.0!)
		End With
	End Sub

	Public Sub SetVisible(ByVal value As Boolean)
		If value = Me.m_visible Then Return
		If value = False Then
			Me.m_panel.Frame.DeleteVisual(CType(Me.m_mbDay, Direct3DRMVisual))
			' The night mesh is attached only when a night texture exists, and the add branch
			' below follows the same rule.
			If Not Me.m_txNight Is Nothing Then Me.m_panel.Frame.DeleteVisual(CType(Me.m_mbNight, Direct3DRMVisual))
			Me.m_visible = False
		ElseIf Not Me.m_mbDay Is Nothing Then
			Me.m_panel.Frame.AddVisual(CType(Me.m_mbDay, Direct3DRMVisual))
			If Not Me.m_txNight Is Nothing Then Me.m_panel.Frame.AddVisual(CType(Me.m_mbNight, Direct3DRMVisual))
			Me.m_visible = True
		End If
	End Sub

	Public ReadOnly Property Visible() As Boolean
		Get
			Return m_visible
		End Get
	End Property

	Public Sub New(ByVal pnl As CPanel)
		MyBase.New(pnl)
	End Sub

	Public Overrides Sub CreateMeshBuilder()
		' Width and height are given in panel pixels. Both must be set first, because a zero in
		' either leaves the mesh unbuilt.
		If Me._width = 0 OrElse Me._height = 0 Then Return
		Me.m_sizeF.X = Me._width / Me.m_panel.Scale
		Me.m_sizeF.Y = Me._height / Me.m_panel.Scale
		Dim w As Single = Me.m_sizeF.X / 2
		Dim h As Single = Me.m_sizeF.Y / 2
		' Example: with width 200 and scale 100, sizeF.X is 2 and w is 1, so x is the control's
		' centre measured from the panel origin. The z value is the smaller of the two ratios that
		' make the table fit the visible border.
		tableShift.x = Me.m_pos.X - Me.m_panel.Origin.X / Me.m_panel.Scale + w
		tableShift.y = Me.m_pos.Y + Me.m_panel.Origin.Y / Me.m_panel.Scale - h
		tableShift.z = Math.Min(Me.m_panel.VisibleBorder.X / w, Me.m_panel.VisibleBorder.Y / h)
		MyBase.CreateMeshBuilder()
	End Sub

	Public Sub SetWidth(ByVal value As Integer)
		Me._width = value
	End Sub

	Public Sub SetHeight(ByVal value As Integer)
		Me._height = value
	End Sub

	Public Overrides Function LoadImageDay(ByVal filename As String) As Boolean

	End Function

	Public Overrides Function LoadNightImage(ByVal filename As String) As Boolean

	End Function

	Public Shadows ReadOnly Property ViewPoint() As D3DVECTOR
		Get
			Return tableShift
		End Get
	End Property

End Class

Public Class CDigiGauge
	Inherits CPanelControl

	''' <summary>
	''' m_Rad is the half-size of the square around m_pos whose outline the gauge polygon follows.
	''' </summary>
	Private m_Rad As Single = 1
	Private m_needle As New Collection
	Private m_coverPlane As D3DVECTOR

	Public Overrides Sub SetRadius(ByVal Value As Integer)
		Me.m_Rad = Value / m_panel.Scale
	End Sub

	Public ReadOnly Property Radius() As Single
		Get
			Return m_Rad
		End Get
	End Property

	Private m_max As Single = 1
	Private m_min As Single = 0
	Private m_zero As Single = 0
	Private m_last As Single = 1
	Private m_minAngle(4) As Single
	Private m_trans As Single = 1
	Private m_angleZero As Single
	Private m_step As Single = 1
	Private m_direct As Integer = 1

	Public Property StepA() As Single
		Get
			Return Me.m_step
		End Get
		Set(ByVal Value As Single)
			Me.m_step = Value
		End Set
	End Property

	Public Overrides Property InitialAngle() As Single
		Get
			Return m_zero
		End Get
		Set(ByVal Value As Single)
			m_zero = Value
		End Set
	End Property

	Public Overrides Property LastAngle() As Single
		Get
			Return Me.m_last
		End Get
		Set(ByVal Value As Single)
			Me.m_last = Value
		End Set
	End Property

	Public Overrides Property Max() As Single
		Get
			Return m_max
		End Get
		Set(ByVal Value As Single)
			m_max = Value
		End Set
	End Property

	Public Overrides Property Min() As Single
		Get
			Return m_min
		End Get
		Set(ByVal Value As Single)
			m_min = Value
		End Set
	End Property

	Public Sub New(ByVal pnl As CPanel)
		MyBase.New(pnl)
	End Sub

	''' <summary>
	''' Maps an angle, measured clockwise from +Y, to a point on the square outline. Example: 0
	''' gives (0, 1), π/4 gives the corner (1, 1) because q rounds 0.5 up to 1, and π/2 gives (1,
	''' 0), each scaled by m_Rad about m_pos. The +4 keeps sita non-negative only for angles down to
	''' -2π.
	''' </summary>
	Private Function rectBorder(ByVal angle As Single) As PointF
		With rectBorder
			Dim sita As Single = (angle * 2 / Math.PI + 4) Mod 4
			Dim q As Integer = Int(sita + 0.5!)
			sita *= Math.PI / 2
			Select Case q
				Case 1
					.X = 1
					.Y = -Math.Tan(sita - Math.PI / 2)
				Case 2
					.X = -Math.Tan(sita - Math.PI)
					.Y = -1
				Case 3
					.X = -1
					.Y = Math.Tan(sita - Math.PI * 3 / 2)
				Case Else
					.X = Math.Tan(sita)
					.Y = 1
			End Select
			.X = Me.m_pos.X + Me.m_Rad * .X
			.Y = Me.m_pos.Y + Me.m_Rad * .Y
		End With
	End Function

	Public Overrides Sub CreateMeshBuilder()
		' m_direct is +1 or -1 by sweep direction. Angles are then handled multiplied by m_direct,
		' so they increase from zero toward last either way.
		m_direct = Math.Sign(Me.m_last - Me.m_zero)
		If m_direct = 0 Or m_max <= m_min Then Return
		' m_trans is the angle per unit of value, and m_angleZero is chosen so that min maps to
		' m_direct*zero and max maps to m_direct*last.
		m_trans = m_direct * (Me.m_last - Me.m_zero) / (m_max - m_min)
		m_angleZero = m_direct * Me.m_zero - Me.m_trans * m_min
		m_mbDay = Me.m_panel.Direct3DRM.CreateMeshBuilder
		Dim p As PointF
		With m_mbDay
			' Vertex 0 is the centre, vertex 1 stays at the last-angle point, and vertices 2 to 6
			' move with the value in SetValue.
			.AddVertex(Me.m_pos.X, Me.m_pos.Y, Me.m_z)
			p = rectBorder(Me.m_last)
			.AddVertex(p.X, p.Y, m_z)
			For a As Integer = 0 To 4
				' Corner angles one quarter turn apart, stepping back from the last angle and
				' floored at the zero angle. Example: zero 0, last π gives 0.75π, 0.25π, 0, 0, 0.
				m_minAngle(a) = Math.Max((-Int(-m_direct * Me.m_last * 2 / Math.PI + 0.5#) - 0.5 - a) * Math.PI / 2, m_direct * Me.m_zero)
				.AddVertex(0, 0, Me.m_z)
			Next
			' The vertex order is reversed for the opposite sweep so that the face keeps the same
			' winding.
			If m_direct < 0 Then
				McD3dLib.AddFace(Me.m_mbDay, 0, 1, 2, 3, 4, 5, 6)
			Else
				McD3dLib.AddFace(Me.m_mbDay, 0, 6, 5, 4, 3, 2, 1)
			End If
			.GenerateNormals(0.0!, 0)
			.SetColor(McD3dLib.CreateColorArgb(Me.m_col))
			.SetMaterial(Me.m_panel.Direct3DRM.CreateMaterial(0))
		End With
		Me.m_panel.Frame.AddVisual(CType(Me.m_mbDay, Direct3DRMVisual))
	End Sub

	Public Overrides Sub SetValue()
		' Clamps the value to [min, max] and rounds it to a multiple of m_step with CInt, so 2.6
		' with step 1 becomes 3. It is then mapped to an angle.
		Dim angle As Single = Me.m_trans * CInt(Math.Max(Math.Min(Me.m_subject(Me._subIdx), Me.m_max), Me.m_min) / Me.m_step) * Me.m_step + m_angleZero
		With Me.m_mbDay
			For a As Integer = 0 To 4
				' Each moving vertex stays on its corner while the value angle is below it, and
				' otherwise collapses onto the value point. The polygon therefore spans from the
				' value to the last angle.
				Dim p As PointF = rectBorder(m_direct * Math.Max(angle, Me.m_minAngle(a)))
				.SetVertex(a + 2, p.X, p.Y, Me.m_z)
			Next
		End With
	End Sub

	Public Overrides Function LoadImageDay(ByVal filename As String) As Boolean
		Return True
	End Function

	Public Overrides Function LoadNightImage(ByVal filename As String) As Boolean
		Return True
	End Function

End Class
