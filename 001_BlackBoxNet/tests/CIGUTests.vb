Imports Xunit

Public Class CIGUTests

    ''' <summary>
    ''' A spectrum with the same value every 5 nm from 0 to 2500.
    ''' </summary>
    Friend Shared Function Flat(ByVal value As Single) As Single()
        Dim spectrum(2500) As Single
        For k As Integer = 0 To 2500 Step 5
            spectrum(k) = value
        Next
        Return spectrum
    End Function

    Private Shared Function ArgonUnit() As CIGU
        Dim igu As New CIGU
        igu.CalculationStandard = "EN410/673"
        igu.AddGlass(3, 4, "", 1, 0.837, 0.837, Flat(0.85), Flat(0.08), Flat(0.08), "4")
        igu.AddSpacer(2, 16, 90, 0, 0, 0, "16Ar")
        igu.AddGlass(5, 4, "", 1, 0.837, 0.837, Flat(0.85), Flat(0.08), Flat(0.08), "4")
        Return igu
    End Function

    <Fact>
    Public Sub CalculatesTwoPaneArgonUnit()
        Dim igu As CIGU = ArgonUnit()

        Assert.True(igu.Validate())
        Assert.True(igu.Calculate())

        ' Two panes of T = 0.85, R = 0.08 with multiple reflections between them.
        Dim t As Double = 0.85 * 0.85 / (1 - 0.08 * 0.08)
        Dim r As Double = 0.08 + 0.85 * 0.85 * 0.08 / (1 - 0.08 * 0.08)
        Assert.Equal(100 * t, igu.LT, 1)
        Assert.Equal(t, igu.TE, 2)
        Assert.Equal(100 * r, igu.LR1, 1)
        Assert.InRange(igu.u, 2.5, 2.8)

        ' Absorbed on each pane, and the share of it that flows inwards (EN 410).
        Dim a1 As Double = 0.07 + 0.85 * 0.08 * 0.07 / (1 - 0.08 * 0.08)
        Dim a2 As Double = 0.85 * 0.07 / (1 - 0.08 * 0.08)
        Dim he As Double = 23, hi As Double = 8, glass As Double = 0.008
        Dim gap As Double = 1 / (1 / igu.u - 1 / he - 1 / hi - glass) + glass
        Dim qi As Double = ((a1 + a2) / he + a2 / gap) / (1 / hi + 1 / he + 1 / gap)
        Assert.Equal(igu.TE + qi, igu.g, 2)

        Assert.Equal("pt3,ga2,ca16,pt5", igu.signature)
        Assert.Equal("4-16Ar-4", igu.ProductCode)
    End Sub

    <Fact>
    Public Sub ValidateReportsWrongCountsAndTooManyGlazings()
        Dim igu As New CIGU
        igu.AddGlass(1, 4)
        igu.AddGlass(1, 4)
        Assert.False(igu.Validate())
        Assert.Equal("WRONG NUMBER GLAZINGS/SPACERS: 2 glazing(s) and 0 spacer(s)", igu.ErrorMessage)
        Assert.False(igu.Calculate())

        For i As Integer = 1 To 3
            igu.AddGlass(1, 4)
        Next
        For i As Integer = 1 To 4
            igu.AddSpacer(1, 16)
        Next
        Assert.False(igu.Validate())
        Assert.Equal("TOO MANY GLAZINGS", igu.ErrorMessage)
    End Sub
End Class
