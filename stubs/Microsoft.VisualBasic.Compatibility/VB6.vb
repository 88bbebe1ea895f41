' Stand-in for the Visual Basic 6 compatibility library (Microsoft.VisualBasic.Compatibility),
' which is Windows-only: VB6.Format and VB6.CopyArray as the project calls them.
Namespace Microsoft.VisualBasic.Compatibility

    Public Module VB6

        ''' <summary>
        ''' Numbers take a .NET number format ("0.00"); dates a VB6 date format, where m is the month
        ''' ("dd mmm yyyy"); anything else comes back as text.
        ''' </summary>
        Public Function Format(ByVal expression As Object, Optional ByVal style As String = "") As String
            If IsNumeric(expression) Then
                Return CDbl(expression).ToString(style, Globalization.CultureInfo.InvariantCulture)
            ElseIf IsDate(expression) Then
                Return CDate(expression).ToString(style.Replace("m", "M"), Globalization.CultureInfo.InvariantCulture)
            End If
            Return CStr(expression)
        End Function

        Public Function CopyArray(ByVal source As System.Array) As System.Array
            Return CType(source.Clone(), System.Array)
        End Function
    End Module
End Namespace
