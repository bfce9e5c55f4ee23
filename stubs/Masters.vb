'Replacements for the maker's master libraries (store, department, operator, supplier, system,
'maker, class, item number, names, product, register, customer, MIX, tax): each reads its table
'of the PostgreSQL database in stubs/db for one company.

''' <summary>マスタ共通：接続・共通ＤＢ・会社と、フォームが追加したキー列の読込</summary>
Public MustInherit Class mclsMasterBase
    Public mcnnMate As NpgsqlConnection
    Public mobjcommDB As clsCommDB.mclsCommDB
    Public mintKAISYA As Integer
    Protected MustOverride ReadOnly Property mstrTable As String

    Public Function fncSQL_DataTable_Index_Get(ByVal dt As DataTable) As Boolean
        Return fncFillKeys(mcnnMate, mstrTable, mintKAISYA, dt)
    End Function
End Class

Namespace clsTENPO
    Public Class mclsTENPO
        Inherits mclsMasterBase
        Protected Overrides ReadOnly Property mstrTable As String = "tenpo"
    End Class
End Namespace

Namespace clsSIIRE
    Public Class mclsSIIRE
        Inherits mclsMasterBase
        Protected Overrides ReadOnly Property mstrTable As String = "siire"
    End Class
End Namespace

Namespace clsMAKER
    Public Class mclsMAKER
        Inherits mclsMasterBase
        Protected Overrides ReadOnly Property mstrTable As String = "maker"
    End Class
End Namespace

Namespace clsCLASS
    Public Class mclsCLASS
        Inherits mclsMasterBase
        Protected Overrides ReadOnly Property mstrTable As String = "bunrui"
    End Class
End Namespace

Namespace clsHINBAN
    Public Class mclsHINBAN
        Inherits mclsMasterBase
        Protected Overrides ReadOnly Property mstrTable As String = "hinban"
    End Class
End Namespace

Namespace clsMIXMT
    Public Class mclsMIXMT
        Inherits mclsMasterBase
        Protected Overrides ReadOnly Property mstrTable As String = "mixmt"
    End Class
End Namespace

Namespace clsREGMF
    Public Class mclsREGMF
        Inherits mclsMasterBase
        Protected Overrides ReadOnly Property mstrTable As String = "regmf"

        Public Function FncREGMF_DataTable_Get_2(ByVal dt As DataTable) As Boolean
            Return fncSQL_DataTable_Index_Get(dt)
        End Function
    End Class
End Namespace

Namespace clsBUMON
    Public Structure udtBUMON
        Public mintKAISYA As Integer
        Public mintCD As Integer
        Public mintURITAX As Integer        '売上税区分
        Public mintSIRTAX As Integer        '仕入税区分
        Public mintTAXNO As Integer
        Public EffectiveTaxNo1 As Integer
        Public EffectiveTaxNoD As Integer
    End Structure

    Public Class mclsBUMON
        Inherits mclsMasterBase
        Protected Overrides ReadOnly Property mstrTable As String = "bumon"
        Public mudtBUMON(0) As udtBUMON

        Public Sub sub部門_Clear_All()
            mudtBUMON(0) = New udtBUMON
        End Sub

        Public Function fnc部門_get() As Boolean
            Dim r As DataRow = fncRow(mcnnMate, "SELECT * FROM bumon WHERE kaisya = @p0 AND cd = @p1", mudtBUMON(0).mintKAISYA, mudtBUMON(0).mintCD)
            If r Is Nothing Then Return False
            With mudtBUMON(0)
                .mintURITAX = CInt(r("uritax"))
                .mintSIRTAX = CInt(r("sirtax"))
                .mintTAXNO = CInt(r("taxno"))
                .EffectiveTaxNo1 = .mintTAXNO
                .EffectiveTaxNoD = CInt(r("taxno_d"))
            End With
            Return True
        End Function
    End Class
End Namespace

Namespace clsTANTO
    Public Class mclsTANTO
        Inherits mclsMasterBase
        Protected Overrides ReadOnly Property mstrTable As String = "tanto"
        Public mlngCD As Long
        Public mstrTANTO_Name As String
        Public mintPassWord As Integer
        Public mintLevel As Integer

        Public Function fncTANTO_Check() As Boolean
            Dim r As DataRow = fncRow(mcnnMate, "SELECT name, password, level FROM tanto WHERE kaisya = @p0 AND cd = @p1", mintKAISYA, mlngCD)
            If r Is Nothing Then Return False
            mstrTANTO_Name = CStr(r("name"))
            mintPassWord = CInt(r("password"))
            mintLevel = CInt(r("level"))
            Return True
        End Function
    End Class
End Namespace

Namespace clsSYSTM
    Public Structure udtSYSTM
        Public mintKAISYA As Integer
        Public mintHASU As Integer          '端数 0:切捨 1:四捨五入 2:切上
        Public mintURDENGYO As Integer      '売上日計業態
    End Structure

    Public Class mclsSYSTM
        Public mcnnMate As NpgsqlConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mudtSYSTM(0) As udtSYSTM

        Public Sub subシステム_Clear_All()
            mudtSYSTM(0) = New udtSYSTM
        End Sub

        Public Function fncシステム_get() As Boolean
            Dim r As DataRow = fncRow(mcnnMate, "SELECT hasu, urdengyo FROM systm WHERE kaisya = @p0", mudtSYSTM(0).mintKAISYA)
            If r Is Nothing Then Return False
            mudtSYSTM(0).mintHASU = CInt(r("hasu"))
            mudtSYSTM(0).mintURDENGYO = CInt(r("urdengyo"))
            Return True
        End Function
    End Class
End Namespace

Namespace clsSNAME
    Public Structure udtSNAME
        Public mintKAISYA As Integer
        Public mintMAIN As Integer
        Public mlngSUB As Long
        Public mstrNAME As String
        Public mdecVALUE1 As Decimal
    End Structure

    Public Class mclsSNAME
        Inherits mclsMasterBase
        Protected Overrides ReadOnly Property mstrTable As String = "sname"
        Public mudtSNAME(0) As udtSNAME

        Public Function fncその他名_get() As Boolean
            Dim r As DataRow = fncRow(mcnnMate, "SELECT name, value1 FROM sname WHERE kaisya = @p0 AND main = @p1 AND sub = @p2", mudtSNAME(0).mintKAISYA, mudtSNAME(0).mintMAIN, CInt(mudtSNAME(0).mlngSUB))
            If r Is Nothing Then Return False
            mudtSNAME(0).mstrNAME = CStr(r("name"))
            mudtSNAME(0).mdecVALUE1 = CDec(r("value1"))
            Return True
        End Function
    End Class
End Namespace

Namespace clsKMF
    Public Structure udtKMF
        Public mlngCD As Long
        Public mlngCCD As Long
    End Structure

    Public Class mclsKMF
        Inherits mclsMasterBase
        Protected Overrides ReadOnly Property mstrTable As String = "kmf"
        Public mlngCd As Long
        Public mudtKMF(0) As udtKMF

        ''' <summary>顧客コードの存在チェック</summary>
        Public Function fncKmf_Check() As Boolean
            Return fncRow(mcnnMate, "SELECT cd FROM kmf WHERE kaisya = @p0 AND cd = @p1", mintKAISYA, mlngCd) IsNot Nothing
        End Function

        ''' <summary>共通顧客コードの存在チェック</summary>
        Public Function fncKmf_Check2() As Boolean
            Return fncRow(mcnnMate, "SELECT cd FROM kmf WHERE kaisya = @p0 AND ccd = @p1", mintKAISYA, mlngCd) IsNot Nothing
        End Function

        ''' <summary>共通顧客コードの最初の顧客を mudtKMF(0) に得る</summary>
        Public Function fncGetByCCD(ByVal lngCCD As Long) As Boolean
            Dim r As DataRow = fncRow(mcnnMate, "SELECT cd, ccd FROM kmf WHERE kaisya = @p0 AND ccd = @p1 ORDER BY cd", mintKAISYA, lngCCD)
            If r Is Nothing Then Return False
            mudtKMF(0).mlngCD = CLng(r("cd"))
            mudtKMF(0).mlngCCD = CLng(r("ccd"))
            Return True
        End Function
    End Class
End Namespace

Namespace clsTAXMF
    ''' <summary>日付で決まる税率</summary>
    Public Class TaxInfo
        Public RITU As Decimal
    End Class

    Public Class mclsTAXMF
        Inherits mclsMasterBase
        Protected Overrides ReadOnly Property mstrTable As String = "taxmf"
        Public mintCD As Integer
        Public mintZDATE As Integer         '税率切替日（0:切替なし）
        Public mdecRITU1 As Decimal         '切替日前の税率
        Public mdecRITU2 As Decimal         '切替日からの税率

        Public Function fncTAXMF_Check() As Boolean
            Dim r As DataRow = fncRow(mcnnMate, "SELECT zdate, ritu1, ritu2 FROM taxmf WHERE kaisya = @p0 AND cd = @p1", mintKAISYA, mintCD)
            If r Is Nothing Then Return False
            mintZDATE = CInt(r("zdate"))
            mdecRITU1 = CDec(r("ritu1"))
            mdecRITU2 = CDec(r("ritu2"))
            Return True
        End Function

        ''' <summary>税番号と日付(yyyyMMdd)の税率。無い税番号は Nothing。</summary>
        Public Function GetTaxInfo(ByVal intTaxNo As Integer, ByVal intDate As Integer) As TaxInfo
            mintCD = intTaxNo
            If Not fncTAXMF_Check() Then Return Nothing
            If mintZDATE <> 0 AndAlso intDate >= mintZDATE Then Return New TaxInfo With {.RITU = mdecRITU2}
            Return New TaxInfo With {.RITU = mdecRITU1}
        End Function
    End Class
End Namespace
