' Builds one laminated pane from up to three glass plies, the interlayers between them and
' optional coatings on its two sides, and computes its combined spectra. The Add methods copy each
' spectrum into fields at every fifth index and append any overflow to ErrorMessage until Validate
' clears it. Calculate checks that there is one more ply than interlayers and hands everything to
' LaminateOptics.CalcTR1R2, which fills the thickness, resistivity, transmission and two
' reflection spectra. The properties return those results and the side emissivities in the shape
' CIGU.AddGlass takes, plus a Signature string and the coating ids given with the plies.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

<System.Runtime.InteropServices.ProgId("CLaminate_NET.CLaminate")> Public Class CLaminate

    ''' <summary>
    ''' Returned by Emissivity1 or Emissivity2 when no coating was added to that side.
    ''' </summary>
    Const DEFAULT_EMISSIVITY As Double = 0.837
    Const MAX_GLAZINGS As Short = 3   'Maximum number of glazings in Laminate
    Const standard As String = "EN673"
    Dim m_num_glazings As Short
    Dim m_num_interlayers As Short
    Dim m_num_coatings1 As Short
    Dim m_num_coatings2 As Short

    ''' <summary>
    ''' Ply data from index 1; m_glass_ts rows are ply spectra indexed like CIGU's, with every fifth
    ''' column filled.
    ''' </summary>
    Dim m_glass_id(MAX_GLAZINGS) As Short
    Dim m_glass_thicknesses(MAX_GLAZINGS) As Single
    Dim m_glass_ts(MAX_GLAZINGS, 2500) As Single

    Dim m_interlayer_id(MAX_GLAZINGS) As Short
    Dim m_interlayer_thicknesses(MAX_GLAZINGS - 1) As Single
    Dim m_interlayer_ts(MAX_GLAZINGS - 1, 2500) As Single

    ''' <summary>
    ''' Only indices 1 and 2 are used, set True by AddCoating1 and AddCoating2; CalcTR1R2 receives
    ''' the whole array.
    ''' </summary>
    Dim m_coated_side(MAX_GLAZINGS - 1) As Boolean

    Dim m_coating1_id As Short
    Dim m_coating1_ts(2500) As Single
    Dim m_coating1_r1s(2500) As Single
    Dim m_coating1_r2s(2500) As Single

    Dim m_coating2_id As Short
    Dim m_coating2_ts(2500) As Single
    Dim m_coating2_r1s(2500) As Single
    Dim m_coating2_r2s(2500) As Single

    Dim m_thickness As Single
    Dim m_trans1(2500) As Single
    Dim m_reflex11(2500) As Single
    Dim m_reflex12(2500) As Single

    Dim m_emissivity1 As Single
    Dim m_emissivity2 As Single
    Dim m_resistivity As Single
    Dim m_side_1_coating_id As Short
    Dim m_side_2_coating_id As Short

    Dim m_error_message As String

    ''' <summary>
    ''' Adds a ply unless three are already held, in which case a line is appended to ErrorMessage
    ''' and the ply is dropped. The side-1 coating id comes from the first ply only and the side-2
    ''' id from each later ply, so the last one wins: side-2 ids 0, 5, 9 leave Coating2 at 9, and a
    ''' single ply leaves it at 0.
    ''' </summary>
    Public Sub AddGlass(ByRef id As Short, ByRef Thickness As Single, ByRef trans1() As Single, ByRef side_1_coating_id As Short, ByRef side_2_coating_id As Short)
        Dim k As Short
        If m_num_glazings < MAX_GLAZINGS Then
            m_num_glazings += 1
            m_glass_id(m_num_glazings) = id
            m_glass_thicknesses(m_num_glazings) = Thickness
            ' Every fifth index from trans1's lower bound, as in the other copy loops.
            For k = LBound(trans1) To UBound(trans1) Step 5
                m_glass_ts(m_num_glazings, k) = trans1(k)
            Next
            If m_num_glazings = 1 Then
                m_side_1_coating_id = side_1_coating_id
            Else
                m_side_2_coating_id = side_2_coating_id
            End If
        Else
            m_error_message &= "Too many glazings in laminate" & vbCrLf
        End If
    End Sub

    ''' <summary>
    ''' Allows at most two interlayers; a third call only adds a line to ErrorMessage. Interlayer i
    ''' follows ply i, as Signature shows.
    ''' </summary>
    Public Sub AddInterlayer(ByRef id As Short, ByRef Thickness As Single, ByRef trans1() As Single)
        Dim k As Short

        If m_num_interlayers < MAX_GLAZINGS - 1 Then
            m_num_interlayers += 1
            m_interlayer_id(m_num_interlayers) = id
            m_interlayer_thicknesses(m_num_interlayers) = Thickness
            For k = LBound(trans1) To UBound(trans1) Step 5
                m_interlayer_ts(m_num_interlayers, k) = trans1(k)
            Next
        Else
            m_error_message &= "Too many interlayers in laminate" & vbCrLf
        End If
    End Sub

    ''' <summary>
    ''' Repeated calls replace the id and spectra but keep the emissivity from the first call,
    ''' because only that call sets m_emissivity1. reflex11 and reflex12 are copied over trans1's
    ''' bounds, so they must be at least as long.
    ''' </summary>
    Public Sub AddCoating1(ByRef id As Short, ByRef Emissivity1 As Single, ByRef trans1() As Single, ByRef reflex11() As Single, ByRef reflex12() As Single)
        m_coating1_id = id
        m_coated_side(1) = True
        m_num_coatings1 = m_num_coatings1 + 1

        If m_num_coatings1 = 1 Then m_emissivity1 = Emissivity1
        Dim k As Short
        For k = LBound(trans1) To UBound(trans1) Step 5
            m_coating1_ts(k) = trans1(k)
        Next
        For k = LBound(trans1) To UBound(trans1) Step 5
            m_coating1_r1s(k) = reflex11(k)
        Next
        For k = LBound(trans1) To UBound(trans1) Step 5
            m_coating1_r2s(k) = reflex12(k)
        Next

    End Sub

    ''' <summary>
    ''' Unlike AddCoating1, every call here overwrites the emissivity as well, so the latest call
    ''' wins.
    ''' </summary>
    Public Sub AddCoating2(ByRef id As Short, ByRef Emissivity2 As Single, ByRef trans1() As Single, ByRef reflex11() As Single, ByRef reflex12() As Single)
        Dim k As Short

        m_coating2_id = id
        m_coated_side(2) = True
        m_num_coatings2 = m_num_coatings2 + 1
        m_emissivity2 = Emissivity2
        For k = LBound(trans1) To UBound(trans1) Step 5
            m_coating2_ts(k) = trans1(k)
        Next
        For k = LBound(trans1) To UBound(trans1) Step 5
            m_coating2_r1s(k) = reflex11(k)
        Next
        For k = LBound(trans1) To UBound(trans1) Step 5
            m_coating2_r2s(k) = reflex12(k)
        Next

    End Sub

    ''' <summary>
    ''' Returns False, leaving every output field as it was, unless there is exactly one fewer
    ''' interlayer than plies. A side with no AddCoating call keeps its coating arrays at their
    ''' initial zeros and its m_coated_side entry False, and both go to CalcTR1R2 as they are.
    ''' </summary>
    Public Function Calculate() As Boolean
        Dim k As Short
        Dim totalThickness As Single
        Dim totalThicknessInterlayer As Single
        Dim ratio(MAX_GLAZINGS) As Single
        Dim ratioInterlayer(MAX_GLAZINGS - 1) As Single

        If m_num_glazings - m_num_interlayers <> 1 Then Exit Function

        totalThickness = 0
        totalThicknessInterlayer = 0
        For k = 1 To m_num_glazings
            ' Each ratio comes to 1 for a nonzero thickness; a zero thickness gives NaN, because
            ' Single division 0/0 does not throw.
            ratio(k) = m_glass_thicknesses(k) / m_glass_thicknesses(k) 'Dummy
            totalThickness = totalThickness + m_glass_thicknesses(k)
        Next
        For k = 1 To m_num_interlayers
            ' Each interlayer ratio equals its thickness, so 0.76 stays 0.76.
            ratioInterlayer(k) = m_interlayer_thicknesses(k) / 1  'Dummy
            totalThicknessInterlayer = totalThicknessInterlayer + m_interlayer_thicknesses(k)
        Next

        ' Thickness, resistivity, trans1, reflex11 and reflex12 read the fields passed here, which
        ' hold zeros until a Calculate gets this far.
        LaminateOptics.CalcTR1R2(m_glass_ts, m_interlayer_ts, ratio, ratioInterlayer, m_glass_thicknesses, m_interlayer_thicknesses,
        m_num_glazings, m_num_interlayers, m_coating1_ts, m_coating2_ts,
        m_coating1_r1s, m_coating1_r2s, m_coating2_r1s, m_coating2_r2s, m_coated_side, m_trans1,
         m_reflex11, m_reflex12, m_thickness, m_resistivity)

        Calculate = True
    End Function

    ReadOnly Property Thickness() As Single
        Get
            Return m_thickness
        End Get
    End Property

    ReadOnly Property resistivity() As Single
        Get
            Return m_resistivity
        End Get
    End Property

    ''' <summary>
    ''' Returns 0.837 until AddCoating1 has run at least once, then the emissivity from its first
    ''' call.
    ''' </summary>
    ReadOnly Property Emissivity1() As Single
        Get
            If m_num_coatings1 = 0 Then
                Return DEFAULT_EMISSIVITY
            Else
                Return m_emissivity1
            End If
        End Get
    End Property

    ReadOnly Property Emissivity2() As Single
        Get
            If m_num_coatings2 = 0 Then
                Return DEFAULT_EMISSIVITY
            Else
                Return m_emissivity2
            End If
        End Get
    End Property

    ''' <summary>
    ''' Each read returns a new copy made by CopyArray, so changing the returned array leaves the
    ''' stored spectrum unchanged.
    ''' </summary>
    ReadOnly Property trans1() As Single()
        Get
            Return VB6.CopyArray(m_trans1)
        End Get
    End Property

    ReadOnly Property reflex11() As Single()
        Get
            Return VB6.CopyArray(m_reflex11)
        End Get
    End Property

    ReadOnly Property reflex12() As Single()
        Get
            Return VB6.CopyArray(m_reflex12)
        End Get
    End Property

    ''' <summary>
    ''' Coating ids appear only when above 0. Coating1 4, plies 10 and 11, interlayer 2 at 0.76 and
    ''' no coating2 give "ct4,pt10,in2,it0.76,pt11"; CStr formats the thickness in the current
    ''' culture, so the decimal separator can vary.
    ''' </summary>
    ReadOnly Property Signature() As String
        Get
            Dim value As String
            Dim i As Short
            If m_coating1_id > 0 Then value = value & "ct" & CStr(m_coating1_id) & ","

            For i = 1 To m_num_glazings
                value = value & "pt" & CStr(m_glass_id(i)) & ","
                If i <= m_num_interlayers Then
                    value = value & "in" & CStr(m_interlayer_id(i)) & ","
                    value = value & "it" & CStr(m_interlayer_thicknesses(i)) & ","
                End If
            Next

            If m_coating2_id > 0 Then value = value & "ct" & CStr(m_coating2_id) & ","
            If Right(value, 1) = "," Then value = Left(value, Len(value) - 1)
            Return value
        End Get
    End Property

    ReadOnly Property ErrorMessage() As String
        Get
            Return m_error_message
        End Get
    End Property

    ''' <summary>
    ''' Returns the side-1 id given with the first ply to AddGlass, not the id passed to
    ''' AddCoating1.
    ''' </summary>
    ReadOnly Property Coating1() As Short
        Get
            Return m_side_1_coating_id
        End Get
    End Property

    ReadOnly Property Coating2() As Short
        Get
            Return m_side_2_coating_id
        End Get
    End Property

    ''' <summary>
    ''' Clears ErrorMessage first, so overflow lines from AddGlass or AddInterlayer are dropped
    ''' here. A count mismatch such as 2 plies and 2 interlayers returns False with "WRONG NUMBER
    ''' GLAZINGS/INTERLAYERS: 2 glazings and 2 interlayers".
    ''' </summary>
    Public Function Validate() As Boolean
        Validate = True
        m_error_message = ""

        If m_num_interlayers <> m_num_glazings - 1 Then
            Validate = False
            m_error_message = "WRONG NUMBER GLAZINGS/INTERLAYERS: " & m_num_glazings & " glazings and " _
             & m_num_interlayers & " interlayers"
        ElseIf m_num_glazings > MAX_GLAZINGS Then
            m_error_message = "TOO MANY GLAZINGS: " & CStr(m_num_glazings) & " glazings"
        ElseIf m_num_interlayers > MAX_GLAZINGS - 1 Then
            m_error_message = "TOO MANY INTERLAYERS: " & CStr(m_num_interlayers) & " interlayers"
        End If
    End Function

End Class
