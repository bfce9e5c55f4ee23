Imports System.IO

''' <summary>
''' 売上CSV取込の共通変数・構造体
''' </summary>
Public Module mdlH0591MT

    Public Const gstrPGMID As String = "H0591MT"          'プログラムＩＤ

#Region "共通クラス"
    ''' <summary>
    ''' Every object in this region is built once, when the module is first used, and is shared by
    ''' the whole program. State that one caller leaves in an object is therefore seen by the next
    ''' caller.
    ''' </summary>
    Public gobjCommDB As New clsCommDB.mclsCommDB         '共通ＤＢ
    ''' <summary>
    ''' It is created with no connection string, so ConnectionString must be set before Open.
    ''' Because this one connection is shared, Npgsql lets only one command run on it at a time.
    ''' </summary>
    Public mcnnMate As New Npgsql.NpgsqlConnection        'ＤＢコネクト（未接続で作成）

    Public gobjTenpo As New clsTENPO.mclsTENPO            '店舗MST
    Public gobjBumon As New clsBUMON.mclsBUMON            '部門MST
    Public gobjTanto As New clsTANTO.mclsTANTO            '担当者MST
    Public gobjSiire As New clsSIIRE.mclsSIIRE            '仕入先MST
    Public gobjSystm As New clsSYSTM.mclsSYSTM            'システム
    Public gobjMaker As New clsMAKER.mclsMAKER            'メーカー
    Public gobjClass As New clsCLASS.mclsCLASS            '分類
    Public gobjHinban As New clsHINBAN.mclsHINBAN         '品番
    Public gobjSname As New clsSNAME.mclsSNAME            'その他名称
    Public gobjSyohn As New clsSYOHN.mclsSYOHN            '商品
    Public gobjTaxMF As New clsTAXMF.mclsTAXMF            '消費税MST
    Public gobjRegMF As New clsREGMF.mclsREGMF            'レジMST
    Public gobjKMF As New clsKMF.mclsKMF                  '顧客MST
    Public gobjMIXMT As New clsMIXMT.mclsMIXMT            'ミックスMST
    Public gobjURTZ As New clsURTZ.mclsURTZ               '売上データ
    Public gobjJan As New clsJAN.mclsJAN                  'ＪＡＮチェック
    Public gobj共通TAX As New cls共通.mclsTAX             '消費税計算
    ''' <summary>
    ''' These two forms are single instances held for the whole run. They can be shown again after
    ''' closing only if shown with ShowDialog, because Close after a plain Show disposes a WinForms
    ''' form.
    ''' </summary>
    Public gobjPassWord As New frmPassWord.mfrmPassWord   'パスワード入力
    Public gFrm店舗選択 As New frm店舗選択.mfrm店舗選択   '店舗選択
#End Region

#Region "マスタデータテーブル"
    ''' <summary>
    ''' Each table starts empty and keeps its instance for the run. If the field is given a new
    ''' DataTable, any object that still holds the old reference keeps seeing the old rows.
    ''' </summary>
    Public gdtbTenpo As New DataTable
    Public gdtbBumon As New DataTable
    Public gdtbMaker As New DataTable
    Public gdtbClass As New DataTable
    Public gdtbSiire As New DataTable
    Public gdtbHinban As New DataTable
    Public gdtbTanto As New DataTable
    Public gdtbSname As New DataTable
    Public gdtbRegMF As New DataTable
    Public gdtbMixMT As New DataTable
    Public gdtbTaxmf As New DataTable
#End Region

#Region "初期設定"
    ''' <summary>
    ''' Nothing in this region gets a value here. Numbers start at 0, Booleans at False and strings
    ''' at Nothing until set from outside.
    ''' </summary>
    Public gstrVER As String
    Public gstrAPL_PATH As String
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer

    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    Public glngIni担当者 As Long
    Public gintIni複数起動 As Integer
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    Public gintIni処理店舗 As Integer
    Public gstrIniプリンター As String
    Public gintIni週開始曜日 As Integer
    Public gintIni下代表示 As Integer
    Public gintIniTotalPage As Integer
    Public gintURDENGYO As Integer
#End Region

#Region "Ｆキー色"
    ''' <summary>
    ''' The colors come in B/F pairs for five modes. Each B holds a light background and its F
    ''' partner holds Black. They are fields, not constants, because Color values cannot be Const,
    ''' so they can be changed at run time.
    ''' </summary>
    Public gcolBフリー As Color = Color.LightYellow
    Public gcolFフリー As Color = Color.Black
    Public gcolB新規 As Color = Color.LightSkyBlue
    Public gcolF新規 As Color = Color.Black
    Public gcolB変更 As Color = Color.LightGreen
    Public gcolF変更 As Color = Color.Black
    Public gcolB削除 As Color = Color.LightSalmon
    Public gcolF削除 As Color = Color.Black
    Public gcolB印字 As Color = Color.Plum
    Public gcolF印字 As Color = Color.Black
#End Region

#Region "画面定義"
    Public gstrH0591MTTitle As String
    Public gHeaderTitle As String
    Public gint1LineFlag As Integer
    Public gint2LineFlag As Integer
    Public gstr種別 As String
    Public gintMaxColumn As Integer
    Public gstrPrinterNm As String
    Public gblnAutoRun As Boolean
    ''' <summary>
    ''' The bounds 0 To 203 give 204 elements, one item definition each. Every element starts with
    ''' Nothing names and zero flags.
    ''' </summary>
    Public gudt項目Data(0 To 203) As udt項目Data
    ''' <summary>
    ''' An upper bound of 5 makes six elements. A loop from 0 To UBound would also visit index 0.
    ''' </summary>
    Public gudtCommandData(5) As udtCommandData          '(1)～(5)を使用
    ''' <summary>
    ''' There is one element, index 0. More header sets need a ReDim Preserve before they are
    ''' assigned.
    ''' </summary>
    Public gudt帳票ヘッダー項目Data(0) As udt帳票ヘッダー項目Data
#End Region

#Region "ファイル"
    Public gstrReadFile As String
    Public gstrOKFile As String
    Public gstrNGFile As String
    Public gstrCSV_File_Name As String
    ''' <summary>
    ''' Being module fields, these streams are never disposed automatically. Each one opened must be
    ''' closed explicitly, or the file stays held open.
    ''' </summary>
    Public Fs_READ As FileStream
    Public Fs_OK As FileStream
    Public Fs_NG As FileStream
    Public gblnRead_File_Lock As Boolean
    Public gblnOK_File_Lock As Boolean
    Public gblnNG_File_Lock As Boolean
#End Region

#Region "読込・実行"
    ''' <summary>
    ''' The counters start at 0 and are never reset here. A second run in the same session needs
    ''' them cleared first.
    ''' </summary>
    Public gintERRType As Integer
    Public gintOK_Co As Integer
    Public gintOKNG_Co As Integer
    Public gintNG_Co As Integer
    Public gintWrite_Co As Integer
    Public gintTouroku_Co As Integer
    Public gintPrintType As Integer
    Public gintTenpo_max As Integer
    ''' <summary>
    ''' This array is Nothing until ReDim. No code here ties gintTenpo_max to its length, so the two
    ''' must be kept in step by whoever fills them.
    ''' </summary>
    Public gintTenpo() As Integer

    ''' <summary>
    ''' These arrays are unsized and Nothing until ReDim. Their elements are structures, so
    ''' gudtURTZ(i).mintERR = 1 changes the array in place. By contrast, a For Each variable or a
    ''' local copy changes only the copy.
    ''' </summary>
    Public gudtURTZ() As udtURTZ
    Public gudtURTZT() As udtURTZT
    Public gblnSEQ_ERR() As Boolean

    Public gintGYO As Integer
    ''' <summary>
    ''' The gintData_* and gintBack_* sets each hold the same five values that udtURTZT groups, in
    ''' the same order. Adding a key field means extending both sets, udtURTZT and udtURTZ.
    ''' </summary>
    Public gintData_SDATE As Integer
    Public gintData_TENPO As Integer
    Public gintData_REGNO As Integer
    Public gintData_KUBN As Integer
    Public gintData_DENP As Integer
    Public gintBack_SDATE As Integer
    Public gintBack_TENPO As Integer
    Public gintBack_REGNO As Integer
    Public gintBack_KUBN As Integer
    Public gintBack_DENP As Integer

    Public gintWriteLine As Integer
    ''' <summary>
    ''' These are clsURTZ's own structure types. gudtT's udtURTZT is not the module's udtURTZT used
    ''' by gudtURTZT, despite the shared name, and the two cannot be assigned to each other.
    ''' </summary>
    Public gudtM() As clsURTZ.mclsURTZ.udtURTZM
    Public gudtT() As clsURTZ.mclsURTZ.udtURTZT
    Public gudtKEY As clsURTZ.mclsURTZ.udtKEY
    ''' <summary>
    ''' The amounts use Decimal, so sums and tax figures add exactly in base 10. For example, 0.1 +
    ''' 0.2 gives 0.3, whereas Double would drift.
    ''' </summary>
    Public gdecKOSU As Decimal
    Public gdecURKEIS As Decimal
    Public gdecNEBK As Decimal
    Public gdecSTAX_ALL As Decimal
    Public gdecUTAX_ALL As Decimal
    Public gdecHTAX_ALL As Decimal
    Public gdecSTAX As Decimal
    Public gdecUTAX As Decimal
    ''' <summary>
    ''' Long holds up to 19 digits, whereas Integer stops at 2,147,483,647, so codes longer than ten
    ''' digits need these Long fields.
    ''' </summary>
    Public glngKYAKU As Long
    Public glngCCD As Long
    Public gintDDATE As Integer
    Public glngTANTO As Long
    Public gintKYKSO As Integer
    Public gintKYKSO1 As Integer
    Public gintUTIME As Integer
#End Region

#Region "構造体"
    ''' <summary>画面定義の１項目（Dummy,名称,Flag,col,Check,Num,Zero,Byte,NULL）</summary>
    Public Structure udt項目Data
        Public strDummy As String
        Public strName As String
        Public intFlag As Integer
        Public intColam As Integer
        Public intCheck As Integer
        Public intNumeric As Integer
        Public intZero As Integer
        Public intByte As Integer
        Public intNull As Integer
    End Structure

    ''' <summary>コマンドライン項目</summary>
    Public Structure udtCommandData
        ''' <summary>
        ''' A new value holds Nothing here until the command-line text is stored.
        ''' </summary>
        Public mstrConnand As String
    End Structure

    ''' <summary>帳票ヘッダー項目</summary>
    Public Structure udt帳票ヘッダー項目Data
        ''' <summary>
        ''' All thirty names are Nothing in a new value, not empty strings. Code concatenating them
        ''' gets "" from &amp;, but calling a String method on them throws.
        ''' </summary>
        Public mstrHeaderNm1 As String
        Public mstrHeaderNm2 As String
        Public mstrHeaderNm3 As String
        Public mstrHeaderNm4 As String
        Public mstrHeaderNm5 As String
        Public mstrHeaderNm6 As String
        Public mstrHeaderNm7 As String
        Public mstrHeaderNm8 As String
        Public mstrHeaderNm9 As String
        Public mstrHeaderNm10 As String
        Public mstrHeaderNm11 As String
        Public mstrHeaderNm12 As String
        Public mstrHeaderNm13 As String
        Public mstrHeaderNm14 As String
        Public mstrHeaderNm15 As String
        Public mstrHeaderNm16 As String
        Public mstrHeaderNm17 As String
        Public mstrHeaderNm18 As String
        Public mstrHeaderNm19 As String
        Public mstrHeaderNm20 As String
        Public mstrHeaderNm21 As String
        Public mstrHeaderNm22 As String
        Public mstrHeaderNm23 As String
        Public mstrHeaderNm24 As String
        Public mstrHeaderNm25 As String
        Public mstrHeaderNm26 As String
        Public mstrHeaderNm27 As String
        Public mstrHeaderNm28 As String
        Public mstrHeaderNm29 As String
        Public mstrHeaderNm30 As String
    End Structure

    ''' <summary>伝票キー（重複チェック用）</summary>
    Public Structure udtURTZT
        ''' <summary>
        ''' VB defines no = operator for structures, so two keys must be compared field by field or
        ''' with Equals. For example, keys that match in all five fields except mintDENP (12 versus
        ''' 13) are different.
        ''' </summary>
        Public mintSDATE As Integer
        Public mintTENPO As Integer
        Public mintREGNO As Integer
        Public mintKUBN As Integer
        Public mintDENP As Integer
    End Structure

    ''' <summary>ＣＳＶ１行</summary>
    Public Structure udtURTZ
        ''' <summary>
        ''' A freshly ReDim'd element has mintERR = 0, so it already reads as normal before any
        ''' check runs.
        ''' </summary>
        Public mintERR As Integer           'エラー（0:正常 1:処理エラー 9:未処理エラー）
        Public mstrErr As String            'エラー内容
        Public mintLine As Integer          '999:伝票の最終行
        Public mintSEQ As Integer           '伝票シーケンス
        Public mintSyoriDate As Integer     '処理日付
        Public mintSyoriTime As Integer     '処理時刻
        ''' <summary>
        ''' These five fields carry the same key as udtURTZT, field for field.
        ''' </summary>
        Public mintSDATE As Integer
        Public mintTENPO As Integer
        Public mintREGNO As Integer
        Public mintKUBN As Integer
        ''' <summary>
        ''' The customer and code fields are Long, for the same digit range as the module-level
        ''' glngKYAKU and glngCCD.
        ''' </summary>
        Public mlngKYAKU As Long
        Public mlngCCD As Long
        Public mintDDATE As Integer
        Public mintDENP As Integer
        Public mintGYO As Integer
        Public mlngTANTO As Long
        Public mintSIIRE As Integer
        Public mintMAKER As Integer
        Public mintBUMON As Integer
        ''' <summary>
        ''' A 13-digit code exceeds Integer's ten-digit range, so this field is Long.
        ''' </summary>
        Public mlngJAN As Long
        Public mintMIX As Integer
        Public mintITAK As Integer
        Public mintTOKUBAI As Integer
        Public mintTAXKUBN As Integer
        ''' <summary>
        ''' Quantities and amounts are Decimal to match the gdec* totals they are summed into
        ''' without conversion.
        ''' </summary>
        Public mdecKOSU As Decimal
        Public mdecDKIN As Decimal
        Public mdecDKINS As Decimal
        Public mdecUKIN As Decimal
        Public mdecUKINS As Decimal
        Public mdecURKIN As Decimal
        Public mdecURKINS As Decimal
        Public mdecDKEI As Decimal
        Public mdecDKEIS As Decimal
        Public mdecUKEI As Decimal
        Public mdecUKEIS As Decimal
        Public mdecURKEI As Decimal
        Public mdecURKEIS As Decimal
        Public mintNKUBN As Integer
        Public mdecNEBK As Decimal
        Public mdecNEBKS As Decimal
        Public mdecSKEIANBN As Decimal
        Public mdecMIXANBN As Decimal
        Public mdecTAXANBN As Decimal
        Public mintKYKSO As Integer
        Public mintKYKSO1 As Integer
        Public mintUTIME As Integer
        Public mintZKOSIN As Integer
        ''' <summary>
        ''' The string fields start as Nothing in a new element, unlike the numeric fields, which
        ''' start at 0.
        ''' </summary>
        Public mstrHINBAN As String
        Public mintCOLONO As Integer
        Public mintSIZENO As Integer
        Public mintKISETU As Integer
        Public mstrCOLOR As String
        Public mstrSSIZE As String
        Public mintTAXNO As Integer
        Public mdecTAXRATE As Decimal
        Public mintTAXNO_D As Integer
        Public mdecTAXRATE_D As Decimal
        ''' <summary>
        ''' Ten Decimal slots sit alongside the named amounts and start at 0 in every new element.
        ''' </summary>
        Public mdecKEI1 As Decimal
        Public mdecKEI2 As Decimal
        Public mdecKEI3 As Decimal
        Public mdecKEI4 As Decimal
        Public mdecKEI5 As Decimal
        Public mdecKEI6 As Decimal
        Public mdecKEI7 As Decimal
        Public mdecKEI8 As Decimal
        Public mdecKEI9 As Decimal
        Public mdecKEI10 As Decimal
    End Structure
#End Region

End Module
