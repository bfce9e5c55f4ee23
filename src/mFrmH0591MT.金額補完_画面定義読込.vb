Imports System.Xml.Serialization
Partial Public Class mFrmH0591MT
    Inherits System.Windows.Forms.Form

#Region " subDKINUKIN_SYORI "
    '   機能：値引、値抜処理
    '       :　値引
    '   引数：int    ：行数
    '   戻値：
    '***************************************************************************
    Private Sub subDKINUKIN_SYORI(ByVal intline As Integer)

        Dim decDKIN As Decimal
        Dim decDKINS As Decimal
        Dim decUKIN As Decimal
        Dim decUKINS As Decimal
        Dim decURKIN As Decimal
        Dim decURKINS As Decimal
        Dim clsTAX As cls共通.mclsTAX
        ' One flag for each of the twelve price entries, read from gudt項目Data 24 to 35. The first
        ' six are unit prices (cost, selling and sales, each without and with tax) and the last
        ' six are the matching totals.
        Dim intFlagDKIN As Integer
        Dim intFlagDKINS As Integer
        Dim intFlagUKIN As Integer
        Dim intFlagUKINS As Integer
        Dim intFlagURKIN As Integer
        Dim intFlagURKINS As Integer
        Dim intFlagDKEI As Integer
        Dim intFlagDKEIS As Integer
        Dim intFlagUKEI As Integer
        Dim intFlagUKEIS As Integer
        Dim intFlagURKEI As Integer
        Dim intFlagURKEIS As Integer

        ' A flag of 1 means keep the value already on the line, and 0 means fill it in here. These
        ' are local copies, so setting one to 1 below only tells the later steps for this line
        ' that the value is now known. gudt項目Data itself is left unchanged.
        intFlagDKIN = gudt項目Data(24).intFlag   '原価税抜き
        intFlagDKINS = gudt項目Data(25).intFlag   '原価税込み
        intFlagUKIN = gudt項目Data(26).intFlag   '売価税抜き
        intFlagUKINS = gudt項目Data(27).intFlag   '売価税込み
        intFlagURKIN = gudt項目Data(28).intFlag   '売上売価税抜き
        intFlagURKINS = gudt項目Data(29).intFlag   '売上売価税込み
        intFlagDKEI = gudt項目Data(30).intFlag   '原価合計税抜き
        intFlagDKEIS = gudt項目Data(31).intFlag   '原価合計税込み
        intFlagUKEI = gudt項目Data(32).intFlag   '売価合計税抜き
        intFlagUKEIS = gudt項目Data(33).intFlag   '売価合計税込み
        intFlagURKEI = gudt項目Data(34).intFlag   '売上売価合計税抜き
        intFlagURKEIS = gudt項目Data(35).intFlag   '売上売価合計税込み

        ' A new converter is made on every call. Every conversion below passes a price, a rate,
        ' the constant 2 and mintHasu, so the result depends on the mintHasu value set in the Load
        ' handler.
        clsTAX = New cls共通.mclsTAX

        ' Defaults come from the first entry of mudtSYOHN only.
        With gobjSyohn
            ' Nothing here checks which product mudtSYOHN(0) holds. Whatever is in that first
            ' entry when this method is called becomes this line's fallback for every unit price
            ' that no flag or derived figure can supply.
            decDKIN = .mudtSYOHN(0).mdecDKIN        '値引
            decDKINS = .mudtSYOHN(0).mdecDKINS
            decUKIN = .mudtSYOHN(0).mdecUKIN
            decUKINS = .mudtSYOHN(0).mdecUKINS
            ' The sales (売上) unit price defaults are the same selling price figures as 売価; nothing
            ' separate is read for them.
            decURKIN = .mudtSYOHN(0).mdecUKIN
            decURKINS = .mudtSYOHN(0).mdecUKINS

            ' When the line's tax number equals EffectiveTaxNo2, only the tax-included defaults
            ' switch to mdecUKINS_K2; the tax-excluded defaults keep mdecUKIN. This must happen
            ' before the line values below fall back on these defaults.
            If gudtURTZ(intline).mintTAXNO = .mudtSYOHN(0).EffectiveTaxNo2 Then
                decUKINS = .mudtSYOHN(0).mdecUKINS_K2
                decURKINS = .mudtSYOHN(0).mdecUKINS_K2
            End If
            ' Inside this nested With, members written with a leading dot refer to
            ' gudtURTZ(intline), not gobjSyohn. Every assignment below therefore lands on the CSV
            ' line's record.
            With gudtURTZ(intline)

                '非課税の場合率ゼロ
                If .mintTAXKUBN = 2 Then
                    ' Both rates are cleared before any conversion runs. For a line with tax kind
                    ' 2, every GetPriceWithTax and GetPriceWithoutTax call below therefore
                    ' receives a rate of 0.
                    .mdecTAXRATE = 0
                    .mdecTAXRATE_D = 0
                End If

                ' 原価
                If intFlagDKIN = 0 Then
                    ' Cost is settled in three passes: unit prices from totals or defaults, then
                    ' each unit price from the other by tax conversion, then missing totals from
                    ' unit prices. The passes must stay in this order, because the conversion pass
                    ' only acts on flags that the first pass may have set.
                    If intFlagDKEI = 1 Then
                        ' The unit price is the total divided by the quantity with no rounding:
                        ' 1000 / 4 gives 250, and 1000 / 3 gives 333.3333.... A quantity of 0
                        ' raises DivideByZeroException, since Decimal division never yields
                        ' infinity. The same holds for every division by mdecKOSU below.
                        .mdecDKIN = .mdecDKEI / .mdecKOSU         '●原価金額税抜
                        ' Marking the unit price as known lets the tax-included cost below be
                        ' derived from it when the file gives neither tax-included cost figure.
                        intFlagDKIN = 1
                    Else
                        .mdecDKIN = decDKIN
                    End If
                End If
                ' The same rule applies with tax. A flagged DKEIS of 1080 with quantity 4 gives
                ' DKINS 270, and the flag is then set so the conversion pass treats it as known.
                If intFlagDKINS = 0 Then
                    If intFlagDKEIS = 1 Then
                        .mdecDKINS = .mdecDKEIS / .mdecKOSU       '原価金額税込
                        intFlagDKINS = 1
                    Else
                        .mdecDKINS = decDKINS
                    End If
                End If
                ' Runs only when the file gave neither tax-excluded cost figure. It replaces the
                ' default written above with the value converted from the tax-included cost. Cost
                ' conversions use mdecTAXRATE_D, while selling and sales conversions use
                ' mdecTAXRATE.
                If intFlagDKIN = 0 Then
                    ' Worked case where only the tax-included cost unit price is flagged. The
                    ' first pass leaves DKIN at the product default, this step replaces it with
                    ' DKINS converted at mdecTAXRATE_D, and both cost totals are later rebuilt
                    ' from these unit prices.
                    If intFlagDKINS = 1 Then
                        .mdecDKIN = clsTAX.GetPriceWithoutTax(.mdecDKINS, .mdecTAXRATE_D, 2, mintHasu)
                    End If
                End If
                ' Runs when DKIN came from the file or from the DKEI division above. When both
                ' cost unit prices are already flagged, neither conversion runs and nothing
                ' compares one with the other.
                If intFlagDKINS = 0 Then
                    If intFlagDKIN = 1 Then
                        .mdecDKINS = clsTAX.GetPriceWithTax(.mdecDKIN, .mdecTAXRATE_D, 2, mintHasu)
                    End If
                End If
                ' A total the file did not give is rebuilt from the unit price, e.g. 250 × 4 =
                ' 1000. A given total is left as it is.
                If intFlagDKEI = 0 Then
                    .mdecDKEI = .mdecDKIN * .mdecKOSU   '●原価金額税抜
                End If
                ' DKINS may itself be a converted value, so this total is that unit price times
                ' the quantity rather than a conversion of a total. For example, 270 × 4 gives
                ' 1080.
                If intFlagDKEIS = 0 Then
                    .mdecDKEIS = .mdecDKINS * .mdecKOSU         '原価金額税込
                End If

                ' 売上
                If intFlagURKEIS = 1 Then
                    ' Sales totals are settled before any unit price, because the selling totals
                    ' and all four selling and sales unit prices later divide from them. Trace
                    ' where only intFlagURKEIS is 1 among these flags: URKEI is converted from
                    ' URKEIS, UKEIS becomes URKEIS + NEBKS, and the next block sets UKEI to URKEI
                    ' + NEBK, leaving all four totals flagged.
                    If intFlagURKEI = 0 Then
                        .mdecURKEI = clsTAX.GetPriceWithoutTax(.mdecURKEIS, .mdecTAXRATE, 2, mintHasu)         '売上売価合計税抜
                        ' Setting the flag makes the next block run, so the tax-excluded selling
                        ' total is also derived from this value.
                        intFlagURKEI = 1
                    End If
                    If intFlagUKEIS = 0 Then
                        ' The selling total with tax is the sales total with tax plus the discount
                        ' with tax, e.g. 1080 + 108 = 1188. A selling total given by the file is
                        ' kept.
                        .mdecUKEIS = .mdecURKEIS + .mdecNEBKS
                        ' Flagging UKEIS here makes the tax-included selling unit price divide
                        ' from this total later, rather than fall back on the product's default.
                        intFlagUKEIS = 1
                    End If
                End If
                ' Reached both when the file gives the tax-excluded sales total and when it was
                ' derived just above. In the second case the tax-included total is already flagged
                ' and is not converted back.
                If intFlagURKEI = 1 Then
                    If intFlagURKEIS = 0 Then
                        .mdecURKEIS = clsTAX.GetPriceWithTax(.mdecURKEI, .mdecTAXRATE, 2, mintHasu)         '売上売価合計税込
                        intFlagURKEIS = 1
                    End If
                    If intFlagUKEI = 0 Then
                        ' The same rule without tax: selling total = sales total + discount, e.g.
                        ' 1000 + 100 = 1100.
                        .mdecUKEI = .mdecURKEI + .mdecNEBK
                        ' As with UKEIS, this flag sends the tax-excluded selling unit price down
                        ' the division branch instead of to the product default.
                        intFlagUKEI = 1
                    End If
                End If
                ' 売価
                If intFlagUKIN = 0 Then
                    ' Once a selling total is flagged, its unit price is the total over the
                    ' quantity. For example, UKEIS 2200 with quantity 2 gives UKINS 1100, and UKEI
                    ' 2000 gives UKIN 1000.
                    If intFlagUKEI = 1 Then
                        .mdecUKIN = .mdecUKEI / .mdecKOSU         '売価金額税抜
                        intFlagUKIN = 1
                    Else
                        .mdecUKIN = decUKIN
                    End If
                End If
                If intFlagUKINS = 0 Then
                    If intFlagUKEIS = 1 Then
                        .mdecUKINS = .mdecUKEIS / .mdecKOSU         '売価金額税込
                        intFlagUKINS = 1
                    Else
                        .mdecUKINS = decUKINS
                    End If
                End If
                ' Sales unit prices follow the same rule. A unit price whose flag is already 1 is
                ' kept even when the matching total is also known, so a URKINS given by the file
                ' is never replaced by URKEIS / KOSU.
                If intFlagURKIN = 0 Then
                    If intFlagURKEI = 1 Then
                        .mdecURKIN = .mdecURKEI / .mdecKOSU         '売上金額売価税抜
                        intFlagURKIN = 1
                    Else
                        .mdecURKIN = decURKIN
                    End If
                End If
                If intFlagURKINS = 0 Then
                    If intFlagURKEIS = 1 Then
                        .mdecURKINS = .mdecURKEIS / .mdecKOSU       '売上金額売価税込
                        intFlagURKINS = 1
                    Else
                        .mdecURKINS = decURKINS
                    End If
                End If
                ' The 売価 default written above survives only when neither the total nor the
                ' other-tax unit price is known; otherwise it is replaced here.
                If intFlagUKIN = 0 Then
                    If intFlagUKINS = 1 Then
                        .mdecUKIN = clsTAX.GetPriceWithoutTax(.mdecUKINS, .mdecTAXRATE, 2, mintHasu)          '売価金額税抜
                    End If
                End If
                If intFlagUKINS = 0 Then
                    If intFlagUKIN = 1 Then
                        .mdecUKINS = clsTAX.GetPriceWithTax(.mdecUKIN, .mdecTAXRATE, 2, mintHasu)         '売価金額税込
                    End If
                End If
                ' This second pass converts between the tax-excluded and tax-included sales unit
                ' prices at mdecTAXRATE. It does nothing whenever both sales totals were known
                ' before this point, since the divisions above have then flagged both unit prices.
                If intFlagURKIN = 0 Then
                    If intFlagURKINS = 1 Then
                        .mdecURKIN = clsTAX.GetPriceWithoutTax(.mdecURKINS, .mdecTAXRATE, 2, mintHasu)         '売上金額売価税抜
                    End If
                End If
                If intFlagURKINS = 0 Then
                    If intFlagURKIN = 1 Then
                        .mdecURKINS = clsTAX.GetPriceWithTax(.mdecURKIN, .mdecTAXRATE, 2, mintHasu)         '売上金額売価税込
                    End If
                End If
                ' Totals are recomputed only where the flag is still 0. A total that was given, or
                ' that a unit price was divided from above, is not rebuilt from that unit price.
                If intFlagUKEI = 0 Then
                    .mdecUKEI = .mdecUKIN * .mdecKOSU           '売価金額税抜
                End If
                If intFlagUKEIS = 0 Then
                    .mdecUKEIS = .mdecUKINS * .mdecKOSU         '売価金額税込
                End If
                ' A sales total is rebuilt here only when the file gave neither of the two sales
                ' totals, since either one flags the other in the sales block. For example, URKIN
                ' 500 × quantity 3 gives URKEI 1500.
                If intFlagURKEI = 0 Then
                    .mdecURKEI = .mdecURKIN * .mdecKOSU         '売上金額売価税抜
                End If
                If intFlagURKEIS = 0 Then
                    .mdecURKEIS = .mdecURKINS * .mdecKOSU       '売上金額売価税込
                End If
            End With
        End With
    End Sub
#End Region

    ''' <summary>
    ''' Marks the CSV line as already registered when the sales data holds a slip with the same
    ''' company, slip date, store, register, kind and slip number. The line number is not part of
    ''' the key, so any existing row of that slip flags the line. A line that is not found is left
    ''' as it is; nothing here clears an earlier mark.
    ''' </summary>
    Private Sub subURTZT_DENP_Check(ByVal intLine As Integer)
        Dim intSDATE As Integer
        Dim intTENPO As Integer
        Dim intREGNO As Integer
        Dim intKUBN As Integer
        Dim intDENP As Integer

        intSDATE = gudtURTZ(intLine).mintSDATE
        intTENPO = gudtURTZ(intLine).mintTENPO
        intREGNO = gudtURTZ(intLine).mintREGNO
        intKUBN = gudtURTZ(intLine).mintKUBN
        intDENP = gudtURTZ(intLine).mintDENP

        ' gobjURTZ is shared, and its key fields keep this line's values after the call.
        With gobjURTZ
            ' The company comes from the configured gintIni会社, not from the CSV line, so only
            ' slips of that company can match.
            .mintKaisya = gintIni会社
            .mudtKey.intS_DATE = intSDATE
            .mudtKey.intTENPO = intTENPO
            .mudtKey.intREGNO = intREGNO
            .mudtKey.intKUBN = intKUBN
            .mudtKey.intDENP = intDENP

            ' A False return skips the marking just as an empty result does, so a lookup that
            ' fails leaves the line looking unregistered.
            If .FncURTZT_Data_Get = True Then
                ' The fetch can succeed while returning no rows, so the row count is checked as
                ' well.
                If .mintMax <> 0 Then
                    ' Column 92 gets "9" and column 91 gets the text 登録済み, both on the same CSV
                    ' line.
                    Call FncCSV_Data_Set(intLine, 92, "9")       'データ取込
                    Call FncCSV_Data_Set(intLine, 91, "登録済み")       'データ取込
                End If
            End If
        End With
    End Sub

    '   機能：Xml読み込み
    '   引数：無し
    '   戻値：
    '***************************************************************************
    Private Sub subXml_画面定義_Read()
        ' Loads the screen and column layout. Shift_JIS, serializer and mXml画面定義 must be set
        ' before the call: the reader uses the first two, and the missing-file branch writes into
        ' the third.
        Dim FRW As System.IO.StreamReader

        With gobjCommDB
            ' With system type 1 the copy in the system directory wins and the application path is
            ' the fallback; other types use only the application path. Paths are joined by plain
            ' concatenation, so both directory strings must end with a separator.
            If .gintSYS_TYPE = 1 Then
                ' With system type 1 the system-directory path is tried first. If no file exists
                ' there, the name is rebuilt on the application path, and that path is used
                ' whether or not a file exists at it.
                mstrXml画面定義_File = .mstrSYSTEM_DIR & mstr画面定義_File
                If System.IO.File.Exists(mstrXml画面定義_File) = False Then
                    mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
                End If
            Else
                ' Other system types never look in the system directory, so a copy placed there is
                ' not read.
                mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
            End If
        End With

        '形をチェックする
        If System.IO.File.Exists(mstrXml画面定義_File) = True Then
            ' The reader is opened before the Try, so only failures from deserializing or from
            ' subXml_to_項目Data reach the Catch below.
            FRW = New System.IO.StreamReader(mstrXml画面定義_File, Shift_JIS)
            Try
                ' The deserialized object replaces mXml画面定義 as a whole, so whatever the object
                ' held before this point is no longer used.
                mXml画面定義 = serializer.Deserialize(FRW)
                ' Closing here releases the file before mapping starts, even though the mapping
                ' still runs inside the Try.
                FRW.Close()

                ' Mapping runs only after a successful deserialize. A file that fails to
                ' deserialize takes the Catch path instead, and gudt項目Data is not filled from it.
                subXml_to_項目Data()
            Catch ex As Exception
                With gobjCommDB
                    ' Message 90/90 is shown only when FncGET_MSG returns True; otherwise the
                    ' failure passes without any message.
                    If .FncGET_MSG(90, 90) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With

                ' This can be the second Close on the reader when the exception came from
                ' subXml_to_項目Data. Closing a StreamReader that is already closed does not throw.
                FRW.Close()
                ' Me.Close only asks the form to close. Control still returns from this sub to its
                ' caller.
                Me.Close()
            End Try
        Else
            ' Builds the default definition in mXml画面定義 and saves it, then maps it the same way as
            ' a loaded file. A first run and later runs therefore reach gudt項目Data by the same
            ' route.
            subXML_NoFile()
            subXml_to_項目Data()
        End If
    End Sub

    '   機能：Xml新規作成
    '   引数：無し
    '   戻値：
    '***************************************************************************
    Private Sub subXML_NoFile()
        Dim FRA As System.IO.StreamWriter

        '設定ファイルが無い場合は、新規作成
        mXml画面定義.Xml名称 = "Dummy," & _
                               "         売上ＣＳＶ取込処理," & _
                               "Flag," & _
                               "col," & _
                               "Check," & _
                               "Num," & _
                               "Zero," & _
                               "Byte," & _
                               "NULL,"

        ' The title, kind and header entries use the same nine positions. Their labels carry
        ' leading spaces, both half-width and full-width, which stay part of the field text.
        mXml画面定義.Xmlタイトル = "Dummy," & _
                                   "     売上ＣＳＶ取込処理," & _
                                   "0000," & _
                                   "014," & _
                                   "00000," & _
                                   "000," & _
                                   "0000," & _
                                   "0000," & _
                                   "0,"
        mXml画面定義.Xml種別 = "Dummy," & _
                               "                 売上データ," & _
                               "0000," & _
                               "000," & _
                               "00000," & _
                               "000," & _
                               "0000," & _
                               "0000," & _
                               "0,"
        mXml画面定義.Xmlヘダー = "Dummy," & _
                                 "                         ," & _
                                 "0001," & _
                                 "000," & _
                                 "00000," & _
                                 "000," & _
                                 "0000," & _
                                 "0000," & _
                                 "0,"
        ' Read against the name entry, 処理日付 has Flag 0001, col 002, Check 00001, Num 001, Zero
        ' 0001, Byte 0008 and NULL 1.
        mXml画面定義.Xml処理日付 = "Dummy," & _
                                   "            　 処理日付," & _
                                   "0001," & _
                                   "002," & _
                                   "00001," & _
                                   "001," & _
                                   "0001," & _
                                   "0008," & _
                                   "1,"
        mXml画面定義.Xml店舗 = "Dummy," & _
                               "              　　　　 店舗," & _
                               "0001," & _
                               "001," & _
                               "00001," & _
                               "001," & _
                               "0001," & _
                               "0005," & _
                               "1,"
        mXml画面定義.Xmlレジ = "Dummy," & _
                                "              　       レジ," & _
                                "0001," & _
                                "006," & _
                                "00001," & _
                                "001," & _
                                "0001," & _
                                "0004," & _
                                "1,"
        mXml画面定義.Xml区分 = "Dummy," & _
                               "              　　　　 区分," & _
                               "0001," & _
                               "007," & _
                               "00000," & _
                               "001," & _
                               "0000," & _
                               "0001," & _
                               "1,"
        mXml画面定義.Xml履歴 = "Dummy," & _
                               "              　　　　 履歴," & _
                               "0000," & _
                               "000," & _
                               "00000," & _
                               "001," & _
                               "0000," & _
                               "0013," & _
                               "0,"
        ' カード has Flag 0001 and col 016, with Zero 0000, Byte 0013 and NULL 0.
        mXml画面定義.Xmlカード = "Dummy," & _
                                 "              　　 カード," & _
                                 "0001," & _
                                 "016," & _
                                 "00000," & _
                                 "001," & _
                                 "0000," & _
                                 "0013," & _
                                 "0,"
        ' 伝票日付 has col 000 and Flag 0000 but Check 00001. Among the columns 001 to 026 assigned in
        ' this default, 009 is given to no entry.
        mXml画面定義.Xml伝票日付 = "Dummy," & _
                                   "            　 伝票日付," & _
                                   "0000," & _
                                   "000," & _
                                   "00001," & _
                                   "001," & _
                                   "0001," & _
                                   "0008," & _
                                   "1,"
        mXml画面定義.Xml伝票番号 = "Dummy," & _
                                   "               伝票番号," & _
                                   "0001," & _
                                   "004," & _
                                   "00000," & _
                                   "001," & _
                                   "0000," & _
                                   "0008," & _
                                   "0,"
        mXml画面定義.Xml行番号 = "Dummy," & _
                                 "              　　 行番号," & _
                                 "0001," & _
                                 "005," & _
                                 "00000," & _
                                 "001," & _
                                 "0000," & _
                                 "0003," & _
                                 "0,"
        ' 担当者 has Flag 0001 and col 015, and it is one of the entries here with both Zero 0001 and
        ' NULL 1.
        mXml画面定義.Xml担当者 = "Dummy," & _
                                 "              　　 担当者," & _
                                 "0001," & _
                                 "015," & _
                                 "00000," & _
                                 "001," & _
                                 "0001," & _
                                 "0013," & _
                                 "1,"
        mXml画面定義.Xml仕入先 = "Dummy," & _
                                 "                   仕入先," & _
                                 "0000," & _
                                 "000," & _
                                 "00000," & _
                                 "001," & _
                                 "0001," & _
                                 "0006," & _
                                 "1,"
        mXml画面定義.Xmlメーカー = "Dummy," & _
                                   "               メーカー," & _
                                   "0000," & _
                                   "000," & _
                                   "00000," & _
                                   "001," & _
                                   "0001," & _
                                   "0009," & _
                                   "1,"
        mXml画面定義.Xml部門 = "Dummy," & _
                               "              　　　　 部門," & _
                               "0001," & _
                               "010," & _
                               "00001," & _
                               "001," & _
                               "0001," & _
                               "0004," & _
                               "1,"
        mXml画面定義.Xml部門客数 = "Dummy," & _
                                   "               部門客数," & _
                                   "0000," & _
                                   "000," & _
                                   "00001," & _
                                   "001," & _
                                   "0001," & _
                                   "0006," & _
                                   "0,"
        mXml画面定義.Xml商品 = "Dummy," & _
                               "              　　　　 商品," & _
                               "0001," & _
                               "008," & _
                               "00001," & _
                               "001," & _
                               "0000," & _
                               "0013," & _
                               "0,"
        mXml画面定義.Xmlミックス = "Dummy," & _
                                   "               ミックス," & _
                                   "0000," & _
                                   "000," & _
                                   "00001," & _
                                   "001," & _
                                   "0000," & _
                                   "0013," & _
                                   "0,"
        mXml画面定義.Xml委託 = "Dummy," & _
                               "              　　　　 委託," & _
                               "0000," & _
                               "000," & _
                               "00000," & _
                               "001," & _
                               "0000," & _
                               "0001," & _
                               "0,"
        mXml画面定義.Xml特売 = "Dummy," & _
                               "              　　　　 特売," & _
                               "0000," & _
                               "000," & _
                               "00000," & _
                               "001," & _
                               "0000," & _
                               "0001," & _
                               "0,"
        mXml画面定義.Xml税区分 = "Dummy," & _
                                 "          　　　　 税区分," & _
                                 "0000," & _
                                 "000," & _
                                 "00000," & _
                                 "001," & _
                                 "0000," & _
                                 "0010," & _
                                 "0,"
        ' 数量 has Flag 0001 and col 011, with Zero 0001, Byte 0010 and NULL 1.
        mXml画面定義.Xml数量 = "Dummy," & _
                               "              　　　　 数量," & _
                               "0001," & _
                               "011," & _
                               "00000," & _
                               "001," & _
                               "0001," & _
                               "0010," & _
                               "1,"
        ' In this default, only 原価税込 (col 013), 売上売価税込 (col 012) and 売上売価合計税込 (col 014) among the
        ' price entries have Flag 0001.
        mXml画面定義.Xml原価 = "Dummy," & _
                               "              　　 原価税抜," & _
                               "0000," & _
                               "000," & _
                               "00000," & _
                               "001," & _
                               "0000," & _
                               "0010," & _
                               "0,"
        mXml画面定義.Xml原価S = "Dummy," & _
                                "              　  原価税込," & _
                                "0001," & _
                                "013," & _
                                "00000," & _
                                "001," & _
                                "0000," & _
                                "0010," & _
                                "0,"
        mXml画面定義.Xml売価 = "Dummy," & _
                               "              　　 売価税抜," & _
                               "0000," & _
                               "000," & _
                               "00000," & _
                               "001," & _
                               "0000," & _
                               "0010," & _
                               "0,"
        mXml画面定義.Xml売価S = "Dummy," & _
                                "              　  売価税込," & _
                                "0000," & _
                                "000," & _
                                "00000," & _
                                "001," & _
                                "0000," & _
                                "0010," & _
                                "0,"
        mXml画面定義.Xml売上売価 = "Dummy," & _
                                   "           売上売価税抜," & _
                                   "0000," & _
                                   "000," & _
                                   "00000," & _
                                   "001," & _
                                   "0000," & _
                                   "0010," & _
                                   "0,"
        mXml画面定義.Xml売上売価S = "Dummy," & _
                                    "          売上売価税込," & _
                                    "0001," & _
                                    "012," & _
                                    "00000," & _
                                    "001," & _
                                    "0000," & _
                                    "0010," & _
                                    "0,"
        ' Every total entry, from 原価合計 to 売上売価合計S, has Check 00001 and Byte 0009, while the six
        ' unit-price entries above have Check 00000 and Byte 0010.
        mXml画面定義.Xml原価合計 = "Dummy," & _
                                   "           原価合計税抜," & _
                                   "0000," & _
                                   "000," & _
                                   "00001," & _
                                   "001," & _
                                   "0000," & _
                                   "0009," & _
                                   "0,"
        mXml画面定義.Xml原価合計S = "Dummy," & _
                                    "          原価合計税込," & _
                                    "0000," & _
                                    "000," & _
                                    "00001," & _
                                    "001," & _
                                    "0000," & _
                                    "0009," & _
                                    "0,"
        mXml画面定義.Xml売価合計 = "Dummy," & _
                                   "           売価合計税抜," & _
                                   "0000," & _
                                   "000," & _
                                   "00001," & _
                                   "001," & _
                                   "0000," & _
                                   "0009," & _
                                   "0,"
        mXml画面定義.Xml売価合計S = "Dummy," & _
                                    "          売価合計税込," & _
                                    "0000," & _
                                    "000," & _
                                    "00001," & _
                                    "001," & _
                                    "0000," & _
                                    "0009," & _
                                    "0,"
        mXml画面定義.Xml売上売価合計 = "Dummy," & _
                                       "   売上売価合計税抜," & _
                                       "0000," & _
                                       "000," & _
                                       "00001," & _
                                       "001," & _
                                       "0000," & _
                                       "0009," & _
                                       "0,"
        mXml画面定義.Xml売上売価合計S = "Dummy," & _
                                        "  売上売価合計税込," & _
                                        "0001," & _
                                        "014," & _
                                        "00001," & _
                                        "001," & _
                                        "0000," & _
                                        "0009," & _
                                        "0,"
        ' 値引区分 keeps Flag 0000 and col 000 with Byte 0002, and the 値引 and 値引S entries below also
        ' have Flag 0000.
        mXml画面定義.Xml値引区分 = "Dummy," & _
                                   "               値引区分," & _
                                   "0000," & _
                                   "000," & _
                                   "00000," & _
                                   "001," & _
                                   "0000," & _
                                   "0002," & _
                                   "0,"
        mXml画面定義.Xml値引 = "Dummy," & _
                               "              　　 値引税抜," & _
                               "0000," & _
                               "000," & _
                               "00000," & _
                               "001," & _
                               "0000," & _
                               "0009," & _
                               "0,"
        mXml画面定義.Xml値引S = "Dummy," & _
                                "             　　 値引税込," & _
                                "0000," & _
                                "000," & _
                                "00000," & _
                                "001," & _
                                "0000," & _
                                "0009," & _
                                "0,"
        mXml画面定義.Xml小計按分 = "Dummy," & _
                                   "               小計按分," & _
                                   "0000," & _
                                   "000," & _
                                   "00000," & _
                                   "001," & _
                                   "0000," & _
                                   "0009," & _
                                   "0,"
        mXml画面定義.Xmlミックス按分 = "Dummy," & _
                                       "       ミックス按分," & _
                                       "0000," & _
                                       "000," & _
                                       "00000," & _
                                       "001," & _
                                       "0000," & _
                                       "0009," & _
                                       "0,"
        mXml画面定義.Xml税金按分 = "Dummy," & _
                                   "               税金按分," & _
                                   "0000," & _
                                   "000," & _
                                   "00000," & _
                                   "001," & _
                                   "0000," & _
                                   "0009," & _
                                   "0,"
        ' 客層 and 客層1 share the same fields: Flag 0000, col 000, Byte 0003 and NULL 0.
        mXml画面定義.Xml客層 = "Dummy," & _
                               "                       客層," & _
                               "0000," & _
                               "000," & _
                               "00000," & _
                               "001," & _
                               "0000," & _
                               "0003," & _
                               "0,"
        mXml画面定義.Xml客層1 = "Dummy," & _
                                "                    客層１," & _
                                "0000," & _
                                "000," & _
                                "00000," & _
                                "001," & _
                                "0000," & _
                                "0003," & _
                                "0,"
        ' 売上時刻 has Flag 0001 and col 003 with Byte 0006, so in this default every column from 001
        ' to 008 belongs to a flagged entry.
        mXml画面定義.Xml売上時刻 = "Dummy," & _
                                   "               売上時刻," & _
                                   "0001," & _
                                   "003," & _
                                   "00000," & _
                                   "001," & _
                                   "0000," & _
                                   "0006," & _
                                   "0,"
        mXml画面定義.Xml在庫更新 = "Dummy," & _
                                   "               在庫更新," & _
                                   "0000," & _
                                   "000," & _
                                   "00000," & _
                                   "001," & _
                                   "0000," & _
                                   "0001," & _
                                   "0,"
        ' 品番 has Num 000, as do カラー名称, サイズ名称, Dummy and the four tax code and tax rate entries.
        ' Most other data entries have Num 001.
        mXml画面定義.Xml品番 = "Dummy," & _
                               "              　　　　 品番," & _
                               "0000," & _
                               "000," & _
                               "00000," & _
                               "000," & _
                               "0000," & _
                               "0015," & _
                               "0,"

        ' カラー, サイズ and 季節 share Flag 0000, col 000, Zero 0001, Byte 0004 and NULL 1.
        mXml画面定義.Xmlカラー = "Dummy," & _
                                 "              　　 カラー," & _
                                 "0000," & _
                                 "000," & _
                                 "00000," & _
                                 "001," & _
                                 "0001," & _
                                 "0004," & _
                                 "1,"

        mXml画面定義.Xmlサイズ = "Dummy," & _
                                 "               　　サイズ," & _
                                 "0000," & _
                                 "000," & _
                                 "00000," & _
                                 "001," & _
                                 "0001," & _
                                 "0004," & _
                                 "1,"

        mXml画面定義.Xml季節 = "Dummy," & _
                                 "              　　　　 季節," & _
                                 "0000," & _
                                 "000," & _
                                 "00000," & _
                                 "001," & _
                                 "0001," & _
                                 "0004," & _
                                 "1,"
        ' カラー名称 and サイズ名称 have Check 00000, Num 000, Zero 0000 and Byte 0010.
        mXml画面定義.Xmlカラー名称 = "Dummy," & _
                                     "           カラー名称," & _
                                     "0000," & _
                                     "000," & _
                                     "00000," & _
                                     "000," & _
                                     "0000," & _
                                     "0010," & _
                                     "0,"
        mXml画面定義.Xmlサイズ名称 = "Dummy," & _
                                    "           サイズ名称," & _
                                    "0000," & _
                                    "000," & _
                                    "00000," & _
                                    "000," & _
                                    "0000," & _
                                    "0010," & _
                                    "0,"
        mXml画面定義.XmlDummy = "Dummy," & _
                                "                     Dummy," & _
                                "0000," & _
                                "000," & _
                                "00000," & _
                                "000," & _
                                "0000," & _
                                "0010," & _
                                "0,"

        ' 売価税コード and 原価税コード have Check 00001 and the two tax rate entries have 00000. All four
        ' have Flag 0000 and Byte 0002.
        mXml画面定義.Xml売価税コード = "Dummy," & _
                                "       売価税コード," & _
                                "0000," & _
                                "000," & _
                                "00001," & _
                                "000," & _
                                "0000," & _
                                "0002," & _
                                "0,"
        mXml画面定義.Xml売価税率 = "Dummy," & _
                                "               売価税率," & _
                                "0000," & _
                                "000," & _
                                "00000," & _
                                "000," & _
                                "0000," & _
                                "0002," & _
                                "0,"
        mXml画面定義.Xml原価税コード = "Dummy," & _
                        "       原価税コード," & _
                        "0000," & _
                        "000," & _
                        "00001," & _
                        "000," & _
                        "0000," & _
                        "0002," & _
                        "0,"
        mXml画面定義.Xml原価税率 = "Dummy," & _
                        "               原価税率," & _
                        "0000," & _
                        "000," & _
                        "00000," & _
                        "000," & _
                        "0000," & _
                        "0002," & _
                        "0,"
        'CSV取込
        mXml画面定義.Xml計1 = "Dummy," & _
                                     "              　　 　　 計１," & _
                                     "0000," & _
                                     "017," & _
                                     "00000," & _
                                     "001," & _
                                     "0000," & _
                                     "0010," & _
                                     "1,"
        ' In this default every data entry from 処理日付 to 売上時刻 that names a column also has Flag
        ' 0001, while 計1 to 計10 take columns 017 to 026 in order with Flag 0000 and NULL 1.
        mXml画面定義.Xml計2 = "Dummy," & _
                                     "              　　 　　 計２," & _
                                     "0000," & _
                                     "018," & _
                                     "00000," & _
                                     "001," & _
                                     "0000," & _
                                     "0010," & _
                                     "1,"
        mXml画面定義.Xml計3 = "Dummy," & _
                                     "              　　 　　 計３," & _
                                     "0000," & _
                                     "019," & _
                                     "00000," & _
                                     "001," & _
                                     "0000," & _
                                     "0010," & _
                                     "1,"
        mXml画面定義.Xml計4 = "Dummy," & _
                                     "              　　 　　 計４," & _
                                     "0000," & _
                                     "020," & _
                                     "00000," & _
                                     "001," & _
                                     "0000," & _
                                     "0010," & _
                                     "1,"
        mXml画面定義.Xml計5 = "Dummy," & _
                                     "              　　 　　 計５," & _
                                     "0000," & _
                                     "021," & _
                                     "00000," & _
                                     "001," & _
                                     "0000," & _
                                     "0010," & _
                                     "1,"
        mXml画面定義.Xml計6 = "Dummy," & _
                                     "              　　 　　 計６," & _
                                     "0000," & _
                                     "022," & _
                                     "00000," & _
                                     "001," & _
                                     "0000," & _
                                     "0010," & _
                                     "1,"
        mXml画面定義.Xml計7 = "Dummy," & _
                                     "              　　 　　 計７," & _
                                     "0000," & _
                                     "023," & _
                                     "00000," & _
                                     "001," & _
                                     "0000," & _
                                     "0010," & _
                                     "1,"
        mXml画面定義.Xml計8 = "Dummy," & _
                                     "              　　 　　 計８," & _
                                     "0000," & _
                                     "024," & _
                                     "00000," & _
                                     "001," & _
                                     "0000," & _
                                     "0010," & _
                                     "1,"
        mXml画面定義.Xml計9 = "Dummy," & _
                                     "              　　 　　 計９," & _
                                     "0000," & _
                                     "025," & _
                                     "00000," & _
                                     "001," & _
                                     "0000," & _
                                     "0010," & _
                                     "1,"
        mXml画面定義.Xml計10 = "Dummy," & _
                                     "            　　　   計１０," & _
                                     "0000," & _
                                     "026," & _
                                     "00000," & _
                                     "001," & _
                                     "0000," & _
                                     "0010," & _
                                     "1,"
        ' The three file entries hold a folder and a file name in place of "Dummy" and the label,
        ' followed by the same seven fields.
        mXml画面定義.Xml読込ファイル = "c:\Mate\READ_FILE,URIAGE.CSV,0000,000,00000,000,0000,0000,0000,"
        ' Shown appends "_", the current date in yyyyMMdd form and ".csv" to the OK name, and
        ' ".csv" to the NG name. That is why these two names carry no extension here, while the
        ' read file name already ends in .CSV and is used as it is.
        mXml画面定義.Xml正常ファイル = "c:\Mate\READ_OK_FILE,OK_売上File,0030,000,00000,000,0000,0000,0000,"
        mXml画面定義.Xmlエラーファイル = "c:\Mate\READ_NG_FILE,NG_売上File,0000,000,00000,000,0000,0000,0000,"

        ' Report column headings separated by commas, followed by empty entries. The text after
        ' エラー内容 contains no comma, so it stays part of that one heading.
        mXml画面定義.Xml帳票ヘッダーA = "Dummy,ライン,処理日,店舗,レジ番号,伝票番号,行,商品,エラータイプ,エラー内容 (Nu)=NULL(N)=Numeric(Z)=Zero(B)=Byte(??)=MFCheck,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xmlプリンター = ""
        ' False overwrites any existing file. Shift_JIS matches the reader, so the saved file
        ' reads back with the same encoding.
        FRA = New System.IO.StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        ' Every field assigned above is written out. On later runs the Read method finds this file
        ' and deserializes it instead of coming here.
        serializer.Serialize(FRA, mXml画面定義)
        ' No Try surrounds the writer, so an exception from opening or serializing propagates out
        ' of subXml_画面定義_Read to its caller. When no exception occurs, Close writes the file out
        ' before subXml_to_項目Data runs.
        FRA.Close()
    End Sub
End Class
