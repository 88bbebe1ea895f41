''' <summary>
''' Stores an interlayer's internal transmittance in an array indexed by wavelength from 0 to 2500;
''' values are filled through Add and read back as a copy.
''' </summary>
Friend Class CSpectralDataInterlayer
    Private m_transmittance(2500) As Single

    Public Sub Add(ByRef Wavelength As Short, ByRef Transmittance As Single)
        m_transmittance(Wavelength) = Transmittance
    End Sub

    Public ReadOnly Property Transmittance() As Single()
        Get
            Transmittance = CType(m_transmittance.Clone(), Single())
        End Get
    End Property

End Class
