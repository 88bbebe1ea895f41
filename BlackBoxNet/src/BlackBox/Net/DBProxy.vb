' Wraps SQL Server Compact queries that read product, coating, spectral and lookup data. Every
' query method ends in Execute, which fills a new DataSet through a data adapter and turns a
' SqlCeException into an Exception whose message lists the command text and each parameter value.
' Most readers put the integer argument straight into the SQL text by replacing a placeholder
' name, while the spectral readers bind a real parameter. The laminate, sound and interlayer
' lookups do not run anything: they return a command whose parameters are preset to 0 or False,
' and the caller sets them by name and executes it.
Imports System.Data.SqlServerCe

Namespace BlackBox.Net

Friend Class DBProxy
    ''' <summary>
    ''' Returns a fresh DataSet filled from the command; a SELECT that matches nothing still yields
    ''' a table with zero rows, which Decode relies on. Only SqlCeException is wrapped; any other
    ''' exception passes through unchanged.
    ''' </summary>
    Public Shared Function Execute(ByVal command As SqlCeCommand) As DataSet
        Dim localDataSet As New DataSet
        Dim cadap As New SqlCeDataAdapter(command)

        Try
            cadap.Fill(localDataSet)
        Catch ex As SqlCeException
            ' The message starts with a line break, then the SQL text, then one "name=[value]"
            ' line per parameter. For example, a failing spectral-coating query with coating_id 7
            ' ends in "@coating_id=[7]". A command with no parameters ends right after
            ' "Parameters:".
            Dim msg As String = vbCrLf & "Failure executing '" & command.CommandText & "' Parameters:" & vbCrLf
            Dim param As SqlCeParameter

            For Each param In command.Parameters
                msg += param.ParameterName & "=[" & param.Value & "]" & vbCrLf
            Next
            ' The SqlCeException survives only as the InnerException, so a caller must catch
            ' Exception rather than SqlCeException to see these failures.
            Throw New Exception(msg, ex)
        End Try

        Execute = localDataSet
    End Function

    ''' <summary>
    ''' Runs caller-supplied SQL with no parameters on the given connection.
    ''' </summary>
    Public Shared Function ExecuteSQL(ByVal sql As String, ByVal con As SqlCeConnection) As DataSet
        Dim command As New SqlCeCommand(sql, con)
        Dim dr As DataSet

        dr = Execute(command)
        Return dr
    End Function

    ''' <summary>
    ''' Reads the product-type, coating, process and weight fields for one product thickness. The
    ''' join to THICKNESSES adds no columns but drops rows that have no matching thickness record.
    ''' IsNull turns a missing weight into 0.
    ''' </summary>
    Public Shared Function pr_product_type_from_product_thickness(ByVal product_thickness_id As Integer, ByVal con As SqlCeConnection) As DataSet
        Dim localSql As String = ""

        localSql = localSql & "SELECT DISTINCT resistivity, " & vbCrLf
        localSql = localSql & "    emissivity1, " & vbCrLf
        localSql = localSql & "    emissivity2, " & vbCrLf
        localSql = localSql & "    mm, " & vbCrLf
        localSql = localSql & "    mm_for_weight_calculation, " & vbCrLf
        localSql = localSql & "    flip_spectral_data, " & vbCrLf
        localSql = localSql & "    side_1_coating_id, " & vbCrLf
        localSql = localSql & "    side_2_coating_id, " & vbCrLf
        localSql = localSql & "    product_code_first_pane, " & vbCrLf
        localSql = localSql & "    product_code_other_panes, " & vbCrLf
        localSql = localSql & "    pty.id as product_type_id, " & vbCrLf
        localSql = localSql & "    process_id, " & vbCrLf
        localSql = localSql & "    IsNull(pth.weight_25,0) as weight_25, " & vbCrLf
        localSql = localSql & "    IsNull(pth.weight_10,0) as weight_10, " & vbCrLf
        localSql = localSql & "    IsNull(pth.weight_07,0) as weight_07 " & vbCrLf
        localSql = localSql & "FROM PRODUCT_TYPES pty " & vbCrLf
        localSql = localSql & "JOIN PRODUCTS p " & vbCrLf
        localSql = localSql & "ON p.product_type_id=pty.id " & vbCrLf
        localSql = localSql & "JOIN PRODUCT_THICKNESSES pth " & vbCrLf
        localSql = localSql & "ON pth.product_id=p.id " & vbCrLf
        localSql = localSql & "JOIN THICKNESSES th " & vbCrLf
        localSql = localSql & "ON th.id=pth.thickness_id " & vbCrLf
        localSql = localSql & "WHERE pth.id = @product_thickness_id " & vbCrLf
        ' The integer is written into the SQL as decimal text, so an id of 42 produces "WHERE
        ' pth.id = 42"; the command carries no parameters.
        localSql = localSql.Replace("@product_thickness_id", product_thickness_id)
        Dim command As New SqlCeCommand(localSql, con)
        Dim dr As DataSet

        dr = Execute(command)
        Return dr
    End Function

    Public Shared Function pr_get_cross_transmission(ByVal product_thickness_id As Integer, ByVal con As SqlCeConnection) As DataSet
        ' The table is keyed by [id], which is compared to the product thickness id passed in.
        Dim sql As String = "SELECT * FROM [CROSS_TRANSMISSION] WHERE [id]=@id"
        sql = sql.Replace("@id", product_thickness_id)

        Dim command As New SqlCeCommand(sql, con)
        Dim ds As DataSet

        ds = Execute(command)
        Return ds
    End Function

    Public Shared Function pr_get_cross_reflection_side_1(ByVal product_thickness_id As Integer, ByVal con As SqlCeConnection) As DataSet
        Dim sql As String = "SELECT * FROM cross_reflection_side_1 WHERE id=@id"
        sql = sql.Replace("@id", product_thickness_id)

        Dim command As New SqlCeCommand(sql, con)
        Dim ds As DataSet

        ds = Execute(command)
        Return ds
    End Function

    Public Shared Function pr_get_cross_reflection_side_2(ByVal product_thickness_id As Integer, ByVal con As SqlCeConnection) As DataSet
        Dim sql As String = "SELECT * FROM cross_reflection_side_2 WHERE id=@id"
        sql = sql.Replace("@id", product_thickness_id)

        Dim command As New SqlCeCommand(sql, con)
        Dim ds As DataSet

        ds = Execute(command)
        Return ds
    End Function

    Public Shared Function pr_get_gas(ByVal gas_id As Integer, ByVal con As SqlCeConnection) As DataSet
        Dim sql As String = "SELECT * FROM GASSES WHERE id=@gas_id"
        sql = sql.Replace("@gas_id", gas_id)

        Dim command As New SqlCeCommand(sql, con)
        Dim ds As DataSet

        ds = Execute(command)
        Return ds
    End Function

    ''' <summary>
    ''' The inner joins return a row only when the product, its product type and its process all
    ''' exist.
    ''' </summary>
    Public Shared Function bp_product_thickness_read(ByVal product_thickness_id As Integer, ByVal con As SqlCeConnection) As DataSet
        Dim localSql As String = ""

        localSql = localSql & "SELECT *" & vbCrLf
        localSql = localSql & "FROM product_thicknesses pth" & vbCrLf
        localSql = localSql & "JOIN products p on p.id=pth.product_id" & vbCrLf
        localSql = localSql & "JOIN product_types pt on pt.id=p.product_type_id" & vbCrLf
        localSql = localSql & "JOIN processes pr on pr.id=p.process_id" & vbCrLf
        localSql = localSql & "WHERE pth.id=@product_thickness_id" & vbCrLf


        localSql = localSql.Replace("@product_thickness_id", product_thickness_id)
        Dim command As New SqlCeCommand(localSql, con)
        Dim dr As DataSet

        dr = Execute(command)
        Return dr
    End Function

    ''' <summary>
    ''' Returns the "code" column of the first row for the value and characteristic pair, or "" when
    ''' no row matches. For example, value 3 and characteristic 5 run "WHERE id=3 and
    ''' characteristic_id = 5".
    ''' </summary>
    Public Shared Function Decode(ByVal value_id As Integer, ByVal characteristic_id As Integer, ByVal con As SqlCeConnection) As String
        Dim sql As String = "SELECT * FROM [VALUES] WHERE id=@value_id and characteristic_id = @characteristic_id"
        sql = sql.Replace("@value_id", value_id)
        sql = sql.Replace("@characteristic_id", characteristic_id)

        Dim command As New SqlCeCommand(sql, con)
        Dim ds As DataSet

        ds = Execute(command)
        If ds.Tables(0).Rows.Count > 0 Then
            Decode = ds.Tables(0).Rows(0).Item("code")
        Else
            Decode = ""
        End If
    End Function

    ''' <summary>
    ''' Each row pairs a wavelength in nm with a value for that wavelength. There is no ORDER BY, so
    ''' rows come back in table order.
    ''' </summary>
    Public Shared Function pr_get_spectral_data_interlayer(ByVal interlayer_id As Integer, ByVal con As SqlCeConnection) As DataSet
        Dim sql As String = "SELECT wavelength_nm, internal_transmittance FROM SPECTRAL_DATA_INTERLAYERS WHERE interlayer_id=@interlayer_id"

        Dim command As New SqlCeCommand(sql, con)
        command.Parameters.AddWithValue("@interlayer_id", interlayer_id)
        Dim ds As DataSet

        ds = Execute(command)
        Return ds
    End Function

    Public Shared Function pr_get_spectral_data_coatings(ByVal coating_id As Integer, ByVal con As SqlCeConnection) As DataSet
        Dim sql As String = "SELECT wavelength_nm, transmission, reflection_side_1, reflection_side_2 FROM SPECTRAL_DATA_COATINGS WHERE coating_id=@coating_id"

        Dim command As New SqlCeCommand(sql, con)
        command.Parameters.AddWithValue("@coating_id", coating_id)
        Dim ds As DataSet

        ds = Execute(command)
        Return ds
    End Function

    ''' <summary>
    ''' The laminate lookups below return commands that already hold their parameters, so callers
    ''' set them by name. A third pane or second interlayer left unset matches thickness 0.
    ''' </summary>
    Private Shared Function LaminateLayersLookup(ByVal sql As String, ByVal con As SqlCeConnection) As SqlCeCommand
        ' WHERE is appended to the SELECT that is passed in, so that SQL must not carry its own
        ' WHERE clause.
        Dim command As New SqlCeCommand(sql & " WHERE pane_1_thickness=@pane_1_thickness AND pane_2_thickness=@pane_2_thickness AND pane_3_thickness=@pane_3_thickness" & _
            " AND interlayer_1_thickness=@interlayer_1_thickness AND interlayer_2_thickness=@interlayer_2_thickness", con)
        Dim name As String
        ' All five parameters start at 0, so any that the caller does not set only match rows
        ' stored with thickness 0.
        For Each name In New String() {"@pane_1_thickness", "@pane_2_thickness", "@pane_3_thickness", "@interlayer_1_thickness", "@interlayer_2_thickness"}
            command.Parameters.AddWithValue(name, 0)
        Next
        Return command
    End Function

    Public Shared Function pr_lookup_laminate_burglar_resistance(ByVal con As SqlCeConnection) As SqlCeCommand
        Return LaminateLayersLookup("SELECT burglar_resistance FROM LOOKUP_LAMINATE_BURGLAR_RESISTANCE", con)
    End Function

    Public Shared Function pr_lookup_laminate_bullet_resistance(ByVal con As SqlCeConnection) As SqlCeCommand
        Return LaminateLayersLookup("SELECT bullet_resistance FROM LOOKUP_LAMINATE_BULLET_RESISTANCE", con)
    End Function

    Public Shared Function pr_lookup_laminate_pendulum_body_impact_resistance(ByVal con As SqlCeConnection) As SqlCeCommand
        ' Only the caller's interlayer thickness is rounded to two decimals before the comparison;
        ' for example, 1.524 is compared as 1.52. The column value is not rounded.
        Dim command As New SqlCeCommand("SELECT pendulum_body_impact_resistance FROM LOOKUP_LAMINATE_PENDULUM_BODY_IMPACT_RESISTANCE" & _
            " WHERE interlayer_thickness=ROUND(@interlayer_thickness, 2) AND total_nominal_thickness=@total_nominal_thickness", con)
        command.Parameters.AddWithValue("@interlayer_thickness", 0)
        command.Parameters.AddWithValue("@total_nominal_thickness", 0)
        Return command
    End Function

    Public Shared Function pr_lookup_laminate_sound_insulation(ByVal con As SqlCeConnection) As SqlCeCommand
        Dim command As New SqlCeCommand("SELECT sound_insulation FROM LOOKUP_LAMINATE_SOUND_INSULATION WHERE nominal_thickness=@nominal_thickness", con)
        command.Parameters.AddWithValue("@nominal_thickness", 0)
        Return command
    End Function

    Public Shared Function pr_lookup_sound_laminate_matching_thickness(ByVal con As SqlCeConnection) As SqlCeCommand
        ' A row must match both the nominal thickness and the phonic flag. The flag starts as
        ' False.
        Dim command As New SqlCeCommand("SELECT product_thickness_id FROM LOOKUP_SOUND_LAMINATE_MATCHING_THICKNESS WHERE nominal_thickness=@nominal_thickness AND is_phonic=@is_phonic", con)
        command.Parameters.AddWithValue("@nominal_thickness", 0)
        command.Parameters.AddWithValue("@is_phonic", False)
        Return command
    End Function

    ''' <summary>
    ''' The interlayer's is_phonic comes back in @RETURN_VALUE.
    ''' </summary>
    Public Shared Function pr_lookup_interlayer_is_phonic(ByVal con As SqlCeConnection) As SqlCeCommand
        Dim command As New SqlCeCommand("SELECT is_phonic FROM INTERLAYERS WHERE id=@interlayer_id", con)
        ' The caller must replace this 0 with the interlayer id before executing the command.
        command.Parameters.AddWithValue("@interlayer_id", 0)
        command.Parameters.AddWithValue("@RETURN_VALUE", 0).Direction = ParameterDirection.ReturnValue
        Return command
    End Function
End Class
End Namespace
