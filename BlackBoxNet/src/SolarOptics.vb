' Computes the spectral optics of a stack of one to four glazing panes and reduces spectra to
' single weighted values. CalcAbs runs first. At each 5 nm wavelength from 300 to 2500 it loads
' each pane's own values into the module-level matrices Tm, rfm and rbm. It then combines them
' into whole-stack transmittance and reflectances stored at index 0, plus per-pane absorptance,
' using the memoized recursions tr, rf and rb. Calculate_qi then solar-weights each pane's
' absorptance and splits the absorbed heat between inside and outside through a chain of
' conductances, while the EN410 routines weight spectra indexed by wavelength in nm against tables
' rebuilt into shared arrays.
Option Explicit On 
Imports System.Math
Module SolarOptics

''' <summary>
''' Shared by the Factors and Calculation routines: each Factors call resizes and refills wave and
''' one weight array, so they hold whichever table was loaded last.
''' </summary>
Dim wave() As Single
Dim gsol() As Single
Dim UV() As Single
Dim vis() As Single
Dim cie2x() As Single
Dim cie2y() As Single
Dim cie2z() As Single

Dim RI(8) As Single
''' <summary>
''' Pane-combination caches indexed by first and last pane, 1 to 4; diagonal entries hold
''' single-pane values and -1 marks an entry not yet computed.
''' </summary>
Dim Tm(4, 4) As Single
Dim rfm(4, 4) As Single
Dim rbm(4, 4) As Single
''' <summary>
''' Set by CalcAbs and read by rf as the index of the last pane.
''' </summary>
Dim PaneCount As Int16


''' <summary>
''' Arrays are indexed (pane, wavelength in nm), and index 0 receives the whole-stack result. Any
''' negative pane value at a wavelength marks that wavelength invalid, and all of its outputs become
''' -1.
''' </summary>
Public Sub CalcAbs(ByRef TS(,) As Single, ByRef R1s(,) As Single, ByRef R2s(,) As Single, ByRef abss(,) As Single, ByRef num_glazings As Integer)

    PaneCount = num_glazings
    Dim ok As Boolean
    Dim i, j As Int16
    Dim sa, sb, sc, sd As Single
    Dim se, sf, sj, sw As Single

    Dim wv As Int16
    wv = 300
    Do
        ok = True
        ' The caches are reset for every wavelength so no combined value from the previous
        ' wavelength is reused by tr, rf or rb.
        For i = 1 To PaneCount
            For j = 1 To PaneCount
                Tm(i, j) = -1
                rfm(i, j) = -1
                rbm(i, j) = -1
            Next j
            Tm(i, i) = TS(i, wv)
            If Tm(i, i) < 0 Then ok = False
            rfm(i, i) = R1s(i, wv)
            If rfm(i, i) < 0 Then ok = False
            rbm(i, i) = R2s(i, wv)
            If rbm(i, i) < 0 Then ok = False
        Next i

        If ok = True Then
            sc = TS(1, wv)
            sa = R1s(1, wv)
            sb = R2s(1, wv)
            sd = sc
            se = sa
            sf = sb
            ' sc, sa and sb hold transmittance, front and back reflectance of panes 1..j-1; adding
            ' pane j divides by 1 - sb*Rf_j for interreflection. Example with two panes of T 0.8,
            ' R 0.1: sw = 0.99, sd = 0.64/0.99 ≈ 0.646, se = sf = 0.1 + 0.64*0.1/0.99 ≈ 0.165.
            For j = 2 To PaneCount
                sj = sc * TS(j, wv)
                sw = (1 - sb * R1s(j, wv))
                ' A zero denominator sets all three totals to 0 instead of dividing.
                If sw <> 0 Then
                    sd = sj / sw
                    se = sa + sc ^ 2 * R1s(j, wv) / sw
                    sf = R2s(j, wv) + TS(j, wv) ^ 2 * sb / sw
                Else
                    sd = 0
                    se = 0
                    sf = 0
                End If
                sc = sd
                sa = se
                sb = sf
                ' Pane j absorbs light reaching its front through panes 1..j-1, with
                ' interreflection against panes j..end, plus light passing it and returned onto
                ' its back by panes j+1..end. For the last pane rf(PaneCount+1, ...) is 0, so the
                ' second term vanishes.
                abss(j, wv) = (tr(1, j - 1) * af(j)) / (1 - rb(j - 1, 1) * rf(j, PaneCount)) + (tr(1, j) * rf(j + 1, PaneCount) * ab(j)) / (1 - rb(j, 1) * rf(j + 1, PaneCount))
            Next j
            ' Pane 1 is handled after the loop because the loop starts at 2; tr(1,0) = 1 and
            ' rb(0,1) = 0 reduce the first term to its front absorptance.
            abss(1, wv) = (tr(1, 0) * af(1)) / (1 - rb(0, 1) * rf(1, PaneCount)) + (tr(1, 1) * rf(2, PaneCount) * ab(1)) / (1 - rb(1, 1) * rf(2, PaneCount))
            ' With one pane the loop is skipped and the totals stay that pane's own values.
            R1s(0, wv) = sa
            R2s(0, wv) = sb
            TS(0, wv) = sd
        Else
            For j = 1 To PaneCount
                abss(j, wv) = -1
            Next j
            TS(0, wv) = -1
            R1s(0, wv) = -1
            R2s(0, wv) = -1
        End If
        wv = wv + 5
    Loop While wv <= 2500
End Sub

''' <summary>
''' Solar-weights each pane's absorptance into ae(k) and returns in qi the share of absorbed solar
''' flux released inward. he, hi and gap_cond act as conductances in series, so each absorbed share
''' is weighted by the resistance between its pane and the outside. A pane count outside 1 to 4
''' leaves qi unchanged.
''' </summary>
Public Sub Calculate_qi(ByRef trans(,) As Single, ByRef reflex1(,) As Single, ByRef reflex2(,) As Single, ByRef abss(,) As Single, ByRef gap_cond() As Single, ByRef he As Single, ByRef hi As Single, ByRef num_glazings As Integer, ByRef qi As Single, ByRef ae() As Single)
    Dim abs1(2600) As Single
    Dim abs2(2600) As Single
    Dim abs3(2600) As Single

    Dim abs4(2600) As Single
    Dim asolar As String
    Dim xf As Single

    ' Calculate qi 

    If num_glazings = 1 Then
        For xf = 280 To 2500 Step 5
            abs1(CInt(xf)) = abss(1, CInt(xf))
        Next
        Call EN410_Solar_Calculation(abs1, ae(1), asolar)
        ' Example: ae 0.2, hi 8, he 23 gives qi = 0.2*8/31 ≈ 0.052.
        qi = ae(1) * hi / (hi + he)
        ' Copies the single-pane spectra into index 0 at every nanometre so callers read stack
        ' totals at index 0 as for multi-pane stacks.
        For xf = 280 To 2500 Step 1
            trans(0, CInt(xf)) = trans(1, CInt(xf))
            reflex1(0, CInt(xf)) = reflex1(1, CInt(xf))
            reflex2(0, CInt(xf)) = reflex2(1, CInt(xf))
        Next
    End If

    If num_glazings = 2 Then
        For xf = 280 To 2500 Step 5
            abs1(CInt(xf)) = abss(1, CInt(xf))
        Next
        For xf = 280 To 2500 Step 5
            abs2(CInt(xf)) = abss(2, CInt(xf))
        Next

        Call EN410_Solar_Calculation(abs1, ae(1), asolar)
        Call EN410_Solar_Calculation(abs2, ae(2), asolar)
        Dim numerator As Single
        ' Example: ae 0.1 and 0.05, he 25, gap 5, hi 7.7: numerator 0.006 + 0.01 = 0.016,
        ' denominator ≈ 0.130 + 0.04 + 0.2 = 0.370, qi ≈ 0.043.
        numerator = (ae(1) + ae(2)) / he + ae(2) * 1 / gap_cond(1)
        Dim denominator As Single
        denominator = (1 / hi) + (1 / he) + (1 / gap_cond(1))
        qi = numerator / denominator

    End If


    If num_glazings = 3 Then
        For xf = 280 To 2500 Step 5
            abs1(CInt(xf)) = abss(1, CInt(xf))
        Next
        For xf = 280 To 2500 Step 5
            abs2(CInt(xf)) = abss(2, CInt(xf))
        Next
        For xf = 280 To 2500 Step 5
            abs3(CInt(xf)) = abss(3, CInt(xf))
        Next
        Call EN410_Solar_Calculation(abs1, ae(1), asolar)
        Call EN410_Solar_Calculation(abs2, ae(2), asolar)
        Call EN410_Solar_Calculation(abs3, ae(3), asolar)
        Dim numerator As Single
        ' Pane 1 is weighted only by 1/he, while pane 3 is weighted by 1/he plus both gap
        ' resistances.
        numerator = ae(3) / gap_cond(2) + (ae(3) + ae(2)) / gap_cond(1) + (ae(3) + ae(2) + ae(1)) / he
        Dim denominator As Single
        denominator = (1 / hi) + (1 / he) + (1 / gap_cond(1)) + (1 / gap_cond(2))

        qi = numerator / denominator

    End If


    If num_glazings = 4 Then
        For xf = 280 To 2500 Step 5
            abs1(CInt(xf)) = abss(1, CInt(xf))
        Next
        For xf = 280 To 2500 Step 5
            abs2(CInt(xf)) = abss(2, CInt(xf))
        Next
        For xf = 280 To 2500 Step 5
            abs3(CInt(xf)) = abss(3, CInt(xf))
        Next
        For xf = 280 To 2500 Step 5
            abs4(CInt(xf)) = abss(4, CInt(xf))
        Next
        Call EN410_Solar_Calculation(abs1, ae(1), asolar)
        Call EN410_Solar_Calculation(abs2, ae(2), asolar)
        Call EN410_Solar_Calculation(abs3, ae(3), asolar)
        Call EN410_Solar_Calculation(abs4, ae(4), asolar)

        Dim numerator As Single
        numerator = (ae(1) + ae(2) + ae(3) + ae(4)) / he + (ae(2) + ae(3) + ae(4)) / gap_cond(1) + (ae(3) + ae(4)) / gap_cond(2) + (ae(4)) / gap_cond(3)
        Dim denominator As Single
        denominator = (1 / hi) + (1 / he) + (1 / gap_cond(1)) + (1 / gap_cond(2)) + (1 / gap_cond(3))
        qi = numerator / denominator
    End If
End Sub


''' <summary>
''' Single-pane back absorptance taken from the diagonal entries: 1 - T - back reflectance; af does
''' the same with front reflectance.
''' </summary>
Private Function ab(ByRef j As Int16) As Single
    ab = 1 - Tm(j, j) - rbm(j, j)
End Function
Private Function af(ByRef j As Int16) As Single
    af = 1 - Tm(j, j) - rfm(j, j)
End Function
''' <summary>
''' Transmittance of panes i..j, built by adding pane j behind panes i..j-1 with their
''' interreflection; j &lt; 1 means no panes and gives 1. Computed values are cached in Tm.
''' </summary>
Private Function tr(ByRef i As Int16, ByRef j As Int16) As Single
    If j < 1 Then
        tr = 1
        Exit Function
    End If
    Dim retval As Single = Tm(i, j)
    If retval < 0 Then
        retval = tr(i, j - 1) * Tm(j, j) / (1 - rb(j - 1, i) * rfm(j, j))
        Tm(i, j) = retval
    End If
    tr = retval
End Function
''' <summary>
''' Front reflectance of panes i..j; an i beyond the last pane means nothing is behind, so 0.
''' Computed values are cached in rfm.
''' </summary>
Private Function rf(ByRef i As Int16, ByRef j As Int16) As Single
    If i > PaneCount Then
        rf = 0
        Exit Function
    End If

    Dim retval As Single = rfm(i, j)
    If retval < 0 Then
        ' Any runtime error in the recursion yields 0, which is then cached for this wavelength.
        On Error GoTo err_label
        retval = rf(i, j - 1) + (tr(i, j - 1) ^ 2 * rfm(j, j)) / (1 - rb(j - 1, i) * rfm(j, j))

        GoTo l_label
        err_label:
        retval = 0
        Resume l_label
        l_label:
        rfm(i, j) = retval
    End If
    rf = retval
End Function


''' <summary>
''' Back reflectance of panes j..i, built by placing pane i behind panes j..i-1; recursion stops at
''' a diagonal entry or at i &lt; 1, which gives 0.
''' </summary>
Private Function rb(ByRef i As Int16, ByRef j As Int16) As Single
    If i < 1 Then
        rb = 0
        Exit Function
    End If
    Dim retval As Single = rbm(i, j)
    If retval < 0 Then
        retval = rbm(i, i) + (Tm(i, i) ^ 2 * rb(i - 1, j)) / (1 - rb(i - 1, j) * rfm(i, i))
        rbm(i, j) = retval
    End If
    rb = retval
End Function

''' <summary>
''' The same three spectra feed both the light weighting (LT, LR1, LR2) and the solar weighting (TE,
''' R1E, R2E); each result is -1 if a sampled point carries the -1 marker.
''' </summary>
Public Sub EN410_Values(ByRef trans1() As Single, ByRef reflex11() As Single, ByRef reflex12() As Single, ByRef UV As Single, ByRef UVA As Single, ByRef UVB As Single, ByRef LT As Single, ByRef LR1 As Single, ByRef LR2 As Single, ByRef TE As Single, ByRef R1E As Single, ByRef R2E As Single, ByRef A1 As Single, ByRef A2 As Single, ByRef TSHT As Single, ByRef CRI As Single, ByRef emissivity As Single)
    Dim astring As String

    Call EN410_Light_Calculation(trans1, LT, astring)
    Call EN410_Light_Calculation(reflex11, LR1, astring)
    Call EN410_Light_Calculation(reflex12, LR2, astring)

    Call EN410_Solar_Calculation(trans1, TE, astring)
    Call EN410_Solar_Calculation(reflex11, R1E, astring)
    Call EN410_Solar_Calculation(reflex12, R2E, astring)



End Sub
''' <summary>
''' Sums weight times spectrum at the table wavelengths; num is 40, so the 41st table point at 780
''' nm is not summed. A spectrum value of exactly -1, the invalid marker from CalcAbs, makes the
''' whole result -1.
''' </summary>
Private Sub EN410_Light_Calculation(ByRef Spectrum() As Single, ByRef EN410_light As Single, ByRef astring As String)
    Dim i, num As Int32
    Call EN410_Light_Factors(wave, vis, num, astring)
    EN410_light = 0
    For i = 1 To num
        EN410_light = EN410_light + vis(i) * Spectrum(CInt(wave(i)))
        If Spectrum(CInt(wave(i))) = -1 Then
            EN410_light = -1
            Exit For
        End If
    Next i
End Sub

''' <summary>
''' Public so Calculate_qi can weight absorptance spectra, and it follows the same -1 rule as the
''' light sum.
''' </summary>
Public Sub EN410_Solar_Calculation(ByRef Spectrum() As Single, ByRef EN410_Solar As Single, ByRef astring As String)
    Dim i, num As Int32

    Call EN410_Solar_Factors(wave, gsol, num, astring)
    EN410_Solar = 0
    For i = 1 To num
        EN410_Solar = EN410_Solar + gsol(i) * Spectrum(CInt(wave(i)))
        If Spectrum(CInt(wave(i))) = -1 Then
            EN410_Solar = -1
            Exit For
        End If
    Next i

End Sub

''' <summary>
''' Each table wavelength lies halfway between two 5 nm samples, and the sum averages those two with
''' negatives treated as 0. Example: 282.5 nm averages Spectrum(280) and Spectrum(285).
''' </summary>
Private Sub EN410_UV_Calculation(ByRef Spectrum() As Single, ByRef EN410_UV As Single, ByRef astring As String)
    Dim i, num As Int32
    Dim wp, wm As Single
    Call EN410_UV_Factors(wave, UV, num, astring)
    EN410_UV = 0
    For i = 1 To num
        wp = Spectrum(CInt(wave(i) + 2.5))
        If wp < 0 Then wp = 0
        wm = Spectrum(CInt(wave(i) - 2.5))
        If wm < 0 Then wm = 0
        EN410_UV = EN410_UV + UV(i) * (wp + wm) / 2

    Next i

End Sub

Private Sub EN410_Light_Factors(ByRef wave() As Single, ByRef vis() As Single, ByRef num As Int32, ByRef astring As String)

    ReDim wave(41)
    ReDim vis(41)
    astring = "CEN/DIN67507 Visible"
    num = 40
    Dim i As Int16
    For i = 1 To 41
        ' Adding 0.3 before Int keeps a value landing just below a whole number from rounding
        ' down; this gives 380, 390, ..., 780.
        wave(i) = Int(380 + (i - 1) * 10 + 0.3)
    Next i

    vis(1) = 0
    vis(2) = 0.0005
    vis(3) = 0.003
    vis(4) = 0.0103
    vis(5) = 0.0352
    vis(6) = 0.0948
    vis(7) = 0.2274
    vis(8) = 0.4192
    vis(9) = 0.6663
    vis(10) = 0.985
    vis(11) = 1.5189
    vis(12) = 2.1336
    vis(13) = 3.3491
    vis(14) = 5.1393
    vis(15) = 7.0523
    vis(16) = 8.799
    vis(17) = 9.4427
    vis(18) = 9.8077
    vis(19) = 9.4306
    vis(20) = 8.6891
    vis(21) = 7.8994
    vis(22) = 6.3306
    vis(23) = 5.3542
    vis(24) = 4.2491
    vis(25) = 3.1502
    vis(26) = 2.0812
    vis(27) = 1.381
    vis(28) = 0.807
    vis(29) = 0.4612
    vis(30) = 0.2485
    vis(31) = 0.1255
    vis(32) = 0.0536
    vis(33) = 0.0276
    vis(34) = 0.0146
    vis(35) = 0.0057
    vis(36) = 0.0035
    vis(37) = 0.0021
    vis(38) = 0.0008
    vis(39) = 0.0001
    vis(40) = 0
    vis(41) = 0
End Sub

Private Sub EN410_Solar_Factors(ByRef wave() As Single, ByRef gsol() As Single, ByRef num As Single, ByRef astring As String)

    ReDim gsol(56)
    ReDim wave(56)
    astring = "EN410 AM1 Global Solar"
    num = (40 + 16)

    Dim i As Int32
    ' 56 points: 300 to 800 nm every 20, 850 to 2100 every 50, 2200 to 2500 every 100; each must
    ' match a filled index of Spectrum.
    For i = 1 To 26
        wave(i) = Int(300 + (i - 1) * 20 + 0.3)
    Next i
    For i = 1 To 26
        wave(i + 26) = Int(850 + (i - 1) * 50 + 0.3)
    Next i
    For i = 1 To 4
        wave(i + 52) = Int(2200 + (i - 1) * 100 + 0.3)
    Next i

    gsol(1) = 0.0005
    gsol(2) = 0.0069
    gsol(3) = 0.0122
    gsol(4) = 0.0145
    gsol(5) = 0.0177
    gsol(6) = 0.0235
    gsol(7) = 0.0268
    gsol(8) = 0.0294
    gsol(9) = 0.0343
    gsol(10) = 0.0339
    gsol(11) = 0.0326
    gsol(12) = 0.0318
    gsol(13) = 0.0321
    gsol(14) = 0.0312
    gsol(15) = 0.0294
    gsol(16) = 0.0289
    gsol(17) = 0.0289
    gsol(18) = 0.028
    gsol(19) = 0.0273
    gsol(20) = 0.0246
    gsol(21) = 0.0237
    gsol(22) = 0.022
    gsol(23) = 0.023
    gsol(24) = 0.0199
    gsol(25) = 0.0211
    gsol(26) = 0.033
    gsol(27) = 0.0453
    gsol(28) = 0.0381
    gsol(29) = 0.022
    gsol(30) = 0.0329
    gsol(31) = 0.0306
    gsol(32) = 0.0185
    gsol(33) = 0.0136
    gsol(34) = 0.021
    gsol(35) = 0.0211
    gsol(36) = 0.0166
    gsol(37) = 0.0042
    gsol(38) = 0.001
    gsol(39) = 0.0044
    gsol(40) = 0.0095
    gsol(41) = 0.0123
    gsol(42) = 0.011
    gsol(43) = 0.0106
    gsol(44) = 0.0093
    gsol(45) = 0.0068
    gsol(46) = 0.0024
    gsol(47) = 0.0005
    gsol(48) = 0.0002
    gsol(49) = 0.0012
    gsol(50) = 0.003
    gsol(51) = 0.0037
    gsol(52) = 0.0057
    gsol(53) = 0.0066
    gsol(54) = 0.006
    gsol(55) = 0.0041
    gsol(56) = 0.0006
End Sub

Private Sub EN410_UV_Factors(ByRef wave() As Single, ByRef UV() As Single, ByRef num As Int32, ByRef astring As String)

    ReDim wave(20)
    ReDim UV(20)
    astring = "EN410 UV"
    num = 20
    Dim i As Int16
    For i = 1 To 20
        ' Int(...) + 0.5 yields 282.5, 287.5, ..., 377.5.
        wave(i) = Int(282.5 + (i - 1) * 5 + 0.3) + 0.5
    Next i

        UV(1) = 0
        UV(2) = 0
        UV(3) = 0
        UV(4) = 0.00082
        UV(5) = 0.00461
        UV(6) = 0.01373
        UV(7) = 0.02746
        UV(8) = 0.0412
        UV(9) = 0.05591
        UV(10) = 0.06572
        UV(11) = 0.07062
        UV(12) = 0.07258
        UV(13) = 0.07454
        UV(14) = 0.07601
        UV(15) = 0.077
        UV(16) = 0.07896
        UV(17) = 0.08043
        UV(18) = 0.08337
        UV(19) = 0.08631
        UV(20) = 0.09073
End Sub

''' <summary>
''' Averages the spectrum at 280 + 5(j-1) and the next 5 nm point, weights the average by xUV(j),
''' and sums over 20 intervals.
''' </summary>
Public Sub EN410_UV(ByRef spec() As Single, ByRef EN_UV As Single)
    Dim j As Int16
    Dim xx, xy As Single
    Dim xUV(20) As Single
    prENuv_DATA(xUV)
    xx = 0
    For j = 1 To 20
        xy = (spec((j - 1) * 5 + 280) + spec((j - 1) * 5 + 280 + 5)) / 2
        xx = xx + xy * xUV(j)
    Next j
    EN_UV = xx
    ' Totals between -1 and 0 become 0, while -1 or lower passes through unchanged.
    If EN_UV < 0 And EN_UV > -1 Then EN_UV = 0

End Sub


''' <summary>
''' Fills positions 1 to 20 of the caller's array, which needs an upper bound of at least 20, with
''' the same values EN410_UV_Factors loads.
''' </summary>
Public Sub prENuv_DATA(ByRef UV() As Single)

    ' UV type data
    ' wavelength range is from 282.50 to 380 nm

    UV(1) = 0
    UV(2) = 0
    UV(3) = 0
    UV(4) = 0.00082
    UV(5) = 0.00461
    UV(6) = 0.01373
    UV(7) = 0.02746
    UV(8) = 0.0412
    UV(9) = 0.05591
    UV(10) = 0.06572
    UV(11) = 0.07062
    UV(12) = 0.07258
    UV(13) = 0.07454
    UV(14) = 0.07601
    UV(15) = 0.077
    UV(16) = 0.07896
    UV(17) = 0.08043
    UV(18) = 0.08337
    UV(19) = 0.08631
    UV(20) = 0.09073
End Sub

End Module
