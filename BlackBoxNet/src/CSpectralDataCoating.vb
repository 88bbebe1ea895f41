''' <summary>
''' Holds one coating's spectral curves as three Single arrays indexed directly by wavelength,
''' together with scalar data such as thickness, resistivity, emissivities, coating ids and
''' signature. Data arrives one wavelength at a time through Add, or in bulk by copying from a
''' CLaminate in GetValuesFromLaminate. The array getters return copies, so callers cannot change
''' the stored curves through them. The loaded flags and the flip flag are plain properties: callers
''' set and read them, and no method in the class uses them.
''' </summary>
Friend Class CSpectralDataCoating
    Private m_emissivity_loaded As Boolean
    Private m_spectral_data_loaded As Boolean

    ''' <summary>
    ''' Indexes run from 0 to 2500, giving 2501 elements. Any wavelength that is never written stays
    ''' 0.
    ''' </summary>
    Private m_Transmission(2500) As Single
    Private m_reflection_side_1(2500) As Single
    Private m_reflection_side_2(2500) As Single
    ''' <summary>
    ''' Stored only; no method in the class swaps the side 1 and side 2 arrays.
    ''' </summary>
    Private m_flip_spectral_data As Boolean

    Private m_thickness As Single
    Private m_resistivity As Single

    Private m_emissivity1 As Single
    Private m_emissivity2 As Single

    Private m_side_1_coating_id As Short
    Private m_side_2_coating_id As Short

    Private m_signature As String

    ''' <summary>
    ''' Overwrites the three curves at one wavelength index. A wavelength outside 0..2500 raises an
    ''' index-out-of-range error. The ByRef arguments are only read, never changed.
    ''' </summary>
    Public Sub Add(ByRef Wavelength As Short, ByRef Transmission As Single, ByRef reflection_side_1 As Single, ByRef reflection_side_2 As Single)
        m_Transmission(Wavelength) = Transmission
        m_reflection_side_1(Wavelength) = reflection_side_1
        m_reflection_side_2(Wavelength) = reflection_side_2
    End Sub

    ''' <summary>
    ''' Each call clones the whole 2501-element array, so changing the result leaves this object's
    ''' data unchanged.
    ''' </summary>
    Public ReadOnly Property Transmission() As Single()
        Get
            Transmission = CType(m_Transmission.Clone(), Single())
        End Get
    End Property

    Public ReadOnly Property ReflectionSide1() As Single()
        Get
            ReflectionSide1 = CType(m_reflection_side_1.Clone(), Single())
        End Get
    End Property

    Public ReadOnly Property ReflectionSide2() As Single()
        Get
            ReflectionSide2 = CType(m_reflection_side_2.Clone, Single())
        End Get
    End Property

    Public Property Thickness() As Single
        Get
            Thickness = m_thickness
        End Get
        Set(ByVal Value As Single)
            m_thickness = Value
        End Set
    End Property

    Public Property Resistivity() As Single
        Get
            Resistivity = m_resistivity
        End Get
        Set(ByVal Value As Single)
            m_resistivity = Value
        End Set
    End Property

    Public Property signature() As String
        Get
            signature = m_signature
        End Get
        Set(ByVal Value As String)
            m_signature = Value
        End Set
    End Property

    ' same for Emissivity
    Public Property Emissivity1() As Single
        Get
            Emissivity1 = m_emissivity1
        End Get
        Set(ByVal Value As Single)
            m_emissivity1 = Value
        End Set
    End Property

    Public Property Emissivity2() As Single
        Get
            Emissivity2 = m_emissivity2
        End Get
        Set(ByVal Value As Single)
            m_emissivity2 = Value
        End Set
    End Property

    Public Property Side1CoatingId() As Short
        Get
            Side1CoatingId = m_side_1_coating_id
        End Get
        Set(ByVal Value As Short)
            m_side_1_coating_id = Value
        End Set
    End Property

    Public Property Side2CoatingId() As Short
        Get
            Side2CoatingId = m_side_2_coating_id
        End Get
        Set(ByVal Value As Short)
            m_side_2_coating_id = Value
        End Set
    End Property

    Public Property FlipSpectralData() As Boolean
        Get
            FlipSpectralData = m_flip_spectral_data
        End Get
        Set(ByVal Value As Boolean)
            m_flip_spectral_data = Value
        End Set
    End Property

    Public Property EmissivityLoaded() As Boolean
        Get
            EmissivityLoaded = m_emissivity_loaded
        End Get
        Set(ByVal Value As Boolean)
            m_emissivity_loaded = Value
        End Set
    End Property

    Public Property SpectralDataLoaded() As Boolean
        Get
            SpectralDataLoaded = m_spectral_data_loaded
        End Get
        Set(ByVal Value As Boolean)
            m_spectral_data_loaded = Value
        End Set
    End Property

    ''' <summary>
    ''' Replaces thickness, emissivities and resistivity with the laminate's values. It does not
    ''' touch the signature, coating ids, flip flag or loaded flags.
    ''' </summary>
    Public Sub GetValuesFromLaminate(ByRef laminate As CLaminate)
        Dim i As Short

        With laminate
            m_thickness = .Thickness
            m_emissivity1 = .Emissivity1
            m_emissivity2 = .Emissivity2
            m_resistivity = .resistivity

            ' Copies only every fifth index from 250 to 2500, which is (2500-250)/5+1 = 451
            ' points. All other indices keep their earlier values, so data from an earlier Add can
            ' remain between the sampled points.
            For i = 250 To 2500 Step 5
                Me.m_Transmission(i) = .trans1(i)
                Me.m_reflection_side_1(i) = .reflex11(i)
                Me.m_reflection_side_2(i) = .reflex12(i)
            Next
        End With
    End Sub

End Class
