''' <summary>
''' A lamp image at Location, shown while its subject's value is not zero.
''' </summary>
Public Class CLamp
    Inherits CPanelControl

    Private m_lit As Boolean = False

    Public Sub New(ByVal pnl As CPanel)
        MyBase.New(pnl)
    End Sub

    Public Overrides Sub CreateMeshBuilder()
        MyBase.CreateMeshBuilder()
        m_lit = False
    End Sub

    Public Overrides Sub SetValue()
        If m_mbDay Is Nothing Then Return
        Dim lit As Boolean = CSng(m_subject(_subIdx)) <> 0
        If lit = m_lit Then Return
        If lit Then
            AddVisuals()
        Else
            DeleteVisuals()
        End If
        m_lit = lit
    End Sub
End Class
