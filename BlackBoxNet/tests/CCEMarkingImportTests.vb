Imports System.Data.SqlServerCe
Imports Xunit

Public Class CCEMarkingImportTests

    ''' <summary>
    ''' The spectrum database built beside the tests from the shipped SQL, named as the program
    ''' names it.
    ''' </summary>
    Friend Shared ReadOnly Connection As String = "Data Source = " & AppDomain.CurrentDomain.BaseDirectory & "\spectrum.sdf"

    ''' <summary>
    ''' Hands back whatever CalculateOptical returns, and the tests expect Nothing whenever
    ''' error_message is filled. The warning text is collected but dropped, so only the error text
    ''' reaches callers, through the optional ByRef argument.
    ''' </summary>
    Friend Shared Function Optical(ByVal signature As String, Optional ByRef error_message As String = "") As CIGU
        Dim warning_message As String = ""
        Return New CCEMarkingImport().CalculateOptical(signature, error_message, warning_message, Connection)
    End Function

    Friend Shared Function NonOptical(ByVal signature As String, Optional ByRef error_message As String = "") As CNonOptical
        Return New CCEMarkingImport().CalculateNonOptical(signature, error_message, Connection)
    End Function

    ''' <summary>
    ''' Reads the single row with the given id and spreads it over a 0..2500 array indexed by the
    ''' column name, so a column named 550 fills values(550). Columns whose names are not numbers
    ''' are skipped, and any index with no column stays 0. The query must return a row, or Rows(0)
    ''' throws.
    ''' </summary>
    Private Shared Function Spectrum(ByVal table As String, ByVal id As Integer, ByVal con As SqlCeConnection) As Single()
        Dim ds As New DataSet
        Call New SqlCeDataAdapter(New SqlCeCommand("SELECT * FROM " & table & " WHERE id = " & id, con)).Fill(ds)
        Dim values(2500) As Single
        For Each column As DataColumn In ds.Tables(0).Columns
            If IsNumeric(column.ColumnName) AndAlso column.ColumnName <> "id" Then values(CInt(column.ColumnName)) = ds.Tables(0).Rows(0)(column)
        Next
        Return values
    End Function

    ''' <summary>
    ''' Adds a pane from the database rows, as the data stand, with its sides swapped when reversed.
    ''' </summary>
    Private Shared Sub AddPane(ByVal igu As CIGU, ByVal id As Short, ByVal reversed As Boolean)
        ' The connection is closed by Using once the thickness row and all three spectra are read,
        ' so each AddPane call opens its own.
        Using con As New SqlCeConnection(Connection)
            Dim ds As New DataSet
            Call New SqlCeDataAdapter(New SqlCeCommand("SELECT * FROM PRODUCT_THICKNESSES pth JOIN THICKNESSES th ON th.id = pth.thickness_id WHERE pth.id = " & id, con)).Fill(ds)
            Dim row As DataRow = ds.Tables(0).Rows(0)
            Dim t As Single() = Spectrum("CROSS_TRANSMISSION", id, con)
            Dim r1 As Single() = Spectrum("CROSS_REFLECTION_SIDE_1", id, con)
            Dim r2 As Single() = Spectrum("CROSS_REFLECTION_SIDE_2", id, con)
            ' Only the side-dependent inputs are swapped: the emissivities and the two reflection
            ' spectra trade places, while the transmission spectrum is passed unchanged.
            If reversed Then
                igu.AddGlass(id, row("mm"), "", row("resistivity"), row("emissivity2"), row("emissivity1"), t, r2, r1)
            Else
                igu.AddGlass(id, row("mm"), "", row("resistivity"), row("emissivity1"), row("emissivity2"), t, r1, r2)
            End If
        End Using
    End Sub

    <Fact>
    Public Sub ValidateSignatureRefusesZeroCavity()
        Dim message As String = ""
        ' The same three-pane signature fails only because of ca0 and passes with ca16. The
        ' message is cleared between the calls so the second assert checks that a valid signature
        ' writes nothing into it.
        Assert.False(New CCEMarkingImport().ValidateSignature("pt1,cs1,ga2,ca0,pt3,cs1", message))
        Assert.Equal("Cavity thickness 0", message)
        message = ""
        Assert.True(New CCEMarkingImport().ValidateSignature("pt1,cs1,ga2,ca16,pt3,cs1", message))
        Assert.Equal("", message)
    End Sub

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub CalculatesDoubleUnitFromTheData(ByVal reversed As Boolean)
        Dim error_message As String = ""
        ' The cs token on the last pane drives the reversal, with cs2 matching the hand-built unit
        ' whose third pane has its sides swapped.
        Dim igu As CIGU = Optical("pt1,cs1,ga2,ca16,pt3,cs" & If(reversed, "2", "1"), error_message)

        Dim expected As New CIGU
        expected.CalculationStandard = "EN410/673"
        AddPane(expected, 1, False)
        expected.AddSpacer(2, 16, 90)
        AddPane(expected, 3, reversed)
        ' The expected unit is built pane by pane from the same database rows, so any gap between
        ' import and direct calculation shows up in the comparisons below, which allow three
        ' decimal places.
        Assert.True(expected.Calculate())

        Assert.Equal("", error_message)
        Assert.Equal(expected.u, igu.u, 3)
        Assert.Equal(expected.LT, igu.LT, 3)
        Assert.Equal(expected.LR1, igu.LR1, 3)
        Assert.Equal(expected.LR2, igu.LR2, 3)
        Assert.Equal(expected.g, igu.g, 3)
        ' The stored signature keeps panes, gas and cavity but drops every cs token.
        Assert.Equal("pt1,ga2,ca16,pt3", igu.signature)
        Assert.Equal("4F-16Ar-4LE", igu.ProductCode)
    End Sub

    <Fact>
    Public Sub CalculatesTripleUnitAndSecondaryCavity()
        Dim triple As CIGU = Optical("pt1,cs1,ga2,ca12,pt1,cs1,ga2,ca12,pt3,cs2")
        Assert.Equal(3, triple.NumberOfGlazings)
        Assert.Equal("4F-12Ar-4F-12Ar-4LE", triple.ProductCode)
        ' The triple unit must come out at least 1 below the double unit built from the same outer
        ' panes, and not below 1.
        Assert.InRange(triple.LT, 1, Optical("pt1,cs1,ga2,ca12,pt3,cs2").LT - 1)

        ' A se token in place of ga gives a product code joined with + instead of the gas label,
        ' and it still counts as one spacer.
        Dim secondary As CIGU = Optical("pt1,cs1,se1,ca100,pt3,cs2")
        Assert.Equal("4F+100+4LE", secondary.ProductCode)
        Assert.Equal(1, CInt(secondary.NumberOfSpacers))
    End Sub

    <Fact>
    Public Sub UnknownProductThicknessGivesError()
        Dim error_message As String = ""
        ' An unknown product thickness id stops the import with Nothing and a non-empty error, not
        ' an exception.
        Assert.Null(Optical("pt99,cs1,ga2,ca16,pt1,cs1", error_message))
        Assert.NotEqual("", error_message)
    End Sub

    <Fact>
    Public Sub NonOpticalFromTheLookups()
        Dim error_message As String = ""
        Dim n As CNonOptical = NonOptical("pt1,cs1,ga2,ca16,pt2,cs1", error_message)
        Assert.Equal("", error_message)
        ' Expected strings come from the lookup tables in the test database. Values that differ
        ' per pane are joined with +.
        Assert.Equal("35 (-1;-5)", n.SoundInsulation)
        Assert.Equal("E 30", n.ResistanceToFire)
        Assert.Equal("A1", n.ReactionToFireValueDecode)
        Assert.Equal("NPD+NPD", n.PendulumBodyImpactResistanceValueDecode)
        Assert.Equal("40+40", n.TemperatureChangeDifferentialResistanceValueDecode)
        Assert.Equal("4+6", n.LoadResistance)
    End Sub

    <Fact>
    Public Sub NonOpticalWithoutMatchingRowsIsNPD()
        ' Where no lookup row matches, NPD is reported, both for whole-unit values and for each
        ' pane inside a + pair.
        Dim n As CNonOptical = NonOptical("pt4,cs1,ga1,ca16,pt2,cs1")
        Assert.Equal("NPD", n.SoundInsulation)
        Assert.Equal("NPD", n.ResistanceToFire)
        Assert.Equal("1(C)1+NPD", n.PendulumBodyImpactResistanceValueDecode)
        Assert.Equal("200+40", n.TemperatureChangeDifferentialResistanceValueDecode)
        Assert.Equal("NPD", n.LoadResistance)
    End Sub

    <Fact>
    Public Sub CalculatesUnitWithLaminatedPane()
        Dim error_message As String = ""
        ' A parenthesised group is one laminated pane built from two panes with an interlayer and
        ' its thickness. Its cs tokens are dropped from the stored signature like the outer ones.
        Dim igu As CIGU = Optical("pt1,cs1,ga2,ca16,(pt1,cs1,in1,it0.76,pt1,cs1),cs1", error_message)
        Assert.Equal("", error_message)
        Assert.Equal("pt1,ga2,ca16,(pt1,in1,it0.76,pt1)", igu.signature)
        Assert.InRange(igu.LT, 1, Optical("pt1,cs1,ga2,ca16,pt1,cs1").LT - 1)

        ' An unknown pane inside the laminate fails the whole import just as it does outside.
        Assert.Null(Optical("pt1,cs1,ga2,ca16,(pt99,cs1,in1,it0.76,pt1,cs1),cs1", error_message))
        Assert.NotEqual("", error_message)

        ' A pane coated on side 2 is refused in a laminate as one coated on side 1 is.
        error_message = ""
        Assert.Null(Optical("pt2,cs1,ga2,ca16,(pt1,cs1,in1,it0.76,pt3,cs1),cs1", error_message))
        Assert.Contains("Laminate uses coated glasses", error_message)
    End Sub

    <Theory>
    <InlineData(1, "37 (-1;-5)")>
    <InlineData(2, "40 (-2;-6)")>
    Public Sub NonOpticalFromTheLaminateLookups(ByVal interlayer As Integer, ByVal sound As String)
        Dim error_message As String = ""
        ' Only the interlayer id changes between the two cases, and the expected sound value
        ' changes with it.
        Dim n As CNonOptical = NonOptical("pt1,cs1,ga2,ca16,(pt1,cs1,in" & interlayer & ",it0.76,pt1,cs1),cs1", error_message)
        Assert.Equal("", error_message)
        Assert.Equal("P2A", n.BurglarResistanceValueDecode)
        Assert.Equal("BR1-S", n.BulletResistanceValueDecode)
        Assert.Equal("NPD+1B1", n.PendulumBodyImpactResistanceValueDecode)
        ' The phonic interlayer picks the phonic laminate for the unit's sound insulation.
        Assert.Equal(sound, n.SoundInsulation)
        Assert.Equal("NPD", n.ResistanceToFire)
        Assert.Equal("4+8.8", n.LoadResistance)
    End Sub

    <Fact>
    Public Sub NonOpticalOfUnmatchedLaminateIsNPD()
        Dim error_message As String = ""
        ' A laminate of pt2 with a 0.38 interlayer has no matching rows, so every
        ' laminate-dependent value falls back to NPD without raising an error.
        Dim n As CNonOptical = NonOptical("pt1,cs1,ga2,ca16,(pt2,cs1,in1,it0.38,pt2,cs1),cs1", error_message)
        Assert.Equal("", error_message)
        Assert.Equal("NPD", n.BurglarResistanceValueDecode)
        Assert.Equal("NPD", n.BulletResistanceValueDecode)
        Assert.Equal("NPD+NPD", n.PendulumBodyImpactResistanceValueDecode)
        Assert.Equal("NPD", n.SoundInsulation)

        ' A laminate pane with no temperature change resistance leaves the other pane's value.
        n = NonOptical("pt1,cs1,ga2,ca16,(pt8,cs1,in1,it0.76,pt1,cs1),cs1", error_message)
        Assert.Equal("", error_message)
        Assert.Equal("40+40", n.TemperatureChangeDifferentialResistanceValueDecode)
    End Sub
End Class
