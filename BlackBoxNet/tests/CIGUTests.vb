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
    Public Sub CalculatesFourPaneUnitWithReflectivePanes()
        ' A clear outer pane, two reflective middle panes and an absorbing inner pane, each with
        ' the same reflectance on both sides, in three equal argon cavities.
        Dim t As Double() = {0, 0.9, 0.4, 0.4, 0.3}
        Dim r As Double() = {0, 0.02, 0.5, 0.5, 0.1}
        Dim igu As New CIGU
        igu.CalculationStandard = "EN410/673"
        For k As Integer = 1 To 4
            If k > 1 Then igu.AddSpacer(2, 16, 90, 0, 0, 0, "16Ar")
            igu.AddGlass(k, 4, "", 1, 0.837, 0.837, Flat(t(k)), Flat(r(k)), Flat(r(k)), "4")
        Next
        Assert.True(igu.Validate())
        Assert.True(igu.Calculate())

        ' Light falling on the front (f) and the back (b) of each pane, iterated to a fixed point,
        ' and the share of it that each pane absorbs.
        Dim f(5), b(5), a(4) As Double
        For pass As Integer = 1 To 200
            For k As Integer = 1 To 4
                f(k) = If(k = 1, 1, t(k - 1) * f(k - 1) + r(k - 1) * b(k - 1))
            Next
            For k As Integer = 3 To 1 Step -1
                b(k) = r(k + 1) * f(k + 1) + t(k + 1) * b(k + 1)
            Next
        Next
        For k As Integer = 1 To 4
            a(k) = (1 - t(k) - r(k)) * (f(k) + b(k))
        Next

        ' Equal cavities between equal emissivities take equal shares of the gas resistance.
        Dim he As Double = 23, hi As Double = 8, glass As Double = 0.004
        Dim hs As Double = 3 / (1 / igu.u - 1 / he - 1 / hi - 4 * glass)
        Dim g1 As Double = hs + 1.5 * glass, g2 As Double = hs + glass, g3 As Double = hs + 1.5 * glass
        Dim qi As Double = ((a(1) + a(2) + a(3) + a(4)) / he + (a(2) + a(3) + a(4)) / g1 + (a(3) + a(4)) / g2 + a(4) / g3) _
            / (1 / hi + 1 / he + 1 / g1 + 1 / g2 + 1 / g3)
        Assert.Equal(igu.TE + qi, igu.g, 3)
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
