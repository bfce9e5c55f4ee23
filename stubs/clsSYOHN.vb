'Replacement for the maker's product master library: product check and lookup per store, store 0
'holding the products common to all stores.
Namespace clsSYOHN

    Public Structure udtSYOHN
        Public mintKAISYA As Integer
        Public mintTENPO As Integer
        Public mlngCD As Long
        Public mlngTANTO As Long
        Public mintSIIRE As Integer
        Public mintMAKER As Integer
        Public mintBUMON As Integer
        Public mintITAK As Integer
        Public mstrHINBAN As String
        Public mintCOLONO As Integer
        Public mintSIZENO As Integer
        Public mintKISETU As Integer
        Public mstrCOLOR As String
        Public mstrSSIZE As String
        Public EffectiveUriTax As Integer   '売上税区分
        Public EffectiveTaxNo1 As Integer   '税番号
        Public EffectiveTaxNo2 As Integer   '第２税番号（mdecUKINS_K2 の税）
        Public EffectiveTaxNoD As Integer   '原価の税番号
        Public mdecDKIN As Decimal
        Public mdecDKINS As Decimal
        Public mdecUKIN As Decimal
        Public mdecUKINS As Decimal
        Public mdecUKINS_K2 As Decimal
    End Structure

    Public Class mclsSYOHN
        Public mcnnMate As NpgsqlConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mintKaisya As Integer
        Public mintTenpo As Integer
        Public mlngCd As Long
        Public mbln有効(80) As Boolean
        Public mintSyohnTenpoLock As Integer        '1:店舗の商品のみ
        Public mudtSYOHN(0) As udtSYOHN

        ''' <summary>商品の存在チェック（ロック 1 以外は全店共通(店舗0)の商品も可）</summary>
        Public Function fncSyohn_Check() As Boolean
            Dim strSQL As String = "SELECT cd FROM syohn WHERE kaisya = @p0 AND cd = @p1 AND (tenpo = @p2"
            If mintSyohnTenpoLock <> 1 Then strSQL &= " OR tenpo = 0"
            Return fncRow(mcnnMate, strSQL & ")", mintKaisya, mlngCd, mintTenpo) IsNot Nothing
        End Function

        Public Sub sub商品_Clear_All()
            mudtSYOHN(0) = New udtSYOHN
        End Sub

        ''' <summary>mudtSYOHN(0) の会社・店舗・コードで商品を読む</summary>
        Public Function fnc商品_get() As Boolean
            Dim r As DataRow = fncRow(mcnnMate, "SELECT * FROM syohn WHERE kaisya = @p0 AND tenpo = @p1 AND cd = @p2", _
                                      mudtSYOHN(0).mintKAISYA, mudtSYOHN(0).mintTENPO, mudtSYOHN(0).mlngCD)
            If r Is Nothing Then Return False
            With mudtSYOHN(0)
                .mlngTANTO = CLng(r("tanto"))
                .mintSIIRE = CInt(r("siire"))
                .mintMAKER = CInt(r("maker"))
                .mintBUMON = CInt(r("bumon"))
                .mintITAK = CInt(r("itak"))
                .mstrHINBAN = CStr(r("hinban"))
                .mintCOLONO = CInt(r("colono"))
                .mintSIZENO = CInt(r("sizeno"))
                .mintKISETU = CInt(r("kisetu"))
                .mstrCOLOR = CStr(r("color"))
                .mstrSSIZE = CStr(r("ssize"))
                .EffectiveUriTax = CInt(r("uritax"))
                .EffectiveTaxNo1 = CInt(r("taxno1"))
                .EffectiveTaxNo2 = CInt(r("taxno2"))
                .EffectiveTaxNoD = CInt(r("taxno_d"))
                .mdecDKIN = CDec(r("dkin"))
                .mdecDKINS = CDec(r("dkins"))
                .mdecUKIN = CDec(r("ukin"))
                .mdecUKINS = CDec(r("ukins"))
                .mdecUKINS_K2 = CDec(r("ukins_k2"))
            End With
            Return True
        End Function
    End Class

End Namespace
