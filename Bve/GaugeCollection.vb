''' <summary>
''' Holds CPanelControl gauges in a CollectionBase list; Add is the only typed entry point, and
''' reads go through the base list.
''' </summary>
Public Class GaugeCollection
    Inherits CollectionBase

    ' =============================================
    ' コンストラクタ
    ' =============================================
    Public Sub New()
        MyBase.New()
    End Sub

    ' =============================================
    ' 要素の追加
    ' =============================================
    Public Sub Add(ByVal gauge As CPanelControl)
        List.Add(gauge)
    End Sub

End Class
