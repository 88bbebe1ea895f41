Module LaminateOptics

    Private GlassTint(20, 2500) As Single, InterlayerTint(20, 2500) As Single  ' get large due to weird setup here 20 first position for fixed value and 2500 as lambda
    ''' <summary>
    ''' Layer arrays are 1-based with at most 20 layers, and wavelength arrays must reach index
    ''' 2500. Results go to OAT, OAR1 and OAR2 at every 5 nm step from 280 to 2500.
    ''' </summary>
    Sub CalcTR1R2(ByRef glassT(,) As Single, ByRef InterlayerT(,) As Single, ByRef RatioG() As Single, ByRef RatioI() As Single, ByRef GlassThick() As Single, ByRef LamThick() As Single, ByRef num_glasses As Integer, ByRef num_interlayers As Integer, ByRef CoatT1() As Single, ByRef CoatT2() As Single, ByRef CoatR11() As Single, ByRef CoatR12() As Single, ByRef CoatR21() As Single, ByRef CoatR22() As Single, ByRef Coated_Side() As Boolean, ByRef OAT() As Single, ByRef OAR1() As Single, ByRef OAR2() As Single, ByRef OAthick As Single, ByRef resistivity As Single)
        'primary assumption here is that glasses come first then interlayers and that apr the wavelangth is always 280-2500 in 5 steps and is in abscisse

        Dim wl_index As Short ' wavelength
        Dim lam As Short
        Dim s As Single
        Dim oa_transmittance As Single
        ' calc the overall glass and interlayers thickness
        GlassThick(0) = 0
        LamThick(0) = 0
        For lam = 1 To num_glasses
            If lam <= num_interlayers Then LamThick(0) = LamThick(0) + LamThick(lam)
            GlassThick(0) = GlassThick(0) + GlassThick(lam)
        Next
        ' also calc the resistivity factor
        OAthick = GlassThick(0) + LamThick(0)
        ' Only the laminate term is divided by 0.2. Glass 8 with laminate 0.76 gives (8 + 3.8) /
        ' 8.76 ≈ 1.347. A zero total thickness gives NaN rather than an error, since Single
        ' division does not throw.
        resistivity = (GlassThick(0) + LamThick(0) / 0.2) / OAthick

        ' first work out the geometric coefficients
        For lam = 1 To num_glasses ' For glasses
            wl_index = 280
            Do
                s = GetRs(wl_index)
                ' Zero transmittance is handled separately because the inversion divides by it.
                If glassT(lam, wl_index) Then
                    ' This solves T = (1-s)²τ / (1 - s²τ²) for the internal transmittance τ of one
                    ' sheet with two surfaces of reflectance s. The result is then raised to
                    ' RatioG.
                    GlassTint(lam, wl_index) = ((((1 - s) ^ 4 + 4 * s ^ 2 * glassT(lam, wl_index) ^ 2) ^ 0.5 - (1 - s) ^ 2) / (2 * s ^ 2 * glassT(lam, wl_index))) ^ RatioG(lam) ' ajust for number of passes
                Else
                    GlassTint(lam, wl_index) = 0
                End If
                wl_index = wl_index + 5
            Loop Until wl_index > 2500
        Next

        For lam = 1 To num_interlayers
            wl_index = 280
            Do
                If InterlayerT(lam, wl_index) Then
                    InterlayerTint(lam, wl_index) = InterlayerT(lam, wl_index) ^ RatioI(lam) ' ajust for number of passes
                Else
                    InterlayerTint(lam, wl_index) = 0
                End If
                wl_index = wl_index + 5
            Loop Until wl_index > 2500
        Next
        wl_index = 280
        Do
            ' calc tnet for uncoated
            For lam = 1 To num_glasses
                ' The combined internal transmittance is the product over all glasses and then all
                ' interlayers.
                If lam = 1 Then
                    oa_transmittance = GlassTint(lam, wl_index)
                Else
                    oa_transmittance = oa_transmittance * GlassTint(lam, wl_index)
                End If
            Next
            For lam = 1 To num_interlayers
                oa_transmittance = oa_transmittance * InterlayerTint(lam, wl_index)
            Next
            GlassTint(0, wl_index) = oa_transmittance
            s = GetRs(wl_index)
            OAT(wl_index) = (1 - s) ^ 2 * GlassTint(0, wl_index) / (1 - s ^ 2 * GlassTint(0, wl_index) ^ 2)
            OAR1(wl_index) = s * (1 + (1 - s) ^ 2 * GlassTint(0, wl_index) ^ 2 / (1 - s ^ 2 * GlassTint(0, wl_index) ^ 2))
            OAR2(wl_index) = s * (1 + (1 - s) ^ 2 * GlassTint(0, wl_index) ^ 2 / (1 - s ^ 2 * GlassTint(0, wl_index) ^ 2))
            wl_index = wl_index + 5
        Loop Until wl_index > 2500

        ' do uncoated surfaces
        wl_index = 280
        Do
            s = GetRs(wl_index)
            ' Uncoated sides get the bare glass reflectance in both directions and no absorption,
            ' so T = 1 - R. Coated sides keep the values passed in.
            If Coated_Side(1) = False Then
                CoatR11(wl_index) = s
                CoatR12(wl_index) = s
                CoatT1(wl_index) = 1 - CoatR11(wl_index)
            End If

            If Coated_Side(2) = False Then
                CoatR21(wl_index) = s
                CoatR22(wl_index) = s
                CoatT2(wl_index) = 1 - CoatR21(wl_index)
            End If
            wl_index = wl_index + 5
        Loop Until wl_index > 2500

        wl_index = 280
        Do
            s = GetRs(wl_index)
            Dim glassT_1 As Single = GlassTint(0, wl_index)
            Dim test As Single
            'T(oa)(L) =  (T2 T1 tbar(L)) / (1 - Rbr(1) Rfr(2)) 
            'Rfr(oa)(L) = Rfr(1) + (T2(1) T2(2) tbar(L) Rfr(1)  ) / (1 - Rfr(1) Rfr(2))
            'Rbr(oa)(L) = Rbr(2) + (T1(1) T1(2) tbar(L) Rbr(1)  ) / (1 - Rfr(1) Rfr(2))

            ' set up a dummy test calc for triggering div by zeros
            On Error Resume Next
            ' τ appears squared in the reflectances and in the shared denominator because
            ' reflected light crosses the stack twice. Uncoated, with τ = 1 and s ≈ 0.0433 at 550
            ' nm, OAT ≈ 0.9154 / 0.9981 ≈ 0.917.
            test = glassT_1 * glassT_1 * CoatR12(wl_index) * CoatR22(wl_index)
            OAT(wl_index) = (glassT_1 * CoatT1(wl_index) * CoatT2(wl_index)) / (1 - test)
            OAR1(wl_index) = CoatR11(wl_index) + (CoatT1(wl_index) * CoatT1(wl_index) * glassT_1 * glassT_1 * CoatR22(wl_index)) / (1 - test)
            OAR2(wl_index) = CoatR21(wl_index) + (CoatT2(wl_index) * CoatT2(wl_index) * glassT_1 * glassT_1 * CoatR12(wl_index)) / (1 - test)
            wl_index = wl_index + 5
        Loop Until wl_index > 2500

    End Sub
    Private Function GetRs(ByRef wl As Single) As Single
        Dim n As Single
        n = RefInd(wl)
        ' This is the normal-incidence Fresnel reflectance of one air-glass surface. At 550 nm, n
        ' ≈ 1.525 gives about 0.0433.
        GetRs = ((n - 1) / (n + 1)) ^ 2
    End Function

    Private Function RefInd(ByRef wl As Single) As Single
        Dim d As Single
        d = (wl / 1000) ^ 2  ' as formula uses micrometers

        ' This is a dispersion fit for the glass index, giving n ≈ 1.525 at 550 nm.
        RefInd = 1.513 - (0.003168 * d) + 0.003962 / d
    End Function


End Module
