''' <summary>
''' Holds the gas-fill make-up of one gap as four Single fractions plus a product code. Each
''' property reads and writes its own field directly, so no range, sum or null check is applied, and
''' nothing here ties this class to a spacer.
''' </summary>
Friend Class CGas
    Private m_argon As Single
    Private m_krypton As Single
    Private m_sf As Single
    Private m_xenon As Single
    Private m_product_code As String

    ''' <summary>
    ''' Percentage of argon in the gas fill, read and written like the other three fractions with no
    ''' check.
    ''' </summary>
    Property Argon() As Single
        Get
            Argon = m_argon
        End Get
        Set(ByVal Value As Single)
            m_argon = Value
        End Set
    End Property

    '% krypton in gas fill Read/Write
    Property Krypton() As Single
        Get
            Krypton = m_krypton
        End Get
        Set(ByVal Value As Single)
            m_krypton = Value
        End Set
    End Property

    '% SF in gas fill Read/Write

    Property SF() As Single
        Get
            SF = m_sf
        End Get
        Set(ByVal Value As Single)
            m_sf = Value
        End Set
    End Property

    '% Xenon in gas fill Read/Write

    Property Xenon() As Single
        Get
            Xenon = m_xenon
        End Get
        Set(ByVal Value As Single)
            m_xenon = Value
        End Set
    End Property

    Property ProductCode() As String
        Get
            ProductCode = m_product_code
        End Get
        Set(ByVal Value As String)
            m_product_code = Value
        End Set
    End Property
End Class
