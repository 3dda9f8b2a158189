''' <summary>
''' Shows one frame of a vertical image strip at Location: the frames are Interval pixels high
''' and the subject's value is the frame number, counted from the top.
''' </summary>
Public Class CDigitalNumber
    Inherits CPanelControl

    Private m_interval As Integer
    Private m_frames As Single = 1
    Private m_shown As Integer = -1

    Public Sub New(ByVal pnl As CPanel)
        MyBase.New(pnl)
    End Sub

    Public WriteOnly Property Interval() As Integer
        Set(ByVal Value As Integer)
            m_interval = Value
        End Set
    End Property

    Public Overrides Sub CreateMeshBuilder()
        If m_interval > 0 Then
            m_frames = m_sizeF.Y * m_panel.Scale / m_interval
            m_sizeF.Y = m_interval / m_panel.Scale
        End If
        MyBase.CreateMeshBuilder()
        m_shown = -1
        SetValue()
        AddVisuals()
    End Sub

    Public Overrides Sub SetValue()
        If m_mbDay Is Nothing Then Return
        Dim n As Integer = CInt(m_subject(_subIdx))
        If n = m_shown Then Return
        m_shown = n
        Dim top As Single = n / m_frames
        Dim bottom As Single = (n + 1) / m_frames
        For Each mb As DxVBLib.Direct3DRMMeshBuilder3 In New DxVBLib.Direct3DRMMeshBuilder3() {m_mbDay, m_mbNight}
            mb.SetTextureCoordinates(0, 0, top)
            mb.SetTextureCoordinates(1, 1, top)
            mb.SetTextureCoordinates(2, 0, bottom)
            mb.SetTextureCoordinates(3, 1, bottom)
        Next
    End Sub
End Class
