' Builds the detail, total and tax-summary records for one sales slip and hands them to gobjURTZ
' to be inserted. subURTZM_Set runs once per source line in gudtURTZ. It appends a detail record
' to gudtM, takes header values from the first line written, adds to running quantity, amount and
' discount totals, and groups amounts by tax rate and tax number in Urtzt101Rows. subURTZT_Set
' then rebuilds gudtT from those totals. FncURTZ_Write copies gudtM, gudtT and gudtKEY into
' gobjURTZ and returns the insert result. Nothing here resets the accumulators or Urtzt101Rows, so
' each slip depends on them starting from zero.
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Pdf

Partial Public Class mFrmH0591MT
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Each call resizes gudtM so its upper bound is gintWriteLine and keeps earlier entries.
	''' gintWriteLine is read here but never advanced, so the caller must set it before each call.
	''' </summary>
	Private Sub subURTZM_Set(ByVal intLine As Integer)

		ReDim Preserve gudtM(gintWriteLine)
		With gudtURTZ(intLine)
			If gintWriteLine = 1 Then
				glngKYAKU = .mlngKYAKU
				glngCCD = .mlngCCD	'現体対応(CCD)	2009/08/29
				gintDDATE = .mintDDATE

				' When item 13 is flagged as shown, the line's own staff code is used. Otherwise
				' the code comes from CntHP.mcntHP_NAME(8) through CLng, which throws if that text
				' is not numeric. This value goes only to gobjURTZ, not into the records built
				' here.
				If gudt項目Data(13).intFlag = 1 Then
					gobjURTZ.mlngTANTO = .mlngTANTO
				Else
					'担当者が表示されていない場合
					'現在ログイン中の担当者を取得
					gobjURTZ.mlngTANTO = CLng(CntHP.mcntHP_NAME(8))
				End If


				gintKYKSO = .mintKYKSO
				gintKYKSO1 = .mintKYKSO1
				gintUTIME = .mintUTIME


			End If
			gudtM(gintWriteLine).intLine = .mintGYO
			gudtM(gintWriteLine).intMKUBN = 0
			' The detail staff code comes from glngTANTO, not from the source line.
			gudtM(gintWriteLine).lngTANTO = glngTANTO
			gudtM(gintWriteLine).intSIIRE = .mintSIIRE
			gudtM(gintWriteLine).intMAKER = .mintMAKER
			gudtM(gintWriteLine).intBUMON = .mintBUMON
			gudtM(gintWriteLine).lngJAN = .mlngJAN
			gudtM(gintWriteLine).intMIX = .mintMIX
			gudtM(gintWriteLine).intITAK = .mintITAK
			gudtM(gintWriteLine).intTAXKUBN = .mintTAXKUBN
			gudtM(gintWriteLine).decKOSU = .mdecKOSU
			gudtM(gintWriteLine).decDKIN = .mdecDKIN
			gudtM(gintWriteLine).decDKINS = .mdecDKINS
			gudtM(gintWriteLine).decURKIN = .mdecURKIN
			gudtM(gintWriteLine).decURKINS = .mdecURKINS
			gudtM(gintWriteLine).decUKIN = .mdecUKIN
			gudtM(gintWriteLine).decUKINS = .mdecUKINS
			gudtM(gintWriteLine).decDKEI = .mdecDKEI
			gudtM(gintWriteLine).decDKEIS = .mdecDKEIS
			gudtM(gintWriteLine).decUKEI = .mdecUKEI
			gudtM(gintWriteLine).decUKEIS = .mdecUKEIS
			' The slip's mdecURKEI/mdecURKEIS amounts are stored under the differently named
			' fields decURKEN/decURKES.
			gudtM(gintWriteLine).decURKEN = .mdecURKEI
			gudtM(gintWriteLine).decURKES = .mdecURKEIS
			gudtM(gintWriteLine).intNKUBN = .mintNKUBN
			gudtM(gintWriteLine).decNEBK = .mdecNEBK
			gudtM(gintWriteLine).decNEBKS = .mdecNEBKS
			gudtM(gintWriteLine).decSKEIANBN = .mdecSKEIANBN
			gudtM(gintWriteLine).decMIXANBN = .mdecMIXANBN
			gudtM(gintWriteLine).decTAXANBN = .mdecTAXANBN
			'インプットデータにあり
			gudtM(gintWriteLine).intKYKSO = gintKYKSO
			' These three values come from the first-line globals, not from the current line.
			gudtM(gintWriteLine).intKYKSO1 = gintKYKSO1
			gudtM(gintWriteLine).intUTIME = gintUTIME
			gudtM(gintWriteLine).intZKOSIN = .mintZKOSIN
			gudtM(gintWriteLine).strHINBAN = .mstrHINBAN
			gudtM(gintWriteLine).intCOLONO = .mintCOLONO
			gudtM(gintWriteLine).intSIZENO = .mintSIZENO

			'add start 20111015 既精害管理 ①
			gudtM(gintWriteLine).intKISETU = .mintKISETU
			'add end 20111015

            gudtM(gintWriteLine).strCOLONAME = .mstrCOLOR
            gudtM(gintWriteLine).strSIZENAME = .mstrSSIZE
            gudtM(gintWriteLine).intTAXNO = .mintTAXNO
            gudtM(gintWriteLine).decTAXRATE = .mdecTAXRATE
            gudtM(gintWriteLine).intTAXNO_D = .mintTAXNO_D
            gudtM(gintWriteLine).decTAXRATE_D = .mdecTAXRATE_D
        End With
        ' The key is overwritten on every call. Store, register, slip number and sales date follow
        ' the current line, while customer, CCD and date stay those of the first line.
        With gudtKEY
            .intKAISYA = gintIni会社
            .intS_DATE = gudtURTZ(intLine).mintSDATE
            .intTENPO = gudtURTZ(intLine).mintTENPO
            .intREGNO = gudtURTZ(intLine).mintREGNO
            .intKUBN = gudtURTZ(intLine).mintKUBN
            .intDENP = gudtURTZ(intLine).mintDENP

            .lngKYAKU = glngKYAKU
            .lngCCD = glngCCD	'現体対応(CCD)	2009/08/29
            .intDDATE = gintDDATE

            ' These running sums feed the single total row (DKUBN 0) that subURTZT_Set builds.
            gdecKOSU = gdecKOSU + gudtURTZ(intLine).mdecKOSU
            gdecURKEIS = gdecURKEIS + gudtURTZ(intLine).mdecURKEIS
            gdecNEBK = gdecNEBK + gudtURTZ(intLine).mdecNEBK
        End With

        Dim r As DataRow

		' The lookup values must be given in the primary-key order defined in
		' CreateUrtzt101DataTable, tax rate first and then tax number. A missing pair gets a new
		' row whose amount columns default to 0, so the CDec additions below never see DBNull.
		r = Urtzt101Rows.Rows.Find(New Object() {gudtURTZ(intLine).mdecTAXRATE, gudtURTZ(intLine).mintTAXNO})
		If r Is Nothing Then
			r = Urtzt101Rows.NewRow
			r("TaxRate") = gudtURTZ(intLine).mdecTAXRATE
			r("TaxNo") = gudtURTZ(intLine).mintTAXNO
			Urtzt101Rows.Rows.Add(r)
		End If

		With gudtURTZ(intLine)
			' Example with URKEI 1000 and URKEIS 1100. Kind 0 adds 1000 to the S totals and 100 to
			' STax. Kind 1 adds 1100 to the U totals and 100 to UTax. Kind 2 adds 1000 to the H
			' totals and records no tax. Any other kind adds nothing, but the group row above
			' still exists and keeps zero amounts.
			Select Case .mintTAXKUBN
				Case 0
					gdecSTAX_ALL = gdecSTAX_ALL + .mdecURKEI
					gdecSTAX = gdecSTAX + (.mdecURKEIS - .mdecURKEI)
					r("STaxedAmount") = CDec(r("STaxedAmount")) + .mdecURKEI
					r("STax") = CDec(r("STax")) + (.mdecURKEIS - .mdecURKEI)
				Case 1
					gdecUTAX_ALL = gdecUTAX_ALL + .mdecURKEIS
					gdecUTAX = gdecUTAX + (.mdecURKEIS - .mdecURKEI)
					r("UTaxedAmount") = CDec(r("UTaxedAmount")) + .mdecURKEIS
					r("UTax") = CDec(r("UTax")) + (.mdecURKEIS - .mdecURKEI)
				Case 2
					gdecHTAX_ALL = gdecHTAX_ALL + .mdecURKEI
					r("HTaxedAmount") = CDec(r("HTaxedAmount")) + .mdecURKEI
			End Select
		End With
		' Counts every detail line processed, whatever its tax kind.
		gintTouroku_Co = gintTouroku_Co + 1
	End Sub
	'change end 2012.04.17

	Private Sub subURTZT_Set(ByVal intLine As Integer)
		Dim decKEI As Decimal

		' Emptying and then sizing to bound 1 leaves slot 0 unused, so row numbers in intGYO start
		' at 1 and always match the array index.
		ReDim gudtT(-1)

		Dim intI As Integer = 1
		ReDim Preserve gudtT(intI)

		Dim r As DataRow
		With gudtURTZ(intLine)
			' V5.0 UPD 20171222 sync
			gudtT(intI).intGYO = intI
			' END V5.0 UPD 20171222 sync

			gudtT(intI).lngTANTO = glngTANTO
			gudtT(intI).intKYKSO = gintKYKSO
			' V5.0 ADD 振動対応 20180208 sync
			gudtT(intI).intUTIME = gintUTIME
			' END 20180208 sync V5.0 ADD

			gudtT(intI).intDKUBN = 0
			' Row 1 (DKUBN 0) holds a record count of 1 plus the totals gathered across all
			' subURTZM_Set calls.
			gudtT(intI).DecDATA1 = 1			'データ件数
			gudtT(intI).DecDATA2 = gdecKOSU		'個数
			gudtT(intI).DecDATA3 = gdecURKEIS	'売上金額
			gudtT(intI).DecDATA4 = gdecNEBK		'値引額	2012.04.26

			gudtT(intI).DecDATA7 = gdecSTAX_ALL	'税込額	2012.05.29
			gudtT(intI).DecDATA8 = gdecUTAX_ALL	'内税額	2012.05.29
			gudtT(intI).DecDATA9 = gdecHTAX_ALL	'非課税額	2012.05.29
			gudtT(intI).DecDATA10 = gdecSTAX	'消費税額	2012.05.29
			gudtT(intI).DecDATA11 = gdecUTAX	'消費税額	2012.05.29

			intI = intI + 1
			' If the ten mdecKEI amounts sum to zero, one DKUBN 1 row carries the whole sales
			' amount. This also happens when nonzero values cancel out, for example 500 and -500.
			' Otherwise each nonzero amount gets its own row with DKUBN equal to its position. For
			' example, KEI1=500 and KEI3=600 give rows 2 (DKUBN 1, 500) and 3 (DKUBN 3, 600).
			decKEI = .mdecKEI1 + .mdecKEI2 + .mdecKEI3 + .mdecKEI4 + .mdecKEI5 _
					+ .mdecKEI6 + .mdecKEI7 + .mdecKEI8 + .mdecKEI9 + .mdecKEI10
			If decKEI = 0 Then
				ReDim Preserve gudtT(intI)
				' V5.0 UPD 20171222 sync
				gudtT(intI).intGYO = intI
				' END V5.0 UPD 20171222 sync
				gudtT(intI).lngTANTO = glngTANTO
				gudtT(intI).intKYKSO = gintKYKSO
				' V5.0 ADD 振動対応 20180208 sync
				gudtT(intI).intUTIME = gintUTIME
				' END 20180208 sync V5.0 ADD

				gudtT(intI).intDKUBN = 1
				gudtT(intI).DecDATA1 = gdecURKEIS
				intI = intI + 1
			Else
				If .mdecKEI1 <> 0 Then
					ReDim Preserve gudtT(intI)
					' V5.0 UPD 20171222 sync
					gudtT(intI).intGYO = intI
					' END V5.0 UPD 20171222 sync
					gudtT(intI).lngTANTO = glngTANTO
					gudtT(intI).intKYKSO = gintKYKSO
					' V5.0 ADD 振動対応 20180208 sync
					gudtT(intI).intUTIME = gintUTIME
					' END 20180208 sync V5.0 ADD

					gudtT(intI).intDKUBN = 1
					gudtT(intI).DecDATA1 = .mdecKEI1
					intI = intI + 1
				End If

				If .mdecKEI2 <> 0 Then
					ReDim Preserve gudtT(intI)
					' V5.0 UPD 20171222 sync
					gudtT(intI).intGYO = intI
					' END V5.0 UPD 20171222 sync
					gudtT(intI).lngTANTO = glngTANTO
					gudtT(intI).intKYKSO = gintKYKSO
					' V5.0 ADD 振動対応 20180208 sync
					gudtT(intI).intUTIME = gintUTIME
					' END 20180208 sync V5.0 ADD

					gudtT(intI).intDKUBN = 2
					gudtT(intI).DecDATA1 = .mdecKEI2
					intI = intI + 1
				End If

				If .mdecKEI3 <> 0 Then
					ReDim Preserve gudtT(intI)
					' V5.0 UPD 20171222 sync
					gudtT(intI).intGYO = intI
					' END V5.0 UPD 20171222 sync
					gudtT(intI).lngTANTO = glngTANTO
					gudtT(intI).intKYKSO = gintKYKSO
					' V5.0 ADD 振動対応 20180208 sync
					gudtT(intI).intUTIME = gintUTIME
					' END 20180208 sync V5.0 ADD

					gudtT(intI).intDKUBN = 3
					gudtT(intI).DecDATA1 = .mdecKEI3
					intI = intI + 1
				End If

				If .mdecKEI4 <> 0 Then
					ReDim Preserve gudtT(intI)
					' V5.0 UPD 20171222 sync
					gudtT(intI).intGYO = intI
					' END V5.0 UPD 20171222 sync
					gudtT(intI).lngTANTO = glngTANTO
					gudtT(intI).intKYKSO = gintKYKSO
					' V5.0 ADD 振動対応 20180208 sync
					gudtT(intI).intUTIME = gintUTIME
					' END 20180208 sync V5.0 ADD

					gudtT(intI).intDKUBN = 4
					gudtT(intI).DecDATA1 = .mdecKEI4
					intI = intI + 1
				End If

				If .mdecKEI5 <> 0 Then
					ReDim Preserve gudtT(intI)
					' V5.0 UPD 20171222 sync
					gudtT(intI).intGYO = intI
					' END V5.0 UPD 20171222 sync
					gudtT(intI).lngTANTO = glngTANTO
					gudtT(intI).intKYKSO = gintKYKSO
					' V5.0 ADD 振動対応 20180208 sync
					gudtT(intI).intUTIME = gintUTIME
					' END 20180208 sync V5.0 ADD

					gudtT(intI).intDKUBN = 5
					gudtT(intI).DecDATA1 = .mdecKEI5
					intI = intI + 1
				End If

				If .mdecKEI6 <> 0 Then
					ReDim Preserve gudtT(intI)
					' V5.0 UPD 20171222 sync
					gudtT(intI).intGYO = intI
					' END V5.0 UPD 20171222 sync
					gudtT(intI).lngTANTO = glngTANTO
					gudtT(intI).intKYKSO = gintKYKSO
					' V5.0 ADD 振動対応 20180208 sync
					gudtT(intI).intUTIME = gintUTIME
					' END 20180208 sync V5.0 ADD

					gudtT(intI).intDKUBN = 6
					gudtT(intI).DecDATA1 = .mdecKEI6
					intI = intI + 1
				End If

				If .mdecKEI7 <> 0 Then
					ReDim Preserve gudtT(intI)
					' V5.0 UPD 20171222 sync
					gudtT(intI).intGYO = intI
					' END V5.0 UPD 20171222 sync
					gudtT(intI).lngTANTO = glngTANTO
					gudtT(intI).intKYKSO = gintKYKSO
					' V5.0 ADD 振動対応 20180208 sync
					gudtT(intI).intUTIME = gintUTIME
					' END 20180208 sync V5.0 ADD

					gudtT(intI).intDKUBN = 7
					gudtT(intI).DecDATA1 = .mdecKEI7
					intI = intI + 1
				End If

				If .mdecKEI8 <> 0 Then
					ReDim Preserve gudtT(intI)
					' V5.0 UPD 20171222 sync
					gudtT(intI).intGYO = intI
					' END V5.0 UPD 20171222 sync
					gudtT(intI).lngTANTO = glngTANTO
					gudtT(intI).intKYKSO = gintKYKSO
					' V5.0 ADD 振動対応 20180208 sync
					gudtT(intI).intUTIME = gintUTIME
					' END 20180208 sync V5.0 ADD

					gudtT(intI).intDKUBN = 8
					gudtT(intI).DecDATA1 = .mdecKEI8
					intI = intI + 1
				End If

				If .mdecKEI9 <> 0 Then
					ReDim Preserve gudtT(intI)
					' V5.0 UPD 20171222 sync
					gudtT(intI).intGYO = intI
					' END V5.0 UPD 20171222 sync
					gudtT(intI).lngTANTO = glngTANTO
					gudtT(intI).intKYKSO = gintKYKSO
					' V5.0 ADD 振動対応 20180208 sync
					gudtT(intI).intUTIME = gintUTIME
					' END 20180208 sync V5.0 ADD

					gudtT(intI).intDKUBN = 9
					gudtT(intI).DecDATA1 = .mdecKEI9
					intI = intI + 1
				End If

				If .mdecKEI10 <> 0 Then
					ReDim Preserve gudtT(intI)
					' V5.0 UPD 20171222 sync
					gudtT(intI).intGYO = intI
					' END V5.0 UPD 20171222 sync
					gudtT(intI).lngTANTO = glngTANTO
					gudtT(intI).intKYKSO = gintKYKSO
					' V5.0 ADD 振動対応 20180208 sync
					gudtT(intI).intUTIME = gintUTIME
					' END 20180208 sync V5.0 ADD

					gudtT(intI).intDKUBN = 10
					gudtT(intI).DecDATA1 = .mdecKEI10
					intI = intI + 1
				End If
			End If

        End With

        ' Adds one DKUBN 101 row per tax group, in the order the groups were first met. DATA1 and
        ' DATA2 hold the key, DATA3 to DATA6 the S/U amounts and taxes, and DATA7 the H amount.
        For Each r In Urtzt101Rows.Rows
			ReDim Preserve gudtT(intI)
			' V5.0 UPD 20171222 sync
			gudtT(intI).intGYO = intI
			' END V5.0 UPD 20171222 sync
			gudtT(intI).lngTANTO = glngTANTO
			gudtT(intI).intKYKSO = gintKYKSO
			' V5.0 ADD 振動対応 20180208 sync
			gudtT(intI).intUTIME = gintUTIME
			' END 20180208 sync V5.0 ADD

			gudtT(intI).intDKUBN = 101
			gudtT(intI).DecDATA1 = CDec(r("TaxRate"))
			gudtT(intI).DecDATA2 = CDec(r("TaxNo"))
			gudtT(intI).DecDATA3 = CDec(r("STaxedAmount"))
			gudtT(intI).DecDATA4 = CDec(r("UTaxedAmount"))
			gudtT(intI).DecDATA5 = CDec(r("STax"))
			gudtT(intI).DecDATA6 = CDec(r("UTax"))
			gudtT(intI).DecDATA7 = CDec(r("HTaxedAmount"))

			intI = intI + 1
		Next

	End Sub
	''' <summary>
	''' The Max values are upper bounds (Length - 1), and slot 0 is still present in both arrays.
	''' The initial True is always replaced by the insert result.
	''' </summary>
	Private Function FncURTZ_Write() As Boolean
		FncURTZ_Write = True
		gobjURTZ.mudtM = gudtM
		gobjURTZ.mintM_udt_Max = gudtM.Length - 1
		gobjURTZ.mudtT = gudtT
		gobjURTZ.mintT_udt_Max = gudtT.Length - 1

		gobjURTZ.mudtKey = gudtKEY

        FncURTZ_Write = gobjURTZ.FncURTZ_Insert_Syori()

    End Function

    ''' <summary>
    ''' The two-column primary key is what lets subURTZM_Set find an existing group. Adding a
    ''' duplicate rate/number pair without that lookup would raise a constraint error.
    ''' </summary>
    Private Function CreateUrtzt101DataTable() As DataTable
		Dim t As New DataTable

        Dim c1 As DataColumn = t.Columns.Add("TaxRate", GetType(Decimal))
        Dim c2 As DataColumn = t.Columns.Add("TaxNo", GetType(Decimal))

        t.PrimaryKey = New DataColumn() {c1, c2}

		' A default of 0 lets new group rows accumulate amounts from zero without any null checks.
		t.Columns.Add("STaxedAmount", GetType(Decimal)).DefaultValue = 0
		t.Columns.Add("UTaxedAmount", GetType(Decimal)).DefaultValue = 0
		t.Columns.Add("HTaxedAmount", GetType(Decimal)).DefaultValue = 0
		t.Columns.Add("STax", GetType(Decimal)).DefaultValue = 0
		t.Columns.Add("UTax", GetType(Decimal)).DefaultValue = 0

		Return t
	End Function

End Class
