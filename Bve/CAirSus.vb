''' <summary>
''' One air spring, stepped at CDynamics' fixed 1/60 s. The bellows (stiffness k) runs from the body
''' end Yu to the point Ys; from Ys to the bogie end Yl the auxiliary reservoir acts as a spring n·k
''' in parallel with the orifice damping C. Ys is massless, so its forces balance each step, and
''' CDynamics pulls the body towards Ys with k. Statically the spring gives k·n/(1+n); quick motion
''' locks the orifice and stiffens it towards k.
''' </summary>
Public Class CAirSus
    Private Const AFRAME As Double = 0.01666667

    Public n As Single
    Public k As Single
    Public C As Single
    Public Yu As Single
    Public Yl As Single
    Public Ys As Single
    Private _ylOld As Single

    Public Sub StepFrame()
        ' C (Ys' - Yl') = k (Yu - Ys) - n k (Ys - Yl)
        Dim yld As Double = (Yl - _ylOld) / AFRAME
        _ylOld = Yl
        Dim ysd As Double = yld + (k * (Yu - Ys) - n * k * (Ys - Yl)) / C
        Ys = CSng(Ys + ysd * AFRAME)
    End Sub
End Class
