' Turns comma-separated screen-definition strings into global item slots, report header names and
' command settings. It also loads master tables into keyed DataTables for code validation.
' subXml_to_項目Data splits each definition and passes the fields to sub各項目定義変換処理 at a fixed slot
' index, which also raises gintMaxColumn to the largest column of any enabled item.
' SubDataTable_set gives each master DataTable a primary key before filling it, and the Fnc*_Check
' functions then look codes up with Rows.Find, so the tables must be loaded before any check runs.
' Most checks return True for an empty (zero or blank) code and False only when the key is not
' found.
Option Explicit On

Imports System.IO.File

Imports System.Data

Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Pdf

Partial Public Class mFrmH0591MT
    Inherits System.Windows.Forms.Form

    'コマンドからの起動パラメータ---NouNo,etc.
#Region "XML定義情報"
    ''画面・帳票項目定義を格納するXMLファイルパス

#End Region

    ''' <summary>
    '''  XMLの項目定義情報を変数にセット
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub subXml_to_項目Data()

        gudt項目Data(0).intColam = 14

        Dim strArr As String()

        ''画面ID
        strArr = Split(mXml画面定義.Xml名称, ",")
        ' The second comma-separated field is the value and the first is a tag, so every
        ' definition string needs at least two fields or this index throws; Trim removes the
        ' padding used to align the definitions.
        gstrH0591MTTitle = Trim(strArr(1))

        ' The title definition is split here for the header title and again below for slot 0, so
        ' both read the same second field.
        strArr = Split(mXml画面定義.Xmlタイトル, ",")
        gHeaderTitle = Trim(strArr(1))

        '種別
        strArr = Split(mXml画面定義.Xml種別, ",")
        ' The third field is assigned to a numeric flag by implicit conversion, so a non-numeric
        ' value throws InvalidCastException here.
        gint1LineFlag = strArr(2)
        gstr種別 = Trim(strArr(1))

        'ヘッダー
        strArr = Split(mXml画面定義.Xmlヘダー, ",")
        ' Only the flag in the third field of the header definition is used; its name field is not
        ' stored.
        gint2LineFlag = strArr(2)

        '○title
        strArr = Split(mXml画面定義.Xmlタイトル, ",")
        ' The title fills slot 0 through the shared converter, but gintMaxColumn is reset to zero
        ' right after, so the title's column never counts toward the maximum column.
        Call sub各項目定義変換処理(strArr, 0)

        'このカラム数はAccess用カラムの数をセット
        gintMaxColumn = 0

        '処理日付
        strArr = Split(mXml画面定義.Xml処理日付, ",")
        ' Each definition goes to a fixed slot index, and other code reads the slots by these
        ' numbers. Indexes 1, 6, 12, 46 to 52, 64 to 100, 111 to 200 and everything from 204
        ' upward are not written by this routine.
        Call sub各項目定義変換処理(strArr, 2)

        '○店舗
        strArr = Split(mXml画面定義.Xml店舗, ",")
        Call sub各項目定義変換処理(strArr, 3)

        'レジ
        strArr = Split(mXml画面定義.Xmlレジ, ",")
        Call sub各項目定義変換処理(strArr, 4)

        '区分
        strArr = Split(mXml画面定義.Xml区分, ",")
        Call sub各項目定義変換処理(strArr, 5)

        '履歴
        strArr = Split(mXml画面定義.Xml履歴, ",")
        Call sub各項目定義変換処理(strArr, 7)

        'カード
        strArr = Split(mXml画面定義.Xmlカード, ",")
        Call sub各項目定義変換処理(strArr, 8)

        '伝票日付
        strArr = Split(mXml画面定義.Xml伝票日付, ",")
        Call sub各項目定義変換処理(strArr, 9)

        '伝票番号
        strArr = Split(mXml画面定義.Xml伝票番号, ",")
        Call sub各項目定義変換処理(strArr, 10)

        ' Line number goes to slot 11, and staff goes to slot 13 below; slot 12 is skipped.
        strArr = Split(mXml画面定義.Xml行番号, ",")
        Call sub各項目定義変換処理(strArr, 11)

        strArr = Split(mXml画面定義.Xml担当者, ",")
        Call sub各項目定義変換処理(strArr, 13)

        strArr = Split(mXml画面定義.Xml仕入先, ",")
        Call sub各項目定義変換処理(strArr, 14)

        strArr = Split(mXml画面定義.Xmlメーカー, ",")
        Call sub各項目定義変換処理(strArr, 15)

        strArr = Split(mXml画面定義.Xml部門, ",")
        Call sub各項目定義変換処理(strArr, 16)

        strArr = Split(mXml画面定義.Xml部門客数, ",")
        Call sub各項目定義変換処理(strArr, 17)

        strArr = Split(mXml画面定義.Xml商品, ",")
        Call sub各項目定義変換処理(strArr, 18)

        strArr = Split(mXml画面定義.Xmlミックス, ",")
        Call sub各項目定義変換処理(strArr, 19)

		strArr = Split(mXml画面定義.Xml委託, ",")
		Call sub各項目定義変換処理(strArr, 20)
		strArr = Split(mXml画面定義.Xml特売, ",")
		Call sub各項目定義変換処理(strArr, 21)
		strArr = Split(mXml画面定義.Xml税区分, ",")
        Call sub各項目定義変換処理(strArr, 22)

        strArr = Split(mXml画面定義.Xml数量, ",")
        Call sub各項目定義変換処理(strArr, 23)

        strArr = Split(mXml画面定義.Xml原価, ",")
        Call sub各項目定義変換処理(strArr, 24)

        strArr = Split(mXml画面定義.Xml原価S, ",")
        Call sub各項目定義変換処理(strArr, 25)

        strArr = Split(mXml画面定義.Xml売価, ",")
        Call sub各項目定義変換処理(strArr, 26)

		strArr = Split(mXml画面定義.Xml売価S, ",")
		Call sub各項目定義変換処理(strArr, 27)
		strArr = Split(mXml画面定義.Xml売上売価, ",")
		Call sub各項目定義変換処理(strArr, 28)
		strArr = Split(mXml画面定義.Xml売上売価S, ",")
        Call sub各項目定義変換処理(strArr, 29)

        strArr = Split(mXml画面定義.Xml原価合計, ",")
        Call sub各項目定義変換処理(strArr, 30)

        strArr = Split(mXml画面定義.Xml原価合計S, ",")
        Call sub各項目定義変換処理(strArr, 31)

		strArr = Split(mXml画面定義.Xml売価合計, ",")
		Call sub各項目定義変換処理(strArr, 32)
		strArr = Split(mXml画面定義.Xml売価合計S, ",")
		Call sub各項目定義変換処理(strArr, 33)
		strArr = Split(mXml画面定義.Xml売上売価合計, ",")
		Call sub各項目定義変換処理(strArr, 34)
		strArr = Split(mXml画面定義.Xml売上売価合計S, ",")
        Call sub各項目定義変換処理(strArr, 35)

		strArr = Split(mXml画面定義.Xml値引区分, ",")
		Call sub各項目定義変換処理(strArr, 36)
		strArr = Split(mXml画面定義.Xml値引, ",")
		Call sub各項目定義変換処理(strArr, 37)
		strArr = Split(mXml画面定義.Xml値引S, ",")
		Call sub各項目定義変換処理(strArr, 38)
		strArr = Split(mXml画面定義.Xml小計按分, ",")
		Call sub各項目定義変換処理(strArr, 39)
		strArr = Split(mXml画面定義.Xmlミックス按分, ",")
		Call sub各項目定義変換処理(strArr, 40)
		strArr = Split(mXml画面定義.Xml税金按分, ",")
		Call sub各項目定義変換処理(strArr, 41)
		strArr = Split(mXml画面定義.Xml客層, ",")
		Call sub各項目定義変換処理(strArr, 42)
		strArr = Split(mXml画面定義.Xml客層1, ",")
		Call sub各項目定義変換処理(strArr, 43)
		strArr = Split(mXml画面定義.Xml売上時刻, ",")
        Call sub各項目定義変換処理(strArr, 44)
        strArr = Split(mXml画面定義.Xml在庫更新, ",")
        Call sub各項目定義変換処理(strArr, 45)

		' The item-attribute definitions (part number, colour, size, season and their names) start
		' at slot 53, leaving 46 to 52 untouched.
		strArr = Split(mXml画面定義.Xml品番, ",")
        Call sub各項目定義変換処理(strArr, 53)
        strArr = Split(mXml画面定義.Xmlカラー, ",")
        Call sub各項目定義変換処理(strArr, 54)
        strArr = Split(mXml画面定義.Xmlサイズ, ",")
        Call sub各項目定義変換処理(strArr, 55)
        strArr = Split(mXml画面定義.Xml季節, ",")
        Call sub各項目定義変換処理(strArr, 56)
        strArr = Split(mXml画面定義.Xmlカラー名称, ",")
        Call sub各項目定義変換処理(strArr, 57)
        strArr = Split(mXml画面定義.Xmlサイズ名称, ",")
        Call sub各項目定義変換処理(strArr, 58)
		strArr = Split(mXml画面定義.XmlDummy, ",")
		Call sub各項目定義変換処理(strArr, 59)

		'以下消費税対応 --------------->
		'売価税コード
		If String.IsNullOrWhiteSpace(mXml画面定義.Xml売価税コード) = True Then
			' When the tax-code entry is missing or blank, a default with a zero flag is written
			' back into the definition. Its split then has the nine fields the converter indexes,
			' and the item stays disabled, so it does not affect gintMaxColumn. The trailing comma
			' only adds an empty tenth element, which is ignored.
			mXml画面定義.Xml売価税コード = "Dummy,       売価税コード,0,0,1,0,0,2,0,"
		End If
		strArr = Split(mXml画面定義.Xml売価税コード, ",")
        Call sub各項目定義変換処理(strArr, 60)

		'売価税率
		If String.IsNullOrWhiteSpace(mXml画面定義.Xml売価税率) = True Then
			' The rate default is the same shape as the code default, except that its fifth field
			' (check) is 0 instead of 1.
			mXml画面定義.Xml売価税率 = "Dummy,               売価税率,0,0,0,0,0,2,0,"
		End If
		strArr = Split(mXml画面定義.Xml売価税率, ",")
        Call sub各項目定義変換処理(strArr, 61)

		'原価税コード
		If String.IsNullOrWhiteSpace(mXml画面定義.Xml原価税コード) = True Then
			' The cost-side tax code and rate get the same defaults as the sales-side pair above,
			' in slots 62 and 63.
			mXml画面定義.Xml原価税コード = "Dummy,       原価税コード,0,0,1,0,0,2,0,"
		End If
		strArr = Split(mXml画面定義.Xml原価税コード, ",")
        Call sub各項目定義変換処理(strArr, 62)

		'原価税率
		If String.IsNullOrWhiteSpace(mXml画面定義.Xml原価税率) = True Then
			mXml画面定義.Xml原価税率 = "Dummy,               原価税率,0,0,0,0,0,2,0,"
		End If
		strArr = Split(mXml画面定義.Xml原価税率, ",")
		Call sub各項目定義変換処理(strArr, 63)

		'最大フィールド数(ソート項目の出力カラムを決定)
        strArr = Split(mXml画面定義.Xml計1, ",")
        ' Total items use slots 101 to 110. Like the other items, any of them with a flag above
        ' zero can raise gintMaxColumn, which the preceding comment ties to where sort columns are
        ' output.
        Call sub各項目定義変換処理(strArr, 101)

        strArr = Split(mXml画面定義.Xml計2, ",")
        Call sub各項目定義変換処理(strArr, 102)

        strArr = Split(mXml画面定義.Xml計3, ",")
        Call sub各項目定義変換処理(strArr, 103)

        strArr = Split(mXml画面定義.Xml計4, ",")
        Call sub各項目定義変換処理(strArr, 104)

        strArr = Split(mXml画面定義.Xml計5, ",")
        Call sub各項目定義変換処理(strArr, 105)

		strArr = Split(mXml画面定義.Xml計6, ",")
		Call sub各項目定義変換処理(strArr, 106)

		strArr = Split(mXml画面定義.Xml計7, ",")
		Call sub各項目定義変換処理(strArr, 107)

		strArr = Split(mXml画面定義.Xml計8, ",")
		Call sub各項目定義変換処理(strArr, 108)

		strArr = Split(mXml画面定義.Xml計9, ",")
		Call sub各項目定義変換処理(strArr, 109)

		strArr = Split(mXml画面定義.Xml計10, ",")
		Call sub各項目定義変換処理(strArr, 110)

		strArr = Split(mXml画面定義.Xml読込ファイル, ",")
        ' The input, normal and error file entries pass through the same converter, so each still
        ' needs nine fields with numeric values in fields three to nine.
        Call sub各項目定義変換処理(strArr, 201)

        strArr = Split(mXml画面定義.Xml正常ファイル, ",")
        Call sub各項目定義変換処理(strArr, 202)

        strArr = Split(mXml画面定義.Xmlエラーファイル, ",")
        Call sub各項目定義変換処理(strArr, 203)

        strArr = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
		' Report header A is copied field by field from index 1 to 30, so this definition must
		' split into at least 31 elements.
		Call sub帳票ヘッダー項目定義変換処理(strArr, 0)

		' プリンター名称をセット
		gstrPrinterNm = mXml画面定義.Xmlプリンター

		'ＯＨ机データコマンドラインセット
		strArr = Split(mstrCommand, ",")
		' The command string supplies up to five positional settings, stored in command slots 1 to
		' 5.
		Call subＣｏｍｍａｎｄ項目定義変換処理(strArr)
		' Only a first command field of exactly "1" switches on auto-run; any other value leaves
		' gblnAutoRun unchanged rather than setting it False.
		If gudtCommandData(1).mstrConnand = "1" Then
			gblnAutoRun = True
		End If

	End Sub
    ''' <summary>
    ''' Copies the nine fields of one split definition into the item slot by position: field 0 is a
    ''' tag, field 1 the name (kept untrimmed), and fields 2 to 8 are converted with CInt. Fewer
    ''' than nine fields raise an index error, and a non-numeric field raises a cast error. Example:
    ''' flag 1 and column 12 with gintMaxColumn at 10 raises it to 12; flag 0 with column 99 leaves
    ''' it at 10.
    ''' </summary>
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        With gudt項目Data(intI)
            .strDummy = strData(0)
            .strName = strData(1)
            .intFlag = CInt(strData(2))
            .intColam = CInt(strData(3))
            .intCheck = CInt(strData(4))
            .intNumeric = CInt(strData(5))
            .intZero = CInt(strData(6))
            .intByte = CInt(strData(7))
            .intNull = CInt(strData(8))
        End With


        ' Only enabled items (flag above zero) compete for the maximum column.
        If gudt項目Data(intI).intFlag > 0 Then
            If gudt項目Data(intI).intColam > gintMaxColumn Then
                gintMaxColumn = gudt項目Data(intI).intColam
            End If
        End If

    End Sub
    ''' <summary>
    ''' Walks only the elements that exist, so a string with fewer than five fields fills fewer
    ''' slots without an index error. Example: "1,abc" sets slot 1 to "1" and slot 2 to "abc" and
    ''' leaves slots 3 to 5 as they were. Fields past the fifth are ignored, and the slots are
    ''' numbered from 1.
    ''' </summary>
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)

        Dim intCnt As Integer
        For intCnt = 0 To strData.GetUpperBound(0)
            Select Case intCnt
                Case 0
                    gudtCommandData(1).mstrConnand = strData(0)
                Case 1
                    gudtCommandData(2).mstrConnand = strData(1)
                Case 2
                    gudtCommandData(3).mstrConnand = strData(2)
				Case 3
					gudtCommandData(4).mstrConnand = strData(3)
				Case 4
					gudtCommandData(5).mstrConnand = strData(4)
			End Select
		Next

	End Sub
	''' <summary>
	''' Field 0 is skipped as in the item converter, and fields 1 to 30 become header names 1 to 30.
	''' </summary>
	Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

		With gudt帳票ヘッダー項目Data(intI)
			.mstrHeaderNm1 = strData(1)
			.mstrHeaderNm2 = strData(2)
			.mstrHeaderNm3 = strData(3)
			.mstrHeaderNm4 = strData(4)
			.mstrHeaderNm5 = strData(5)
			.mstrHeaderNm6 = strData(6)
			.mstrHeaderNm7 = strData(7)
			.mstrHeaderNm8 = strData(8)
			.mstrHeaderNm9 = strData(9)
			.mstrHeaderNm10 = strData(10)
			.mstrHeaderNm11 = strData(11)
			.mstrHeaderNm12 = strData(12)
			.mstrHeaderNm13 = strData(13)
			.mstrHeaderNm14 = strData(14)
			.mstrHeaderNm15 = strData(15)
			.mstrHeaderNm16 = strData(16)
			.mstrHeaderNm17 = strData(17)
			.mstrHeaderNm18 = strData(18)
			.mstrHeaderNm19 = strData(19)
			.mstrHeaderNm20 = strData(20)
			.mstrHeaderNm21 = strData(21)
			.mstrHeaderNm22 = strData(22)
			.mstrHeaderNm23 = strData(23)
			.mstrHeaderNm24 = strData(24)
			.mstrHeaderNm25 = strData(25)
			.mstrHeaderNm26 = strData(26)
			.mstrHeaderNm27 = strData(27)
			.mstrHeaderNm28 = strData(28)
			.mstrHeaderNm29 = strData(29)
			.mstrHeaderNm30 = strData(30)
		End With

	End Sub

    ''' <summary>
    ''' Every master table is keyed and filled once here. Each loader adds its key columns with
    ''' Columns.Add, so running this again on the same table instances would hit a duplicate column
    ''' name and throw.
    ''' </summary>
    Private Sub SubDataTable_set()


        '****************************************
        'VLookUpTable登録
        ' マスタークラスからテーブルをロード
        'データテーブル登録
        Call SubDataTable_Tenpo()       '店舗マスターのロード
        Call SubDataTable_bumon()       '部門マスター
        Call SubDataTable_maker()       'メーカーマスター
        Call SubDataTable_Class()       '分類マスター
        Call SubDataTable_Siire()       '仕入先マスター
        Call SubDataTable_Hinban()      '品番マスター
        Call SubDataTable_Tanto()       '担当者マスター
        Call SubDataTable_Sname()       '名称マスター
        Call SubDataTable_RegMF()       'レジマスター
        Call SubDataTable_MixMT()       'ミックスマスター
        Call LoadDataTableTaxmf()       '消費税率マスタ

    End Sub
    ''' <summary>
    ''' 店舗データテーブル読み込み
    ''' </summary>
    Private Sub SubDataTable_Tenpo()

        ' The key column is added and set as the primary key before the table is filled, so the
        ' rows loaded by the master object can later be found with Rows.Find; the company code
        ' from gintIni会社 is passed as the selection condition.
        Dim C(0) As DataColumn
        '店舗ＣＤをプライマリキーとする
        C(0) = gdtbTenpo.Columns.Add("CD", GetType(System.Int32))
        'データテーブルにプライマリキーの設定
        gdtbTenpo.PrimaryKey = C
        With gobjTenpo
            'Selectの条件に渡す項目のセット
            .mintKAISYA = gintIni会社

            ' 店舗ファイルよりデータ取得してデータテーブルにセット
            .fncSQL_DataTable_Index_Get(gdtbTenpo)
        End With

    End Sub
    Private Sub SubDataTable_bumon()

        ' Department table, same key-then-load pattern with an Int32 code key.
        Dim C(0) As DataColumn
        '部門ＣＤをプライマリキーとする
        C(0) = gdtbBumon.Columns.Add("CD", GetType(System.Int32))
        'データテーブルにプライマリキーの設定
        gdtbBumon.PrimaryKey = C
        With gobjBumon
            'Selectの条件に渡す項目のセット
            .mintKaisya = gintIni会社

            ' 部門ファイルよりデータ取得してデータテーブルにセット
            .fncSQL_DataTable_Index_Get(gdtbBumon)
        End With

    End Sub
    Private Sub SubDataTable_maker()

        ' Maker table, same key-then-load pattern.
        Dim C(0) As DataColumn
        'メーカーＣＤをプライマリキーとする
        C(0) = gdtbMaker.Columns.Add("CD", GetType(System.Int32))
        'データテーブルにプライマリキーの設定
        gdtbMaker.PrimaryKey = C
        With gobjMaker
            'Selectの条件に渡す項目のセット
            .mintKaisya = gintIni会社

            ' メーカーファイルよりデータ取得してデータテーブルにセット
            .fncSQL_DataTable_Index_Get(gdtbMaker)
        End With

    End Sub
    Private Sub SubDataTable_Class()

        ' Class table, same key-then-load pattern.
        Dim C(0) As DataColumn
        '分類ＣＤをプライマリキーとする
        C(0) = gdtbClass.Columns.Add("CD", GetType(System.Int32))
        'データテーブルにプライマリキーの設定
        gdtbClass.PrimaryKey = C
        With gobjClass
            'Selectの条件に渡す項目のセット
            .mintKaisya = gintIni会社

            ' 分類ファイルよりデータ取得してデータテーブルにセット
            .fncSQL_DataTable_Index_Get(gdtbClass)
        End With

    End Sub
    Private Sub SubDataTable_Siire()

        ' Supplier table, same key-then-load pattern.
        Dim C(0) As DataColumn
        '取引先ＣＤをプライマリキーとする
        C(0) = gdtbSiire.Columns.Add("CD", GetType(System.Int32))
        'データテーブルにプライマリキーの設定
        gdtbSiire.PrimaryKey = C
        With gobjSiire
            'Selectの条件に渡す項目のセット
            .mintKAISYA = gintIni会社

            ' 取引先ファイルよりデータ取得してデータテーブルにセット
            .fncSQL_DataTable_Index_Get(gdtbSiire)
        End With

    End Sub
    Private Sub SubDataTable_Hinban()

        ' Part numbers are keyed on maker plus part number text; FncHinban_Check trims the text
        ' before lookup, so only stored codes equal to the trimmed input can match.
        Dim C(1) As DataColumn
        'メーカー＋品番をプライマリキーとする
        C(0) = gdtbHinban.Columns.Add("MAKER", GetType(System.Int32))
        C(1) = gdtbHinban.Columns.Add("HINBAN", GetType(System.String))
        'データテーブルにプライマリキーの設定
        gdtbHinban.PrimaryKey = C
        With gobjHinban
            'Selectの条件に渡す項目のセット
            .mintKAISYA = gintIni会社
            ' 品番ファイルよりデータ取得してデータテーブルにセット
            .fncSQL_DataTable_Index_Get(gdtbHinban)
        End With

    End Sub
    Private Sub SubDataTable_Tanto()

        ' Staff codes use an Int64 key, matching the Long parameter of FncTanto_Check.
        Dim C(0) As DataColumn
        '担当者ＣＤをプライマリキーとする
        C(0) = gdtbTanto.Columns.Add("CD", GetType(System.Int64))
        'データテーブルにプライマリキーの設定
        gdtbTanto.PrimaryKey = C
        With gobjTanto
            'Selectの条件に渡す項目のセット
            .mintKAISYA = gintIni会社

            ' 担当者ファイルよりデータ取得してデータテーブルにセット
            .fncSQL_DataTable_Index_Get(gdtbTanto)
        End With

    End Sub
    Private Sub SubDataTable_Sname()

        ' Name entries are keyed on a main code plus a sub code, matching the two arguments of
        ' FncSName_Check.
        Dim C(1) As DataColumn
        ' メインＣＤ＋サブＣＤをプライマリキーとする
        C(0) = gdtbSname.Columns.Add("Main", GetType(System.Int32))
        C(1) = gdtbSname.Columns.Add("Sub", GetType(System.Int32))
        'データテーブルにプライマリキーの設定
        gdtbSname.PrimaryKey = C

        With gobjSname
            'Selectの条件に渡す項目のセット
            .mintKaisya = gintIni会社
            ' 名称ファイルよりデータ取得してデータテーブルにセット
            .fncSQL_DataTable_Index_Get(gdtbSname)
        End With

    End Sub

    Private Sub SubDataTable_RegMF()

        ' Registers are keyed on store plus register number and are filled through
        ' FncREGMF_DataTable_Get_2 rather than the index-get method the other masters use.
        Dim C(1) As DataColumn
        '店舗コード＋レジ番号をプライマリキーとする
        C(0) = gdtbRegMF.Columns.Add("TENPO", GetType(System.Int32))
        C(1) = gdtbRegMF.Columns.Add("REGNO", GetType(System.Int32))
        'データテーブルにプライマリキーの設定
        gdtbRegMF.PrimaryKey = C
        With gobjRegMF
            'Selectの条件に渡す項目のセット
            .mintKaisya = gintIni会社
            ' レジマスターよりデータ取得してデータテーブルにセット
			.FncREGMF_DataTable_Get_2(gdtbRegMF)
		End With

    End Sub
    Private Sub SubDataTable_MixMT()

        ' Mix entries are keyed per store, so the same mix code can exist under different stores.
        Dim C(1) As DataColumn
        '店舗＋ミックスコードをプライマリキーとする
        C(0) = gdtbMixMT.Columns.Add("TENPO", GetType(System.Int32))
        C(1) = gdtbMixMT.Columns.Add("CD", GetType(System.Int32))
        'データテーブルにプライマリキーの設定
        gdtbMixMT.PrimaryKey = C
        With gobjMIXMT
            'Selectの条件に渡す項目のセット
            .mintKAISYA = gintIni会社
            ' ミックス名称マスターよりデータ取得してデータテーブルにセット
            .fncSQL_DataTable_Index_Get(gdtbMixMT)
        End With

    End Sub

	''' <summary>
	''' Tax-rate table, keyed on the tax category code and loaded with the same company condition as
	''' the other masters.
	''' </summary>
	Private Sub LoadDataTableTaxmf()

		'消費税対応 ---------------> 税率マスタをデータテーブルに読み込む

		Dim C(0) As DataColumn
		'消費税区分コードをプライマリキーとする
		C(0) = gdtbTaxmf.Columns.Add("CD", GetType(System.Int32))
		'データテーブルにプライマリキーの設定
		gdtbTaxmf.PrimaryKey = C
		With gobjTaxMF
			'Selectの条件に渡す項目のセット
			.mintKAISYA = gintIni会社

			' 税率マスタよりデータ取得してデータテーブルにセット
			.fncSQL_DataTable_Index_Get(gdtbTaxmf)
		End With

	End Sub

    ''' <summary>
    ''' Starts as True, so a zero code counts as not entered and passes without a lookup; otherwise
    ''' the code is looked up by primary key and only a missing row gives False. Example: 0 returns
    ''' True, and 5 with no store 5 row returns False.
    ''' </summary>
    Private Function FncTenpo_Check(ByVal intCD As Integer) As Boolean

        Dim cKEY(0) As Object
        Dim drwTenpo As DataRow

        FncTenpo_Check = True

        '店舗ＣＤが未入力の時は戻る
        '-----------------------------------
        If intCD = 0 Then
            Exit Function
        End If

        'キーセット
        cKEY(0) = intCD

        drwTenpo = gdtbTenpo.Rows.Find(cKEY)

        If drwTenpo Is Nothing = True Then
            '該当データなし
            FncTenpo_Check = False
        End If

    End Function
    ''' <summary>
    ''' Department code check with the same zero-passes, missing-row-fails rule.
    ''' </summary>
    Private Function FncBumon_Check(ByVal intCD As Integer) As Boolean

        Dim cKEY(0) As Object
        Dim drwBumon As DataRow

        FncBumon_Check = True

        '部門ＣＤが未入力の時は戻る
        '-----------------------------------
        If intCD = 0 Then
            Exit Function
        End If

        'キーセット
        cKEY(0) = intCD

        drwBumon = gdtbBumon.Rows.Find(cKEY)

        If drwBumon Is Nothing = True Then
            '該当データなし
            FncBumon_Check = False
        End If

    End Function
    ''' <summary>
    ''' Maker code check with the same zero-passes rule.
    ''' </summary>
    Private Function FncMaker_Check(ByVal intCD As Integer) As Boolean

        Dim cKEY(0) As Object
        Dim drwMaker As DataRow

        FncMaker_Check = True

        'メーカＣＤが未入力の時は戻る
        '-----------------------------------
        If intCD = 0 Then
            Exit Function
        End If

        'キーセット
        cKEY(0) = intCD

        drwMaker = gdtbMaker.Rows.Find(cKEY)

        If drwMaker Is Nothing = True Then
            '該当データなし
            FncMaker_Check = False
        End If

    End Function
    ''' <summary>
    ''' Class code check with the same zero-passes rule.
    ''' </summary>
    Private Function FncClass_Check(ByVal intCD As Integer) As Boolean

        Dim cKEY(0) As Object
        Dim drwClass As DataRow

        FncClass_Check = True

        '分類CDが未入力の時は戻る
        '-----------------------------------
        If intCD = 0 Then
            Exit Function
        End If

        'キーセット
        cKEY(0) = intCD

        drwClass = gdtbClass.Rows.Find(cKEY)

        If drwClass Is Nothing = True Then
            '該当データなし
            FncClass_Check = False
        End If

    End Function
    ''' <summary>
    ''' Supplier code check with the same zero-passes rule.
    ''' </summary>
    Private Function FncSiire_Check(ByVal intCD As Integer) As Boolean

        Dim cKEY(0) As Object
        Dim drwSiire As DataRow

        FncSiire_Check = True

        '仕入先CDが未入力の時は戻る
        '-----------------------------------
        If intCD = 0 Then
            Exit Function
        End If

        'キーセット
        cKEY(0) = intCD

        drwSiire = gdtbSiire.Rows.Find(cKEY)

        If drwSiire Is Nothing = True Then
            '該当データなし
            FncSiire_Check = False
        End If

    End Function
    ''' <summary>
    ''' Only a blank part number skips the lookup; a zero maker with a non-blank part number is
    ''' still looked up as the pair (0, part number).
    ''' </summary>
    Private Function FncHinban_Check(ByVal intMaker As Integer, ByVal strHinban As String) As Boolean

        Dim cKEY(1) As Object
        Dim drwHinban As DataRow

        FncHinban_Check = True

        '品番が未入力の時は戻る
        '-----------------------------------
        If Trim(strHinban) = "" Then
            Exit Function
        End If

        'キーセット
        cKEY(0) = intMaker
        cKEY(1) = Trim(strHinban)       'スペース削除を追加

        drwHinban = gdtbHinban.Rows.Find(cKEY)

        If drwHinban Is Nothing = True Then
            '該当データなし
            FncHinban_Check = False
        End If

    End Function
    ''' <summary>
    ''' Staff code check: zero passes, and any other value must exist in the Int64-keyed table.
    ''' </summary>
    Private Function FncTanto_Check(ByVal lngCD As Long) As Boolean

        Dim cKEY(0) As Object
        Dim drwTanto As DataRow

        FncTanto_Check = True

        '担当者CDが未入力の時は戻る
        '-----------------------------------
        If lngCD = 0 Then
            Exit Function
        End If

        'キーセット
        cKEY(0) = lngCD

        drwTanto = gdtbTanto.Rows.Find(cKEY)

        If drwTanto Is Nothing = True Then
            '該当データなし
            FncTanto_Check = False
        End If

    End Function
    ''' <summary>
    ''' Only a zero sub code skips the lookup, whatever the main code is; for example, main 3 with
    ''' sub 0 returns True.
    ''' </summary>
    Private Function FncSName_Check(ByVal intMain As Integer, ByVal intSub As Integer) As Boolean

        Dim cKEY(1) As Object
        Dim drwSName As DataRow

        FncSName_Check = True


        If intSub = 0 Then
            Exit Function
        End If


        'キーセット
        cKEY(0) = intMain
        cKEY(1) = intSub


        drwSName = gdtbSname.Rows.Find(cKEY)

        If drwSName Is Nothing = True Then
            '該当データなし
            FncSName_Check = False
        End If

    End Function
    ''' <summary>
    ''' Unlike the other checks, there is no empty-input shortcut: (0, 0) returns True only if a row
    ''' with store 0 and register 0 exists.
    ''' </summary>
    Private Function FncRegMF_Check(ByVal intTenpo As Integer, ByVal intRegNo As Integer) As Boolean

        Dim cKEY(1) As Object
        Dim drwRegMF As DataRow

        FncRegMF_Check = True

        'キーセット
        cKEY(0) = intTenpo
        cKEY(1) = intRegNo

        drwRegMF = gdtbRegMF.Rows.Find(cKEY)

        If drwRegMF Is Nothing = True Then
            '該当データなし
            FncRegMF_Check = False
        End If

    End Function

End Class
