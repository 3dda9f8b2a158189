Imports DxVBLib
Imports System.IO

''' <summary>
''' A gauge of the cab panel. Positions are panel pixels divided by m_panel.Scale, with y turned
''' upward: m_pos is the top-left corner of the image in the panel frame.
''' </summary>
Public MustInherit Class CPanelControl
    ''' <summary>
    ''' Derived gauges read these fields. SetPos, LoadImageDay, TransparentColor and Color must be
    ''' set before CreateMeshBuilder, because createRect reads them only when the quads are built.
    ''' </summary>
    Protected m_panel As CPanel
    Protected m_pos As PointF
    Protected m_z As Single = 1
    Protected m_col As Color = Color.White
    Protected m_sizeF As PointF
    Protected m_txDay, m_txNight As Direct3DRMTexture3
    Protected m_mbDay, m_mbNight As Direct3DRMMeshBuilder3
    Protected m_subject As Object
    Protected _subIdx As Integer

    ''' <summary>
    ''' The base class only stores this radius, and the same holds for the angles and the Min and
    ''' Max range below.
    ''' </summary>
    Protected m_radius As Integer
    Private m_trColor As Color
    Private m_initialAngle As Single
    Private m_lastAngle As Single = 1
    Private m_min As Single = 0
    Private m_max As Single = 1

    Public Sub New(ByVal pnl As CPanel)
        m_panel = pnl
    End Sub

    Public Property SubjectIndex() As Integer
        Get
            Return _subIdx
        End Get
        Set(ByVal Value As Integer)
            _subIdx = Value
        End Set
    End Property

    Public Property Subject() As Object
        Get
            Return m_subject
        End Get
        Set(ByVal Value As Object)
            m_subject = Value
        End Set
    End Property

    ''' <summary>
    ''' With Scale 2, the point (100, 60) becomes (50, -30).
    ''' </summary>
    Public Sub SetPos(ByVal p As Point)
        m_pos.X = p.X / m_panel.Scale
        m_pos.Y = -p.Y / m_panel.Scale
    End Sub

    ''' <summary>
    ''' The image size in pixels over Scale becomes m_sizeF.
    ''' </summary>
    Public Overridable Function LoadImageDay(ByVal filename As String) As Boolean
        ' The file name is joined directly onto m_panel.Path, so Path must end in a separator.
        Dim path As String = m_panel.Path + filename
        If Not File.Exists(path) Then Return False
        ' The image is opened only to read its size and is disposed before LoadTexture loads the
        ' same file.
        Using st As Stream = File.OpenRead(path), b As Image = Image.FromStream(st)
            m_sizeF.X = b.Width / m_panel.Scale
            m_sizeF.Y = b.Height / m_panel.Scale
        End Using
        m_txDay = m_panel.Direct3DRM.LoadTexture(path)
        Return True
    End Function

    ''' <summary>
    ''' The night image does not change m_sizeF, so the night quad takes the size of the day image.
    ''' </summary>
    Public Overridable Function LoadNightImage(ByVal filename As String) As Boolean
        Dim path As String = m_panel.Path + filename
        If Not File.Exists(path) Then Return False
        m_txNight = m_panel.Direct3DRM.LoadTexture(path)
        Return True
    End Function

    Public WriteOnly Property TransparentColor() As Color
        Set(ByVal Value As Color)
            m_trColor = Value
        End Set
    End Property

    Public WriteOnly Property Z() As Single
        Set(ByVal Value As Single)
            m_z = Value
        End Set
    End Property

    Public Property Color() As Color
        Get
            Return m_col
        End Get
        Set(ByVal Value As Color)
            m_col = Value
        End Set
    End Property

    Public Overridable Sub SetRadius(ByVal Value As Integer)
        m_radius = Value
    End Sub

    Public Overridable Property InitialAngle() As Single
        Get
            Return m_initialAngle
        End Get
        Set(ByVal Value As Single)
            m_initialAngle = Value
        End Set
    End Property

    Public Overridable Property LastAngle() As Single
        Get
            Return m_lastAngle
        End Get
        Set(ByVal Value As Single)
            m_lastAngle = Value
        End Set
    End Property

    Public Overridable Property Min() As Single
        Get
            Return m_min
        End Get
        Set(ByVal Value As Single)
            m_min = Value
        End Set
    End Property

    Public Overridable Property Max() As Single
        Get
            Return m_max
        End Get
        Set(ByVal Value As Single)
            m_max = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds the day and night quads (m_sizeF at m_pos, z m_z; the night one 1/64 behind) with
    ''' their textures. Adding them to m_panel.Frame is left to the derived class.
    ''' </summary>
    Public Overridable Sub CreateMeshBuilder()
        m_mbDay = createRect(m_txDay, m_z)
        ' The small offset in z keeps the two quads from sitting at the same depth.
        m_mbNight = createRect(m_txNight, m_z + 0.015625!)
    End Sub

    Private Function createRect(ByVal tx As Direct3DRMTexture3, ByVal z As Single) As Direct3DRMMeshBuilder3
        Dim mb As Direct3DRMMeshBuilder3 = m_panel.Direct3DRM.CreateMeshBuilder
        With mb
            ' The corners go top-left, top-right, bottom-left, bottom-right, and y decreases
            ' downward.
            .AddVertex(m_pos.X, m_pos.Y, z)
            .AddVertex(m_pos.X + m_sizeF.X, m_pos.Y, z)
            .AddVertex(m_pos.X, m_pos.Y - m_sizeF.Y, z)
            .AddVertex(m_pos.X + m_sizeF.X, m_pos.Y - m_sizeF.Y, z)
            ' The face lists the corners in order around the edge, so vertex 3 comes before vertex
            ' 2.
            McD3dLib.AddFace(mb, 0, 1, 3, 2)
            .GenerateNormals(0, CType(0, CONST_D3DRMGENERATENORMALSFLAGS))
            .SetColor(McD3dLib.CreateColorArgb(m_col))
            If tx IsNot Nothing Then
                ' Decal transparency is turned on only when TransparentColor was given a nonzero
                ' ARGB value.
                If m_trColor.ToArgb <> 0 Then
                    tx.SetDecalTransparentColor(McD3dLib.CreateColorArgb(m_trColor))
                    tx.SetDecalTransparency(CONST_DBOOLFLAGS.D_TRUE)
                End If
                .SetTexture(tx)
                ' Each vertex takes the matching corner of the image, with v increasing downward.
                .SetTextureCoordinates(0, 0, 0)
                .SetTextureCoordinates(1, 1, 0)
                .SetTextureCoordinates(2, 0, 1)
                .SetTextureCoordinates(3, 1, 1)
            End If
            .SetMaterial(m_panel.Direct3DRM.CreateMaterial(0))
        End With
        Return mb
    End Function

    ''' <summary>
    ''' Shows both quads, the night one only when there is a night image.
    ''' </summary>
    Protected Sub AddVisuals()
        m_panel.Frame.AddVisual(CType(m_mbDay, Direct3DRMVisual))
        If m_txNight IsNot Nothing Then m_panel.Frame.AddVisual(CType(m_mbNight, Direct3DRMVisual))
    End Sub

    Protected Sub DeleteVisuals()
        m_panel.Frame.DeleteVisual(CType(m_mbDay, Direct3DRMVisual))
        ' As in AddVisuals, the night quad is touched only when a night texture was loaded.
        If m_txNight IsNot Nothing Then m_panel.Frame.DeleteVisual(CType(m_mbNight, Direct3DRMVisual))
    End Sub

    ''' <summary>
    ''' The base class does nothing here; derived gauges override this to show their value.
    ''' </summary>
    Public Overridable Sub SetValue()
    End Sub

    ''' <summary>
    ''' As the panel itself: with a night image the day quad's alpha is scaled by value.
    ''' </summary>
    Public Sub SetBrightness(ByVal value As Single)
        If m_txNight Is Nothing OrElse m_mbDay Is Nothing Then Return
        ' This recolours only the day quad and keeps the RGB of m_col. With an alpha of 255 and
        ' value 0.4, the alpha becomes 102.
        m_mbDay.SetColor(McD3dLib.CreateColorArgb(CInt(value * m_col.A), CInt(m_col.R), CInt(m_col.G), CInt(m_col.B)))
    End Sub

    Public Sub Dispose()
        ' Visuals are removed only if CreateMeshBuilder has built the day quad.
        If m_mbDay IsNot Nothing Then DeleteVisuals()
        m_mbDay = Nothing
        m_mbNight = Nothing
        m_txDay = Nothing
        m_txNight = Nothing
    End Sub
End Class
