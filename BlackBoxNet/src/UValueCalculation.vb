' Computes the U-value of a single pane, or of a stack of two to four panes with gas-filled gaps,
' for the EN410/673 or GOST settings. Uvalue1_Calculate_U_Value is the entry point. For each gap
' it gets mixture properties from Uvalue4_EN673_gas_properties and a gap conductance from
' Uvalue2_Calculate_hs_Space, then adds the gap, pane and surface resistances in series. The
' temperature difference across each gap depends on that gap's share of the total gap resistance,
' so the calculation repeats up to four times, and each pass uses the shares found in the previous
' one. Results come back through the ByRef arguments Uvalue, hs, he, hi and gap_cond.
Option Strict Off
Option Explicit On
Module UValueCalculation


    ''' <summary>
    ''' Stefan–Boltzmann constant in W/(m²·K⁴), used for the radiative part of each gap's
    ''' conductance.
    ''' </summary>
    Private Const sigma As Double = 0.0000000567
    ''' <summary>
    ''' The a/n pairs are the coefficients of Nu = a·(Gr·Pr)^n at 0, 45 and 90 degrees.
    ''' Uvalue2_Calculate_hs_Space interpolates between them by angle.
    ''' </summary>
    Private Const a0 As Double = 0.035
    Private Const n0 As Double = 0.38
    Private Const a45 As Double = 0.1
    Private Const n45 As Double = 0.31
    Private Const a90 As Double = 0.16
    Private Const n90 As Double = 0.28
    '----------------------------------------------------------------------------------------------------------
    '-------EN673------------------------------------------------------------------------------------------
    '----This subroutine is the horizontally arranged network branch area of Uvalue calculation for multi glazings----
    Public Sub Uvalue1_Calculate_U_Value(ByRef standard As String, ByRef angle As Single, ByRef num_glazings As Single, ByRef thicknesses() As Single, ByRef resistivities() As Single, ByRef Argon() As Single, ByRef Krypton() As Single, ByRef SF() As Single, ByRef Xenon() As Single, ByRef spaces() As Single, ByRef em1() As Single, ByRef em2() As Single, ByRef Uvalue As Single, ByRef hs() As Single, ByRef he As Single, ByRef hi As Single, ByRef gap_cond() As Single)

        Dim air As Short, Ar_ As Short, Kr_ As Short, Xn_ As Short
        Dim meantemperature As Single
        Dim spaceheat As Single, space As Single
        Dim gi As Short, temp1 As Single, temp2 As Single
        Dim sum_resis As Single
        Dim conv As Single
        Dim Uvalue_new As Single, Uvalue_old As Single, i As Short
        Dim tolerable_err As Single

        Dim rho As Single, mu As Single
        Dim Lambda As Single, cap As Single

        Dim fg() As Single
        Dim meantemp_in As Single

        Dim SF_ As Short

        ' Indices 1 to 3 hold one temperature share per gap, so at most three gaps (four glazings)
        ' are covered. Index 0 is unused.
        ReDim fg(3)

        ' For any other standard string these values stay 0. A zero tolerance means the loop
        ' always runs all four passes.
        If standard = "EN410/673" Then
            meantemp_in = 10
            meantemperature = 15
            tolerable_err = 0.001
        End If
        If standard = "GOST" Then
            meantemp_in = -1
            meantemperature = 37
            tolerable_err = 10
        End If

        If num_glazings <> 1 Then
            Uvalue_new = 0
            ' The first guess splits the overall temperature difference evenly between the gaps,
            ' for example one half each for three glazings.
            fg(1) = 1 / (num_glazings - 1)
            fg(2) = 1 / (num_glazings - 1)
            fg(3) = 1 / (num_glazings - 1)
        End If

        ' Each pass recomputes every hs with the temperature shares that the previous pass stored
        ' in fg.
        For i = 1 To 4 '(careful when changing number of iterations)

            If num_glazings <> 1 Then

                For gi = 1 To num_glazings - 1
                    Ar_ = Argon(gi)
                    SF_ = SF(gi)
                    Kr_ = Krypton(gi)
                    Xn_ = Xenon(gi)
                    ' Whatever is left to 100 % after the listed gases is treated as air. The Short
                    ' locals round any fractional percentages to whole numbers.
                    air = 100 - Ar_ - SF_ - Kr_ - Xn_
                    ' Mixture density, viscosity, conductivity and heat capacity come back through
                    ' rho, mu, Lambda and cap. They are evaluated at meantemp_in.
                    Uvalue4_EN673_gas_properties(air, Ar_, SF_, Kr_, Xn_, meantemp_in, rho, mu, Lambda, cap)
                    ' This gap's share of the overall temperature difference. Under EN, with
                    ' shares of 2/3 and 1/3, the gaps see 10 K and 5 K.
                    spaceheat = fg(gi) * meantemperature
                    space = spaces(gi)
                    ' Only the two surfaces facing the gap count: the inner face of pane gi and
                    ' the outer face of pane gi+1.
                    temp1 = em2(gi)
                    temp2 = em1(gi + 1)
                    Uvalue2_Calculate_hs_Space(air, Ar_, SF_, Kr_, Xn_, standard, meantemp_in, spaceheat, rho, mu, Lambda, cap, num_glazings, gi, space, temp1, temp2, conv, angle)
                    hs(gi) = conv
                Next


                If num_glazings = 2 Then
                    Uvalue_new = hs(1) 'it is equivalent to conv in the case of 2 glazings
                    ' Adds the thickness·resistivity terms of the panes bordering the gap to that
                    ' gap's hs. With three or four glazings, each inner pane is split in half
                    ' between its two gaps.
                    gap_cond(1) = (thicknesses(1) * resistivities(1) + thicknesses(2) * resistivities(2)) * 0.001 + hs(1)
                End If
                If num_glazings = 3 Then
                    ' Each share is the gap's resistance over the total gap resistance. With
                    ' hs(1)=2 and hs(2)=4, fg(1)=0.5/0.75≈0.667 and fg(2)≈0.333, and
                    ' Uvalue_new=1/0.75≈1.333.
                    fg(1) = 1 / hs(1) / (1 / hs(1) + 1 / hs(2))
                    fg(2) = 1 / hs(2) / (1 / hs(1) + 1 / hs(2))
                    Uvalue_new = 1 / (1 / hs(1) + 1 / hs(2))
                    gap_cond(1) = (thicknesses(1) * resistivities(1) + thicknesses(2) * resistivities(2) / 2) * 0.001 + hs(1)
                    gap_cond(2) = (thicknesses(2) * resistivities(2) / 2 + thicknesses(3) * resistivities(3)) * 0.001 + hs(2)
                End If
                If num_glazings = 4 Then
                    fg(1) = 1 / hs(1) / (1 / hs(1) + 1 / hs(2) + 1 / hs(3))
                    fg(2) = 1 / hs(2) / (1 / hs(1) + 1 / hs(2) + 1 / hs(3))
                    fg(3) = 1 / hs(3) / (1 / hs(1) + 1 / hs(2) + 1 / hs(3))
                    Uvalue_new = 1 / (1 / hs(1) + 1 / hs(2) + 1 / hs(3))
                    gap_cond(1) = (thicknesses(1) * resistivities(1) + thicknesses(2) * resistivities(2) / 2) * 0.001 + hs(1)
                    gap_cond(2) = (thicknesses(2) * resistivities(2) / 2 + thicknesses(3) * resistivities(3) / 2) * 0.001 + hs(2)
                    gap_cond(3) = (thicknesses(3) * resistivities(3) / 2 + thicknesses(4) * resistivities(4)) * 0.001 + hs(3)
                End If
            End If

            ' Thicknesses are in mm, so 0.001 converts them to metres. A 4 mm pane with
            ' resistivity 1 adds 0.004 m²K/W.
            sum_resis = 0
            For gi = 1 To num_glazings
                sum_resis = sum_resis + thicknesses(gi) * resistivities(gi) * 0.001
            Next
            ' An emissivity of 0.837 gives hi = 3.6 + 4.4 = 8.0.
            hi = 3.6 + 4.4 * em2(num_glazings) / 0.837

            ' For any other standard, he keeps the value the caller passed in.
            If standard = "EN410/673" Then
                he = 23
            End If
            If standard = "GOST" Then
                he = 30.1
            End If

            If num_glazings = 1 Then
                Uvalue = 1 / (1 / he + 1 / hi + sum_resis)
            Else
                ' Example: Uvalue_new=3, he=23, hi=8, sum_resis=0.008 give
                ' 1/(0.3333+0.0435+0.125+0.008) ≈ 1.96.
                Uvalue = 1 / (1 / Uvalue_new + 1 / he + 1 / hi + sum_resis)
            End If

            ' Uvalue_old starts at 0, so the first pass exits only when Uvalue itself is below the
            ' tolerance. With GOST's 10 that holds for any Uvalue under 10.
            If Math.Abs(Uvalue - Uvalue_old) < tolerable_err Then
                Exit For
            End If

            Uvalue_old = Uvalue

        Next

    End Sub

    '--------------------------------------------------------------------------------------------------------------------

    Private Sub Uvalue2_Calculate_hs_Space(ByRef air As Single, ByRef Ar As Single, ByRef SF6 As Single, ByRef Kr As Single, ByRef Xn As Single, ByRef standard As String, ByRef meanT As Single, ByRef diffT As Single, ByRef rho As Single, ByRef mu As Single, ByRef Lambda As Single, ByRef cap As Single, ByRef num_glazings As Single, ByRef num As Single, ByRef d As Single, ByRef em1 As Single, ByRef em2 As Single, ByRef calchs As Single, ByRef angle As Single)

        Dim a As Single, b As Single
        Dim c As Single, e As Single, f As Single
        Dim g As Single, h As Single

        ' d is ByRef, so this scaling changes the caller's local space but not the spaces array.
        If standard = "GOST" Then
            d = d * 270 / 291
        End If

        ' meanT is ByRef and the caller passes meantemp_in. These assignments therefore also
        ' change the temperature used for the next gas-property lookup.
        If standard = "GOST" And num_glazings = 3 Then
            If num = 1 Then
                meanT = -13.5
            End If
            If num = 2 Then
                meanT = 7.5
            End If
        End If

        'Find h, Nu, a, n, Gr, Ra, hs -------------------------
        h = 4 * sigma / (1 / em1 + 1 / em2 - 1) * (meanT + 273) ^ 3
        ' h above is the radiative conductance between the facing surfaces. With both emissivities
        ' at 0.837 and meanT 10 it comes to about 3.7 W/m²K. g is the Prandtl number built from
        ' the mixture properties.
        g = mu * cap / Lambda
        If standard = "NFRC (Winter)" Or standard = "NFRC (Summer)" Then 'just kept it the way it is.
            g = (air * 0.7197 + Ar * 0.6704 + Kr * 0.6717 + Xn * 0.6542) * 0.01
        End If
        ' Grashof number for the gap, with the width in metres, diffT as the driving temperature
        ' difference and the mean temperature in kelvin.
        c = 9.81 * ((d * 0.001) ^ 3) * diffT * (rho ^ 2) / ((meanT + 273) * (mu ^ 2))
        ' Coefficients are interpolated linearly between 0, 45 and 90 degrees; 45 falls into the
        ' first case. For 22.5 degrees, a = 0.0675 and e = 0.345. Other angles give f = 1, which
        ' is pure conduction.
        Select Case angle
            Case 0 To 45
                a = (a0 * (45 - angle) + a45 * (angle - 0)) / 45
                e = (n0 * (45 - angle) + n45 * (angle - 0)) / 45
            Case 45 To 90
                a = (a45 * (90 - angle) + a90 * (angle - 45)) / 45
                e = (n45 * (90 - angle) + n90 * (angle - 45)) / 45
            Case Else
                a = 1
                e = 0
        End Select
        ' f is the Nusselt number. At 1 or below, convection is ignored and only conduction λ/d is
        ' used.
        f = a * (c * g) ^ e
        If f > 1 Then
            b = f * Lambda / (d * 0.001)
        Else
            b = Lambda / (d * 0.001)
        End If
        ' The gap conductance is the convective or conductive part plus the radiative part.
        calchs = b + h
    End Sub
    '--------------------------------------------------------------------------------------------------------------------

    Private Sub Uvalue4_EN673_gas_properties(ByRef air As Single, ByRef Ar As Single, ByRef SF6 As Single, ByRef Kr As Single, ByRef Xn As Short, ByRef meanT As Single, ByRef rho As Single, ByRef mu As Single, ByRef Lambda As Single, ByRef cap As Single)

        Dim rho_air As Single, rho_AR_ As Single, rho_SF6 As Single, rho_Kr As Single, rho_Xn As Single
        Dim pair As Single, pAR_ As Single, pSF6 As Single, pKr As Single, pXn As Single
        Dim LambdaAir As Single, LambdaAR_ As Single, LambdaSF6 As Single, LambdaKr As Single, LambdaXn As Single
        Dim capair As Single, capAR_ As Single, capSF6 As Single, capKr As Single, capXn As Single

        ' A gas with a zero share keeps zero properties. This is harmless because its weight in
        ' the mixture sums is also zero.
        If air = 0 Then
            GoTo 5
        End If
        ' Air at 10 °C gives rho ≈ 1.2317 and LambdaAir = 0.02496.
        rho_air = 1.2773 - 0.00471 * meanT + 0.000015 * meanT ^ 2
        pair = 0.00001711 + 0.00000005 * meanT
        LambdaAir = 0.02416 + 0.00008 * meanT
        capair = 1008
5:
        If Ar = 0 Then
            GoTo 6
        End If
        rho_AR_ = 1.762 - 0.0065 * meanT + 0.00002 * meanT ^ 2
        pAR_ = 0.00002101 + 0.000000063 * meanT
        LambdaAR_ = 0.01634 + 0.00005 * meanT
        capAR_ = 519
6:
        If SF6 = 0 Then
            GoTo 7
        End If
        rho_SF6 = 6.602 - 0.0242 * meanT
        pSF6 = 0.00001421 + 0.000000038 * meanT
        LambdaSF6 = 0.01197 + 0.000078 * meanT
        capSF6 = 614
7:
        If Kr = 0 Then
            GoTo 8
        End If
        rho_Kr = 3.6918 - 0.01366 * meanT + 0.00003 * meanT ^ 2
        pKr = 0.0000233 + 0.00000007 * meanT
        LambdaKr = 0.0087 + 0.000028 * meanT
        capKr = 245
8:
        If Xn = 0 Then
            GoTo 9
        End If
        rho_Xn = 5.8973 - 0.02161 * meanT + 0.000075 * meanT ^ 2
        pXn = 0.00002152 + 0.000000074 * meanT
        LambdaXn = 0.00512 + 0.000017 * meanT
        capXn = 161
9:
        ' Each property is a mean weighted by the percentage shares. For 90 % argon and 10 % air
        ' at 10 °C, Lambda = (0.02496·10 + 0.01684·90)·0.01 ≈ 0.01765.
        rho = (rho_air * air + rho_AR_ * Ar + rho_SF6 * SF6 + rho_Kr * Kr + rho_Xn * Xn) * 0.01
        mu = (pair * air + pAR_ * Ar + pSF6 * SF6 + pKr * Kr + pXn * Xn) * 0.01
        Lambda = (LambdaAir * air + LambdaAR_ * Ar + LambdaSF6 * SF6 + LambdaKr * Kr + LambdaXn * Xn) * 0.01
        cap = (capair * air + capAR_ * Ar + capSF6 * SF6 + capKr * Kr + capXn * Xn) * 0.01

    End Sub
    '--------------------------------------------------------------------------------------------------------------------
End Module
