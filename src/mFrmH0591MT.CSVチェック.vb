' Validates an incoming comma-separated sales file and groups its rows into slips before they are
' written out. FncFile_Check runs first: it confirms the input file exists, counts its data rows
' into lblRead_Co, and keeps the input, OK and NG files open. FncCSV_Data_処理 is then called once
' per row with a 1-based line index; it grows gudtURTZ and validates each mapped column through
' FncCSV_Data_Check_Main and the three Fnc*_check helpers. SubITEM_SEQ_Set runs after all rows are
' loaded and reads the row count back from lblRead_Co. It assigns slip sequence numbers, spreads
' one row's error across its whole slip, flags slips whose keys repeat, and recounts OK/NG.
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Document
Imports GrapeCity.ActiveReports.SectionReportModel
Imports System.Math
Imports System.IO

Partial Public Class mFrmH0591MT
    Inherits System.Windows.Forms.Form

#Region "データ取得"
    '========================================================================================
    '   関数名 ：SubITEM_SEQ_Set
    '           ：SEQの設定
    '   機能   ：
    '   引数   ：   なし
    '   戻り値 ：   なし
    '========================================================================================
    Private Sub SubITEM_SEQ_Set()
        ' Makes two passes over gudtURTZ(1..row count). The first pass groups consecutive rows
        ' that share date, store, register, inspection class and slip number into one sequence and
        ' records a per-sequence error flag and key. The second pass marks rows by that flag and
        ' counts the results.
        Dim intLINE As Integer      'ループ設定
        Dim intDATA_CO As Integer   '読込んだデータリスト数
        Dim intNO As Integer        'シーケンスの設定
        Dim intUP As Integer        'シーケンスの順号
        Dim intj As Integer

        ' The count comes from the label that FncFile_Check fills, so that check must run before
        ' this method.
        intDATA_CO = CInt(lblRead_Co.Text)
        intNO = 0
        intUP = 1
        ' Zeroing the previous-key holders makes the first row differ from them unless all five of
        ' its keys are zero. The first row therefore normally opens sequence 1, and index 0 of the
        ' sequence arrays goes unused.
        gintBack_SDATE = 0
        gintBack_TENPO = 0
        gintBack_REGNO = 0
        gintBack_KUBN = 0
        gintBack_DENP = 0

        '-------------------------------------------------------------------------------
        ReDim gblnSEQ_ERR(-1)
        ' The error list is emptied and then resized to hold indexes 0 and 1, so the flag for
        ' sequence 0 or 1 can be read before the loop enlarges it.
        ReDim Preserve gblnSEQ_ERR(1)

        ReDim Preserve gudtURTZT(1)

        ' データ件数分 ループ
        For intLINE = 1 To intDATA_CO

            '対象のデータを一旦変数に入れる
            gintGYO = gudtURTZ(intLINE).mintGYO
            gintData_SDATE = gudtURTZ(intLINE).mintSDATE        '日付
            gintData_REGNO = gudtURTZ(intLINE).mintREGNO        '機械№
            gintData_TENPO = gudtURTZ(intLINE).mintTENPO        '取引先センター№
            gintData_KUBN = gudtURTZ(intLINE).mintKUBN          '検収区分
            gintData_DENP = gudtURTZ(intLINE).mintDENP          '伝票番号

            ' A row with mintGYO 999 is a footer. It takes the current sequence number, and its
            ' error, if any, is merged into that sequence's flag. It then closes the sequence, so
            ' the next row gets a new number.
            If gudtURTZ(intLINE).mintGYO = 999 Then
                'フッー１レコードならば

                'シーケンスごとのエラーのリスト
                If gblnSEQ_ERR(intNO) = False Then
                    If gudtURTZ(intLINE).mintERR > 0 Then
                        gblnSEQ_ERR(intNO) = True
                    End If
                End If

                gudtURTZ(intLINE).mintLine = 999
                gudtURTZ(intLINE).mintSEQ = intNO   'ヘッダー設定して
                ' The previous-key holders are not refreshed here. A row after a footer therefore
                ' starts a new sequence only if its keys differ from the last non-footer row.
                intNO = intNO + 1           '次へ
                intUP = 1                   'カウント初期化
                ReDim Preserve gblnSEQ_ERR(intNO)
                gblnSEQ_ERR(intNO) = False  '次へ
            Else
                'フッー１レコードでない
                '前のレコードより変わった
                If gintData_SDATE <> gintBack_SDATE Or gintData_TENPO <> gintBack_TENPO Or gintData_REGNO <> gintBack_REGNO Or gintData_KUBN <> gintBack_KUBN Or gintData_DENP <> gintBack_DENP Then
                    'キー項目が代わった（この行のエラーは下で新しいシーケンスに付ける）
                    '前の行がの金融機関番号・科目 届先が異なる場合、その行を最終行とする
                    'ループ変数が１以上ならば
                    gudtURTZ(intLINE - 1).mintLine = 999
                    ' On a key change, the previous row is marked as the last line of its slip,
                    ' and this row opens sequence intNO+1 with a cleared flag.
                    intNO = intNO + 1                                                       'シーケンス+1する
                    gudtURTZ(intLINE).mintSEQ = intNO
                    intUP = 1
                    'シーケンシュの最大値を次に進める
                    ReDim Preserve gblnSEQ_ERR(intNO)
                    gblnSEQ_ERR(intNO) = False  '次へ
                Else
                    'データに間違いがない場合
                    'シーケンスごとのエラーのリスト
                    If gblnSEQ_ERR(intNO) = False Then
                        If gudtURTZ(intLINE).mintERR > 0 Then
                            gblnSEQ_ERR(intNO) = True
                        End If
                    End If
                    '１つJan並び通電伝票としてSEQに加算
                    'キーが代わらないならば同じSEQとする

                    intUP = intUP + 1
                    gudtURTZ(intLINE).mintSEQ = intNO
                    gintBack_SDATE = gintData_SDATE         '日付
                    gintBack_TENPO = gintData_TENPO         '取引先センター№
                    gintBack_REGNO = gintData_REGNO         '機械№
                    gintBack_KUBN = gintData_KUBN           '検収区分
                    gintBack_DENP = gintData_DENP           '伝票番号
                End If
                'データに間違いがない場合
                'キー項目が代わらないならば同じSEQとする
                If gblnSEQ_ERR(intNO) = False Then
                    ' After a key change the flag was just cleared, so this block always runs for
                    ' the row that opened the sequence. That attaches its error to the new
                    ' sequence and stores its keys as the new comparison basis.
                    If gudtURTZ(intLINE).mintERR > 0 Then
                        gblnSEQ_ERR(intNO) = True
                    End If
                    intUP = intUP + 1
                    gudtURTZ(intLINE).mintSEQ = intNO
                    gintBack_SDATE = gintData_SDATE         '日付
                    gintBack_TENPO = gintData_TENPO         '取引先センター№
                    gintBack_REGNO = gintData_REGNO         '機械№
                    gintBack_KUBN = gintData_KUBN           '検収区分
                    gintBack_DENP = gintData_DENP           '伝票番号
                End If
            End If
            ' The final row always closes the last slip, even though no key change or footer
            ' follows it.
            If intLINE = intDATA_CO Then
                gudtURTZ(intLINE).mintLine = 999
            End If

            ' The key table grows to the current sequence number on every row, so each slot ends
            ' up holding the keys of the last row written to it. Rows in one sequence share keys,
            ' so the value is stable.
            ReDim Preserve gudtURTZT(intNO)
            'キーの内容を設定
            With gudtURTZT(intNO)
                .mintSDATE = gintData_SDATE         '日付
                .mintTENPO = gintData_TENPO         '取引先センター№
                .mintREGNO = gintData_REGNO         '機械№
                .mintKUBN = gintData_KUBN           '検収区分
                .mintDENP = gintData_DENP           '伝票番号
            End With
        Next intLINE

        ' The counters are recomputed here from the final per-row error codes, replacing any
        ' totals collected while the rows were loaded.
        gintOK_Co = 0
        gintNG_Co = 0

        'データのチェック
        For intLINE = 1 To intDATA_CO
            With gudtURTZ(intLINE)
                ' If any row in the slip had an error, its clean rows are also marked with code 9
                ' and an in-slip error note. The whole slip is then rejected together.
                If gblnSEQ_ERR(.mintSEQ) = True Then
                    If .mintERR = 0 Then
                        .mstrErr = .mstrErr & ",(伝票内エラー)"
                        .mintERR = 9
                    End If
                Else
                    ' Rows from clean slips compare their keys against every other sequence's key,
                    ' starting from index 1. If another sequence has identical date, store,
                    ' register, class and slip number, the slip number appears twice, and the row
                    ' is marked code 9 as a duplicate.
                    For intj = 1 To UBound(gudtURTZT, 1)
                        ' 伝票内重複チェック--------------------------------------------------------------------------------------------------
                        If .mintSEQ <> intj Then
                            If .mintSDATE = gudtURTZT(intj).mintSDATE And
                               .mintTENPO = gudtURTZT(intj).mintTENPO And
                               .mintREGNO = gudtURTZT(intj).mintREGNO And
                               .mintKUBN = gudtURTZT(intj).mintKUBN And
                               .mintDENP = gudtURTZT(intj).mintDENP Then

                                .mstrErr = .mstrErr & ",(伝票重複)"
                                .mintERR = 9

                            End If
                        End If
                    Next intj

                End If
                ' Any nonzero code, including 9 set above, counts as NG.
                If .mintERR = 0 Then
                    gintOK_Co = gintOK_Co + 1
                Else
                    gintNG_Co = gintNG_Co + 1
                End If
            End With
        Next intLINE

    End Sub
#End Region

#Region "1.ファイルチェック"
    '========================================================================================
    '   機能   ：
    '       読込ファイルの存在チェック・ファイルロック状態のチェックを行う
    '           Ⅰ.読込ファイルの存在チェック
    '           Ⅱ.ファイルのロック状態チェック
    '   引数   ：   なし
    '   戻り値 ：   True   ：OK  （ファイル存在）
    '           ：   False  ：NG  （ファイルなし、使用中）
    '========================================================================================
    Private Function FncFile_Check() As Boolean

        Dim intLoop As Integer
        Dim sr As System.IO.StreamReader

        ' The result stays True unless a branch below returns False. A missing input file returns
        ' False with a "nothing to process" message; in auto-run mode the message is only logged,
        ' with no dialog box.
        FncFile_Check = True
        '-------------------------------------------------------------------------------
        If System.IO.File.Exists(gstrReadFile) = True Then
            Try
                ' Opening with ReadWrite and closing immediately detects whether another process
                ' holds the file. Any failure falls into the Catch block, which reports "in use".
                Fs_READ = System.IO.File.Open(gstrReadFile, FileMode.Open, FileAccess.ReadWrite)
                Fs_READ.Close()

                ' Lines are counted with the system default encoding. One or two header lines are
                ' subtracted according to the flags. For example, 12 physical lines with both
                ' flags set show as 10.
                sr = New System.IO.StreamReader(gstrReadFile, System.Text.Encoding.Default)
                intLoop = 0

                '--データ件数の取得（１項目目定義）
                Do While sr.Peek() <> -1
                    intLoop = intLoop + 1
                    '--- 1行読込み ---
                    sr.ReadLine()
                Loop
                If gint1LineFlag > 0 Then
                    intLoop = intLoop - 1
                End If
                If gint2LineFlag > 0 Then
                    intLoop = intLoop - 1
                End If
                sr.Close()


                ' The input file is reopened and left open in Fs_READ, and the lock flag records
                ' that it is held.
                Fs_READ = System.IO.File.Open(gstrReadFile, FileMode.Open, FileAccess.ReadWrite)
                gblnRead_File_Lock = True
                ' The count is shown with thousands separators, such as 1,234. SubITEM_SEQ_Set
                ' later reads this text back as the row count.
                lblRead_Co.Text = Format(intLoop, "#,##0")
                lblRead_Co.Refresh()

            Catch ex As Exception
                If gblnAutoRun = False Then
                    MsgBox("読込ファイルは使用中です。")
                    gobjCommDB.psbログ出力("読込ファイルは使用中です。")
                Else
                    gobjCommDB.psbログ出力("読込ファイルは使用中です。")
                End If
                Return False
            End Try
        Else
            If gblnAutoRun = False Then
                MsgBox("処理対象はありませんでした。")
                gobjCommDB.psbログ出力("処理対象はありませんでした。")
            Else
                gobjCommDB.psbログ出力("処理対象はありませんでした。")
            End If
            Return False
        End If

        'OKファイルチェック
        If FncFile_Check = True Then
            ' The OK and NG output files are checked only if they already exist. When they open,
            ' they stay open in Fs_OK and Fs_NG with their lock flags set. A file that cannot be
            ' opened stops the check with False.
            If System.IO.File.Exists(gstrOKFile) = True Then
                Try
                    Fs_OK = System.IO.File.Open(gstrOKFile, FileMode.Open, FileAccess.ReadWrite)
                    gblnOK_File_Lock = True
                Catch ex As Exception
                    '--- エラー出力
                    If gblnAutoRun = False Then
                        MsgBox("正常読込ファイルは使用中です。")
                        gobjCommDB.psbログ出力("正常読込ファイルは使用中です。")
                    Else
                        gobjCommDB.psbログ出力("正常読込ファイルは使用中です。")
                    End If
                    Return False
                End Try
            End If
        End If

        'NGファイルチェック
        If FncFile_Check = True Then
            If System.IO.File.Exists(gstrNGFile) = True Then
                Try
                    Fs_NG = System.IO.File.Open(gstrNGFile, FileMode.Open, FileAccess.ReadWrite)
                    gblnNG_File_Lock = True
                Catch ex As Exception
                    '--- エラー出力
                    If gblnAutoRun = False Then
                        MsgBox("エラーファイルは使用中です。")
                        gobjCommDB.psbログ出力ERR_LOG(gstrPGMID, "エラーファイルは使用中です。", Nothing)
                    Else
                        gobjCommDB.psbログ出力ERR_LOG(gstrPGMID, "エラーファイルは使用中です。", Nothing)
                    End If
                    Return False
                End Try
            End If
        End If
    End Function
#End Region

#Region "2.CSVファイルデータ取得・チェック処理"
    '========================================================================================
    '   機能   ：
    '       読込ファイルの項目内容・項目数のチェックを行う。
    '           Ⅰ.データの分割
    '           Ⅱ.項目数のチェック  -->項目数不一致はエラー終了
    '           Ⅲ.項目桁数のチェック-->項目桁不正はエラー終了
    '           Ⅳ.データ設定
    '   引数   ：   なし
    '   戻り値 ：   True   ：OK
    '           ：   False  ：NG
    '   項目１.データ数  2.開始位置  3.終了位置  4.項目内容
    '========================================================================================
    Private Function FncCSV_Data_処理(strData As String, intLine As Integer) As Boolean

        ' Parses one input line into gudtURTZ(intLine) and returns False when the column count is
        ' short or a field check reports failure. It also updates the OK, OK-with-warning and NG
        ' counters for this row.
        Dim aryIn() As String   'In 項目リスト
        Dim intCol As Integer
        Dim intField As Integer

        FncCSV_Data_処理 = True

        ' The row array is enlarged to this line's index with earlier rows kept, so callers must
        ' pass increasing 1-based line numbers.
        ReDim Preserve gudtURTZ(intLine)

        'ファイルの内容を半角カンマで分割
        aryIn = Split(strData, ",")

        ' Too few columns skips all field checks. Field 92 is set to 9, and field 91 gets the
        ' actual count, for example 全体長(5) for a five-column line.
        If aryIn.Length < gintMaxColumn Then
            FncCSV_Data_Set(intLine, 92, "9")
            FncCSV_Data_Set(intLine, 91, "全体長(" & aryIn.Length & ")")
            FncCSV_Data_処理 = False
        Else
            For intCol = 0 To gintMaxColumn - 1
                '列ループ

                For intField = 2 To 150
                    '行ループ
                    If gudt項目Data(intField).intFlag = 1 Then
                        ' Columns are matched to definitions 2 through 150 whose flag is 1 and
                        ' whose 1-based column number equals this column. Double quotes are
                        ' stripped from the value before it is checked.
                        If gudt項目Data(intField).intColam = intCol + 1 Then
                            If FncCSV_Data_Check_Main(intLine, intField, Replace(aryIn(intCol), Chr(34), "")) = True Then
                            Else
                                FncCSV_Data_処理 = False
                                Exit For
                            End If
                        End If
                    End If
                Next intField
                If FncCSV_Data_処理 = False Then Exit For
            Next intCol
        End If

        ' The slip-level check is skipped for rows already carrying code 9, such as a short column
        ' count.
        If Not gudtURTZ(intLine).mintERR = 9 Then
            subURTZT_DENP_Check(intLine)
        End If

        ' Only fully clean rows get product lookup, department lookup and the final processing
        ' step. Department lookup happens only when the tax class is 9 or the JAN is 0.
        If gudtURTZ(intLine).mintERR = 0 Then
            subSyohn_Data_GET(intLine)
            '通常伝票(商品発生区分　："点数０"以外)
            If gudtURTZ(intLine).mintTAXKUBN = 9 OrElse gudtURTZ(intLine).mlngJAN = 0 Then
                '検収区分が空白及び"0:点数"
                'ベンダー/取引先マスタから部門を取得を設定
                subBUMON_Data_GET(intLine)
            End If
            subDKINUKIN_SYORI(intLine)
            gintOK_Co = gintOK_Co + 1
        Else
            ' Code 1 from field validation counts separately from other errors.
            If gudtURTZ(intLine).mintERR = 1 Then
                gintOKNG_Co = gintOKNG_Co + 1
            Else
                gintNG_Co = gintNG_Co + 1
            End If
        End If

    End Function
#End Region

#Region "２−Ⅱ 項目チェック"
    '========================================================================================
    '   機能   ： ※通常伝票 (１)取込項目のチェックを行う
    '              リレーションチェック　未実装
    '   引数   ：
    '   戻り値 ：   True   OK
    '           ：   False  NG
    '========================================================================================
    Private Function FncCSV_Data_Check_Main(intLine As Integer, intXml As Integer, strData As String) As Boolean
        ' Checks one value against definition intXml. A value that passes the numeric, zero and
        ' size checks is stored in that field through FncCSV_Data_Set. A failure writes code 1 to
        ' field 90 and the field name with a suffix to field 91.
        Dim strName As String       '項目名称
        Dim intZero As Integer      '0表示
        Dim intNumeric As Integer   '数値
        Dim intByte As Integer      'バイト数
        Dim intNull As Integer      'Null許可
        FncCSV_Data_Check_Main = True


        strName = Trim(gudt項目Data(intXml).strName)
        intNumeric = gudt項目Data(intXml).intNumeric    '数値チェック要
        intZero = gudt項目Data(intXml).intZero          '0表示
        intByte = gudt項目Data(intXml).intByte          'バイト数
        intNull = gudt項目Data(intXml).intNull          'Null

        ' In VB an empty string equals Nothing, so a blank column takes this branch.
        If strData = Nothing Then
            'Nullだった場合
            If intNull = 0 Then
                'Null許可の場合
                If intNumeric = 0 Then
                    ' Where blanks are allowed, the value becomes a space for text or "0" for
                    ' numeric fields.
                    strData = " "
                Else
                    strData = "0"
                End If
            Else
                ' The suffix in field 91 tells which rule failed: Nu for a required value that is
                ' blank, N for numeric, Z for zero and B for size.
                FncCSV_Data_Set(intLine, 90, "1")
                FncCSV_Data_Set(intLine, 91, strName & "(Nu)")
            End If
        Else
            '数値チェック
            If FncNumeric_check(strData, intNumeric) = True Then
                '0表示チェック
                If FncZero_check(strData, intZero, intNumeric) = True Then
                    'バイトチェック
                    If FncByte_check(strData, intByte, intNumeric) = True Then

                        FncCSV_Data_Set(intLine, intXml, strData)
                    Else
                        FncCSV_Data_Set(intLine, 90, "1")
                        FncCSV_Data_Set(intLine, 91, strName & "(B)")
                    End If
                Else
                    FncCSV_Data_Set(intLine, 90, "1")
                    FncCSV_Data_Set(intLine, 91, strName & "(Z)")
                End If
            Else
                FncCSV_Data_Set(intLine, 90, "1")
                FncCSV_Data_Set(intLine, 91, strName & "(N)")
            End If
        End If


    End Function
#End Region

#Region "２−Ⅱ 項目チェック"
    '========================================================================================
    '   機能   ： 数値チェック関数
    '   引数   ： strData      （In）    対象データ
    '           ：intNumeric    （In）    数値チェック要(1)
    '   戻り値 ：   True   OK
    '           ：   False  NG
    '========================================================================================
    Private Function FncNumeric_check(strData As String, intNumeric As Integer) As Boolean
        ' Only fields whose numeric flag is 1 are tested. IsNumeric follows the culture's number
        ' rules, so a value like "1,000" can pass.
        FncNumeric_check = True

        If intNumeric = 1 Then
            If IsNumeric(strData) = True Then
            Else
                FncNumeric_check = False
            End If
        End If

    End Function
#End Region

#Region "２−Ⅱ 項目チェック"
    '========================================================================================
    '   機能   ： 0表示チェック関数
    '   引数   ： strData      （In）    対象データ
    '           ：intZero       （In）    0表示(0)
    '   戻り値 ：   True   OK
    '           ：   False  NG
    '========================================================================================
    Private Function FncZero_check(strData As String, intZero As Integer, intNumeric As Integer) As Boolean
        FncZero_check = True

        ' Zero is rejected only for numeric fields with the zero flag set. CLng rounds first, so
        ' "0.4" becomes 0 and fails.
        If intNumeric = 1 AndAlso intZero = 1 Then
            If CLng(strData) = 0 Then
                FncZero_check = False
            End If
        End If

    End Function
#End Region

#Region "２−Ⅱ 項目チェック"
    '========================================================================================
    '   機能   ： ビットチェック関数
    '   引数   ： strData      （In）    対象データ
    '           ：intByte       （In）    バイト数
    '           ：intnumeric    （In）    数値チェック(0)ならば漢字有とする
    '   戻り値 ：   True   OK
    '           ：   False  NG
    '========================================================================================
    Private Function FncByte_check(strData As String, intByte As Integer, intnumeric As Integer) As Boolean
        Dim intByte_cnt As Integer
        Dim lng計算 As Long
        FncByte_check = True

        ' Text fields are measured in Shift_JIS bytes, where full-width characters take 2 bytes.
        ' With a limit of 10, five full-width characters pass and six fail.
        If intnumeric = 0 Then
            '数値チェックしないならば漢字有とする
            intByte_cnt = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(strData)

            If intByte_cnt > intByte Then
                FncByte_check = False
            End If
        Else
            ' For numeric fields the size is treated as a digit count. A size of 5 gives 10^5 - 1
            ' = 99999, so "100000" fails. Negative values are never rejected by this test.
            lng計算 = 10 ^ intByte - 1     '最大値の計算
            If CLng(strData) > lng計算 Then
                FncByte_check = False
            End If
        End If


    End Function
#End Region

End Class
