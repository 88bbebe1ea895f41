''' <summary>
''' Calculates a unit of a laminate (two 4 mm panes with 0.76 mm PVB), a 16 mm argon cavity and a
''' clear 4 mm pane from made-up spectra, and prints its values.
''' </summary>
Module Program

    ''' <summary>
    ''' A spectrum every 5 nm up to 2500 nm: value above 380 nm, nothing below.
    ''' </summary>
    Function Spectrum(ByVal value As Single) As Single()
        Dim values(2500) As Single
        For nm As Integer = 380 To 2500 Step 5
            values(nm) = value
        Next
        Return values
    End Function

    Sub Main()
        Dim laminate As New CLaminate
        laminate.AddGlass(1, 4, Spectrum(0.89), 0, 0)
        laminate.AddInterlayer(1, 0.76, Spectrum(0.98))
        laminate.AddGlass(1, 4, Spectrum(0.89), 0, 0)
        If Not laminate.Validate() OrElse Not laminate.Calculate() Then
            Console.WriteLine(laminate.ErrorMessage)
            Return
        End If

        Dim igu As New CIGU
        igu.CalculationStandard = "EN410/673"
        igu.AddGlass(0, laminate.Thickness, laminate.Signature, laminate.resistivity, laminate.Emissivity1, laminate.Emissivity2, laminate.trans1, laminate.reflex11, laminate.reflex12, "4.4.2")
        igu.AddSpacer(2, 16, 90, 0, 0, 0, "16Ar")
        igu.AddGlass(1, 4, "", 1, 0.837, 0.837, Spectrum(0.89), Spectrum(0.08), Spectrum(0.08), "4")
        If Not igu.Validate() OrElse Not igu.Calculate() Then
            Console.WriteLine(igu.ErrorMessage)
            Return
        End If

        Console.WriteLine("U  = " & igu.u.ToString("0.00") & " W/m²K")
        Console.WriteLine("LT = " & igu.LT.ToString("0.0") & " %")
        Console.WriteLine("g  = " & igu.g.ToString("0.00"))
        Console.WriteLine("signature: " & igu.signature)
    End Sub
End Module
