' Computes performance data for insulating glass units described by a signature string, which
' ToCollection splits into keyed items: pt for a glass pane, la for a laminate whose id holds its
' own nested signature, in for an interlayer, and ga or se for a gas-filled cavity whose value is
' its width. CalculateOptical feeds panes, laminates and cavities into a CIGU and then runs its
' validation and calculation. CalculateNonOptical gathers fire, impact, load and sound ratings per
' pane and resolves the unit-level ones with dynamic SQL lookups. Both open their own SQL Server
' CE connection, which they pass to the private loaders. The loaders cache database rows in two
' keyed collections that persist across calls on the same instance, and ratings with no value or
' no matching row are reported as the text NPD.
Imports System.Data.SqlServerCe
Imports Microsoft.VisualBasic.Compatibility


Public Class CCEMarkingImport
    Private Const FIELD_BRANCH As Short = 1
    Private Const FIELD_EDAT As Short = 2
    Private Const FIELD_AUFTRNR As Short = 4
    Private Const FIELD_POSNR As Short = 8
    Private Const FIELD_ARTNR As Short = 10
    Private Const FIELD_PARENT As Short = 11
    Private Const FIELD_TNR As Short = 13
    Private Const FIELD_COATING_SIDE As Short = 14
    Private Const FIELD_SZR1 As Short = 15
    Private Const FIELD_SZR2 As Short = 16
    Private Const FIELD_STAERKE As Short = 19
    Private Const FIELD_ARTBEZ1 As Short = 22
    Private Const FIELD_ORDER_LINE_STATUS As Short = 25
    Private Const FIELD_EN_STANDARD As Short = 26


    ''' <summary>
    ''' Connection opened by each public Calculate method from its connection string and closed on
    ''' both the normal and the error exit; the private helpers receive it as a parameter rather
    ''' than reading this field.
    ''' </summary>
    Private m_con As SqlCeConnection
    ''' <summary>
    ''' Cache of optical objects keyed by a two-letter prefix plus the id: pt for product thickness,
    ''' co for coating, in for interlayer and ga for gas, with spacer items reusing the ga key. It
    ''' is created by the first loader that adds to it and is never cleared, so later calls reuse
    ''' rows already read.
    ''' </summary>
    Private m_spectral_data As Collection
    ''' <summary>
    ''' Cache of CNonOptical objects keyed as pt plus the product thickness id, filled by
    ''' LoadNonOpticalDataProductThickness and read directly by both non-optical calculations.
    ''' </summary>
    Private m_non_optical_data As Collection

    ''' <summary>
    ''' Rejects a signature in which any ga or se cavity has the value 0, stopping at the first one.
    ''' error_message is written only on rejection, so callers should clear it first. The comparison
    ''' is textual, so only the exact text 0 matches.
    ''' </summary>
    Public Function ValidateSignature(ByRef signature As String, ByRef error_message As String) As Boolean
        Dim item As CItem
        Dim valid As Boolean = True

        For Each item In ToCollection(signature)
            If (item.key = "ga" Or item.key = "se") And item.Value = "0" Then
                valid = False
                error_message = "Cavity thickness 0"
                Exit For
            End If
        Next item

        ValidateSignature = valid
    End Function

    ''' <summary>
    ''' Returns the calculated CIGU, or Nothing when any step raises; in that case error_message
    ''' holds the source and description of the raised error. The result is assigned only when both
    ''' Validate and Calculate succeed, and the connection is closed on every exit path.
    ''' </summary>
    Public Function CalculateOptical(ByRef signature As String, _
                                    ByRef error_message As String, _
                                    ByRef warning_message As String, _
                                    ByRef con As String, _
                                    Optional ByRef calculation_standard As String = "EN410/673") As CIGU

        On Error GoTo err_handler

        m_con = New SqlCeConnection
        m_con.ConnectionString = con
        m_con.Open()

        Dim even As Boolean
        Dim igu As New CIGU
        igu.CalculationStandard = calculation_standard

        ' Becomes False after the first item of any kind, so the first-pane product code is used
        ' only when the signature begins with a pt item.
        Dim first_pane As Boolean = True
        Dim item As CItem
        Dim laminate As CLaminate
        Dim product_code As String


        For Each item In ToCollection(signature)
            Select Case item.key
                Case "la"
                    laminate = CalculateOpticalLaminate(item.id, error_message, m_con)
                    ' The laminate result is judged by error_message alone, so this relies on the
                    ' caller passing it in empty; any leftover text sends the call to the error
                    ' handler.
                    If error_message = "" Then
                        With laminate
                            ' A laminate is added with pane id 0 and an empty product code, using
                            ' the side values the laminate computed itself.
                            igu.AddGlass(0, .Thickness, .Signature, .resistivity, .Emissivity1, .Emissivity2, .trans1, .reflex11, .reflex12, "")
                        End With
                    Else
                        Err.Raise(-1, "CalculateOptical", error_message)
                    End If

                Case "pt"
                    Dim pt As Object
                    ' Emissivity and resistivity are required. A spectral data failure only fills
                    ' warning_message, and the cached entry is used either way.
                    If LoadOpticalDataProductThickness(CShort(item.id), error_message, m_con) Then
                        If Not LoadSpectralDataProductThickness(CShort(item.id), warning_message, m_con) Then
                        End If

                        ' Late-bound access to the CSpectralDataProductThickness that
                        ' LoadOpticalDataProductThickness cached under this key.
                        pt = m_spectral_data("pt" & item.id)
                        even = IsEven(CShort(item.Value))
                        If first_pane Then
                            product_code = pt.ProductCodeFirstPane
                        Else
                            product_code = pt.ProductCodeOtherPanes
                        End If

                        ' When IsEven reports the item value as even, side 1 and side 2 emissivity
                        ' and reflection are passed in swapped order. For example, a value of 1
                        ' keeps the stored orientation and 2 flips it.
                        If Not even Then
                            igu.AddGlass(CShort(item.id), pt.Thickness, pt.signature, pt.Resistivity, pt.Emissivity1, pt.Emissivity2, pt.Transmission, pt.ReflectionSide1, pt.ReflectionSide2, product_code)
                        Else
                            igu.AddGlass(CShort(item.id), pt.Thickness, pt.signature, pt.Resistivity, pt.Emissivity2, pt.Emissivity1, pt.Transmission, pt.ReflectionSide2, pt.ReflectionSide1, product_code)
                        End If
                        pt = Nothing
                    Else
                        Err.Raise(-1, "CalculateOptical: " & error_message)
                    End If

                Case "ga"
                    Dim gas As Object

                    ' If the gas cannot be loaded, no spacer is added and error_message keeps the
                    ' loader's text; the loop carries on to the next item.
                    If LoadGas(CShort(item.id), error_message, m_con) Then

                        gas = m_spectral_data("ga" & item.id)

                        ' The spacer code is the cavity value followed by the gas product code,
                        ' e.g. value 16 with code X gives 16X. The final False marks this as a ga
                        ' cavity.
                        igu.AddSpacer(CShort(item.id), CSng(item.Value), gas.Argon, gas.Krypton, gas.SF, gas.Xenon, item.Value & gas.ProductCode, False)

                        gas = Nothing
                    End If


                Case "se"
                    Dim se As Object

                    If LoadGas(CShort(item.id), error_message, m_con) Then

                        ' Spacer items read the gas cache entry under the ga prefix, because
                        ' LoadGas stores every gas that way.
                        se = m_spectral_data("ga" & item.id)

                        ' Same as the ga case, except the value is passed without CSng and the
                        ' final flag is True.
                        igu.AddSpacer(CShort(item.id), item.Value, se.Argon, se.Krypton, se.SF, se.Xenon, item.Value & se.ProductCode, True)

                        se = Nothing
                    End If

            End Select

            first_pane = False
        Next item

        ' A validation failure is raised so that its message reaches error_message through the
        ' handler; a Calculate failure leaves the result Nothing without a message.
        If igu.Validate Then
            If igu.Calculate Then
                CalculateOptical = igu
            End If
        Else
            Err.Raise(-1, "IGU.Validate", igu.ErrorMessage)
        End If

        m_con.Close()
        Exit Function

' Every Err.Raise above lands here. The function returns Nothing, with error_message set to the
' source and description.
err_handler:
        error_message = Err.Source & ": " & Err.Description
        m_con.Close()
        Exit Function
        Resume

    End Function


    ''' <summary>
    ''' Returns a CNonOptical for the whole unit, or Nothing after an error, with error_message set
    ''' to the raised source and description. Per-pane ratings come from the cache or from the
    ''' laminate lookup, while sound insulation and fire resistance are each looked up once at the
    ''' end, using WHERE clauses built while walking the signature.
    ''' </summary>
    Public Function CalculateNonOptical(ByRef signature As String, ByRef error_message As String, ByRef con As String) As CNonOptical

        On Error GoTo err_handler

        Dim pane_number As Short = 0
        Dim cavity_number As Short = 0
        Dim item As CItem

        m_con = New SqlCeConnection
        m_con.ConnectionString = con
        m_con.Open()

        ' Any occurrence of the text in anywhere in the signature marks the unit as laminated.
        ' That disables the fire-resistance lookup and the pane terms of its WHERE clause.
        Dim laminate As Boolean = (InStr(1, signature, "in") > 0)

        Dim sql As String = "SELECT * FROM LOOKUP_IGU_SOUND_INSULATION WHERE "
        Dim sql_fire As String = "SELECT * FROM LOOKUP_IGU_FIRE_RESISTANCE WHERE "

        Dim nonOptical As New CNonOptical
        Dim ds As DataSet
        Dim types As CNonOptical
        Dim cmd As New SqlCeCommand
        Dim cmd_fire As New SqlCeCommand

        ' These NPD defaults remain whenever no pane overwrites a value or a lookup finds no row.
        With nonOptical
            .ReactionToFireValueDecode = "NPD"
            .ExternalFirePerformanceValueDecode = "NPD"
            .ResistanceToFire = "NPD"
            .SoundInsulation = "NPD"
        End With

        For Each item In ToCollection(signature)

            Select Case item.key
                Case "ga", "se"
                    ' Cavities are numbered from 1 in signature order, so the Nth cavity must
                    ' match the gas_N and cavity_N columns.
                    cavity_number += 1
                    sql = sql & "gas_" & cavity_number & "_id = " & CShort(item.id) & " AND " & vbCrLf
                    ' The min and max parameters both get the cavity value, so a row matches when
                    ' its stored width range contains it, e.g. 16 matches a range of 15 to 20.
                    ' Each clause ends with AND plus a line break, seven characters in all, which
                    ' the trimming below relies on.
                    sql = sql & "cavity_" & cavity_number & "_min_width<= @cavity_" & cavity_number & "_min AND cavity_" & cavity_number & "_max_width >= @cavity_" & cavity_number & "_max AND " & vbCrLf
                    ' The same parameter names are added to both commands, and each command owns
                    ' its own copy.
                    cmd.Parameters.AddWithValue("@cavity_" & cavity_number & "_min", CSng(item.Value))
                    cmd.Parameters.AddWithValue("@cavity_" & cavity_number & "_max", CSng(item.Value))
                    sql_fire = sql_fire & "min_cavity_" & cavity_number & "_thickness <= @cavity_" & cavity_number & "_min AND max_cavity_" & cavity_number & "_thickness >= @cavity_" & cavity_number & "_max AND " & vbCrLf
                    cmd_fire.Parameters.AddWithValue("@cavity_" & cavity_number & "_min", CSng(item.Value))
                    cmd_fire.Parameters.AddWithValue("@cavity_" & cavity_number & "_max", CSng(item.Value))

                Case "pt", "la"
                    pane_number += 1
                    If item.key = "la" Then
                        ' For a laminate, the item id carries the nested signature. It is replaced
                        ' by the product thickness id that the laminate lookup matched, so the SQL
                        ' terms below use that thickness's cached data while the ratings come from
                        ' the laminate result.
                        types = CalculateNonOpticalLaminate(item.id, m_con)
                        item.id = types.ProductThicknessID
                        LoadNonOpticalDataProductThickness(CShort(item.id), error_message, m_con)
                    Else
                        LoadNonOpticalDataProductThickness(CShort(item.id), error_message, m_con)
                        types = m_non_optical_data("pt" & CShort(item.id))
                    End If

                    With nonOptical
                        ' Reaction to fire and the three resistance decodes are overwritten for
                        ' each pane, so the last pane's values are kept.
                        .ReactionToFireValueDecode = types.ReactionToFireValueDecode

                        .BulletResistanceValueDecode = types.BulletResistanceValueDecode
                        .ExplosionResistanceValueDecode = types.ExplosionResistanceValueDecode
                        .BurglarResistanceValueDecode = types.BurglarResistanceValueDecode

                        ' These three are joined with a trailing plus per pane, e.g. A then B
                        ' gives A+B+. The final plus is removed after the loop.
                        .PendulumBodyImpactResistanceValueDecode = .PendulumBodyImpactResistanceValueDecode & types.PendulumBodyImpactResistanceValueDecode & "+"
                        .TemperatureChangeDifferentialResistanceValueDecode = .TemperatureChangeDifferentialResistanceValueDecode & types.TemperatureChangeDifferentialResistanceValueDecode & "+"
                        .LoadResistance = .LoadResistance & types.LoadResistance & "+"

                    End With

                    ' The WHERE terms only name pane columns 1 to 4, and a fifth pane raises Wrong
                    ' number of panes.
                    If pane_number <= 4 Then 'possible up to 4 different panes
                        sql = sql & "pane_" & pane_number & "_process_type_id = " & m_non_optical_data("pt" & item.id).ProcessTypeID & " AND " & vbCrLf
                        ' CInt of True is -1, so multiplying by -1 writes 1 for a phonic pane and
                        ' 0 otherwise.
                        sql = sql & "pane_" & pane_number & "_is_phonic = " & CInt(m_non_optical_data("pt" & item.id).IsPhonic) * -1 & " AND " & vbCrLf
                        sql = sql & "pane_" & pane_number & "_thickness_id= " & m_non_optical_data("pt" & item.id).ThicknessId & " AND " & vbCrLf

                        ' Pane terms are left out of the fire query for laminated units, whose
                        ' fire lookup is skipped anyway.
                        If Not laminate Then
                            sql_fire = sql_fire & "pane_" & pane_number & "_product_type_id = " & m_non_optical_data("pt" & item.id).ProductTypeID & " AND " & vbCrLf
                            sql_fire = sql_fire & "pane_" & pane_number & "_thickness_id = " & m_non_optical_data("pt" & item.id).ThicknessID & " AND " & vbCrLf
                        End If
                    Else
                        Err.Raise(-1, "CalculateNonOptical", "Wrong number of panes")
                    End If

            End Select
        Next item

        If laminate Then
            nonOptical.ResistanceToFire = "NPD"
        Else
            ' Removes the trailing seven-character AND and line break. This assumes at least one
            ' clause was appended after WHERE.
            sql_fire = sql_fire.Substring(0, sql_fire.Length - 7)
            cmd_fire.CommandText = sql_fire
            cmd_fire.Connection = m_con
            ds = BlackBox.Net.DBProxy.Execute(cmd_fire)
            If ds.Tables(0).Rows.Count > 0 Then
                ' Only the first matching row is used.
                nonOptical.ResistanceToFire = ds.Tables(0).Rows(0)("fire_resistance")
            Else
                nonOptical.ResistanceToFire = "NPD"
            End If
        End If

        sql = sql.Substring(0, sql.Length - 7)
        cmd.CommandText = sql
        cmd.Connection = m_con
        ds = BlackBox.Net.DBProxy.Execute(cmd)
        If ds.Tables(0).Rows.Count > 0 Then
            nonOptical.SoundInsulation = ds.Tables(0).Rows(0)("sound_insulation")
        Else
            nonOptical.SoundInsulation = "NPD"
        End If

        ' Strips the single trailing plus added per pane.
        If Right(nonOptical.PendulumBodyImpactResistanceValueDecode, 1) = "+" Then _
       nonOptical.PendulumBodyImpactResistanceValueDecode = Left(nonOptical.PendulumBodyImpactResistanceValueDecode, Len(nonOptical.PendulumBodyImpactResistanceValueDecode) - 1)

        If Right(nonOptical.LoadResistance, 1) = "+" Then _
        nonOptical.LoadResistance = Left(nonOptical.LoadResistance, Len(nonOptical.LoadResistance) - 1)

        If Right(nonOptical.TemperatureChangeDifferentialResistanceValueDecode, 1) = "+" Then _
       nonOptical.TemperatureChangeDifferentialResistanceValueDecode = Left(nonOptical.TemperatureChangeDifferentialResistanceValueDecode, Len(nonOptical.TemperatureChangeDifferentialResistanceValueDecode) - 1)

        ' If any pane reported NPD for load resistance, the whole unit reports NPD, e.g. 8.8+NPD
        ' becomes NPD.
        If InStr(1, nonOptical.LoadResistance, "NPD") Then _
       nonOptical.LoadResistance = "NPD"

        CalculateNonOptical = nonOptical

        m_con.Close()
        Exit Function

err_handler:
        error_message = Err.Source & ": " & Err.Description
        m_con.Close()
        Exit Function
        Resume

    End Function


    ''' <summary>
    ''' Builds a CLaminate from the nested signature of a la item: pt items add uncoated glass with
    ''' its transmission data, and in items add interlayers with their thickness and transmittance.
    ''' It returns the laminate, or Nothing with error_message set when a glass is coated or any
    ''' raise occurs. The caller treats any non-empty error_message as failure.
    ''' </summary>
    Private Function CalculateOpticalLaminate(ByRef signature As String, ByRef error_message As String, ByVal con As SqlCeConnection) As CLaminate

        On Error GoTo err_handler

        Dim item As CItem
        Dim laminate As New CLaminate
        For Each item In ToCollection(signature)
            Select Case item.key
                Case "pt"
                    Dim product_thickness As Object
                    If LoadOpticalDataProductThickness(CShort(item.id), error_message, con) Then
                        ' Unlike the pane case in CalculateOptical, spectral data is required
                        ' here, because AddGlass takes each glass's transmission.
                        If LoadSpectralDataProductThickness(CShort(item.id), error_message, con) Then
                            product_thickness = m_spectral_data("pt" & item.id)

                            ' Only glass with no coating on either side is accepted. The first
                            ' coated glass ends the function with nothing assigned, so it returns
                            ' Nothing.
                            If product_thickness.Side1CoatingId = 0 And product_thickness.Side2CoatingId = 0 Then

                                laminate.AddGlass(CShort(item.id), product_thickness.Thickness, product_thickness.Transmission, product_thickness.Side1CoatingId, product_thickness.Side2CoatingId)
                            Else
                                error_message = "CalculateOpticalLaminate: Laminate uses coated glasses"
                                Exit Function
                            End If
                            product_thickness = Nothing

                        Else
                            ' The glass is skipped but the loop continues; the non-empty message
                            ' makes CalculateOptical raise afterwards.
                            error_message = "CalculateOpticalLaminate" & error_message
                        End If
                    Else
                        Err.Raise(-1, "CalculateOpticalLaminate", error_message)
                    End If


                Case "in"
                    Dim interlayer As Object

                    If LoadSpectralDataInterlayer(CShort(item.id), error_message, con) Then

                        interlayer = m_spectral_data("in" & item.id)

                        ' Interlayer thickness is the item value converted to Single.
                        laminate.AddInterlayer(CShort(item.id), CSng(item.Value), interlayer.Transmittance)

                        interlayer = Nothing

                    End If
            End Select

        Next item

        ' Coatings and the final calculation only run for a laminate that passes Validate;
        ' otherwise the laminate is returned as built.
        If laminate.Validate Then
            Dim coating As Object
            ' A coating id of 0 means no coating on that side. Side 1 takes the coating's first
            ' emissivity and side 2 its second.
            If laminate.Coating1 > 0 Then
                If LoadSpectralDataCoating(laminate.Coating1, error_message, con) Then
                    coating = m_spectral_data("co" & laminate.Coating1)
                    laminate.AddCoating1(laminate.Coating1, coating.Emissivity1, coating.Transmission, coating.ReflectionSide1, coating.ReflectionSide2)
                    coating = Nothing
                Else
                    Err.Raise(-1, "Loading Coating 1", error_message)
                End If
            End If
            If laminate.Coating2 > 0 Then
                If LoadSpectralDataCoating(laminate.Coating2, error_message, con) Then
                    coating = m_spectral_data("co" & laminate.Coating2)
                    laminate.AddCoating2(laminate.Coating2, coating.Emissivity2, coating.Transmission, coating.ReflectionSide1, coating.ReflectionSide2)
                    coating = Nothing
                Else
                    Err.Raise(-1, "Loading Coating 2", error_message)
                End If
            End If

            laminate.Calculate()
        End If

        CalculateOpticalLaminate = laminate

        Exit Function

err_handler:
        error_message = Err.Source & ": " & Err.Description
        Exit Function
        Resume
    End Function

    ''' <summary>
    ''' Adds per-wavelength transmission and side 1 and side 2 reflection to the cached pt entry.
    ''' The entry must already exist from LoadOpticalDataProductThickness; there is no error handler
    ''' here, so a missing key raises to the caller. Returns True once the data is in place, or
    ''' False with error_message set when any of the three lookups is empty.
    ''' </summary>
    Private Function LoadSpectralDataProductThickness(ByRef product_thickness_id As Short, ByRef error_message As String, ByRef con As SqlCeConnection) As Boolean

        Dim pt As CSpectralDataProductThickness
        Dim column_number As Integer

        ' Completion is marked by the SpectralDataLoaded flag rather than by key presence, because
        ' the optical loader adds the key earlier.
        If m_spectral_data("pt" & product_thickness_id).SpectralDataLoaded Then
            LoadSpectralDataProductThickness = True
            Exit Function
        Else
            pt = m_spectral_data("pt" & product_thickness_id)
        End If

        Dim ds As DataSet
        Dim r_side_1 As DataSet
        Dim r_side_2 As DataSet
        ds = BlackBox.Net.DBProxy.pr_get_cross_transmission(product_thickness_id, con)
        r_side_1 = BlackBox.Net.DBProxy.pr_get_cross_reflection_side_1(product_thickness_id, con)
        r_side_2 = BlackBox.Net.DBProxy.pr_get_cross_reflection_side_2(product_thickness_id, con)

        ' All three result sets must have a row, and only row 0 of each is read.
        If ds.Tables(0).Rows.Count > 0 And _
        r_side_1.Tables(0).Rows.Count > 0 And _
        r_side_2.Tables(0).Rows.Count > 0 Then

            Dim transmission As Single
            Dim R1 As Single
            Dim R2 As Single
            Dim wavelength As Short

            ' Column names are parsed as wavelengths, read from column 1 up to the second-to-last,
            ' so the first and last columns are skipped. Each name is converted to a Short and
            ' back to a string to index the same column in all three tables, e.g. column 380 gives
            ' wavelength 380.
            For column_number = 1 To ds.Tables(0).Columns.Count - 2
                wavelength = ds.Tables(0).Columns(column_number).ColumnName()
                transmission = ds.Tables(0).Rows(0).Item(wavelength.ToString)
                R1 = r_side_1.Tables(0).Rows(0).Item(wavelength.ToString)
                R2 = r_side_2.Tables(0).Rows(0).Item(wavelength.ToString)

                pt.Add(wavelength, transmission, R1, R2)
            Next column_number
            pt.SpectralDataLoaded = True
            LoadSpectralDataProductThickness = True

        Else
            error_message = "NO SPECTRAL DATA FOUND: product_thickness_id = " & product_thickness_id
        End If
        ' The datasets are disposed on both outcomes.
        ds.Dispose()
        r_side_1.Dispose()
        r_side_2.Dispose()
        ds = Nothing
        r_side_1 = Nothing
        r_side_2 = Nothing
    End Function

    ''' <summary>
    ''' Loads a coating's spectrum, one row per wavelength, into a new CSpectralDataCoating cached
    ''' under co plus the id. A cached entry returns True without a query, and no rows returns False
    ''' with error_message set. There is no error handler, so query or conversion errors reach the
    ''' caller.
    ''' </summary>
    Private Function LoadSpectralDataCoating(ByRef coating_id As Short, ByRef error_message As String, ByRef con As SqlCeConnection) As Boolean

        If IsSpectralDataLoaded("co" & coating_id) Then
            LoadSpectralDataCoating = True
            Exit Function
        End If


        Dim c As New CSpectralDataCoating
        Dim row_number As Integer

        Dim ds As DataSet
        ds = BlackBox.Net.DBProxy.pr_get_spectral_data_coatings(coating_id, con)

        If ds.Tables(0).Rows.Count > 0 Then

            Dim transmission As Single
            Dim R1 As Single
            Dim R2 As Single
            Dim wavelength As Short

            For row_number = 0 To ds.Tables(0).Rows.Count - 1
                wavelength = ds.Tables(0).Rows(row_number)("wavelength_nm")
                transmission = ds.Tables(0).Rows(row_number)("transmission")
                R1 = ds.Tables(0).Rows(row_number)("reflection_side_1")
                R2 = ds.Tables(0).Rows(row_number)("reflection_side_2")

                c.Add(wavelength, transmission, R1, R2)

            Next row_number
            c.SpectralDataLoaded = True

            ' The cache is created on first use.
            If m_spectral_data Is Nothing Then m_spectral_data = New Collection
            m_spectral_data.Add(c, "co" & coating_id)

            LoadSpectralDataCoating = True
        Else
            error_message = "NO SPECTRAL DATA FOUND: coating_id = " & coating_id
        End If
        ds.Dispose()
        ds = Nothing
    End Function

    ''' <summary>
    ''' Creates the cached pt entry from row 0 of the product type lookup: thickness, product codes,
    ''' emissivities, resistivity, flip flag and coating ids. Returns True when the entry is cached
    ''' or loaded. A null emissivity1 gives False with a NO EMISSIVITY message, and a missing row or
    ''' a null resistivity or emissivity2 goes through the handler and also returns False.
    ''' </summary>
    Private Function LoadOpticalDataProductThickness(ByRef product_thickness_id As Short, ByRef error_message As String, ByRef con As SqlCeConnection) As Boolean

        On Error GoTo err_handler

        ' Any existing pt entry counts as loaded, including one that has not yet had spectral data
        ' added.
        If Me.IsEmissivityLoaded("pt" & product_thickness_id) Then
            LoadOpticalDataProductThickness = True
            Exit Function
        End If

        Dim pt As New CSpectralDataProductThickness
        Dim ds As DataSet = BlackBox.Net.DBProxy.pr_product_type_from_product_thickness(product_thickness_id, con)

        If Not IsDBNull(ds.Tables(0).Rows(0)("emissivity1")) Then
            With pt
                .Thickness = ds.Tables(0).Rows(0).Item("mm")
                ' Concatenating with an empty string turns a null code into empty text. Each # in
                ' the code is replaced by the formatted thickness from mm.
                .ProductCodeFirstPane = Replace("" & ds.Tables(0).Rows(0).Item("product_code_first_pane"), "#", FormattedNumber(ds.Tables(0).Rows(0).Item("mm")))
                .ProductCodeOtherPanes = Replace("" & ds.Tables(0).Rows(0).Item("product_code_other_panes"), "#", FormattedNumber(ds.Tables(0).Rows(0).Item("mm")))

                If Not IsDBNull(ds.Tables(0).Rows(0).Item("emissivity1")) And Not IsDBNull(ds.Tables(0).Rows(0).Item("emissivity2")) Then
                    .Emissivity1 = ds.Tables(0).Rows(0).Item("emissivity1")
                    .Emissivity2 = ds.Tables(0).Rows(0).Item("emissivity2")
                Else
                    Err.Raise(-1, "LoadOpticalDataProductThickness", "No emissivity")
                End If
                If Not IsDBNull(ds.Tables(0).Rows(0).Item("resistivity")) Then
                    .Resistivity = ds.Tables(0).Rows(0).Item("resistivity")
                Else
                    Err.Raise(-1, "LoadOpticalDataProductThickness", "No resistivity")
                End If
                If Not IsDBNull(ds.Tables(0).Rows(0).Item("flip_spectral_data")) Then
                    .FlipSpectralData = ds.Tables(0).Rows(0).Item("flip_spectral_data")
                Else
                    ' A null flip flag defaults to False, and null coating ids leave the defaults
                    ' of a new CSpectralDataProductThickness.
                    .FlipSpectralData = False
                End If
                If Not IsDBNull(ds.Tables(0).Rows(0).Item("side_1_coating_id")) Then
                    .Side1CoatingId = ds.Tables(0).Rows(0).Item("side_1_coating_id")
                End If
                If Not IsDBNull(ds.Tables(0).Rows(0).Item("side_2_coating_id")) Then
                    .Side2CoatingId = ds.Tables(0).Rows(0).Item("side_2_coating_id")
                End If
            End With

            ' The entry is cached only after every field has been read, so a load that raises
            ' leaves no partial entry.
            If m_spectral_data Is Nothing Then m_spectral_data = New Collection
            m_spectral_data.Add(pt, "pt" & product_thickness_id)

            LoadOpticalDataProductThickness = True
        Else
            error_message = "NO EMISSIVITY FOUND: product_thickness_id = " & product_thickness_id
        End If

        ds.Dispose()
        ds = Nothing
        Exit Function

err_handler:
        error_message = Err.Source & ": " & Err.Description
        Exit Function
        Resume
    End Function

    ''' <summary>
    ''' Loads internal transmittance per wavelength for an interlayer and caches it under in plus
    ''' the id. Returns False with error_message set when no rows come back or an error occurs; in
    ''' the error case the handler keeps only the description.
    ''' </summary>
    Private Function LoadSpectralDataInterlayer(ByRef interlayer_id As Short, ByRef error_message As String, ByRef con As SqlCeConnection) As Boolean

        On Error GoTo err_handler

        If IsSpectralDataLoaded("in" & interlayer_id) Then
            LoadSpectralDataInterlayer = True
            Exit Function
        End If

        Dim interlayer As New CSpectralDataInterlayer
        Dim row_number As Integer

        Dim ds As DataSet
        ds = BlackBox.Net.DBProxy.pr_get_spectral_data_interlayer(interlayer_id, con)

        If ds.Tables(0).Rows.Count > 0 Then

            Dim transmittance As Single
            Dim wavelength As Short

            For row_number = 0 To ds.Tables(0).Rows.Count - 1
                wavelength = ds.Tables(0).Rows(row_number)("wavelength_nm")
                transmittance = ds.Tables(0).Rows(row_number)("internal_transmittance")

                interlayer.Add(wavelength, transmittance)
            Next row_number

            If m_spectral_data Is Nothing Then m_spectral_data = New Collection
            m_spectral_data.Add(interlayer, "in" & interlayer_id)

            LoadSpectralDataInterlayer = True
        Else
            error_message = "NO SPECTRAL DATA FOUND: interlayer_id = " & interlayer_id
        End If
        ds.Dispose()
        ds = Nothing
        Exit Function

err_handler:
        error_message = Err.Description
    End Function

    ''' <summary>
    ''' Reads the argon, krypton, SF and xenon fractions and the product code from row 0, and caches
    ''' a CGas under ga plus the id. Returns False with error_message set when the gas is not found
    ''' or an error occurs.
    ''' </summary>
    Private Function LoadGas(ByRef gas_id As Short, ByRef error_message As String, ByRef con As SqlCeConnection) As Boolean

        On Error GoTo err_handler

        If IsSpectralDataLoaded("ga" & gas_id) Then
            LoadGas = True
            Exit Function
        End If

        Dim gas As CGas

        Dim ds As DataSet

        ds = BlackBox.Net.DBProxy.pr_get_gas(gas_id, con)

        If ds.Tables(0).Rows.Count > 0 Then

            gas = New CGas

            With gas
                .ProductCode = "" & ds.Tables(0).Rows(0)("product_code")
                .Argon = ds.Tables(0).Rows(0)("argon")
                .Krypton = ds.Tables(0).Rows(0)("krypton")
                .SF = ds.Tables(0).Rows(0)("sf")
                .Xenon = ds.Tables(0).Rows(0)("xenon")
            End With

            ' Unlike the other loaders, this one does not create m_spectral_data, so it relies on
            ' an earlier loader on the same instance having done so.
            m_spectral_data.Add(gas, "ga" & gas_id)

            LoadGas = True
        Else
            error_message = "NO GAS BREAKDOWN FOUND: gas_id = " & gas_id
        End If
        ds.Dispose()
        ds = Nothing
        Exit Function

err_handler:
        error_message = Err.Description

    End Function

    ''' <summary>
    ''' Reads a product thickness's ids and ratings from row 0 and decodes each rating id to text
    ''' through DBProxy.Decode, using a category number per rating. It caches the result as a
    ''' CNonOptical under pt plus the id. Callers in this class ignore the return value and read the
    ''' cache directly, so a failed load surfaces as an error when they read the cache.
    ''' </summary>
    Private Function LoadNonOpticalDataProductThickness(ByRef product_thickness_id As Short, ByRef error_message As String, ByRef con As SqlCeConnection) As Boolean

        On Error GoTo err_handler

        Dim n As New CNonOptical

        Dim ds As DataSet
        Dim dt As DataTable

        If IsNonOpticalDataLoaded("pt" & CStr(product_thickness_id)) Then
            LoadNonOpticalDataProductThickness = True
            Exit Function
        End If

        ds = BlackBox.Net.DBProxy.bp_product_thickness_read(product_thickness_id, con)

        dt = ds.Tables(0)
        With n

            .ProcessID = dt.Rows(0)("process_id")
            .IsPhonic = dt.Rows(0)("is_phonic")
            .ThicknessID = dt.Rows(0)("thickness_id")
            .ProductTypeID = dt.Rows(0)("product_type_id")
            .ProcessTypeID = dt.Rows(0)("process_type_id")

            .ReactionToFireValueID = ds.Tables(0).Rows(0).Item("reaction_to_fire_value_id")
            .ReactionToFireValueDecode = BlackBox.Net.DBProxy.Decode(.ReactionToFireValueID, 2, con)
            .ExternalFirePerformanceValueID = ds.Tables(0).Rows(0).Item("external_fire_performance_value_id")
            .ExternalFirePerformanceValueDecode = BlackBox.Net.DBProxy.Decode(.ExternalFirePerformanceValueID, 3, con)
            .BulletResistanceValueID = ds.Tables(0).Rows(0).Item("bullet_resistance_value_id")
            .BulletResistanceValueDecode = BlackBox.Net.DBProxy.Decode(.BulletResistanceValueID, 4, con)
            .ExplosionResistanceValueID = ds.Tables(0).Rows(0).Item("explosion_resistance_value_id")
            .ExplosionResistanceValueDecode = BlackBox.Net.DBProxy.Decode(.ExplosionResistanceValueID, 5, con)
            .BurglarResistanceValueID = ds.Tables(0).Rows(0).Item("burglar_resistance_value_id")
            .BurglarResistanceValueDecode = BlackBox.Net.DBProxy.Decode(.BurglarResistanceValueID, 6, con)
            .PendulumBodyImpactResistanceValueID = ds.Tables(0).Rows(0).Item("pendulum_body_impact_resistance_value_id")
            .PendulumBodyImpactResistanceValueDecode = BlackBox.Net.DBProxy.Decode(.PendulumBodyImpactResistanceValueID, 10, con)
            .TemperatureChangeDifferentialResistanceValueID = ds.Tables(0).Rows(0).Item("temperature_change_differential_resistance_value_id")
            .TemperatureChangeDifferentialResistanceValueDecode = BlackBox.Net.DBProxy.Decode(.TemperatureChangeDifferentialResistanceValueID, 11, con)
            ' A null inner value id is stored as 0 before decoding.
            .TemperatureChangeDifferentialResistanceInnerValueID = IIf(IsDBNull(ds.Tables(0).Rows(0).Item("temperature_change_differential_resistance_inner_value_id")), 0, ds.Tables(0).Rows(0).Item("temperature_change_differential_resistance_inner_value_id"))
            .TemperatureChangeDifferentialResistanceInnerValueDecode = BlackBox.Net.DBProxy.Decode(.TemperatureChangeDifferentialResistanceInnerValueID, 11, con)

            .LoadResistance = ds.Tables(0).Rows(0).Item("load_resistance")
            ' The thickness in mm comes from a second query, the same lookup the optical loader
            ' uses.
            .ProductThickness = BlackBox.Net.DBProxy.pr_product_type_from_product_thickness(product_thickness_id, con).Tables(0).Rows(0).Item("mm")
        End With

        If m_non_optical_data Is Nothing Then m_non_optical_data = New Collection
        m_non_optical_data.Add(n, "pt" & CStr(product_thickness_id))

        LoadNonOpticalDataProductThickness = True

        Exit Function

err_handler:

        error_message = Err.Description
        Exit Function
        Resume
    End Function

    ''' <summary>
    ''' Probes the collection by key. A missing key, or a collection not yet created, raises, and
    ''' the handler turns that into False. VarType only forces the lookup, and its result is not
    ''' used.
    ''' </summary>
    Private Function IsSpectralDataLoaded(ByRef key As String) As Boolean
        Dim vt As Short

        On Error GoTo err_handler

        vt = VarType(m_spectral_data.Item(key))

        IsSpectralDataLoaded = True
        Exit Function

err_handler:
        IsSpectralDataLoaded = False
    End Function

    ''' <summary>
    ''' Same probe as IsSpectralDataLoaded on the same collection, so it reports whether any pt
    ''' entry exists, not whether its emissivity fields are set.
    ''' </summary>
    Private Function IsEmissivityLoaded(ByRef key As String) As Boolean
        Dim vt As Short

        On Error GoTo err_handler

        vt = VarType(m_spectral_data.Item(key))

        IsEmissivityLoaded = True
        Exit Function

err_handler:
        IsEmissivityLoaded = False
    End Function

    ''' <summary>
    ''' Same probe, against the non-optical cache.
    ''' </summary>
    Private Function IsNonOpticalDataLoaded(ByRef key As String) As Boolean
        Dim vt As Short

        On Error GoTo err_handler

        vt = VarType(m_non_optical_data.Item(key))

        IsNonOpticalDataLoaded = True
        Exit Function

err_handler:
        IsNonOpticalDataLoaded = False
    End Function

    ''' <summary>
    ''' Derives a laminate's non-optical ratings from its nested signature. Glass and interlayer
    ''' thicknesses fill the parameters of prepared lookup commands, and then burglar, bullet,
    ''' pendulum and sound insulation ratings are each taken from the first matching row or set to
    ''' NPD. It also returns the product thickness id of a matching sound laminate, which
    ''' CalculateNonOptical uses in its own lookups. There is no error handler, so failures raise to
    ''' the caller.
    ''' </summary>
    Private Function CalculateNonOpticalLaminate(ByRef signature As String, ByRef con As SqlCeConnection) As CNonOptical

        Dim pane_number As Short = 0
        Dim interlayer_number As Short = 0
        Dim item As CItem
        Dim types As CNonOptical
        Dim nonOptical As CNonOptical

        Dim cmdBurglar As SqlCeCommand = BlackBox.Net.DBProxy.pr_lookup_laminate_burglar_resistance(con)
        Dim cmdBullet As SqlCeCommand = BlackBox.Net.DBProxy.pr_lookup_laminate_bullet_resistance(con)
        Dim cmdPendulumBodyImpactResistance As SqlCeCommand = BlackBox.Net.DBProxy.pr_lookup_laminate_pendulum_body_impact_resistance(con)
        Dim cmdSoundInsulation As SqlCeCommand = BlackBox.Net.DBProxy.pr_lookup_laminate_sound_insulation(con)
        Dim cmdSoundInsulationProductThickness As SqlCeCommand = BlackBox.Net.DBProxy.pr_lookup_sound_laminate_matching_thickness(con)
        Dim cmdIsPhonic As SqlCeCommand = BlackBox.Net.DBProxy.pr_lookup_interlayer_is_phonic(con)

        Dim da As SqlCeDataAdapter
        Dim ds As DataSet

        nonOptical = New CNonOptical

        ' Fire and explosion ratings are fixed to NPD for laminates.
        With nonOptical
            .ResistanceToFire = "NPD"
            .ReactionToFireValueDecode = "NPD"
            .ExternalFirePerformanceValueDecode = "NPD"
            .ExplosionResistanceValueDecode = "NPD"
        End With

        Dim interlayer_thickness As Single
        Dim total_thickness As Single
        Dim ret_msg As String

        For Each item In ToCollection(signature)
            Select Case item.key
                Case "pt"
                    pane_number += 1
                    ' The load result is ignored; reading the cache on the next line raises if the
                    ' load failed.
                    LoadNonOpticalDataProductThickness(CShort(item.id), ret_msg, con)

                    types = m_non_optical_data("pt" & item.id)

                    ' Pane parameters are numbered in signature order, and the thickness is
                    ' rounded to a whole number, e.g. 5.8 becomes 6.
                    cmdBurglar.Parameters("@pane_" & pane_number & "_thickness").Value = VB6.Format(types.ProductThickness, "0")
                    cmdBullet.Parameters("@pane_" & pane_number & "_thickness").Value = VB6.Format(types.ProductThickness, "0")

                    total_thickness += types.ProductThickness
                    ' The temperature change rating is combined pane by pane through Minimum,
                    ' starting from the value of a new CNonOptical.
                    nonOptical.TemperatureChangeDifferentialResistanceValueDecode = Minimum(nonOptical.TemperatureChangeDifferentialResistanceValueDecode, types.TemperatureChangeDifferentialResistanceValueDecode)


                Case "in"
                    interlayer_number += 1

                    ' Interlayer thicknesses are summed into one total and also passed
                    ' individually with two decimals, e.g. 0.5 becomes 0.50.
                    interlayer_thickness += item.Value

                    cmdBurglar.Parameters("@interlayer_" & interlayer_number & "_thickness").Value = VB6.Format(item.Value, "0.00")
                    cmdBullet.Parameters("@interlayer_" & interlayer_number & "_thickness").Value = VB6.Format(item.Value, "0.00")

                    cmdIsPhonic.Parameters("@interlayer_id").Value = item.id
                    ' The phonic flag is read from the command's return value parameter, and one
                    ' phonic interlayer is enough to mark the whole laminate phonic.
                    cmdIsPhonic.ExecuteScalar()
                    If cmdIsPhonic.Parameters("@RETURN_VALUE").Value = 1 Then _
                    nonOptical.IsPhonic = True


            End Select

        Next item

        da = New SqlCeDataAdapter(cmdBurglar)
        ds = New DataSet
        da.Fill(ds)
        If ds.Tables(0).Rows.Count > 0 Then
            nonOptical.BurglarResistanceValueDecode = ds.Tables(0).Rows(0)("burglar_resistance")
        Else
            nonOptical.BurglarResistanceValueDecode = "NPD"
        End If

        da = New SqlCeDataAdapter(cmdBullet)
        ds = New DataSet
        da.Fill(ds)
        If ds.Tables(0).Rows.Count > 0 Then
            nonOptical.BulletResistanceValueDecode = ds.Tables(0).Rows(0)("bullet_resistance")
        Else
            nonOptical.BulletResistanceValueDecode = "NPD"
        End If

        cmdPendulumBodyImpactResistance.Parameters("@interlayer_thickness").Value = interlayer_thickness
        ' Nominal thickness is glass plus interlayer thickness to one decimal, e.g. 4 + 4 + 0.76 =
        ' 8.76 gives 8.8. The same figure becomes the load resistance and keys both sound lookups.
        cmdPendulumBodyImpactResistance.Parameters("@total_nominal_thickness").Value = VB6.Format(interlayer_thickness + total_thickness, "0.0")
        da = New SqlCeDataAdapter(cmdPendulumBodyImpactResistance)
        ds = New DataSet
        da.Fill(ds)
        If ds.Tables(0).Rows.Count > 0 Then
            nonOptical.PendulumBodyImpactResistanceValueDecode = ds.Tables(0).Rows(0)("pendulum_body_impact_resistance")
        Else
            nonOptical.PendulumBodyImpactResistanceValueDecode = "NPD"
        End If

        nonOptical.LoadResistance = VB6.Format(interlayer_thickness + total_thickness, "0.0")

        cmdSoundInsulation.Parameters("@nominal_thickness").Value = VB6.Format(interlayer_thickness + total_thickness, "0.0")
        da = New SqlCeDataAdapter(cmdSoundInsulation)
        ds = New DataSet
        da.Fill(ds)
        If ds.Tables(0).Rows.Count > 0 Then
            nonOptical.SoundInsulation = ds.Tables(0).Rows(0)("sound_insulation")
        Else
            nonOptical.SoundInsulation = "NPD"
        End If

        cmdSoundInsulationProductThickness.Parameters("@nominal_thickness").Value = VB6.Format(interlayer_thickness + total_thickness, "0.0")
        cmdSoundInsulationProductThickness.Parameters("@is_phonic").Value = nonOptical.IsPhonic
        da = New SqlCeDataAdapter(cmdSoundInsulationProductThickness)
        ds = New DataSet
        da.Fill(ds)
        ' If no sound laminate matches, ProductThicknessID keeps its default from a new
        ' CNonOptical.
        If ds.Tables(0).Rows.Count > 0 Then
            nonOptical.ProductThicknessID = ds.Tables(0).Rows(0)("product_thickness_id")
        End If

        CalculateNonOpticalLaminate = nonOptical


    End Function
End Class
