' Computes the general colour rendering index Ra and the eight special indices Ri for light from
' the D65 table after it passes through a filter whose transmittance the caller supplies. Calc_Ra
' is the entry point. On every call it reloads the fixed spectral tables and the reference
' coordinates, then sums the filtered light and each of eight reflectance samples into tristimulus
' values. It converts those sums to chromaticity, adapts each sample to the light, maps the
' samples into U*V*W* space and measures how far each lies from its stored reference point. All
' spectral arrays are indexed directly by wavelength in nanometres, so inputs need values at 380,
' 390, ... 780, and every call overwrites the module-level working variables.
Option Strict Off
Option Explicit On

Module ColourRendering
    ' Calculates General Colour Rendering Index Ra according to 
    ' publication CIE 13.3-1995.

    ' Notes on usage:
    ' This module depends upon the colour test sample and white light reference 
    ' (D65 illuminant) data being loaded as single precision arrays indexed by 
    ' wavelength. Values are held from 380 to 780 nm in 10 nm increments, 
    ' which gives 41 values; the source tables are 41 element arrays where 
    ' element I corresponds to wavelength 380 + (I-1)*10 (nm).

    ' References.

    ' (a) Publication CIE 13.3-1995

    ' Establish variables.

    ' First limit those array elements which need to be shared between
    ' subroutines. 
    Dim Xt, Yt, Zt, Xti_temp, Yti_temp, Zti_temp As Single
    ''' <summary>
    ''' Chromaticity (Ut, Vt) and adaptation terms (Ct, Dt) of the filtered light; Calc_Ra computes
    ''' them once and every sample calculation divides by them.
    ''' </summary>
    Dim Ut, Vt, Ct, Dt As Single
    ''' <summary>
    ''' Declared with upper bound 780 so a wavelength can be used as the index itself; only the 41
    ''' slots at multiples of 10 from 380 are filled or read. The first index of colour selects
    ''' sample 1 to 8.
    ''' </summary>
    Dim D65(780), colour(8, 780) As Single
    ''' <summary>
    ''' Filled by Power_Distribution from Spec2, Spec3 and Spec4 at the same 41 wavelength slots as
    ''' D65.
    ''' </summary>
    Dim xbar(780), ybar(780), zbar(780) As Single

    ' Now limit those arrays which do not need to be passed to other subroutines
    Dim Ra As Single  ' because Ra needs to remain visible
    ''' <summary>
    ''' Per-sample working arrays indexed 1 to 8; index 0 is never used.
    ''' </summary>
    Dim Xti(8), Yti(8), Zti(8), Uti(8), Vti(8), Udashti(8), Vdashti(8) As Single
    Dim Wstarti(8), Ustarti(8), Vstarti(8) As Single
    ''' <summary>
    ''' Uri, Vri and Wri hold the target coordinates written by Load_Test_Col; DeltaEi measures each
    ''' sample's distance from them.
    ''' </summary>
    Dim Cti(8), Dti(8), Uri(8), Vri(8), Wri(8), Ri(8), DeltaEi(8) As Single


    ' Calculate Ra

    Public Sub Calc_Ra(ByRef trans1() As Single, ByRef Ra As Single, ByRef Ri() As Single)

        ' Load D65 & colour arrays
        Call Power_Distribution(D65, xbar, ybar, zbar)

        ' Load the standard colours.
        Call Load_Colours(colour)
        ' Load the test colours.
        Call Load_Test_Col()
        ' These sums span the 41 wavelengths with no 10 nm step and no normalising factor. Every
        ' later use is a ratio (u and v divide by a weighted total of the three sums, and W* uses
        ' Yti/Yt), so any common scale factor cancels.
        Call CalcXt(D65, xbar, trans1, Xt)
        Call CalcYt(D65, ybar, trans1, Yt)
        Call CalcZt(D65, zbar, trans1, Zt)
        ' Using CIE test colours
        Dim j As Integer
        ' For each sample j the same sums are also weighted by its reflectance row colour(j, λ).
        ' The results come back through the ByRef temporaries and are then stored per sample.
        For j = 1 To 8
            Call CalcXti(D65, xbar, trans1, colour, Xti_temp, j)
            Call CalcYti(D65, ybar, trans1, colour, Yti_temp, j)
            Call CalcZti(D65, zbar, trans1, colour, Zti_temp, j)

            Xti(j) = Xti_temp
            Yti(j) = Yti_temp
            Zti(j) = Zti_temp

        Next j

        ' u and v chromaticity of the filtered light. If trans1 is zero at every wavelength the
        ' denominator is zero; Single division then yields NaN instead of raising an error, and
        ' the NaN carries through to every Ri and Ra.
        Ut = 4 * Xt / (Xt + 15 * Yt + 3 * Zt)
        Vt = 6 * Yt / (Xt + 15 * Yt + 3 * Zt)

        For j = 1 To 8

            ' Same u, v formula for each sample; a sample whose three sums are all zero gets NaN
            ' for its Ri, and so does Ra.
            Uti(j) = 4 * Xti(j) / (Xti(j) + 15 * Yti(j) + 3 * Zti(j))
            Vti(j) = 6 * Yti(j) / (Xti(j) + 15 * Yti(j) + 3 * Zti(j))

        Next j

        ' c and d of the filtered light must exist before the sample loop, because each sample is
        ' divided by them. Literals such as 1.708 make these expressions Double, and Option Strict
        ' Off lets the result be stored in a Single without an explicit conversion. A Vt of zero
        ' makes both values infinite.
        Ct = 1 / Vt * (4 - Ut - 10 * Vt)
        Dt = 1 / Vt * (1.708 * Vt + 0.404 - 1.481 * Ut)

        For j = 1 To 8

            ' c and d for each sample, using the same formulas as the filtered light.
            Cti(j) = 1 / Vti(j) * (4 - Uti(j) - 10 * Vti(j))
            Dti(j) = 1 / Vti(j) * (1.708 * Vti(j) + 0.404 - 1.481 * Uti(j))
        Next j

        For j = 1 To 8

            ' Adapted chromaticity of sample j. Cti/Ct and Dti/Dt express the sample relative to
            ' the filtered light, and the fixed coefficients fold in the reference light: 8.2544
            ' is 4 × 2.0636, and 0.8802 to 3.2267 keeps the 0.404 to 1.481 ratio used in Dt.
            ' Example: a sample with Cti = Ct and Dti = Dt gives (10.872 + 0.8802 - 8.2544) /
            ' (16.518 + 3.2267 - 2.0636) = 3.4978 / 17.6811 ≈ 0.1978.
            Udashti(j) = (10.872 + 0.8802 * Cti(j) / Ct - 8.2544 * Dti(j) / Dt) / (16.518 + 3.2267 * Cti(j) / Ct - 2.0636 * Dti(j) / Dt)
            ' Shares the denominator above. For the same neutral example, 5.52 / 17.6811 ≈ 0.3122,
            ' so such a sample lands exactly on the offsets subtracted below.
            Vdashti(j) = 5.52 / (16.518 + 3.2267 * Cti(j) / Ct - 2.0636 * Dti(j) / Dt)

        Next j
        For j = 1 To 8

            ' Lightness scaled so the filtered light has Y = 100, with 0.3333333 standing in for a
            ' cube root. Example: Yti/Yt = 0.3 gives 30^(1/3) ≈ 3.107, then 25 × 3.107 - 17 ≈
            ' 60.7. The ^ operator returns Double, which Option Strict Off narrows back to Single.
            Wstarti(j) = 25 * (100 * Yti(j) / Yt) ^ 0.3333333 - 17
            ' U* and V* scale the adapted chromaticity's offset from (0.1978, 0.3122) by 13 W*, so
            ' a sample with the light's own chromaticity gets U* = V* = 0.
            Ustarti(j) = 13 * Wstarti(j) * (Udashti(j) - 0.1978)
            Vstarti(j) = 13 * Wstarti(j) * (Vdashti(j) - 0.3122)

        Next j


        ' Compute the color rendering

        Ra = 0
        ' Ra starts at zero and collects the eight Ri values before being averaged; the Ra and Ri
        ' written here are the caller's ByRef arguments.
        For j = 1 To 8

            ' Euclidean distance in U*V*W* from the reference point. Example: differences of 3, 4
            ' and 0 give (9 + 16 + 0)^0.5 = 5.
            DeltaEi(j) = ((Ustarti(j) - Uri(j)) ^ 2 + (Vstarti(j) - Vri(j)) ^ 2 + (Wstarti(j) - Wri(j)) ^ 2) ^ 0.5
            ' With ΔE = 5, Ri = 100 - 23 = 77. Nothing clamps the result, so ΔE above about 21.7
            ' gives a negative Ri. The caller's Ri array must accept index 8.
            Ri(j) = 100 - 4.6 * DeltaEi(j)
            Ra = Ra + Ri(j)
        Next j
        ' Plain mean of the eight special indices. Example: eight values summing to 760 give Ra =
        ' 95.
        Ra = Ra / 8

    End Sub

    ''' <summary>
    ''' Sums D65 × transmittance × xbar over the sampled wavelengths. The other five Calc routines
    ''' follow the same pattern with a different weighting table.
    ''' </summary>
    Private Sub CalcXt(ByRef D65() As Single, ByRef xbar() As Single, ByRef trans1() As Single, ByRef Xt As Single)
        Dim lambdavalue As Short

        ' Reset is required: Calc_Ra passes the module-level Xt, which still holds the previous
        ' call's total.
        Xt = 0
        ' Step 10 from 380 to 780 visits exactly the 41 slots that Power_Distribution fills, so
        ' trans1 must have an upper bound of at least 780.
        For lambdavalue = 380 To 780 Step 10
            Xt = Xt + D65(lambdavalue) * trans1(lambdavalue) * xbar(lambdavalue)
        Next lambdavalue

    End Sub


    ''' <summary>
    ''' Like CalcXt, but each term is also multiplied by sample j's reflectance, where j must be 1
    ''' to 8 to hit a loaded row of colour.
    ''' </summary>
    Private Sub CalcXti(ByRef D65() As Single, ByRef xbar() As Single, ByRef trans1() As Single, ByRef colour(,) As Single, ByRef Xti As Single, ByRef j As Integer)

        Dim lambdavalue As Short
        ' Calc_Ra reuses the same temporary for all eight samples, so it has to start from zero on
        ' each call.
        Xti = 0

        For lambdavalue = 380 To 780 Step 10
            Xti = Xti + D65(lambdavalue) * trans1(lambdavalue) * xbar(lambdavalue) * colour(j, lambdavalue)

        Next lambdavalue


    End Sub
    Private Sub CalcYt(ByRef D65() As Single, ByRef ybar() As Single, ByRef trans1() As Single, ByRef Yt As Single)
        Dim lambdavalue As Short
        Yt = 0

        For lambdavalue = 380 To 780 Step 10
            Yt = Yt + D65(lambdavalue) * trans1(lambdavalue) * ybar(lambdavalue)
        Next lambdavalue
    End Sub

    ''' <summary>
    ''' Y sum weighted by sample j's reflectance; this Y is the one divided by Yt when computing W*.
    ''' </summary>
    Private Sub CalcYti(ByRef D65() As Single, ByRef ybar() As Single, ByRef trans1() As Single, ByRef colour(,) As Single, ByRef Yti As Single, ByRef j As Single)
        Dim lambdavalue As Short
        Yti = 0

        For lambdavalue = 380 To 780 Step 10
            Yti = Yti + D65(lambdavalue) * trans1(lambdavalue) * ybar(lambdavalue) * colour(j, lambdavalue)

        Next lambdavalue
    End Sub

    ''' <summary>
    ''' Z counterpart of CalcXt, which completes the light's X, Y, Z for the u, v denominator.
    ''' </summary>
    Private Sub CalcZt(ByRef D65() As Single, ByRef zbar() As Single, ByRef trans1() As Single, ByRef Zt As Single)
        Dim lambdavalue As Short
        Zt = 0
        For lambdavalue = 380 To 780 Step 10
            Zt = Zt + D65(lambdavalue) * trans1(lambdavalue) * zbar(lambdavalue)
        Next lambdavalue
    End Sub

    ''' <summary>
    ''' Z counterpart of CalcXti for sample j.
    ''' </summary>
    Private Sub CalcZti(ByRef D65() As Single, ByRef zbar() As Single, ByRef trans1() As Single, ByRef colour(,) As Single, ByRef Zti As Single, ByRef j As Integer)
        Dim lambdavalue As Short
        Zti = 0
        For lambdavalue = 380 To 780 Step 10
            Zti = Zti + D65(lambdavalue) * trans1(lambdavalue) * zbar(lambdavalue) * colour(j, lambdavalue)
        Next lambdavalue
    End Sub

    Private Sub Load_Colours(ByRef colour(,) As Single)


        Dim I As Short
        Dim Spec1(41), Spec2(41), Spec3(41), Spec4(41), Spec5(41), Spec6(41), Spec7(41), Spec8(41) As Single

        ' Here we are using CIE test colours 1 to 8.

        Spec1(1) = 0.219 : Spec2(1) = 0.07 : Spec3(1) = 0.065 : Spec4(1) = 0.074 : Spec5(1) = 0.295 : Spec6(1) = 0.151 : Spec7(1) = 0.378 : Spec8(1) = 0.104
        Spec1(2) = 0.252 : Spec2(2) = 0.089 : Spec3(2) = 0.07 : Spec4(2) = 0.093 : Spec5(2) = 0.31 : Spec6(2) = 0.265 : Spec7(2) = 0.524 : Spec8(2) = 0.17
        Spec1(3) = 0.256 : Spec2(3) = 0.111 : Spec3(3) = 0.073 : Spec4(3) = 0.116 : Spec5(3) = 0.313 : Spec6(3) = 0.41 : Spec7(3) = 0.551 : Spec8(3) = 0.319
        Spec1(4) = 0.252 : Spec2(4) = 0.118 : Spec3(4) = 0.074 : Spec4(4) = 0.124 : Spec5(4) = 0.319 : Spec6(4) = 0.492 : Spec7(4) = 0.559 : Spec8(4) = 0.462
        Spec1(5) = 0.244 : Spec2(5) = 0.121 : Spec3(5) = 0.074 : Spec4(5) = 0.128 : Spec5(5) = 0.326 : Spec6(5) = 0.517 : Spec7(5) = 0.561 : Spec8(5) = 0.49
        Spec1(6) = 0.237 : Spec2(6) = 0.122 : Spec3(6) = 0.073 : Spec4(6) = 0.135 : Spec5(6) = 0.334 : Spec6(6) = 0.531 : Spec7(6) = 0.556 : Spec8(6) = 0.482
        Spec1(7) = 0.23 : Spec2(7) = 0.123 : Spec3(7) = 0.073 : Spec4(7) = 0.144 : Spec5(7) = 0.346 : Spec6(7) = 0.544 : Spec7(7) = 0.544 : Spec8(7) = 0.462
        Spec1(8) = 0.225 : Spec2(8) = 0.127 : Spec3(8) = 0.074 : Spec4(8) = 0.161 : Spec5(8) = 0.36 : Spec6(8) = 0.556 : Spec7(8) = 0.522 : Spec8(8) = 0.439
        Spec1(9) = 0.22 : Spec2(9) = 0.131 : Spec3(9) = 0.077 : Spec4(9) = 0.186 : Spec5(9) = 0.381 : Spec6(9) = 0.554 : Spec7(9) = 0.488 : Spec8(9) = 0.413
        Spec1(10) = 0.216 : Spec2(10) = 0.138 : Spec3(10) = 0.085 : Spec4(10) = 0.229 : Spec5(10) = 0.403 : Spec6(10) = 0.541 : Spec7(10) = 0.448 : Spec8(10) = 0.382
        Spec1(11) = 0.214 : Spec2(11) = 0.15 : Spec3(11) = 0.109 : Spec4(11) = 0.281 : Spec5(11) = 0.415 : Spec6(11) = 0.519 : Spec7(11) = 0.408 : Spec8(11) = 0.352
        Spec1(12) = 0.216 : Spec2(12) = 0.174 : Spec3(12) = 0.148 : Spec4(12) = 0.332 : Spec5(12) = 0.419 : Spec6(12) = 0.488 : Spec7(12) = 0.363 : Spec8(12) = 0.325
        Spec1(13) = 0.223 : Spec2(13) = 0.207 : Spec3(13) = 0.198 : Spec4(13) = 0.37 : Spec5(13) = 0.413 : Spec6(13) = 0.45 : Spec7(13) = 0.324 : Spec8(13) = 0.299
        Spec1(14) = 0.226 : Spec2(14) = 0.242 : Spec3(14) = 0.241 : Spec4(14) = 0.39 : Spec5(14) = 0.403 : Spec6(14) = 0.414 : Spec7(14) = 0.301 : Spec8(14) = 0.283
        Spec1(15) = 0.225 : Spec2(15) = 0.26 : Spec3(15) = 0.278 : Spec4(15) = 0.395 : Spec5(15) = 0.389 : Spec6(15) = 0.377 : Spec7(15) = 0.283 : Spec8(15) = 0.27
        Spec1(16) = 0.227 : Spec2(16) = 0.267 : Spec3(16) = 0.339 : Spec4(16) = 0.385 : Spec5(16) = 0.372 : Spec6(16) = 0.341 : Spec7(16) = 0.265 : Spec8(16) = 0.256
        Spec1(17) = 0.236 : Spec2(17) = 0.272 : Spec3(17) = 0.392 : Spec4(17) = 0.367 : Spec5(17) = 0.353 : Spec6(17) = 0.309 : Spec7(17) = 0.257 : Spec8(17) = 0.25
        Spec1(18) = 0.253 : Spec2(18) = 0.282 : Spec3(18) = 0.4 : Spec4(18) = 0.341 : Spec5(18) = 0.331 : Spec6(18) = 0.279 : Spec7(18) = 0.259 : Spec8(18) = 0.254
        Spec1(19) = 0.272 : Spec2(19) = 0.299 : Spec3(19) = 0.38 : Spec4(19) = 0.312 : Spec5(19) = 0.308 : Spec6(19) = 0.253 : Spec7(19) = 0.26 : Spec8(19) = 0.264
        Spec1(20) = 0.298 : Spec2(20) = 0.322 : Spec3(20) = 0.349 : Spec4(20) = 0.28 : Spec5(20) = 0.284 : Spec6(20) = 0.234 : Spec7(20) = 0.256 : Spec8(20) = 0.272
        Spec1(21) = 0.341 : Spec2(21) = 0.335 : Spec3(21) = 0.315 : Spec4(21) = 0.247 : Spec5(21) = 0.26 : Spec6(21) = 0.225 : Spec7(21) = 0.254 : Spec8(21) = 0.278
        Spec1(22) = 0.39 : Spec2(22) = 0.341 : Spec3(22) = 0.285 : Spec4(22) = 0.214 : Spec5(22) = 0.232 : Spec6(22) = 0.221 : Spec7(22) = 0.27 : Spec8(22) = 0.295
        Spec1(23) = 0.424 : Spec2(23) = 0.342 : Spec3(23) = 0.264 : Spec4(23) = 0.185 : Spec5(23) = 0.21 : Spec6(23) = 0.22 : Spec7(23) = 0.302 : Spec8(23) = 0.348
        Spec1(24) = 0.442 : Spec2(24) = 0.342 : Spec3(24) = 0.252 : Spec4(24) = 0.169 : Spec5(24) = 0.194 : Spec6(24) = 0.22 : Spec7(24) = 0.344 : Spec8(24) = 0.434
        Spec1(25) = 0.45 : Spec2(25) = 0.341 : Spec3(25) = 0.241 : Spec4(25) = 0.16 : Spec5(25) = 0.185 : Spec6(25) = 0.223 : Spec7(25) = 0.377 : Spec8(25) = 0.528
        Spec1(26) = 0.451 : Spec2(26) = 0.339 : Spec3(26) = 0.229 : Spec4(26) = 0.154 : Spec5(26) = 0.18 : Spec6(26) = 0.233 : Spec7(26) = 0.4 : Spec8(26) = 0.604
        Spec1(27) = 0.451 : Spec2(27) = 0.338 : Spec3(27) = 0.22 : Spec4(27) = 0.151 : Spec5(27) = 0.176 : Spec6(27) = 0.244 : Spec7(27) = 0.42 : Spec8(27) = 0.648
        Spec1(28) = 0.45 : Spec2(28) = 0.336 : Spec3(28) = 0.216 : Spec4(28) = 0.148 : Spec5(28) = 0.175 : Spec6(28) = 0.258 : Spec7(28) = 0.438 : Spec8(28) = 0.676
        Spec1(29) = 0.451 : Spec2(29) = 0.334 : Spec3(29) = 0.219 : Spec4(29) = 0.148 : Spec5(29) = 0.175 : Spec6(29) = 0.268 : Spec7(29) = 0.452 : Spec8(29) = 0.693
        Spec1(30) = 0.453 : Spec2(30) = 0.332 : Spec3(30) = 0.23 : Spec4(30) = 0.151 : Spec5(30) = 0.18 : Spec6(30) = 0.278 : Spec7(30) = 0.462 : Spec8(30) = 0.705
        Spec1(31) = 0.455 : Spec2(31) = 0.331 : Spec3(31) = 0.251 : Spec4(31) = 0.158 : Spec5(31) = 0.186 : Spec6(31) = 0.283 : Spec7(31) = 0.468 : Spec8(31) = 0.712
        Spec1(32) = 0.458 : Spec2(32) = 0.329 : Spec3(32) = 0.288 : Spec4(32) = 0.165 : Spec5(32) = 0.192 : Spec6(32) = 0.291 : Spec7(32) = 0.473 : Spec8(32) = 0.717
        Spec1(33) = 0.462 : Spec2(33) = 0.328 : Spec3(33) = 0.34 : Spec4(33) = 0.17 : Spec5(33) = 0.199 : Spec6(33) = 0.302 : Spec7(33) = 0.483 : Spec8(33) = 0.721
        Spec1(34) = 0.464 : Spec2(34) = 0.326 : Spec3(34) = 0.39 : Spec4(34) = 0.17 : Spec5(34) = 0.199 : Spec6(34) = 0.325 : Spec7(34) = 0.496 : Spec8(34) = 0.719
        Spec1(35) = 0.466 : Spec2(35) = 0.324 : Spec3(35) = 0.431 : Spec4(35) = 0.166 : Spec5(35) = 0.196 : Spec6(35) = 0.351 : Spec7(35) = 0.511 : Spec8(35) = 0.725
        Spec1(36) = 0.466 : Spec2(36) = 0.324 : Spec3(36) = 0.46 : Spec4(36) = 0.164 : Spec5(36) = 0.195 : Spec6(36) = 0.376 : Spec7(36) = 0.525 : Spec8(36) = 0.729
        Spec1(37) = 0.467 : Spec2(37) = 0.322 : Spec3(37) = 0.481 : Spec4(37) = 0.168 : Spec5(37) = 0.197 : Spec6(37) = 0.401 : Spec7(37) = 0.539 : Spec8(37) = 0.73
        Spec1(38) = 0.467 : Spec2(38) = 0.32 : Spec3(38) = 0.493 : Spec4(38) = 0.177 : Spec5(38) = 0.203 : Spec6(38) = 0.425 : Spec7(38) = 0.553 : Spec8(38) = 0.73
        Spec1(39) = 0.467 : Spec2(39) = 0.316 : Spec3(39) = 0.5 : Spec4(39) = 0.185 : Spec5(39) = 0.208 : Spec6(39) = 0.447 : Spec7(39) = 0.565 : Spec8(39) = 0.73
        Spec1(40) = 0.467 : Spec2(40) = 0.315 : Spec3(40) = 0.505 : Spec4(40) = 0.192 : Spec5(40) = 0.215 : Spec6(40) = 0.469 : Spec7(40) = 0.575 : Spec8(40) = 0.73
        Spec1(41) = 0.467 : Spec2(41) = 0.314 : Spec3(41) = 0.516 : Spec4(41) = 0.197 : Spec5(41) = 0.219 : Spec6(41) = 0.485 : Spec7(41) = 0.581 : Spec8(41) = 0.73

        ' This part loads arrays for colour 001 to 008 - i.e. test colours 1 to 8.
        ' Unload arrays to the variable array 'colour' in 10 nm increments
        For I = 1 To 41
            colour(1, 380 + (I - 1) * 10) = Spec1(I)
            colour(2, 380 + (I - 1) * 10) = Spec2(I)
            colour(3, 380 + (I - 1) * 10) = Spec3(I)
            colour(4, 380 + (I - 1) * 10) = Spec4(I)
            colour(5, 380 + (I - 1) * 10) = Spec5(I)
            colour(6, 380 + (I - 1) * 10) = Spec6(I)
            colour(7, 380 + (I - 1) * 10) = Spec7(I)
            colour(8, 380 + (I - 1) * 10) = Spec8(I)

        Next I
    End Sub


    ''' <summary>
    ''' Fills four tables from one set of rows: Spec1 into D65, and Spec2, Spec3 and Spec4 into
    ''' xbar, ybar and zbar, each row holding one wavelength.
    ''' </summary>
    Private Sub Power_Distribution(ByRef D65() As Single, ByRef xbar() As Single, ByRef ybar() As Single, ByRef zbar() As Single)

        ' Load D65 array 
        'This part unloads the Power distribution of D65 - illuminant D65.
        ' This part basically sets up some arrays.

        Dim I As Short
        ' Same 0 to 41 layout as in Load_Colours, with index 0 left unused.
        Dim Spec1(41), Spec2(41), Spec3(41), Spec4(41) As Single

        Spec1(1) = 50 : Spec2(1) = 0.0014 : Spec3(1) = 0 : Spec4(1) = 0.0065
        Spec1(2) = 54.6 : Spec2(2) = 0.0042 : Spec3(2) = 0.0001 : Spec4(2) = 0.0201
        Spec1(3) = 82.8 : Spec2(3) = 0.0143 : Spec3(3) = 0.0004 : Spec4(3) = 0.0679
        Spec1(4) = 91.5 : Spec2(4) = 0.0435 : Spec3(4) = 0.0012 : Spec4(4) = 0.2074
        Spec1(5) = 93.4 : Spec2(5) = 0.1344 : Spec3(5) = 0.004 : Spec4(5) = 0.6456
        Spec1(6) = 86.7 : Spec2(6) = 0.2839 : Spec3(6) = 0.0116 : Spec4(6) = 1.3856
        Spec1(7) = 104.9 : Spec2(7) = 0.3483 : Spec3(7) = 0.023 : Spec4(7) = 1.7471
        Spec1(8) = 117 : Spec2(8) = 0.3362 : Spec3(8) = 0.038 : Spec4(8) = 1.7721
        Spec1(9) = 117.8 : Spec2(9) = 0.2908 : Spec3(9) = 0.06 : Spec4(9) = 1.6692
        Spec1(10) = 114.9 : Spec2(10) = 0.1954 : Spec3(10) = 0.091 : Spec4(10) = 1.2876
        Spec1(11) = 115.9 : Spec2(11) = 0.0956 : Spec3(11) = 0.139 : Spec4(11) = 0.813
        Spec1(12) = 108.8 : Spec2(12) = 0.032 : Spec3(12) = 0.208 : Spec4(12) = 0.4652
        Spec1(13) = 109.4 : Spec2(13) = 0.0049 : Spec3(13) = 0.323 : Spec4(13) = 0.272
        Spec1(14) = 107.8 : Spec2(14) = 0.0093 : Spec3(14) = 0.503 : Spec4(14) = 0.1582
        Spec1(15) = 104.8 : Spec2(15) = 0.0633 : Spec3(15) = 0.71 : Spec4(15) = 0.0782
        Spec1(16) = 107.7 : Spec2(16) = 0.1655 : Spec3(16) = 0.862 : Spec4(16) = 0.0422
        Spec1(17) = 104.4 : Spec2(17) = 0.2904 : Spec3(17) = 0.954 : Spec4(17) = 0.0203
        Spec1(18) = 104 : Spec2(18) = 0.4334 : Spec3(18) = 0.995 : Spec4(18) = 0.0087
        Spec1(19) = 100 : Spec2(19) = 0.5945 : Spec3(19) = 0.995 : Spec4(19) = 0.0039
        Spec1(20) = 96.3 : Spec2(20) = 0.7621 : Spec3(20) = 0.952 : Spec4(20) = 0.0021
        Spec1(21) = 95.8 : Spec2(21) = 0.9163 : Spec3(21) = 0.87 : Spec4(21) = 0.0017
        Spec1(22) = 88.7 : Spec2(22) = 1.0263 : Spec3(22) = 0.757 : Spec4(22) = 0.0011
        Spec1(23) = 90 : Spec2(23) = 1.0622 : Spec3(23) = 0.631 : Spec4(23) = 0.0008
        Spec1(24) = 89.6 : Spec2(24) = 1.0026 : Spec3(24) = 0.503 : Spec4(24) = 0.0003
        Spec1(25) = 87.7 : Spec2(25) = 0.8544 : Spec3(25) = 0.381 : Spec4(25) = 0.0002
        Spec1(26) = 83.3 : Spec2(26) = 0.6424 : Spec3(26) = 0.265 : Spec4(26) = 0
        Spec1(27) = 83.7 : Spec2(27) = 0.4479 : Spec3(27) = 0.175 : Spec4(27) = 0
        Spec1(28) = 80 : Spec2(28) = 0.2835 : Spec3(28) = 0.107 : Spec4(28) = 0
        Spec1(29) = 80.2 : Spec2(29) = 0.1649 : Spec3(29) = 0.061 : Spec4(29) = 0
        Spec1(30) = 82.3 : Spec2(30) = 0.0874 : Spec3(30) = 0.032 : Spec4(30) = 0
        Spec1(31) = 78.3 : Spec2(31) = 0.0468 : Spec3(31) = 0.017 : Spec4(31) = 0
        Spec1(32) = 69.7 : Spec2(32) = 0.0227 : Spec3(32) = 0.0082 : Spec4(32) = 0
        Spec1(33) = 71.6 : Spec2(33) = 0.0114 : Spec3(33) = 0.0041 : Spec4(33) = 0
        Spec1(34) = 74.3 : Spec2(34) = 0.0058 : Spec3(34) = 0.0021 : Spec4(34) = 0
        Spec1(35) = 61.6 : Spec2(35) = 0.0029 : Spec3(35) = 0.001 : Spec4(35) = 0
        Spec1(36) = 69.9 : Spec2(36) = 0.0014 : Spec3(36) = 0.0005 : Spec4(36) = 0
        Spec1(37) = 75.1 : Spec2(37) = 0.0007 : Spec3(37) = 0.0002 : Spec4(37) = 0
        Spec1(38) = 63.6 : Spec2(38) = 0.0003 : Spec3(38) = 0.0001 : Spec4(38) = 0
        Spec1(39) = 46.4 : Spec2(39) = 0.0002 : Spec3(39) = 0.0001 : Spec4(39) = 0
        Spec1(40) = 66.8 : Spec2(40) = 0.0001 : Spec3(40) = 0 : Spec4(40) = 0
        Spec1(41) = 63.4 : Spec2(41) = 0 : Spec3(41) = 0 : Spec4(41) = 0

        ' This part unloads the arrays to the variable arrays D65 etc. in 10 nm increments
        For I = 1 To 41
            ' Each of the four loops applies the same row-to-wavelength mapping and covers all 41
            ' rows, so every slot later read by the Calc routines is written.
            D65(380 + (I - 1) * 10) = Spec1(I)
        Next I
        For I = 1 To 41
            xbar(380 + (I - 1) * 10) = Spec2(I)
        Next I
        For I = 1 To 41
            ybar(380 + (I - 1) * 10) = Spec3(I)
        Next I
        For I = 1 To 41
            zbar(380 + (I - 1) * 10) = Spec4(I)
        Next I
    End Sub
    ''' <summary>
    ''' Writes the fixed U*, V*, W* target for each of the eight samples into the module arrays.
    ''' Calc_Ra calls it on every run, so the targets do not depend on trans1.
    ''' </summary>
    Public Sub Load_Test_Col()
        Uri(1) = 31.92 : Vri(1) = 8.41 : Wri(1) = 60.48
        Uri(2) = 15.22 : Vri(2) = 23.76 : Wri(2) = 59.73
        Uri(3) = -8.34 : Vri(3) = 36.29 : Wri(3) = 61.08
        Uri(4) = -33.29 : Vri(4) = 18.64 : Wri(4) = 60.25
        Uri(5) = -26.82 : Vri(5) = -6.55 : Wri(5) = 61.41
        Uri(6) = -18.8 : Vri(6) = -28.8 : Wri(6) = 60.52
        Uri(7) = 9.77 : Vri(7) = -26.5 : Wri(7) = 60.14
        Uri(8) = 28.78 : Vri(8) = -16.24 : Wri(8) = 61.83

    End Sub
    ''' <summary>
    ''' Writes a fixed transmittance into each of the 41 wavelength slots the Calc routines read,
    ''' changing the caller's array in place; the array needs an upper bound of at least 780.
    ''' </summary>
    Private Sub Green_Glass_410(ByRef trans1() As Single)
        ' This subroutine loads the green glass filter transmission. 
        ' Use only for testing purposes, as it overwrites the 
        ' transmission data that was passed in.

        ' load transmittances in 10 nm steps from 380 to 780 nm

        trans1(380) = 0.592
        trans1(390) = 0.652
        trans1(400) = 0.678
        trans1(410) = 0.683
        trans1(420) = 0.684
        trans1(430) = 0.687
        trans1(440) = 0.69
        trans1(450) = 0.699
        trans1(460) = 0.709
        trans1(470) = 0.717
        trans1(480) = 0.726
        trans1(490) = 0.735
        trans1(500) = 0.744
        trans1(510) = 0.752
        trans1(520) = 0.76
        trans1(530) = 0.766
        trans1(540) = 0.773
        trans1(550) = 0.779
        trans1(560) = 0.782
        trans1(570) = 0.784
        trans1(580) = 0.784
        trans1(590) = 0.784
        trans1(600) = 0.783
        trans1(610) = 0.779
        trans1(620) = 0.776
        trans1(630) = 0.771
        trans1(640) = 0.766
        trans1(650) = 0.761
        trans1(660) = 0.755
        trans1(670) = 0.749
        trans1(680) = 0.743
        trans1(690) = 0.734
        trans1(700) = 0.726
        trans1(710) = 0.717
        trans1(720) = 0.707
        trans1(730) = 0.698
        trans1(740) = 0.686
        trans1(750) = 0.676
        trans1(760) = 0.665
        trans1(770) = 0.654
        trans1(780) = 0.642

    End Sub

End Module
