' Checks imported sales lines against the masters, fills line fields from the product and
' department masters, computes tax, and runs the write pass and the post-processing for the form.
' The lines are held in gudtURTZ, indexed from 1. Each master lookup goes through a shared object
' (gobjBumon, gobjSyohn, gobjKMF, gobjTaxMF, gobj共通TAX): its fields are set and then queried, so
' each result stays in that object until the next lookup. Fnc実行処理 builds the store list and calls
' Fnc実行処理_Main, which writes each group of lines; Fnc実行後処理 then closes the open files, writes the
' OK and NG result files and deletes the input file. Where a column's flag in gudt項目Data is 0, the
' master value overwrites that line field.
Imports System.Math
Imports System.IO
Imports System.Data.OleDb
Imports GrapeCity.ActiveReports.Document.Section
Imports GrapeCity.ActiveReports
Imports System.Drawing.Printing


Partial Public Class mFrmH0591MT
	Inherits System.Windows.Forms.Form

	'************************************************************************************************
	'機能      : MIX大商品マスタに存在チェックを行う
	'
	'返り値    : True  = 正常、False = 取得エラーあり
	'
	'機能説明  : 
	'
	'備考      : 
	'************************************************************************************************
	Private Function FncMixMT_Check(intTenpo As Integer, intCD As Integer) As Boolean

		' True means a row was found. Find with a two-element key needs gdtbMixMT to have a
		' two-column primary key ordered store, then code; otherwise Find throws.
		FncMixMT_Check = True

		Dim foundRow As DataRow = gdtbMixMT.Rows.Find(New Object() {intTenpo, intCD})
		If foundRow Is Nothing Then

			FncMixMT_Check = False

		End If

	End Function

	'************************************************************************************************
	'機能      : 税率マスタ（ＴＡＸＮＯ）に存在チェックを行う
	'
	'返り値    : True  = 正常、False = 取得エラーあり
	'
	'機能説明  : 
	'
	'備考      : 
	'************************************************************************************************
	Private Function FncTaxmf_Check(intCD As Integer) As Boolean

		' A code of 0 counts as valid without a lookup.
		If intCD = 0 Then

			FncTaxmf_Check = True
			Exit Function

		End If

		FncTaxmf_Check = True

		' This is a single-value Find, so gdtbTaxmf needs a one-column primary key on the tax
		' number.
		Dim foundRow As DataRow = gdtbTaxmf.Rows.Find(intCD)
		If foundRow Is Nothing Then

			FncTaxmf_Check = False

		End If

	End Function

	'************************************************************************************************
	'機能      : 企業マスタに存在チェックを行う
	'
	'返り値    : True  = 正常、False = 取得エラーあり
	'
	'機能説明  : 
	'
	'備考      : 
	'************************************************************************************************
	Private Function FncKMF_Check(lngKYAKU As Long) As Boolean

		' The initial True is always replaced by the object's check result. gobjKMF keeps the
		' company and code set here until the next call.
		FncKMF_Check = True

		With gobjKMF
			.mintKaisya = gintIni会社
			.mlngCd = lngKYAKU
			FncKMF_Check = .fncKmf_Check
		End With

	End Function
	Private Function FncCCD_Check(lngCCD As Long) As Boolean

		' Works like FncKMF_Check but calls fncKmf_Check2. Both checks share gobjKMF, so each call
		' overwrites the mlngCd set by the other.
		FncCCD_Check = True

		With gobjKMF
			.mintKaisya = gintIni会社
			.mlngCd = lngCCD
			FncCCD_Check = .fncKmf_Check2
		End With

	End Function


	'************************************************************************************************
	'機能      : 部門マスタの部門データを取得する
	'
	'返り値    : なし
	'
	'機能説明  : 
	'
	'備考      : 
	'************************************************************************************************
	Private Sub subBUMON_Data_GET(intline As Integer)

		Dim intBUMON As Integer = gudtURTZ(intline).mintBUMON
		With gobjBumon
			.sub部門_Clear_All()

			.mudtBUMON(0).mintKAISYA = gintIni会社
			.mudtBUMON(0).mintCD = intBUMON
			' If the department is not found, the line is left unchanged. Otherwise a tax division
			' of 9 is replaced by the department's sales tax division. For lines with JAN 0, the
			' tax numbers and rates are also filled from the department, each only when its column
			' flag is 0.
			If .fnc部門_get = True Then

				' 2.売上TAX区分
				If gudtURTZ(intline).mintTAXKUBN = 9 Then gudtURTZ(intline).mintTAXKUBN = .mudtBUMON(0).mintURITAX

				' ラインが商品の場合は部門マスタより取得する
				If gudtURTZ(intline).mlngJAN = 0 Then
					' 商品マスタにて取得済のため修正
					'23.仕入TAX区分
					If gudt項目Data(22).intFlag = 0 Then gudtURTZ(intline).mintTAXKUBN = .mudtBUMON(0).mintURITAX

					'43.税区分（ＴＡＸＮＯ）
					If gudt項目Data(60).intFlag = 0 Then gudtURTZ(intline).mintTAXNO = .mudtBUMON(0).EffectiveTaxNo1

					'61.内消費税率
					If gudt項目Data(61).intFlag = 0 Then
                        ' The rate is looked up by the tax number assigned just above and the
                        ' line's sales date, so that assignment must come first. When GetTaxInfo
                        ' returns Nothing, the previous rate stays.
                        Dim tax1 As clsTAXMF.TaxInfo = gobjTaxMF.GetTaxInfo(gudtURTZ(intline).mintTAXNO, gudtURTZ(intline).mintSDATE)
                        If tax1 IsNot Nothing Then gudtURTZ(intline).mdecTAXRATE = tax1.RITU
					End If

					'62. 税区分（ＴＡＸＮＯ_D)
					If gudt項目Data(62).intFlag = 0 Then gudtURTZ(intline).mintTAXNO_D = .mudtBUMON(0).EffectiveTaxNoD

					'63. 内消費税率（D)
					If gudt項目Data(63).intFlag = 0 Then
                        ' Same rule for the D tax number and its rate.
                        Dim taxD As clsTAXMF.TaxInfo = gobjTaxMF.GetTaxInfo(gudtURTZ(intline).mintTAXNO_D, gudtURTZ(intline).mintSDATE)
                        If taxD IsNot Nothing Then gudtURTZ(intline).mdecTAXRATE_D = taxD.RITU
					End If

				End If

			End If
		End With

	End Sub
	'************************************************************************************************
	'機能      : 商品検索処理
	'
	'返り値    : なし
	'
	'機能説明  : 
	'
	'備考      : 
	'************************************************************************************************
	Private Sub subSyohn_Data_GET(intLine As Integer)

		Dim intTenpo As Integer = gudtURTZ(intLine).mintTENPO
		Dim lngCD As Long = gudtURTZ(intLine).mlngJAN

		With gobjSyohn
			.sub商品_Clear_All()

			.mudtSYOHN(0).mintKAISYA = gintIni会社
			.mudtSYOHN(0).mintTENPO = intTenpo
			.mudtSYOHN(0).mlngCD = lngCD
			' The product is looked up under the line's store first, then again under store 0. If
			' both lookups fail, the line keeps its values and subSyohn_Data_Set is not called.
			If .fnc商品_get = False Then
				.mudtSYOHN(0).mintTENPO = 0
				If .fnc商品_get() = False Then
					Exit Sub
				End If
				Call subSyohn_Data_Set(intLine)
			Else
				Call subSyohn_Data_Set(intLine)
			End If
		End With

	End Sub

	'************************************************************************************************
	'機能      : 商品検索にて取得した値を構造体変数に転送
	'
	'返り値    : なし
	'
	'機能説明  : 
	'
	'備考      : 
	'************************************************************************************************
	Private Sub subSyohn_Data_Set(intline As Integer)

		' Copies from gobjSyohn.mudtSYOHN(0), so it must run right after a successful fnc商品_get.
		' Each field is copied only when its column flag is 0.
		With gudtURTZ(intline)

			'9.担当者
			If gudt項目Data(13).intFlag = 0 Then .mlngTANTO = gobjSyohn.mudtSYOHN(0).mlngTANTO

			'20.仕入先
			If gudt項目Data(14).intFlag = 0 Then .mintSIIRE = gobjSyohn.mudtSYOHN(0).mintSIIRE

			'21.PB
			If gudt項目Data(15).intFlag = 0 Then .mintMAKER = gobjSyohn.mudtSYOHN(0).mintMAKER

			'49.仕入部門
			If gudt項目Data(16).intFlag = 0 Then .mintBUMON = gobjSyohn.mudtSYOHN(0).mintBUMON

			'24.委託区分
			If gudt項目Data(20).intFlag = 0 Then .mintITAK = gobjSyohn.mudtSYOHN(0).mintITAK

			'メーカー品番
			'57.品番
			If gudt項目Data(53).intFlag = 0 Then .mstrHINBAN = gobjSyohn.mudtSYOHN(0).mstrHINBAN

			'58.色
			If gudt項目Data(54).intFlag = 0 Then .mintCOLONO = gobjSyohn.mudtSYOHN(0).mintCOLONO

			'59.サイズ
			If gudt項目Data(55).intFlag = 0 Then .mintSIZENO = gobjSyohn.mudtSYOHN(0).mintSIZENO

			'60.季節
			If gudt項目Data(56).intFlag = 0 Then .mintKISETU = gobjSyohn.mudtSYOHN(0).mintKISETU

			'61.色名
			If gudt項目Data(57).intFlag = 0 Then .mstrCOLOR = gobjSyohn.mudtSYOHN(0).mstrCOLOR

			'62.サイズ名
			If gudt項目Data(58).intFlag = 0 Then .mstrSSIZE = gobjSyohn.mudtSYOHN(0).mstrSSIZE


			'機能機能削除により商品マスタより取得
			'11.売上TAX区分
			'EffectiveUriTaxプロパティは外税区分(売上)を商品マスタから実装。部門マスタを引く必要はなし
			If gudt項目Data(22).intFlag = 0 Then .mintTAXKUBN = gobjSyohn.mudtSYOHN(0).EffectiveUriTax

			'40.税区分（ＴＡＸＮＯ）
			If gudt項目Data(60).intFlag = 0 Then .mintTAXNO = gobjSyohn.mudtSYOHN(0).EffectiveTaxNo1

			'41.内消費税率
			If gudt項目Data(61).intFlag = 0 Then
                ' Uses .mintTAXNO after it may have just been replaced above, so the rate follows
                ' the product's tax number. A Nothing result leaves the existing rate in place.
                Dim tax1 As clsTAXMF.TaxInfo = gobjTaxMF.GetTaxInfo(.mintTAXNO, .mintSDATE)
                If tax1 IsNot Nothing Then .mdecTAXRATE = tax1.RITU
			End If

			'42. 税区分（ＴＡＸＮＯ_D)
			If gudt項目Data(62).intFlag = 0 Then .mintTAXNO_D = gobjSyohn.mudtSYOHN(0).EffectiveTaxNoD

			'43. 内消費税率（D)
			If gudt項目Data(63).intFlag = 0 Then
                Dim taxD As clsTAXMF.TaxInfo = gobjTaxMF.GetTaxInfo(.mintTAXNO_D, .mintSDATE)
                If taxD IsNot Nothing Then .mdecTAXRATE_D = taxD.RITU
			End If

		End With

	End Sub

	'************************************************************************************************
	'機能      : 日付チェック処理
	'
	'返り値    : True  = 正常、False = 取得エラーあり
	'
	'機能説明  : 
	'
	'備考      : 
	'************************************************************************************************
	Private Function FncDate_Check(intdate As Integer) As Boolean

		' Zero passes as "no date". Otherwise the integer is formatted into 0000/00/00 by digit
		' position and tested with IsDate, so a value whose month digits are 13 fails.
		FncDate_Check = True

		If intdate <> 0 Then

			If IsDate(Format(intdate, "0000/00/00")) = False Then
				FncDate_Check = False
			End If

		End If

	End Function

	'************************************************************************************************
	'機能      : 計算処理（四捨五入小数点第３位）
	'
	'返り値    : 内消費税額
	'
	'機能説明  : 内消費税額、外消費税をマスタから取得し計算
	'
	'備考      : 
	'************************************************************************************************
	Private Function FncTAX_Comp(decSou As Decimal, blnTAX As Boolean, _
								intBUMON As Integer, inttaxkubn As Integer, _
								intDATE As Integer) As Decimal

		' The shared gobj共通TAX keeps mintInKeta = 2 for this and any later calculation.
		FncTAX_Comp = 0

		gobj共通TAX.mintInKeta = 2

		Dim intTAX_No As Integer
        With gobjBumon
            Call .sub部門_Clear_All()
            .mudtBUMON(0).mintKAISYA = gintIni会社
            .mudtBUMON(0).mintCD = intBUMON
            ' The tax number comes from the department, and so does the purchase tax division when
            ' the given division is 9. An unknown department falls back to tax number 1 and
            ' division 0.
            If .fnc部門_get = True Then
                intTAX_No = .mudtBUMON(0).mintTAXNO
                If inttaxkubn = 9 Then inttaxkubn = .mudtBUMON(0).mintSIRTAX
            Else
                intTAX_No = 1
                inttaxkubn = 0
            End If
        End With

		' blnTAX picks the direction used by FncTaxSyori, and mintHasu is passed through as its
		' type.
		If blnTAX = True Then
			FncTAX_Comp = FncTaxSyori(intDATE, intTAX_No, inttaxkubn, mintHasu, True, decSou)
		Else
			FncTAX_Comp = FncTaxSyori(intDATE, intTAX_No, inttaxkubn, mintHasu, False, decSou)
		End If

	End Function

	'************************************************************************************************
	'機能      : 指定日付指定端数による指定額の消費税額を算出
	'
	'返り値    : decSouData = 消費税額を加えた額
	'
	'機能説明  : 
	'
	'
	'備考      : 
	'************************************************************************************************
	Private Function FncTaxSyori(intDate As Integer, intTaxNo As Integer, intTaxKubn As Integer, intHasu As Integer, _
								 blnIN As Boolean, decSouData As Decimal) As Decimal

		' The result starts as the input amount. It is returned unchanged when the division is 2
		' or the tax number is not in the tax master.
		FncTaxSyori = decSouData

		If intTaxKubn <> 2 Then

			Dim decTAX As Decimal

			With gobjTaxMF

				.mintKAISYA = gintIni会社
				.mintCD = intTaxNo
				If .fncTAXMF_Check = True Then

					' A switch date of 0, or one later than intDate, selects the first rate;
					' otherwise the second rate is used. The dates are compared as plain integers.
					If .mintZDATE = 0 Or .mintZDATE > intDate Then
						decTAX = .mdecRITU1
					Else
						decTAX = .mdecRITU2
					End If

					' CInt turns the rate into a whole number before it is passed on; for example,
					' 8.5 becomes 8 under banker's rounding. When blnIN is True, the amount goes
					' into mdecTAXOutData, subTAXIN runs and mdecTAXInData is returned. When
					' False, the two fields swap roles and subTAXOut runs.
					If blnIN = True Then
						With gobj共通TAX

							.mdecTAXOutData = decSouData
							.mintInType = intHasu
							.mintTAX = CInt(decTAX)
							.subTAXIN()

						End With
						FncTaxSyori = gobj共通TAX.mdecTAXInData
					Else
						With gobj共通TAX

							.mdecTAXInData = decSouData
							.mintInType = intHasu
							.mintTAX = CInt(decTAX)
							.subTAXOut()

						End With

						FncTaxSyori = gobj共通TAX.mdecTAXOutData
					End If
				End If

			End With
		End If

	End Function

	'************************************************************************************************
	'機能      : 
	'
	'返り値    : 
	'
	'機能説明  : 
	'
	'備考      : 
	'************************************************************************************************
	Private Sub subTextBox_MouseClick( _
						ByVal sender As Object, _
						ByVal e As System.Windows.Forms.MouseEventArgs)
		'ﾌｫｰｶｽを取得した時(ﾏｳｽｸﾘｯｸ時)全選択（一括選択）

		CType(sender, System.Windows.Forms.TextBox).SelectAll()

	End Sub

	'************************************************************************************************
	'機能      : 実行後処理
	'
	'返り値    : true  = 終了
	'		     false = エラー
	'
	'機能説明  : エラーの場合、エラーメッセージ表示終了
	'
	'備考      : エラー発生時、エラーメッセージ表示処理（要修正）
	'************************************************************************************************
	Private Function Fnc実行後処理() As Boolean

		' Each open stream is closed and its flag reset, so a repeated call does not close it
		' twice. The input file must be closed before Fnc実行後処理_Go reopens it with a StreamReader
		' and before it is deleted.
		Fnc実行後処理 = True

		'入力Fileを閉じる
		If gblnRead_File_Lock = True Then
			Fs_READ.Close()
			gblnRead_File_Lock = False
		End If
		'OKFileを閉じる
		If gblnOK_File_Lock = True Then
			Fs_OK.Close()
			gblnOK_File_Lock = False
		End If
		'NGFileを閉じる
		If gblnNG_File_Lock = True Then
			Fs_NG.Close()
			gblnNG_File_Lock = False
		End If

		' The input file is deleted only when the result files were written. Otherwise it stays in
		' place and False is returned.
		If Fnc実行後処理_Go() = True Then
			' 入力File削除
			Dim fiRead As New FileInfo(gstrReadFile)
			fiRead.Delete()
		Else
			Fnc実行後処理 = False
		End If

	End Function

	'************************************************************************************************
	'機能      : 実行後処理
	'
	'返り値    : true  = 終了
	'		     false = エラー
	'
	'機能説明  : 全件数とOK件数が同じ時、okファイル作成　相違の時NGファイル作成
	'
	'備考      : エラー発生時、エラーメッセージ表示処理（要修正）
	'************************************************************************************************
	Private Function Fnc実行後処理_Go() As Boolean

		' Returns True in every path shown; an exception while reading or writing goes up to the
		' caller.
		Fnc実行後処理_Go = True

		Dim strOKWrite As String
		Dim strNGWrite As String
		' 取込ファイルを開く
		Dim srRead As StreamReader = New StreamReader(gstrReadFile, System.Text.Encoding.Default)


		'件数Set
		CntFP.mcntFPstrMsg = "後処理中です。"
		CntFP.cntsubFP_Disp(5)
		CntFP.Refresh()

		'件数Set
		CntFP.mcntFPintPbar(0) = Trim(lblRead_Co.Text)
		' The progress maximum is the read-count label text, converted implicitly; the current
		' value starts at 0.
		CntFP.mcntFPintPbar(1) = 0
		CntFP.cntsubFP_Disp(6)
		CntFP.Refresh()

		Dim intCount As Integer = 0

		' Header lines are skipped by starting the counter below zero. With both header flags set
		' it starts at -2, so the first two lines give -1 and 0 and are not written, and the third
		' gives 1 and matches gudtURTZ(1). The GoTo lands on the Loop statement, which returns to
		' the Peek test, so the loop then runs normally.
		If gint1LineFlag > 0 And gint2LineFlag > 0 Then
			intCount = -2
			GoTo LoopEnd
		ElseIf gint1LineFlag > 0 Or gint2LineFlag > 0 Then
			intCount = -1
			GoTo LoopEnd
		End If

		'OKFile,NGFile作成
		Do While (srRead.Peek <> -1)

			Dim LineData As String = srRead.ReadLine
			intCount = intCount + 1

			If intCount > 0 Then

				' Error 0 goes to the OK file with the line number and the processing date and
				' time, each zero-padded to eight digits (a time of 93005 becomes 00093005),
				' followed by the original line.
				If gudtURTZ(intCount).mintERR = 0 Then
					' Both result files go through the same gobjCommDB writer, so the target must
					' be set before each write.
					gobjCommDB.mstrCSV_Write_File_Name = gstrOKFile

					strOKWrite = "正常," & Format(intCount, "#0") & "," & _
								 Format(gudtURTZ(intCount).mintSyoriDate, "00000000") & "," & _
								 Format(gudtURTZ(intCount).mintSyoriTime, "00000000") & "," & _
								 LineData

					'データワーク項目名書込（タイトル書込）
					Call gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strOKWrite)

				Else
					gobjCommDB.mstrCSV_Write_File_Name = gstrNGFile
					' Error 9 is labelled 未処理エラー and any other nonzero error 処理エラー. Commas are
					' removed from the message so that it stays a single CSV column.
					If gudtURTZ(intCount).mintERR = 9 Then
						strNGWrite = "未処理エラー," & Format(intCount, "#0") & "," & _
									Replace(gudtURTZ(intCount).mstrErr, ",", "") & "," & _
								 LineData
					Else

						strNGWrite = "処理エラー," & Format(intCount, "#0") & "," & _
									 Replace(gudtURTZ(intCount).mstrErr, ",", "") & "," & _
									 LineData
					End If
					'エラーデータワーク項目名書込（タイトル書込）
					Call gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strNGWrite)

				End If

				'件数Set
				CntFP.mcntFPintPbar(1) = intCount
				CntFP.cntsubFP_Disp(6)
			End If

LoopEnd:

		Loop

		srRead.Close()

		'件数Set
		CntFP.mcntFPstrMsg = ""
		CntFP.cntsubFP_Disp(5)
		CntFP.Refresh()

	End Function

	'************************************************************************************************
	'機能      : 実行処理
	'
	'返り値    : 
	'
	'機能説明  : 
	'
	'備考      : 
	'************************************************************************************************
	Private Function Fnc実行処理() As Boolean

		Fnc実行処理 = True

		' With column 2's flag at 1, the store comes from the input and no store list is built.
		If gudt項目Data(2).intFlag = 1 Then

			'項目性で店舗マスタメンテの店舗CD入力

			Fnc実行処理 = Fnc実行処理_Main()

		Else
			' With no stores set up, the user is told and the function returns True without
			' processing anything.
			If gFrm店舗選択.mintTenpo_Max = 0 Then
				MsgBox("対象店舗が設定されていません。")
				Exit Function
			End If

			With gFrm店舗選択
				Dim intLOOP As Integer 'ループカウンタ
				Dim intCD As Integer	'店舗コード
				gintTenpo_max = 0
				' gintTenpo is rebuilt from the ticked stores, 1-based with index 0 unused. ReDim
				' Preserve grows it by one slot per selected store.
				For intLOOP = 0 To .mintTenpo_Max - 1
					If .mudtTENPO_SET(intLOOP).blnTSEL = True Then
						intCD = .mudtTENPO_SET(intLOOP).intCd
						gintTenpo_max = gintTenpo_max + 1
						ReDim Preserve gintTenpo(gintTenpo_max)
						gintTenpo(gintTenpo_max) = intCD
					End If
				Next

			End With

			Fnc実行処理 = Fnc実行処理_Main()

		End If

	End Function

	'************************************************************************************************
	'機能      : 実行処理メイン
	'
	'返り値    : 
	'
	'機能説明  : 
	'
	'備考      : 
	'************************************************************************************************
	Private Function Fnc実行処理_Main() As Boolean

		Fnc実行処理_Main = True

		'予め処理対象の件数をカウントしておく（プログレス表示用）
		Dim intLOOP As Integer
		Dim Count As Integer = CInt(lblRead_Co.Text)

		gintWrite_Co = 0
		gintTouroku_Co = 0

		gobjCommDB.psbログ出力("実行処理開始しました。")

		CntFP.mcntFPstrMsg = "実行処理中です。"
		CntFP.cntsubFP_Disp(5)
		CntFP.Refresh()

		CntFP.mcntFPintPbar(0) = Count
		CntFP.mcntFPintPbar(1) = 0
		CntFP.cntsubFP_Disp(6)

		' The table must exist before SubData_New runs, because SubData_New clears it.
		Urtzt101Rows = CreateUrtzt101DataTable()
		'データの新規格納
		Call SubData_New()

		'アップデート処理
		gobjURTZ.mintKaisya = gintIni会社
		gobjURTZ.mstrPGMID = gstrPGMID
		gobjURTZ.mintTNMTNO = gintIni端末

		Call SubData_New()

		' Lines with error 9 or above are skipped but still advance the progress bar. The first
		' failed write stops the loop and sets the result to False.
		For intLOOP = 1 To Count
			'エラー行は処理を行わない
			If gudtURTZ(intLOOP).mintERR < 9 Then
				gintWrite_Co = gintWrite_Co + 1
				If FncWrite_Item_main(intLOOP) = True Then                          '項目書込み
					' The yyyyMMdd and HHmmss strings are stored in integer fields by implicit
					' conversion.
					gudtURTZ(intLOOP).mintSyoriDate = Format(Now, "yyyyMMdd")
					gudtURTZ(intLOOP).mintSyoriTime = Format(Now, "HHmmss")
				Else
					'エラーならループを抜ける
					Fnc実行処理_Main = False
					Exit For
				End If
			End If


			' The labels refresh every 100 writes. Because the modulo test is also true at 0, they
			' refresh on each skipped line before the first write, and on each later line while
			' the count stays at a multiple of 100.
			If gintWrite_Co Mod 100 = 0 Then
				lblSyori_Co.Text = Format(gintWrite_Co, "#,##0")
				lblSyori_Co.Refresh()
			End If
			If gintTouroku_Co Mod 100 = 0 Then
				lblTouroku_Co.Text = Format(gintTouroku_Co, "#,##0")
				lblTouroku_Co.Refresh()
			End If

			CntFP.mcntFPintPbar(1) = intLOOP
			CntFP.cntsubFP_Disp(6)

		Next

		lblSyori_Co.Text = Format(gintWrite_Co, "#,##0")
		lblTouroku_Co.Text = Format(gintTouroku_Co, "#,##0")

		'プログレス(非表示)
		CntFP.mcntFPstrMsg = ""
		CntFP.cntsubFP_Disp(5)
		CntFP.Refresh()

		'実行後処理実行
		If Fnc実行処理_Main = True Then
			Fnc実行処理_Main = Fnc実行後処理()
		End If

		If Fnc実行処理_Main = True Then
			If gblnAutoRun = False Then
				MsgBox("実行処理を終了しました。")
				gobjCommDB.psbログ出力("実行処理を終了しました。")
			Else
				' In auto-run the result is only logged, with no message box; the caller closes the form.
				gobjCommDB.psbログ出力("実行処理を終了しました。")
			End If
		Else
			If gblnAutoRun = False Then
				MsgBox("実行中にエラーが発生しました。")
				gobjCommDB.psbログ出力("実行中にエラーが発生しました。")
			Else
				gobjCommDB.psbログ出力("実行中にエラーが発生しました。")
			End If
		End If

		' F12 is turned off and the function keys are refreshed whether the run succeeded or not.
		Fkey(12) = False
		Call subFkey_Function()

	End Function

	'************************************************************************************************
	'機能      : データ書込み本処理
	'
	'返り値    : 
	'
	'機能説明  : 
	'
	'備考      : 
	'************************************************************************************************
	Private Function FncWrite_Item_main(ByVal intLine As Integer) As Boolean

		' Line number 999 closes a group: the master and detail values are set, the group is
		' written, and the buffers are reset for the next group. Other lines only add master
		' values, so only a 999 line can return False, from FncURTZ_Write.
		FncWrite_Item_main = True

		'URTZからの取得時の値による１明細分の動作
		If gudtURTZ(intLine).mintLine = 999 Then
			'次項目データへ
			gintWriteLine = gintWriteLine + 1
			Call subURTZM_Set(intLine)		'マスタ値のセット
			Call subURTZT_Set(intLine)

			FncWrite_Item_main = FncURTZ_Write

			Call SubData_New()
		Else
			Call SubURTZM_Syori(intLine)
		End If

	End Function

	'************************************************************************************************
	'機能      : URTZM作成処理
	'
	'返り値    : 
	'
	'機能説明  : 
	'
	'備考      :  
	'************************************************************************************************
	Private Sub SubURTZM_Syori(ByVal intLine As Integer)
		' gintWriteLine counts the lines of the current group and is reset to 0 by SubData_New.
		gintWriteLine = gintWriteLine + 1
		Call subURTZM_Set(intLine)		'マスタ値のセット
	End Sub

	'************************************************************************************************
	'機能      : データの新規格納処理
	'
	'返り値    : 
	'
	'機能説明  : 
	'
	'備考      : 
	'************************************************************************************************
	Private Sub SubData_New()
		'データの新規格納
		gintWriteLine = 0		'ワークテーブル書込エリア
		' ReDim to -1 leaves empty arrays, so each group starts with no master or detail entries.
		ReDim gudtM(-1)		'URTZM
		ReDim gudtT(-1)		'URTZT
		' The key keeps only the company and zeroes every other part; the running totals and
		' header values also restart from 0.
		gudtKEY.intKAISYA = gintIni会社
		gudtKEY.intS_DATE = 0
		gudtKEY.intTENPO = 0
		gudtKEY.intREGNO = 0
		gudtKEY.intKUBN = 0
		gudtKEY.lngKYAKU = 0
		gudtKEY.lngCCD = 0
		gudtKEY.intDDATE = 0
		gudtKEY.intDENP = 0
		gdecKOSU = 0
		gdecURKEIS = 0
		gdecNEBK = 0
		gdecSTAX_ALL = 0
		gdecUTAX_ALL = 0
		gdecHTAX_ALL = 0
		gdecSTAX = 0
		gdecUTAX = 0

		glngKYAKU = 0
		glngCCD = 0
		gintDDATE = 0
		glngTANTO = 0

		gintKYKSO = 0
		gintKYKSO1 = 0

		gintUTIME = 0
		' Urtzt101Rows must be created before the first call, as Fnc実行処理_Main does before calling
		' this.
		Urtzt101Rows.Clear()

	End Sub

End Class
