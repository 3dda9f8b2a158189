''' <summary>
''' Uses UpdateSign with pattern {0, 2, 5}: 7 reads 5 and returns True, 2 also reads 5 and returns
''' False, and -4 reads 0.
''' </summary>
Public Class SectionTests
    <Fact>
    Public Sub SubSectionsOutsideThePatternReadTheNearestEnd()
        Dim sec As New CSection(3)
        sec.SignPattern = New Integer() {0, 2, 5}
        Assert.True(sec.UpdateSign(7))
        Assert.Equal(5, sec.Sign)
        Assert.False(sec.UpdateSign(2))
        Assert.True(sec.UpdateSign(-4))
        Assert.Equal(0, sec.Sign)
    End Sub
End Class
