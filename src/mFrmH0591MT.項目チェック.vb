' Parses one text field of an imported record into the shared record array gudtURTZ and validates
' it, marking the record as failed instead of stopping. The caller passes the record index, the
' field's position index and the raw text. The position picks which member is set and which check,
' if any, runs, while gudt項目Data supplies the field's display name and whether master-data checks
' apply. A failure sets the record's mintERR to 9 or to gintERRType and appends a comma-prefixed
' tag to mstrErr, so all faults of one record collect in one string. Several checks read members
' set by other positions of the same record, so the store, quantity, unit prices, sale kind and
' discount kind must arrive before the fields that depend on them.
Partial Public Class mFrmH0591MT
    Inherits System.Windows.Forms.Form

    '*****************************************************************************************
    '機能      :ファイル項目チェック関数(共通)
    '
    '返り値    :True    = 正常終了
    '           :False   = 異常終了
    '
    '機能説明  :ファイル項目のオブジェクトを作成してファイルの内容を取得する
    '
    '引数      :intLine = 項目Arrayの添字
    '           :intXml  = テキスト行の添字
    '           :strData = テキスト行データ
    '
    '備考      :
    '*****************************************************************************************

    Private Function FncCSV_Data_Set(ByVal intLine As Integer, _
                                        ByVal intXml As Integer, _
                                        ByVal strData As String) As Boolean

        '戻り値初期化()
        FncCSV_Data_Set = True

        ' Positions 90 and above have no item definition, so for them the name stays empty and
        ' intCheck stays 0, which keeps every intCheck-gated check below switched off.
        Dim strName As String = ""
        Dim intCheck As Integer = 0

        '項目名称・チェック方法をセット
        If intXml < 90 Then
            strName = Trim(gudt項目Data(intXml).strName)
            ' intCheck = 1 turns on the master lookups and the arithmetic checks below. The checks
            ' against fixed code lists (sale kind, consignment, tax kind, discount kind and the
            ' allotment rules) run whatever its value.
            intCheck = gudt項目Data(intXml).intCheck
        End If

        '項目長・型チェック
        With gudtURTZ(intLine)
            ' Each call sets exactly one member. Numeric text goes through Trim and then CInt,
            ' CLng or CDec, which throw on non-numeric or out-of-range text. Nothing here catches
            ' that, so such an exception leaves the function instead of being recorded in mstrErr.
            ' CInt rounds fractional text to the nearest even integer, so "2.5" becomes 2.
            ' Positions not listed, such as 1, 6, 12, 45 to 52 or 64 to 89, leave the record
            ' untouched.
            Select Case intXml
                Case 2
                    '売上日付
                    .mintSDATE = CInt(Trim(strData))
                    If intCheck = 1 Then
                        If FncDate_Check(.mintSDATE) = False Then
                            ' Date failures here use the fixed error code 9 rather than
                            ' gintERRType. Example: a field named 売上日付 that fails appends
                            ' ",売上日付(DATE)" to mstrErr.
                            .mintERR = 9
                            .mstrErr = .mstrErr & "," & strName & "(DATE)"
                        End If
                    End If
                    ' mintERR reflects every field of this record handled so far, so an error on
                    ' any earlier field also stops the copy. When item 9's flag is 0, the slip
                    ' date is taken from the sale date. A position 9 field handled later would
                    ' overwrite it.
                    If .mintERR = 0 Then
                        If gudt項目Data(9).intFlag = 0 Then
                            .mintDDATE = .mintSDATE
                        End If
                    End If

                Case 3
                    '店舗コード
                    .mintTENPO = CInt(Trim(strData))
                    If intCheck = 1 Then
                        ' A failure tags the message with the value itself. For example, store 123
                        ' under the name 店舗 appends ",店舗(123)". The error code is the fixed 9.
                        If FncTenpo_Check(.mintTENPO) = False Then
                            .mintERR = 9
                            .mstrErr = .mstrErr & "," & strName & "(" & .mintTENPO & ")"
                        End If
                    End If


                Case 4
                    'レジNO
                    .mintREGNO = CInt(Trim(strData))
                    If intCheck = 1 Then
                        ' The register is validated together with the store, so position 3 must
                        ' already have set mintTENPO for this record. Otherwise the lookup uses
                        ' whatever store value the record already held.
                        If FncRegMF_Check(.mintTENPO, .mintREGNO) = False Then
                            .mintERR = 9
                            .mstrErr = .mstrErr & "," & strName & "(" & .mintREGNO & ")"
                        End If
                    End If

                Case 5
                    '区分
                    .mintKUBN = CInt(Trim(strData))

                    ' Only 1, 2 and 3 are accepted here; code 40 (MIX allotment) needs 3.
                    If .mintKUBN <> 1 And .mintKUBN <> 2 And .mintKUBN <> 3 Then
                        ' This check does not depend on intCheck and always uses the fixed error
                        ' code 9.
                        .mintERR = 9
                        .mstrErr = .mstrErr & "," & strName & "(C)"
                    End If

                Case 7
                    '顧客コード
                    .mlngKYAKU = CInt(Trim(strData))
                    If intCheck = 1 Then
                        If FncKMF_Check(.mlngKYAKU) = False Then
                            ' From here on, most failures use gintERRType as the code, so its
                            ' current value decides how these records are flagged.
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strName & "(" & .mlngKYAKU & ")"
                        End If
                    End If

                Case 8
                    '共通顧客コード
                    .mlngCCD = CInt(Trim(strData))
                    If intCheck = 1 Then
                        If FncCCD_Check(.mlngCCD) = False Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strName & "(" & .mlngCCD & ")"
                        End If
                    End If

                    If .mintERR = 0 Then
                        ' When item 7's flag is 0, the customer code is derived from the common
                        ' customer code. gobjKMF is set to company gintIni会社 and looked up by
                        ' mlngCCD, and on success the first entry's mlngCD becomes mlngKYAKU. A
                        ' failed lookup leaves mlngKYAKU as it was. This runs only while the
                        ' record has no error yet.
                        If gudt項目Data(7).intFlag = 0 Then
                            With gobjKMF

                                .mintKaisya = gintIni会社
                                ' Inside the inner With the implicit target is gobjKMF, so the
                                ' record has to be named in full as gudtURTZ(intLine).
                                If .fncGetByCCD(gudtURTZ(intLine).mlngCCD) = True Then
                                    gudtURTZ(intLine).mlngKYAKU = .mudtKMF(0).mlngCD
                                End If
                            End With
                        End If
                    End If


                Case 9
                    '伝票日付
                    .mintDDATE = CInt(Trim(strData))
                    If intCheck = 1 Then
                        If FncDate_Check(.mintDDATE) = False Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strName & "(DATE)"
                        End If
                    End If


                ' Slip number and line number are stored without any check.
                Case 10
                    '伝票番号
                    .mintDENP = CInt(Trim(strData))

                Case 11
                    '行番号
                    .mintGYO = CInt(Trim(strData))

                ' The staff code uses CLng, so it accepts the full Long range, unlike the CInt
                ' fields.
                Case 13
                    '担当コード
                    .mlngTANTO = CLng(Trim(strData))
                    If intCheck = 1 Then
                        If FncTanto_Check(.mlngTANTO) = False Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strName & "(" & .mlngTANTO & ")"
                        End If
                    End If

                Case 14
                    '仕入先コード
                    .mintSIIRE = CInt(Trim(strData))
                    If intCheck = 1 Then
                        If FncSiire_Check(.mintSIIRE) = False Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strName & "(" & .mintSIIRE & ")"
                        End If
                    End If

                Case 15
                    'メーカー
                    .mintMAKER = CInt(Trim(strData))
                    If intCheck = 1 Then
                        If FncMaker_Check(.mintMAKER) = False Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strName & "(" & .mintMAKER & ")"
                        End If
                    End If

                Case 16
                    '部門
                    .mintBUMON = CInt(Trim(strData))
                    If intCheck = 1 Then
                        If FncBumon_Check(.mintBUMON) = False Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strName & "(" & .mintBUMON & ")"
                        End If
                    End If

                Case 18
                    ' JANCD
                    .mlngJAN = CLng(Trim(strData))

                    ' A JAN of zero or less skips both the JAN check and the product lookup, so it
                    ' is accepted without a message.
                    If .mlngJAN > 0 Then
                        ' The code is placed on the shared gobjJan object first, because
                        ' fncＪＡＮ_Chk takes no argument and reads mlngInJAN.
                        gobjJan.mlngInJAN = .mlngJAN

                        If gobjJan.fncＪＡＮ_Chk = False Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strName & "(" & .mlngJAN & ")"

                        Else
                            ' The product-master lookup runs only when the JAN check passed and
                            ' intCheck is 1. It is keyed by company, the record's store from
                            ' position 3 and the JAN, all set on the shared gobjSyohn before the
                            ' call.
                            If intCheck = 1 Then
                                '　商品マスタに存在するかをチェックする＿04.16.2015
                                gobjSyohn.mintKaisya = gintIni会社
                                gobjSyohn.mintTenpo = .mintTENPO
                                gobjSyohn.mlngCd = .mlngJAN

                                If gobjSyohn.fncSyohn_Check() = False Then
                                    .mintERR = gintERRType
                                    .mstrErr = .mstrErr & "," & strName & "(" & .mlngJAN & ")"
                                End If

                            End If
                        End If
                    End If

                Case 19
                    'MIX
                    .mintMIX = CInt(Trim(strData))
                    If intCheck = 1 Then
                        ' MIX is validated against the record's store, so this depends on position
                        ' 3 as well. Its failure code is the fixed 9.
                        If FncMixMT_Check(.mintTENPO, .mintMIX) = False Then
                            .mintERR = 9
                            .mstrErr = .mstrErr & "," & strName & "(" & .mintMIX & ")"
                        End If
                    End If

                Case 20
                    '委託
                    .mintITAK = CInt(Trim(strData))

                    ' Consignment accepts only 0 or 1, whether or not intCheck is set.
                    If .mintITAK <> 0 And .mintITAK <> 1 Then
                        .mintERR = gintERRType
                        .mstrErr = .mstrErr & "," & strName & "(C)"
                    End If

                Case 21
                    '特売
                    .mintTOKUBAI = CInt(Trim(strData))

                Case 22
                    '課税区分
                    .mintTAXKUBN = CInt(Trim(strData))

                    ' The tax kind accepts only 0, 1, 2 or 9, again regardless of intCheck.
                    If .mintTAXKUBN <> 0 And .mintTAXKUBN <> 1 And .mintTAXKUBN <> 2 And .mintTAXKUBN <> 9 Then
                        .mintERR = gintERRType
                        .mstrErr = .mstrErr & "," & strName & "(C)"
                    End If

                ' Quantity and the six unit prices at positions 24 to 29 are stored unchecked.
                ' Positions 30 to 35 multiply against them, so these must be set first.
                Case 23
                    '個数
                    .mdecKOSU = CDec(Trim(strData))

                Case 24
                    '伝区個単価
                    .mdecDKIN = CDec(Trim(strData))

                Case 25
                    '伝区原単価
                    .mdecDKINS = CDec(Trim(strData))

                Case 26
                    '売区個単価
                    .mdecUKIN = CDec(Trim(strData))

                Case 27
                    '売区原単価
                    .mdecUKINS = CDec(Trim(strData))

                Case 28
                    '売率個単価
                    .mdecURKIN = CDec(Trim(strData))

                Case 29
                    '売率原単価
                    .mdecURKINS = CDec(Trim(strData))

                Case 30
                    '伝区個金額
                    .mdecDKEI = CDec(Trim(strData))

                    If intCheck = 1 Then
                        ' The amount must equal quantity times unit price exactly in Decimal, with
                        ' no rounding tolerance. Quantity 3 at 150 needs exactly 450. Quantity 3
                        ' at 33.3333 gives 99.9999, so an amount of 100 is flagged with (C).
                        If .mdecKOSU * .mdecDKIN <> .mdecDKEI Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strName & "(C)"
                        End If
                    End If

                Case 31
                    '伝区原金額
                    .mdecDKEIS = CDec(Trim(strData))

                    If intCheck = 1 Then
                        ' Same exact-product rule as position 30, pairing this amount with the
                        ' unit price from position 25.
                        If .mdecKOSU * .mdecDKINS <> .mdecDKEIS Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strName & "(C)"
                        End If
                    End If

                Case 32
                    '売区個金額
                    .mdecUKEI = CDec(Trim(strData))

                    If intCheck = 1 Then
                        ' Same rule with the unit price from position 26. Positions 33, 34 and 35
                        ' pair with 27, 28 and 29 in the same way.
                        If .mdecKOSU * .mdecUKIN <> .mdecUKEI Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strName & "(C)"
                        End If
                    End If

                Case 33
                    '売区原金額
                    .mdecUKEIS = CDec(Trim(strData))

                    If intCheck = 1 Then
                        If .mdecKOSU * .mdecUKINS <> .mdecUKEIS Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strName & "(C)"
                        End If
                    End If

                Case 34
                    '売率個金額
                    .mdecURKEI = CDec(Trim(strData))

                    If intCheck = 1 Then
                        If .mdecKOSU * .mdecURKIN <> .mdecURKEI Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strName & "(C)"
                        End If
                    End If

                Case 35
                    '売率原金額
                    .mdecURKEIS = CDec(Trim(strData))

                    If intCheck = 1 Then
                        If .mdecKOSU * .mdecURKINS <> .mdecURKEIS Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strName & "(C)"
                        End If
                    End If

                Case 36
                    '値引下一区分
                    .mintNKUBN = CInt(Trim(strData))

                    ' Only values above 9 are rejected (10 fails). The check is not gated by
                    ' intCheck.
                    If .mintNKUBN > 9 Then
                        .mintERR = gintERRType
                        .mstrErr = .mstrErr & "," & strName & "(C)"
                    End If

                Case 37
                    '値引値引額
                    .mdecNEBK = CDec(Trim(strData))

                    ' A nonzero discount amount is allowed only for discount kinds 1, 2, 3 and 6,
                    ' taken from position 36. A zero amount passes whatever the kind. The empty
                    ' Case lists the accepted kinds.
                    If .mdecNEBK <> 0 Then
                        Select Case .mintNKUBN
                            Case 1, 2, 3, 6
                            Case Else
                                .mintERR = gintERRType
                                .mstrErr = .mstrErr & "," & strName & "(C)"
                        End Select
                    End If

                Case 38
                    '値引値引サシヒキ額
                    .mdecNEBKS = CDec(Trim(strData))
                    ' Same kind rule as position 37, applied to the deduction amount.
                    If .mdecNEBKS <> 0 Then
                        Select Case .mintNKUBN
                            Case 1, 2, 3, 6
                            Case Else
                                .mintERR = gintERRType
                                .mstrErr = .mstrErr & "," & strName & "(C)"
                        End Select
                    End If

                Case 39
                    '正価按分額
                    .mdecSKEIANBN = CDec(Trim(strData))
                    ' Unlike positions 37 and 38, this check ignores the amount. Any value, even
                    ' 0, is flagged unless the discount kind is 6.
                    Select Case .mintNKUBN
                        Case 6
                        Case Else
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strName & "(C)"
                    End Select
                Case 40
                    'MIX按分額
                    .mdecMIXANBN = CDec(Trim(strData))
                    ' Likewise, any MIX allotment value is flagged unless the sale kind from
                    ' position 5 is 3.
                    Select Case .mintKUBN
                        Case 3
                        Case Else
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strName & "(C)"
                    End Select

                ' The tax allotment and both customer counts are stored unchecked.
                Case 41
                    '消費按分額
                    .mdecTAXANBN = CDec(Trim(strData))

                Case 42
                    '客寸総数
                    .mintKYKSO = CInt(Trim(strData))

                Case 43
                    '客寸総数（一般）
                    .mintKYKSO1 = CInt(Trim(strData))

                Case 44
                    '登録時間
                    .mintUTIME = CInt(Trim(strData))
                    If intCheck = 1 Then
                        ' The time is compared only against the upper bound 235959, so 240000
                        ' fails and is tagged (DATE).
                        If .mintUTIME > 235959 Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strName & "(DATE)"
                        End If
                    End If

                ' Part number, colour text and size text are kept as trimmed strings with no
                ' conversion, so any text is accepted.
                Case 53
                    '品番
                    .mstrHINBAN = Trim(strData)

                Case 54
                    '色
                    .mintCOLONO = CInt(Trim(strData))
                    If intCheck = 1 Then
                        ' Colour, size and season numbers share FncSName_Check. Each passes its
                        ' own first argument (8, 6 and 3) alongside the value.
                        If FncSName_Check(8, .mintCOLONO) = False Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strName & "(" & .mintCOLONO & ")"
                        End If
                    End If

                Case 55
                    'サイズNO
                    .mintSIZENO = CInt(Trim(strData))
                    If intCheck = 1 Then
                        If FncSName_Check(6, .mintSIZENO) = False Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strName & "(" & .mintSIZENO & ")"
                        End If
                    End If

                Case 56
                    '季節
                    .mintKISETU = CInt(Trim(strData))
                    If intCheck = 1 Then
                        If FncSName_Check(3, .mintKISETU) = False Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strName & "(" & .mintKISETU & ")"
                        End If
                    End If

                Case 57
                    '色
                    .mstrCOLOR = Trim(strData)

                Case 58
                    'サイズ
                    .mstrSSIZE = Trim(strData)

                Case 60
                    '消費税ＣＤ
                    .mintTAXNO = CInt(Trim(strData))
                    If intCheck = 1 Then
                        ' The tax code and the D tax code go through the same FncTaxmf_Check. The
                        ' two rates that follow them are stored unchecked.
                        If FncTaxmf_Check(.mintTAXNO) = False Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strName & "(" & .mintTAXNO & ")"
                        End If
                    End If

                Case 61
                    '消費税率
                    .mdecTAXRATE = CDec(Trim(strData))

                Case 62
                    '消費税ＣＤＤ
                    .mintTAXNO_D = CInt(Trim(strData))
                    If intCheck = 1 Then
                        If FncTaxmf_Check(.mintTAXNO_D) = False Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strName & "(" & .mintTAXNO_D & ")"
                        End If
                    End If
                Case 63
                    '消費税率D
                    .mdecTAXRATE_D = CDec(Trim(strData))

                ' Positions 90 to 92 carry no data field. 90 marks the record with gintERRType, 91
                ' appends its text as a message, and 92 marks the record with the fixed code 9.
                ' None of them adds a tag of its own.
                Case 90
                    ' ｴﾗｰ
                    .mintERR = gintERRType

                    '項目エラー
                Case 91
                    ' The text is appended untrimmed after a comma. For example, "abc" makes
                    ' mstrErr end with ",abc".
                    .mstrErr = .mstrErr & "," & strData

                Case 92
                    ' ｷｬｯｼｭ重複ｴﾗｰ
                    .mintERR = 9

                ' Positions 101 to 110 fill the ten total members KEI1 to KEI10 in order, with no
                ' checks. Being above 89, they always see intCheck as 0.
                Case 101
                    .mdecKEI1 = CDec(Trim(strData))

                Case 102
                    .mdecKEI2 = CDec(Trim(strData))

                Case 103
                    .mdecKEI3 = CDec(Trim(strData))

                Case 104
                    .mdecKEI4 = CDec(Trim(strData))

                Case 105
                    .mdecKEI5 = CDec(Trim(strData))

                Case 106
                    .mdecKEI6 = CDec(Trim(strData))

                Case 107
                    .mdecKEI7 = CDec(Trim(strData))

                Case 108
                    .mdecKEI8 = CDec(Trim(strData))

                Case 109
                    .mdecKEI9 = CDec(Trim(strData))

                Case 110
                    .mdecKEI10 = CDec(Trim(strData))
            End Select
        End With


    End Function
End Class
