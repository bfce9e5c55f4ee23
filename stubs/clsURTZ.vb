'Replacement for the maker's sales-data library: looks up stored slips and stores one slip
'(header, detail lines and summary rows) in the sales tables of the PostgreSQL database.
Imports System.Reflection
Imports System.Text.RegularExpressions

Namespace clsURTZ

    Public Class mclsURTZ

        ''' <summary>伝票キー</summary>
        Public Structure udtKEY
            Public intKAISYA As Integer
            Public intS_DATE As Integer
            Public intTENPO As Integer
            Public intREGNO As Integer
            Public intKUBN As Integer
            Public intDENP As Integer
            Public lngKYAKU As Long
            Public lngCCD As Long
            Public intDDATE As Integer
        End Structure

        ''' <summary>明細行（urtzm）</summary>
        Public Structure udtURTZM
            Public intLine As Integer
            Public intMKUBN As Integer
            Public lngTANTO As Long
            Public intSIIRE As Integer
            Public intMAKER As Integer
            Public intBUMON As Integer
            Public lngJAN As Long
            Public intMIX As Integer
            Public intITAK As Integer
            Public intTAXKUBN As Integer
            Public decKOSU As Decimal
            Public decDKIN As Decimal
            Public decDKINS As Decimal
            Public decURKIN As Decimal
            Public decURKINS As Decimal
            Public decUKIN As Decimal
            Public decUKINS As Decimal
            Public decDKEI As Decimal
            Public decDKEIS As Decimal
            Public decUKEI As Decimal
            Public decUKEIS As Decimal
            Public decURKEN As Decimal
            Public decURKES As Decimal
            Public intNKUBN As Integer
            Public decNEBK As Decimal
            Public decNEBKS As Decimal
            Public decSKEIANBN As Decimal
            Public decMIXANBN As Decimal
            Public decTAXANBN As Decimal
            Public intKYKSO As Integer
            Public intKYKSO1 As Integer
            Public intUTIME As Integer
            Public intZKOSIN As Integer
            Public strHINBAN As String
            Public intCOLONO As Integer
            Public intSIZENO As Integer
            Public intKISETU As Integer
            Public strCOLONAME As String
            Public strSIZENAME As String
            Public intTAXNO As Integer
            Public decTAXRATE As Decimal
            Public intTAXNO_D As Integer
            Public decTAXRATE_D As Decimal
        End Structure

        ''' <summary>集計行（urtzt）：DKUBN 0 伝票計、1～10 支払、101 税</summary>
        Public Structure udtURTZT
            Public intGYO As Integer
            Public lngTANTO As Long
            Public intKYKSO As Integer
            Public intUTIME As Integer
            Public intDKUBN As Integer
            Public DecDATA1 As Decimal
            Public DecDATA2 As Decimal
            Public DecDATA3 As Decimal
            Public DecDATA4 As Decimal
            Public DecDATA5 As Decimal
            Public DecDATA6 As Decimal
            Public DecDATA7 As Decimal
            Public DecDATA8 As Decimal
            Public DecDATA9 As Decimal
            Public DecDATA10 As Decimal
            Public DecDATA11 As Decimal
        End Structure

        Public mcnnMate As NpgsqlConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mintKaisya As Integer
        Public mstrPGMID As String
        Public mintTNMTNO As Integer
        Public mlngTANTO As Long
        Public mudtKey As udtKEY
        Public mintMax As Integer
        Public mudtM() As udtURTZM
        Public mintM_udt_Max As Integer
        Public mudtT() As udtURTZT
        Public mintT_udt_Max As Integer

        Private Const mstrSLIP As String = "kaisya = @p0 AND s_date = @p1 AND tenpo = @p2 AND regno = @p3 AND kubn = @p4 AND denp = @p5"

        ''' <summary>登録済みの伝票の集計行数を mintMax に得る</summary>
        Public Function FncURTZT_Data_Get() As Boolean
            Try
                With mudtKey
                    mintMax = CInt(fncRow(mcnnMate, "SELECT count(*) AS n FROM urtzt WHERE " & mstrSLIP, _
                                          mintKaisya, .intS_DATE, .intTENPO, .intREGNO, .intKUBN, .intDENP)("n"))
                End With
                Return True
            Catch ex As Exception
                mobjcommDB.psbログ出力ERR_LOG(mstrPGMID, "売上データを読めませんでした。", ex)
                Return False
            End Try
        End Function

        ''' <summary>伝票のヘッダー・明細 1..Max・集計 1..Max を１トランザクションで登録する</summary>
        Public Function FncURTZ_Insert_Syori() As Boolean
            Dim tx As NpgsqlTransaction = mcnnMate.BeginTransaction()
            Try
                Dim objKey As New Dictionary(Of String, Object)
                subAddFields(objKey, mudtKey)
                subInsert(tx, "urtzh", objKey, New Dictionary(Of String, Object) From {
                          {"tanto", mlngTANTO}, {"tnmtno", mintTNMTNO}, {"pgmid", mstrPGMID}})
                For Each strCol As String In {"kyaku", "ccd", "ddate"}
                    objKey.Remove(strCol)
                Next
                For i As Integer = 1 To mintM_udt_Max
                    Dim objRow As New Dictionary(Of String, Object) From {{"gyo", i}}
                    subAddFields(objRow, mudtM(i))
                    subInsert(tx, "urtzm", objKey, objRow)
                Next
                For i As Integer = 1 To mintT_udt_Max
                    Dim objRow As New Dictionary(Of String, Object)
                    subAddFields(objRow, mudtT(i))
                    subInsert(tx, "urtzt", objKey, objRow)
                Next
                tx.Commit()
                Return True
            Catch ex As Exception
                tx.Rollback()
                mobjcommDB.psbログ出力ERR_LOG(mstrPGMID, "売上データを登録できませんでした。", ex)
                Return False
            End Try
        End Function

        ''' <summary>構造体の項目を列名（型の接頭辞を除いた小文字）で加える</summary>
        Private Shared Sub subAddFields(ByVal objCols As Dictionary(Of String, Object), ByVal objUdt As Object)
            For Each f As FieldInfo In objUdt.GetType().GetFields()
                objCols(Regex.Replace(f.Name, "^(int|lng|dec|str)", "", RegexOptions.IgnoreCase).ToLower()) = If(f.GetValue(objUdt), "")
            Next
        End Sub

        Private Sub subInsert(ByVal tx As NpgsqlTransaction, ByVal strTable As String, ByVal objKey As Dictionary(Of String, Object), ByVal objRow As Dictionary(Of String, Object))
            Dim objCols As New Dictionary(Of String, Object)(objKey)
            For Each kv In objRow
                objCols(kv.Key) = kv.Value
            Next
            Using cmd As New NpgsqlCommand("INSERT INTO " & strTable & " (" & String.Join(",", objCols.Keys) & ") VALUES (@" & String.Join(",@", objCols.Keys) & ")", mcnnMate, tx)
                For Each kv In objCols
                    cmd.Parameters.AddWithValue(kv.Key, kv.Value)
                Next
                cmd.ExecuteNonQuery()
            End Using
        End Sub

    End Class

End Namespace
