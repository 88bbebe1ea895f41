''' <summary>
''' Pairs a string key and id with one number. Value is declared Double but kept in a Single field,
''' so a Double that is set is read back at Single precision.
''' </summary>
Friend Class CItem
    Private m_key As String
    Private m_id As String
    Private m_value As Single

    Property key() As String
        Get
            key = m_key
        End Get
        Set(ByVal Value As String)
            m_key = Value
        End Set
    End Property

    Property id() As String
        Get
            id = m_id
        End Get
        Set(ByVal Value As String)
            m_id = Value
        End Set
    End Property

    Property Value() As Double
        Get
            Value = m_value
        End Get
        Set(ByVal Value As Double)
            m_value = Value
        End Set
    End Property

End Class
