' Parses pipe-delimited rows, loads lookup collections from a SQL Server CE database, builds and
' parses comma-separated signature strings, and formats numbers and dates. Each loader takes an
' already open connection (as OpenDBConn returns), runs a command from SetUpCMD through a data
' adapter, fills a DataSet, and copies one column pair of the first table into a Collection keyed
' with a trailing underscore. GenerateSignature produces comma-terminated tokens, and ToCollection
' reads tokens back in pairs into CItem objects.
Imports Microsoft.VisualBasic.Compatibility

Module General

    Function SplitAlcibRow(ByRef row As String, ByRef field_number As Integer) As String
        Dim ptr As Integer
        Dim field_start As Integer = 1
        ptr = 1
        ' Each pass moves field_start just past the next pipe. For field 3 of "a|b|c|", it becomes
        ' 3, then 5, and the loop stops with ptr = 3. Field 1 starts at position 1 with no search.
        Do While ptr < field_number And (field_start > 0)
            field_start = InStr(field_start, row, "|")
            If field_start > 0 Then field_start += 1
            ptr = ptr + 1
        Loop
        ' A field past the last pipe, or starting at or past the last character, is not read, so
        ' the function returns Nothing.
        If field_start > 0 And field_start < Len(row) Then
            ' The length runs to the next pipe, so the field is read only when a pipe follows it.
            ' For the example above this gives "c".
            SplitAlcibRow = Mid(row, field_start, InStr(field_start, row, "|") - field_start)
        End If
    End Function

    Function GlobalDateFromAlcibDate(ByRef alcib_date As String) As String
        ' Dots become slashes so VB6.Format can read the value as a date and print it as day,
        ' abbreviated month and four-digit year.
        Return VB6.Format(Replace(alcib_date, ".", "/"), "dd mmm yyyy")
    End Function

    Function OpenDBConn(ByRef connection_string As String) As SqlServerCe.SqlCeConnection
        Dim con As New SqlServerCe.SqlCeConnection
        con.ConnectionString = connection_string
        ' The connection is returned open, and closing it is left to the caller.
        con.Open()
        Return con
    End Function

    Function ChangeCommasToDots(ByRef string_number As String) As String
        Return Replace(string_number, ",", ".")
    End Function

    Function LoadAlcibInterlayers(ByRef con As SqlServerCe.SqlCeConnection) As Collection
        Dim interlayers As New Collection
        Dim dataset As New DataSet
        Dim cmd As SqlServerCe.SqlCeCommand
        cmd = SetUpCMD("pr_alcib_interlayers_list", con)
        Dim dap As New SqlServerCe.SqlCeDataAdapter(cmd)
        dap.Fill(dataset)
        For row_number As Integer = 0 To dataset.Tables(0).Rows.Count - 1
            ' The appended "_" makes the numeric id a string key. Collection.Add raises an error
            ' if a key repeats.
            interlayers.Add(Item:=dataset.Tables(0).Rows(row_number)("alcib_product_code"), key:=dataset.Tables(0).Rows(row_number)("interlayer_id") & "_")
        Next
        dataset.Dispose()
        dataset = Nothing
        Return interlayers
    End Function

    Function LoadAlcibProductThicknesses(ByRef con As SqlServerCe.SqlCeConnection) As Collection
        Dim product_thicknesses As New Collection
        Dim dataset As New DataSet
        Dim cmd As SqlServerCe.SqlCeCommand
        cmd = SetUpCMD("pr_alcib_product_thicknesses_list", con)
        Dim dap As New SqlServerCe.SqlCeDataAdapter(cmd)
        dap.Fill(dataset)
        For row_number As Integer = 0 To dataset.Tables(0).Rows.Count - 1
            product_thicknesses.Add(Item:=dataset.Tables(0).Rows(row_number)("alcib_product_code"), key:=dataset.Tables(0).Rows(row_number)("product_thickness_id") & "_")
        Next
        dataset.Dispose()
        dataset = Nothing
        Return product_thicknesses
    End Function

    Function LoadAlcibGasses(ByRef con As SqlServerCe.SqlCeConnection) As Collection
        Dim gasses As New Collection
        Dim dataset As New DataSet
        Dim cmd As SqlServerCe.SqlCeCommand
        cmd = SetUpCMD("pr_alcib_gasses_list", con)
        Dim dap As New SqlServerCe.SqlCeDataAdapter(cmd)
        dap.Fill(dataset)
        For row_number As Integer = 0 To dataset.Tables(0).Rows.Count - 1
            ' Unlike the other two loaders, this one is keyed by product code and stores gas_id as
            ' the item.
            gasses.Add(Item:=dataset.Tables(0).Rows(row_number)("gas_id"), key:=dataset.Tables(0).Rows(row_number)("alcib_product_code") & "_")
        Next
        dataset.Dispose()
        dataset = Nothing
        Return gasses
    End Function

    ''' <summary>
    ''' CommandType is not set, so the name is used as the command text as it stands.
    ''' </summary>
    Function SetUpCMD(ByRef stored_proc_name As String, ByRef con As SqlServerCe.SqlCeConnection) As SqlServerCe.SqlCeCommand
        Dim cmd As New SqlServerCe.SqlCeCommand
        With cmd
            .CommandText = stored_proc_name
            .Connection = con
        End With
        Return cmd
    End Function

    Function GenerateSignature(ByRef product_thickness_id As Integer, ByRef gas_id As Integer, ByRef interlayer_id As Integer, ByRef Thickness As Single) As String
        GenerateSignature = ""
        ' Only the first nonzero id counts, in the order product thickness, gas, interlayer. For
        ' example, gas_id 3 with thickness 12 gives "ga3,ca12,", and all zeros give "".
        If product_thickness_id <> 0 Then
            GenerateSignature = "pt" & product_thickness_id
        ElseIf gas_id <> 0 Then
            GenerateSignature = "ga" & gas_id & ",ca" & Thickness
        ElseIf interlayer_id <> 0 Then
            GenerateSignature = "in" & interlayer_id & ",it" & Thickness
        End If
        If GenerateSignature <> "" Then GenerateSignature = GenerateSignature & ","
    End Function

    Function ToCollection(ByVal signature As String) As Collection
        signature = signature & ","   ' add terminating comma for easier processing
        Dim col As New Collection
        Dim a As CItem
        Dim pos2 As Short
        Dim pos As Short
        Dim s As String
        pos = 1
        ' Each entry uses two tokens: a key-and-id token, then a value token whose first two
        ' characters are skipped. For example, "in4,it0.76" gives key "in", id 4 and value 0.76.
        Do While pos < Len(signature)
            pos2 = InStr(pos + 1, signature, ",")
            s = Mid(signature, pos, pos2 - pos)
            a = New CItem
            If Left(s, 1) = "(" Then ' a (product specific) layer or fill gas
                a.key = "la"
                ' A parenthesised id may contain commas, so the id runs to ")" and pos2 is moved
                ' onto the comma after it.
                pos2 = InStr(pos + 1, signature, ")")
                a.id = Mid(signature, pos + 1, pos2 - pos - 1)
                pos2 = pos2 + 1
            Else
                a.key = Left(s, 2)
                a.id = Val(Mid(s, 3))
            End If
            pos = pos2 + 1
            pos2 = InStr(pos + 1, signature, ",")
            s = Mid(signature, pos, pos2 - pos)
            a.value = Val(Mid(s, 3))
            col.Add(a)
            pos = pos2 + 1
        Loop
        Return col
    End Function

    Function Minimum(ByRef OriginalValue, ByRef NewValue) As String
        ' An empty original takes a numeric new value. When both are numeric, the smaller one is
        ' kept, so "5" and "3" give "3". In every other case the original is kept.
        If IsNumeric(NewValue) And OriginalValue = "" Then
            Minimum = NewValue
        ElseIf (IsNumeric(OriginalValue) And IsNumeric(NewValue)) Then
            If CSng(OriginalValue) < CSng(NewValue) Then
                Minimum = OriginalValue
            Else : Minimum = NewValue
            End If
        Else : Minimum = OriginalValue
        End If
    End Function

    Function ItemExistsInCollection(ByRef key As String, ByRef col As Collection) As Boolean
        On Error GoTo notfound
        Dim a As Single
        ' A missing key raises an error that jumps to notfound. Execution then falls through to
        ' End Function, which returns the default False.
        a = VarType(col.Item(key))   'test forces error if item not present
        Return True
notfound:
    End Function

    Function IsEven(ByRef v As Short) As Boolean
        IsEven = ((v Mod 2) = 0)
    End Function

    Function InDebug() As Boolean
        On Error GoTo notdebug
#If DEBUG Then
        ' In DEBUG builds the raised error diverts to notdebug, which returns True.
        Err.Raise(-1)
#End If
        Return False

notdebug:
        Return True
    End Function

    Function FormattedNumber(ByRef n As String) As String
        Dim p As Short
        p = InStr(1, n, ".")
        Dim s As String
        ' Here p is nonzero only when a dot exists. The zero padding ensures that Mid(s, 3, 1),
        ' the second decimal digit, always exists. For example, "2.50" gives "2.5" and "2.57"
        ' gives "2.57".
        If p Then
            s = Mid(n, p)
            s = s & "00000000000000"
            If Mid(s, 3, 1) <> "0" Then
                FormattedNumber = VB6.Format(n, "0.00")
            Else
                FormattedNumber = VB6.Format(n, "0.0")
            End If
        Else
            FormattedNumber = VB6.Format(n, "0")
        End If
    End Function

    Sub WriteToLog(ByRef msg As String)
        Const LOGFILE As String = "log.txt"
        ' File number 1 is fixed. The log is opened and closed on every call, and each line starts
        ' with the current timestamp.
        FileOpen(1, LOGFILE, OpenMode.Append)
        PrintLine(1, Now & " " & msg)
        FileClose(1)
    End Sub


End Module
