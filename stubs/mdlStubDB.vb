'Replacement for the maker's shared database helpers: small queries on the PostgreSQL database
'in stubs/db, shared by the replacement master classes below.
Friend Module mdlStubDB

    ''' <summary>SQLを実行して結果を表で返す（値はパラメータ @p0, @p1 ... で渡す）</summary>
    Friend Function fncQuery(ByVal cnn As NpgsqlConnection, ByVal strSQL As String, ByVal ParamArray objP() As Object) As DataTable
        Dim dt As New DataTable
        Using cmd As New NpgsqlCommand(strSQL, cnn)
            For i As Integer = 0 To objP.Length - 1
                cmd.Parameters.AddWithValue("p" & i, objP(i))
            Next
            Using da As New NpgsqlDataAdapter(cmd)
                da.Fill(dt)
            End Using
        End Using
        Return dt
    End Function

    ''' <summary>１行目を返す（無ければ Nothing）</summary>
    Friend Function fncRow(ByVal cnn As NpgsqlConnection, ByVal strSQL As String, ByVal ParamArray objP() As Object) As DataRow
        Dim dt As DataTable = fncQuery(cnn, strSQL, objP)
        If dt.Rows.Count = 0 Then Return Nothing
        Return dt.Rows(0)
    End Function

    ''' <summary>
    ''' 呼出側が追加したキー列（同名のＤＢ列）を会社分すべて読み込む。
    ''' </summary>
    Friend Function fncFillKeys(ByVal cnn As NpgsqlConnection, ByVal strTable As String, ByVal intKaisya As Integer, ByVal dt As DataTable) As Boolean
        Dim strCols As String = String.Join(",", (From c As DataColumn In dt.Columns Select c.ColumnName.ToLower()).ToArray())
        Try
            dt.Rows.Clear()
            For Each r As DataRow In fncQuery(cnn, "SELECT DISTINCT " & strCols & " FROM " & strTable & " WHERE kaisya = @p0", intKaisya).Rows
                dt.Rows.Add(r.ItemArray)
            Next
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Module
