Imports Xunit

Public Class CLaminateTests

    <Fact>
    Public Sub CalculatesTwoPanesWithOneInterlayer()
        Dim laminate As New CLaminate
        laminate.AddGlass(1, 4, CIGUTests.Flat(0.89), 0, 0)
        laminate.AddInterlayer(7, 0.76, CIGUTests.Flat(0.9))
        laminate.AddGlass(2, 4, CIGUTests.Flat(0.89), 0, 0)

        Assert.True(laminate.Validate())
        Assert.True(laminate.Calculate())

        ' The expected thickness is the plain sum of the added layers: 4 + 0.76 + 4 = 8.76.
        Assert.Equal(8.76, laminate.Thickness, 4)
        ' The expected resistivity counts each millimetre of glass as 1 and each millimetre of
        ' interlayer as 1/0.2 = 5, averaged over the total thickness: (8 + 3.8) / 8.76 ≈ 1.347.
        Assert.Equal((8 + 0.76 / 0.2) / 8.76, laminate.resistivity, 4)
        ' Signature entries follow the order of the Add calls, and each interlayer's thickness
        ' comes right after it.
        Assert.Equal("pt1,in7,it0.76,pt2", laminate.Signature)

        ' Each pane's internal transmittance from T = (1-s)²τ / (1 - s²τ²), times the
        ' interlayer's, between two bare glass surfaces.
        Dim d As Double = 0.55 * 0.55
        Dim n As Double = 1.513 - 0.003168 * d + 0.003962 / d
        ' s is the Fresnel reflectance of one bare glass surface, about 0.043 for n ≈ 1.525.
        Dim s As Double = ((n - 1) / (n + 1)) ^ 2
        ' This is the positive root of s²Tτ² + (1 − s)²τ − T = 0 with T = 0.89, which inverts the
        ' formula above to give τ.
        Dim pane As Double = (((1 - s) ^ 4 + 4 * s ^ 2 * 0.89 ^ 2) ^ 0.5 - (1 - s) ^ 2) / (2 * s ^ 2 * 0.89)
        ' The interlayer's flat 0.9 is raised to the power of its 0.76 thickness.
        Dim inner As Double = pane * pane * 0.9 ^ 0.76
        Dim expected As Double = (1 - s) ^ 2 * inner / (1 - s ^ 2 * inner ^ 2)
        Assert.Equal(expected, laminate.trans1(550), 4)
    End Sub

    <Fact>
    Public Sub CalculatesThreePanesWithTwoInterlayers()
        Dim laminate As New CLaminate
        laminate.AddGlass(1, 4, CIGUTests.Flat(0.89), 0, 0)
        laminate.AddInterlayer(7, 0.76, CIGUTests.Flat(0.9))
        laminate.AddGlass(2, 4, CIGUTests.Flat(0.89), 0, 0)
        laminate.AddInterlayer(7, 0.38, CIGUTests.Flat(0.9))
        laminate.AddGlass(3, 6, CIGUTests.Flat(0.89), 0, 0)

        Assert.True(laminate.Validate())
        Assert.Equal("", laminate.ErrorMessage)
        Assert.True(laminate.Calculate())
        Assert.Equal(15.14, laminate.Thickness, 4)
        ' Here the glass adds up to 4 + 4 + 6 = 14 and the two interlayers to 0.76 + 0.38 = 1.14.
        Assert.Equal((14 + 1.14 / 0.2) / 15.14, laminate.resistivity, 4)
    End Sub

    <Fact>
    Public Sub ThirdInterlayerLeavesMessage()
        Dim laminate As New CLaminate
        For i As Short = 1 To 3
            laminate.AddInterlayer(i, 0.38, CIGUTests.Flat(0.9))
        Next
        ' After three AddInterlayer calls the message is already set, even though no glass was
        ' added and Validate was never called.
        Assert.Contains("Too many interlayers in laminate", laminate.ErrorMessage)
    End Sub
End Class
