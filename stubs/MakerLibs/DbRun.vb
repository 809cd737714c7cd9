' Part of the stand-in for the maker's shared libraries: runs SQL with parameters on the stand-in
' Oracle connection. Values are bound in order as @p0, @p1, ...
Friend Module DbRun

    Friend Function Table(ByVal cnn As OracleConnection, ByVal strSQL As String, ByVal ParamArray values() As Object) As DataTable
        Dim dtb As New DataTable
        Using cmd = cnn.CreateCommand()
            cmd.CommandText = strSQL
            For i = 0 To values.Length - 1
                Dim prm = cmd.CreateParameter()
                prm.ParameterName = "@p" & i
                prm.Value = values(i)
                cmd.Parameters.Add(prm)
            Next
            Using rdr = cmd.ExecuteReader()
                For i = 0 To rdr.FieldCount - 1
                    dtb.Columns.Add(rdr.GetName(i), rdr.GetFieldType(i))
                Next
                Dim row(rdr.FieldCount - 1) As Object
                While rdr.Read()
                    rdr.GetValues(row)
                    dtb.Rows.Add(row)
                End While
            End Using
        End Using
        Return dtb
    End Function

    ''' <summary>The first row of the query, or Nothing when there is none.</summary>
    Friend Function FirstRow(ByVal cnn As OracleConnection, ByVal strSQL As String, ByVal ParamArray values() As Object) As DataRow
        Dim dtb = Table(cnn, strSQL, values)
        If dtb.Rows.Count = 0 Then Return Nothing
        Return dtb.Rows(0)
    End Function

    ''' <summary>Text of a column, "" when null.</summary>
    Friend Function Str(ByVal row As DataRow, ByVal col As String) As String
        If IsDBNull(row(col)) Then Return ""
        Return row(col).ToString
    End Function

    ''' <summary>Number of a column, 0 when null.</summary>
    Friend Function Num(ByVal row As DataRow, ByVal col As String) As Decimal
        If IsDBNull(row(col)) Then Return 0
        Return CDec(row(col))
    End Function

End Module
