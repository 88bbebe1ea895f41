''' <summary>
''' Holds the non-optical performance results for one product in plain fields behind read/write
''' properties; the class has no logic of its own. Most classifications are stored as a pair: a
''' Short value id and a decoded display string. Callers fill each half separately, so nothing keeps
''' the two in step. Load resistance, sound insulation and resistance to fire are held only as
''' strings. ProductThickness is exposed as a String but stored as a Single, so every get and set
''' converts between the two types.
''' </summary>
Public Class CNonOptical
    ''' <summary>
    ''' The ids are Short, while DBProxy queries take and return Integer. Under default overflow
    ''' checking, assigning a value outside -32768..32767 raises an overflow.
    ''' </summary>
    Private m_process_id As Short
    Private m_product_type_id As Short
    Private m_thickness_id As Short
    Private m_process_type_id As Short

    Private m_reaction_to_fire_value_id As Short
    ''' <summary>
    ''' Each decode string stays Nothing until a caller sets it. DBProxy.Decode supplies "" when the
    ''' value id has no matching row, so Nothing and "" can mean different things to a caller.
    ''' </summary>
    Private m_reaction_to_fire_value_decode As String

    Private m_external_fire_performance_value_id As Short
    Private m_external_fire_performance_value_decode As String

    Private m_bullet_resistance_value_id As Short
    Private m_bullet_resistance_value_decode As String

    Private m_explosion_resistance_value_id As Short
    Private m_explosion_resistance_value_decode As String

    Private m_burglar_resistance_value_id As Short
    Private m_burglar_resistance_value_decode As String

    Private m_pendulum_body_impact_resistance_value_id As Short
    Private m_pendulum_body_impact_resistance_value_decode As String

    ''' <summary>
    ''' The temperature-change differential resistance has a second "inner" id and decode pair,
    ''' stored and exposed separately from the main pair.
    ''' </summary>
    Private m_temperature_change_differential_resistance_value_id As Short
    Private m_temperature_change_differential_resistance_value_decode As String
    Private m_temperature_change_differential_resistance_inner_value_id As Short
    Private m_temperature_change_differential_resistance_inner_value_decode As String

    ''' <summary>
    ''' These three results have no value id, only the text that is shown.
    ''' </summary>
    Private m_load_resistance As String
    Private m_sound_insulation As String
    Private m_resistance_to_fire As String
    ''' <summary>
    ''' Held as a Single, although the matching property takes and returns a String.
    ''' </summary>
    Private m_product_thickness As Single
    ''' <summary>
    ''' Short, although DBProxy takes a product thickness id as Integer.
    ''' </summary>
    Private m_product_thickness_id As Short
    ''' <summary>
    ''' Defaults to False until a caller sets it.
    ''' </summary>
    Private m_is_phonic As Boolean

    Public Property ProcessID() As Short
        Get
            ProcessID = m_process_id
        End Get
        Set(ByVal Value As Short)
            m_process_id = Value
        End Set
    End Property

    Public Property ProcessTypeID() As Short
        Get
            ProcessTypeID = m_process_type_id
        End Get
        Set(ByVal Value As Short)
            m_process_type_id = Value
        End Set
    End Property

    Public Property ProductTypeID() As Short
        Get
            ProductTypeID = m_product_type_id
        End Get
        Set(ByVal Value As Short)
            m_product_type_id = Value
        End Set
    End Property

    Public Property ThicknessID() As Short
        Get
            ThicknessID = m_thickness_id
        End Get
        Set(ByVal Value As Short)
            m_thickness_id = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting the id here does not update ReactionToFireValueDecode; the caller sets both. The
    ''' same holds for every id and decode pair below.
    ''' </summary>
    Public Property ReactionToFireValueID() As Short
        Get
            ReactionToFireValueID = m_reaction_to_fire_value_id
        End Get
        Set(ByVal Value As Short)
            m_reaction_to_fire_value_id = Value
        End Set
    End Property
    Public Property ReactionToFireValueDecode() As String
        Get
            ReactionToFireValueDecode = m_reaction_to_fire_value_decode
        End Get
        Set(ByVal Value As String)
            m_reaction_to_fire_value_decode = Value
        End Set
    End Property

    Public Property ExternalFirePerformanceValueID() As Short
        Get
            ExternalFirePerformanceValueID = m_external_fire_performance_value_id
        End Get
        Set(ByVal Value As Short)
            m_external_fire_performance_value_id = Value
        End Set
    End Property
    Public Property ExternalFirePerformanceValueDecode() As String
        Get
            ExternalFirePerformanceValueDecode = m_external_fire_performance_value_decode
        End Get
        Set(ByVal Value As String)
            m_external_fire_performance_value_decode = Value
        End Set
    End Property

    Public Property BulletResistanceValueID() As Short
        Get
            BulletResistanceValueID = m_bullet_resistance_value_id
        End Get
        Set(ByVal Value As Short)
            m_bullet_resistance_value_id = Value
        End Set
    End Property
    Public Property BulletResistanceValueDecode() As String
        Get
            BulletResistanceValueDecode = m_bullet_resistance_value_decode
        End Get
        Set(ByVal Value As String)
            m_bullet_resistance_value_decode = Value
        End Set
    End Property

    Public Property ExplosionResistanceValueID() As Short
        Get
            ExplosionResistanceValueID = m_explosion_resistance_value_id
        End Get
        Set(ByVal Value As Short)
            m_explosion_resistance_value_id = Value
        End Set
    End Property
    Public Property ExplosionResistanceValueDecode() As String
        Get
            ExplosionResistanceValueDecode = m_explosion_resistance_value_decode
        End Get
        Set(ByVal Value As String)
            m_explosion_resistance_value_decode = Value
        End Set
    End Property

    Public Property BurglarResistanceValueID() As Short
        Get
            BurglarResistanceValueID = m_burglar_resistance_value_id
        End Get
        Set(ByVal Value As Short)
            m_burglar_resistance_value_id = Value
        End Set
    End Property
    Public Property BurglarResistanceValueDecode() As String
        Get
            BurglarResistanceValueDecode = m_burglar_resistance_value_decode
        End Get
        Set(ByVal Value As String)
            m_burglar_resistance_value_decode = Value
        End Set
    End Property

    Public Property PendulumBodyImpactResistanceValueID() As Short
        Get
            PendulumBodyImpactResistanceValueID = m_pendulum_body_impact_resistance_value_id
        End Get
        Set(ByVal Value As Short)
            m_pendulum_body_impact_resistance_value_id = Value
        End Set
    End Property
    Public Property PendulumBodyImpactResistanceValueDecode() As String
        Get
            PendulumBodyImpactResistanceValueDecode = m_pendulum_body_impact_resistance_value_decode
        End Get
        Set(ByVal Value As String)
            m_pendulum_body_impact_resistance_value_decode = Value
        End Set
    End Property

    ''' <summary>
    ''' Not tied to the inner id below; each must be set on its own.
    ''' </summary>
    Public Property TemperatureChangeDifferentialResistanceValueID() As Short
        Get
            TemperatureChangeDifferentialResistanceValueID = m_temperature_change_differential_resistance_value_id
        End Get
        Set(ByVal Value As Short)
            m_temperature_change_differential_resistance_value_id = Value
        End Set
    End Property

    Public Property TemperatureChangeDifferentialResistanceInnerValueID() As Short
        Get
            TemperatureChangeDifferentialResistanceInnerValueID = m_temperature_change_differential_resistance_inner_value_id
        End Get
        Set(ByVal Value As Short)
            m_temperature_change_differential_resistance_inner_value_id = Value
        End Set
    End Property

    Public Property TemperatureChangeDifferentialResistanceValueDecode() As String
        Get
            TemperatureChangeDifferentialResistanceValueDecode = m_temperature_change_differential_resistance_value_decode
        End Get
        Set(ByVal Value As String)
            m_temperature_change_differential_resistance_value_decode = Value
        End Set
    End Property

    Public Property TemperatureChangeDifferentialResistanceInnerValueDecode() As String
        Get
            TemperatureChangeDifferentialResistanceInnerValueDecode = m_temperature_change_differential_resistance_inner_value_decode
        End Get
        Set(ByVal Value As String)
            m_temperature_change_differential_resistance_inner_value_decode = Value
        End Set
    End Property

    Public Property LoadResistance() As String
        Get
            LoadResistance = m_load_resistance
        End Get
        Set(ByVal Value As String)
            m_load_resistance = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter converts the stored Single to text in the current culture. The setter parses the
    ''' text back, so "6.8" stores 6.8 where '.' is the decimal separator, and text that is not a
    ''' number raises an invalid cast.
    ''' </summary>
    Public Property ProductThickness() As String
        Get
            ProductThickness = m_product_thickness
        End Get
        Set(ByVal Value As String)
            m_product_thickness = Value
        End Set
    End Property

    Public Property SoundInsulation() As String
        Get
            SoundInsulation = m_sound_insulation
        End Get
        Set(ByVal Value As String)
            m_sound_insulation = Value
        End Set
    End Property

    Public Property ResistanceToFire() As String
        Get
            ResistanceToFire = m_resistance_to_fire
        End Get
        Set(ByVal Value As String)
            m_resistance_to_fire = Value
        End Set
    End Property

    ''' <summary>
    ''' Kept apart from ThicknessID; the class does not relate the two ids.
    ''' </summary>
    Public Property ProductThicknessID() As Short
        Get
            ProductThicknessID = m_product_thickness_id
        End Get
        Set(ByVal Value As Short)
            m_product_thickness_id = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored only; nothing in the class reads it.
    ''' </summary>
    Public Property IsPhonic() As Boolean
        Get
            IsPhonic = m_is_phonic
        End Get
        Set(ByVal Value As Boolean)
            m_is_phonic = Value
        End Set
    End Property
End Class
