' Models a multi-pane insulating glass unit and computes its thermal and optical values. Callers
' append panes with AddGlass and gas gaps with AddSpacer, in order, into parallel 1-based arrays;
' CalculationStandard picks the U-value method and Validate checks the counts. Calculate then runs
' the absorption, U-value and secondary heat calculations in a fixed order, copies row 0 of the
' spectra, and derives light, solar, UV and colour-rendering values that the read-only properties
' return. Nothing resets the counts, so one object describes one unit.
Imports System.Data.SqlServerCe

<System.Runtime.InteropServices.ProgId("CIGU_NET.CIGU")> Public Class CIGU

    ''' <summary>
    ''' Validate caps the unit at four panes, and Calculate's local arrays are sized for that; the
    ''' input arrays below are sized MAX_GLAZINGS*2, indices 0 to 8, so AddGlass only throws on a
    ''' ninth pane.
    ''' </summary>
    Private Const MAX_GLAZINGS As Short = 4
  
    Private m_calculation_standard As String
     
    Private m_error_message As String

    Private m_num_glazings As Short
    Private m_num_spacers As Short

    'Glass Input
    Private m_glass_id(MAX_GLAZINGS * 2) As Short
    ''' <summary>
    ''' Per-pane inputs, filled from index 1 by AddGlass, where index i is the i-th pane; in the
    ''' spectral rows the column k is used directly as the grid index, 0 to 2500.
    ''' </summary>
    Private m_glass_signature(MAX_GLAZINGS * 2) As String
    Private m_glass_thickness(MAX_GLAZINGS * 2) As Single
    Private m_glass_product_code(MAX_GLAZINGS * 2) As String
    Private m_glass_resistivity(MAX_GLAZINGS * 2) As Single
    Private m_em1(MAX_GLAZINGS * 2) As Single
    Private m_em2(MAX_GLAZINGS * 2) As Single
    Private m_trans(MAX_GLAZINGS * 2, 2500) As Single
    Private m_reflex1(MAX_GLAZINGS * 2, 2500) As Single
    Private m_reflex2(MAX_GLAZINGS * 2, 2500) As Single

    'Spacer Input
    Private m_gas_id(MAX_GLAZINGS * 2 - 1) As Short
    ''' <summary>
    ''' Per-gap inputs from AddSpacer, also from index 1; gap i sits between pane i and pane i+1, as
    ''' signature and ProductCode lay them out.
    ''' </summary>
    Private m_spacer_thickness(MAX_GLAZINGS * 2 - 1) As Single
    Private m_spacer_product_code(MAX_GLAZINGS * 2 - 1) As String
    Private m_argon(MAX_GLAZINGS * 2 - 1) As Single
    Private m_krypton(MAX_GLAZINGS * 2 - 1) As Single
    Private m_sf(MAX_GLAZINGS * 2 - 1) As Single
    Private m_xenon(MAX_GLAZINGS * 2 - 1) As Single
    Private m_is_secondary(MAX_GLAZINGS * 2 - 1) As Boolean

    'Results from IGU data
    Private m_TE As Single
    Private m_g As Single
    Private m_U As Single
    Private m_UV As Single
    Private m_UVA As Single
    Private m_UVB As Single
    Private m_LT As Single
    Private m_LR1 As Single
    Private m_LR2 As Single
    Private m_R1E As Single
    Private m_R2E As Single
    Private m_A1 As Single
    Private m_A2 As Single
    Private m_TEHT As Single
    Private m_CRI As Single   'Ra
    Private m_Ri(MAX_GLAZINGS * 2) As Single

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Appends one pane. Without trans1 only id and signature are kept: the pane still counts, but
    ''' its thickness, emissivities and spectra stay as they were, zero on a new object. reflex11
    ''' and reflex12 are read over trans1's bounds, so they must cover at least that range.
    ''' </summary>
    Public Sub AddGlass(ByRef id As Short, ByRef Thickness As Single, Optional ByRef signature As String = "", Optional ByRef Resistivity As Single = 0, Optional ByRef Emissivity1 As Single = 0, Optional ByRef Emissivity2 As Single = 0, Optional ByRef trans1() As Single = Nothing, Optional ByRef reflex11() As Single = Nothing, Optional ByRef reflex12() As Single = Nothing, Optional ByRef product_code As String = "")
        Dim k As Short

        m_num_glazings = m_num_glazings + 1
        m_glass_id(m_num_glazings) = id
        m_glass_signature(m_num_glazings) = signature
        If IsNothing(trans1) = True Then Exit Sub

        m_glass_thickness(m_num_glazings) = Thickness
        m_glass_product_code(m_num_glazings) = product_code
        m_glass_resistivity(m_num_glazings) = Resistivity
        m_em1(m_num_glazings) = Emissivity1
        m_em2(m_num_glazings) = Emissivity2

        ' Copies every fifth index from trans1's lower bound; bounds 0 to 2500 copy 0, 5, ...,
        ' 2500 (501 points) and leave the columns between at 0. Calculate reads 280 to 2500 in
        ' steps of 5, so that grid only lines up when the lower bound is a multiple of 5.
        For k = LBound(trans1) To UBound(trans1) Step 5
            m_trans(m_num_glazings, k) = trans1(k)
            m_reflex1(m_num_glazings, k) = reflex11(k)
            m_reflex2(m_num_glazings, k) = reflex12(k)
        Next
    End Sub

    ''' <summary>
    ''' Appends one gap with no count check; the arrays end at index 7, so an eighth call throws.
    ''' The interleaving with AddGlass is not checked, only the counts are.
    ''' </summary>
    Public Sub AddSpacer(ByRef id As Short, ByRef Thickness As Single, Optional ByRef Argon As Single = 0, Optional ByRef Krypton As Single = 0, Optional ByRef SF As Single = 0, Optional ByRef Xenon As Single = 0, Optional ByRef product_code As String = "", Optional ByRef is_secondary As Boolean = False)
        m_num_spacers = m_num_spacers + 1
        m_gas_id(m_num_spacers) = id
        m_spacer_thickness(m_num_spacers) = Thickness
        m_spacer_product_code(m_num_spacers) = product_code
        m_argon(m_num_spacers) = Argon
        m_krypton(m_num_spacers) = Krypton
        m_sf(m_num_spacers) = SF
        m_xenon(m_num_spacers) = Xenon
        m_is_secondary(m_num_spacers) = is_secondary
    End Sub

    ''' <summary>
    ''' Returns False without setting ErrorMessage unless there is exactly one more pane than gaps.
    ''' It does not check MAX_GLAZINGS, which Validate does, although its local arrays are sized for
    ''' that maximum. On success it returns True after the calls below refresh the results.
    ''' </summary>
    Public Function Calculate() As Boolean
        Dim k As Short
        Dim reflex11(2500) As Single
        Dim reflex12(2500) As Single
        Dim abss(MAX_GLAZINGS, 2600) As Single
        Dim hs(MAX_GLAZINGS - 1) As Single
        Dim he, hi As Single
        Dim ae(MAX_GLAZINGS) As Single
        Dim qi As Single
        Dim gap_cond(MAX_GLAZINGS) As Single
        Dim trans1(2500) As Single

        If (m_num_glazings - m_num_spacers) <> 1 Then Exit Function 'Number of glazings and number of spacers do not agree

        ' abss, he, hi and gap_cond are set nowhere else here, so Calculate_qi must follow the two
        ' calls before it.
        SolarOptics.CalcAbs(m_trans, m_reflex1, m_reflex2, abss, m_num_glazings)
        UValueCalculation.Uvalue1_Calculate_U_Value(m_calculation_standard, 0, m_num_glazings, m_glass_thickness, m_glass_resistivity, m_argon, m_krypton, m_sf, m_xenon, m_spacer_thickness, m_em1, m_em2, m_U, hs, he, hi, gap_cond)
        SolarOptics.Calculate_qi(m_trans, m_reflex1, m_reflex2, abss, gap_cond, he, hi, m_num_glazings, qi, ae)

        ' AddGlass writes rows from 1 up and never row 0, so whatever row 0 holds when this loop
        ' runs is what reaches EN410_Values, EN410_UV and Calc_Ra.
        For k = 280 To 2500 Step 5
            trans1(k) = m_trans(0, k)
            reflex11(k) = m_reflex1(0, k)
            reflex12(k) = m_reflex2(0, k)
        Next
        ' Cleared before EN410_Values so light values from an earlier Calculate are not carried
        ' into this call's arguments.
        m_LT = 0
        m_LR1 = 0
        m_LR2 = 0
        ' Only the first pane's side-1 emissivity is passed on here.
        SolarOptics.EN410_Values(trans1, reflex11, reflex12, m_UV, m_UVA, m_UVB, m_LT, m_LR1, m_LR2, m_TE, m_R1E, m_R2E, m_A1, m_A2, m_TEHT, m_CRI, m_em1(1))
        ' g is direct solar transmittance plus the secondary internal heat transfer factor qi, in
        ' the EN 410 manner; TE 0.60 with qi 0.05 gives 0.65. This replaces whatever m_TEHT held
        ' after EN410_Values.
        m_TEHT = m_TE + qi
        ' m_UV is passed again here, so a value this call sets replaces the one from EN410_Values.
        SolarOptics.EN410_UV(trans1, m_UV)
        Call ColourRendering.Calc_Ra(trans1, m_CRI, m_Ri)
        Calculate = True

    End Function

    ReadOnly Property TE() As Single
        Get
            Return m_TE
        End Get
    End Property

    ''' <summary>
    ''' g and TSHT both return m_TEHT, the sum set in Calculate.
    ''' </summary>
    ReadOnly Property g() As Single
        Get
            Return m_TEHT
        End Get
    End Property

    ReadOnly Property u() As Single
        Get
            Return m_U
        End Get
    End Property

    ReadOnly Property UV() As Single
        Get
            Return m_UV
        End Get
    End Property

    ReadOnly Property UVA() As Single
        Get
            Return m_UVA
        End Get
    End Property

    ReadOnly Property UVB() As Single
        Get
            Return m_UVB
        End Get
    End Property

    ReadOnly Property LT() As Single
        Get
            Return m_LT
        End Get
    End Property

    ReadOnly Property LR1() As Single
        Get
            Return m_LR1
        End Get
    End Property

    ReadOnly Property LR2() As Single
        Get
            Return m_LR2
        End Get
    End Property

    ReadOnly Property R1E() As Single
        Get
            Return m_R1E
        End Get
    End Property

    ReadOnly Property R2E() As Single
        Get
            Return m_R2E
        End Get
    End Property

    ReadOnly Property A1() As Single
        Get
            Return m_A1
        End Get
    End Property

    ReadOnly Property A2() As Single
        Get
            Return m_A2
        End Get
    End Property

    ReadOnly Property TSHT() As Single
        Get
            Return m_TEHT
        End Get
    End Property

    ReadOnly Property CRI() As Single
        Get
            Return m_CRI
        End Get
    End Property

    ReadOnly Property NumberOfSpacers() As Short
        Get
            Return m_num_spacers
        End Get
    End Property

    ReadOnly Property NumberOfGlazings() As Short
        Get
            Return m_num_glazings
        End Get
    End Property

    ''' <summary>
    ''' Catalogue panes (id above 0) appear as "pt" plus id, others as their signature in brackets,
    ''' and each gap adds its gas id and thickness after its pane. Panes 12 and 7 with gas 3 at 16
    ''' give "pt12,ga3,ca16,pt7" once the trailing comma is trimmed.
    ''' </summary>
    ReadOnly Property signature() As String
        Get
            Dim i As Short
            Dim Value As String

            For i = 1 To NumberOfGlazings
                If m_glass_id(i) > 0 Then
                    Value += "pt" & CStr(m_glass_id(i)) & ","
                Else
                    Value += "(" & m_glass_signature(i) & "),"
                End If
                If i <= NumberOfSpacers Then
                    Value += "ga" & CStr(m_gas_id(i)) & ","
                    Value += "ca" & CStr(m_spacer_thickness(i)) & ","
                End If

            Next
            If Right(Value, 1) = "," Then Value = Left(Value, Len(Value) - 1)
            Return Value
        End Get
    End Property

    ''' <summary>
    ''' Pane codes are joined by the gap code wrapped in "-" for a primary gap or "+" for a
    ''' secondary one; codes A and B with primary gap S give "A-S-B", with a secondary gap "A+S+B".
    ''' </summary>
    ReadOnly Property ProductCode() As String
        Get
            Dim i As Short
            Dim Value As String
            Dim separator As String

            For i = 1 To NumberOfGlazings
                If m_glass_id(i) > 0 Then
                    Value += m_glass_product_code(i)
                Else
                    Value += "(" & m_glass_product_code(i) & ")"
                End If
                If i <= NumberOfSpacers Then
                    If m_is_secondary(i) Then
                        separator = "+"
                    Else
                        separator = "-"
                    End If
                    Value += separator & m_spacer_product_code(i) & separator
                End If
            Next
            ' Only a trailing "-" is trimmed, so a final code ending in "+" keeps it.
            If Right(Value, 1) = "-" Then Value = Left(Value, Len(Value) - 1)
            Return Value
        End Get
    End Property

    ''' <summary>
    ''' Default property, so cigu(i) returns pane i's id; indices are 1-based, index 0 returns 0 and
    ''' an index above 8 throws.
    ''' </summary>
    Default ReadOnly Property GlassID(ByVal i As Short) As Short
        Get
            Return m_glass_id(i)
        End Get
    End Property

    ReadOnly Property ErrorMessage() As String
        Get
            Return m_error_message
        End Get
    End Property

    ''' <summary>
    ''' Passed unchanged as the first argument of the U-value calculation in Calculate, and is
    ''' Nothing if never set.
    ''' </summary>
    WriteOnly Property CalculationStandard() As String
        Set(Value As String)

            m_calculation_standard = Value
        End Set
    End Property

    ''' <summary>
    ''' Checks in order and stops at the first failure, returning False with its message: 3 panes
    ''' and 1 gap gives "WRONG NUMBER GLAZINGS/SPACERS: 3 glazing(s) and 1 spacer(s)", while 5 panes
    ''' with 4 gaps gives "TOO MANY GLAZINGS". On success the message is cleared.
    ''' </summary>
    Public Function Validate() As Boolean
        If m_num_spacers <> m_num_glazings - 1 Then
            m_error_message = "WRONG NUMBER GLAZINGS/SPACERS: " & m_num_glazings & " glazing(s) and " & m_num_spacers & " spacer(s)"
        ElseIf m_num_glazings > MAX_GLAZINGS Then
            m_error_message = "TOO MANY GLAZINGS"
        ElseIf m_num_spacers > MAX_GLAZINGS - 1 Then
            m_error_message = "TOO MANY SPACERS"
        Else
            m_error_message = ""
            Return True
        End If
    End Function

End Class
