''' <summary>
''' Keeps a table of signal signs, one per sub-section, along with the sign currently in force and a
''' distance. The constructor makes count entries, all 0, and sets the sign to -1. So the first
''' UpdateSign reports a change unless the chosen entry is -1, and after that it reports only real
''' changes.
''' </summary>
Public Class CSection

#Region "Fields"

    Private _signPattern As Integer()
    Private _dist As Integer
    Private _sign As Integer

#End Region

#Region "Signal Pattern and Distance"

    ''' <summary>Updates the sign according to the sub-section.</summary>
    ''' <param name="subSection">The current sub-section of the train.</param>
    ''' <returns>Whether the sign has changed or not.</returns>
    Public Function UpdateSign(ByVal subSection As Integer) As Boolean
        ' Out-of-range values are clamped: -2 reads entry 0, and 9 on a 5-entry pattern reads
        ' entry 4.
        subSection = Math.Min( _
            Math.Max(subSection, 0), _signPattern.Length - 1)
        Dim s As Integer = _sign
        _sign = _signPattern(subSection)
        Return (_sign <> s)
    End Function

    Public ReadOnly Property Sign() As Integer
        Get
            Return _sign
        End Get
    End Property

    Public Property SignPattern() As Integer()
        Get
            Return _signPattern
        End Get
        Set(ByVal value As Integer())
            _signPattern = value
        End Set
    End Property

    Public Property [Dist]() As Integer
        Get
            Return _dist
        End Get
        Set(ByVal value As Integer)
            _dist = value
        End Set
    End Property

#End Region

#Region "Constructors"

    Public Sub New(ByVal count As Integer)
        ReDim _signPattern(count - 1)
        _sign = -1
    End Sub

#End Region

End Class
