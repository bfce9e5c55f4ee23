' Resets the import screen to its starting state and writes the PDF file. sub画面初期化 copies the
' global read, OK and NG file paths into the text boxes and clears the count labels. It describes
' the type and header lines from two global flags, resets store selection, sets the function-key
' flags and clears the status line and progress bars. FncPDFFile_Out fills the shared gobjCommDB
' write settings, runs its write routine and turns the returned status into a status-line message.
' XmlData holds one record's items, every one of them as a String.
Option Explicit On

Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Pdf

Partial Public Class mFrmH0591MT
    Inherits System.Windows.Forms.Form

    Public Sub sub画面初期化()

        ' The text boxes show the paths held in the globals, so the screen reflects whatever
        ' gstrReadFile, gstrOKFile and gstrNGFile hold when this runs.
        txtRead_File.Text = gstrReadFile
        txtOK_File.Text = gstrOKFile
        txtNG_File.Text = gstrNGFile

        ' The read, OK, OK/NG, NG and processing counts start blank, so no figure from an earlier
        ' run stays on screen.
        lblRead_Co.Text = ""
        lblOK_Co.Text = ""
        lblOKNG_Co.Text = ""
        lblNG_CO.Text = ""
        lblSyori_Co.Text = ""

        rbnERROff.Checked = True

        ' Only the file's existence is tested, not its contents, so an empty NG file left from a
        ' previous run still raises the warning.
        If System.IO.File.Exists(gstrNGFile) Then
            lblERR_Memo.Text = "エラーデーターがあります。確認してください。"
        Else
            lblERR_Memo.Text = ""
        End If

        ' Any value other than 1, such as 0 or 2, takes the Else branch and reports that there is
        ' no type line.
        If gint1LineFlag = 1 Then
            ' With the flag set but gstr種別 empty, the type line is still reported, only without
            ' naming the type.
            If gstr種別 = "" Then
                lbl種別.Text = "ファイル種別の行があります。"
            Else
                lbl種別.Text = "ファイル種別の行があります。種別は : " & gstr種別 & " :です。 "
            End If
        Else
            lbl種別.Text = "種別の行はありません。"
        End If
        ' The header label follows the same rule: only a flag of exactly 1 reports a header line.
        If gint2LineFlag = 1 Then
            lblヘッド.Text = "ヘダーの行があります。"
        Else
            lblヘッド.Text = "ヘダーの行はありません。"
        End If
        lblTouroku_Co.Text = ""

        ' mstr名称 is assigned before subProc_Ｇ全解除 is called, so the store selection form has its
        ' new name when its selections are cleared.
        gFrm店舗選択.mstr名称 = "対象店舗自由"
        gFrm店舗選択.subProc_Ｇ全解除()

        ' Only F1, F9, F10, F11, F13, F17 and F21 are enabled here. 中止, the error list keys
        ' F5 to F8 and 実行 stay off until a load.
        Fkey(1) = True      'F1：終了
        Fkey(3) = False     'F3：中止
        Fkey(5) = False     'F5：ｴﾗｰ表示
        Fkey(6) = False     'F6：ｴﾗｰ印字
        Fkey(7) = False     'F7：ｴﾗｰＰＤＦ
        Fkey(8) = False     'F8：ｴﾗｰCSV
        Fkey(10) = True     'F10：読込
        Fkey(9) = True      'F9：定義確認
        Fkey(11) = True     'F11：検索
        Fkey(12) = False    'F12：実行
        Fkey(13) = True     'F13：担当者
        Fkey(17) = True     'F17：設定
        Fkey(21) = True     'F21：定義変更
        ' Every Fkey flag is assigned before this call, so the call works from the complete set
        ' rather than from a partly updated one.
        subFkey_Function()
        '*---　状態表示 ---*
        CntFP.mcntFPstrMsg = ""
        '*--- 状態表示（メッセージ部）表示 ---*
        CntFP.cntsubFP_Disp(5)
        '*---　プログレスバー初期化 ---*
        CntFP.mcntFPintPbar(0) = 0          '       (0)  全体
        ' Both progress bar values are zeroed before cntsubFP_Disp(6), so the redraw shows both
        ' bars empty.
        CntFP.mcntFPintPbar(1) = 0          '       (1)  詳細
        '*--- プログレスバー（１）、（２）の表示 ---*
        CntFP.cntsubFP_Disp(6)
    End Sub
    ''' <summary>
    ''' Returns the raw status from gobjCommDB.pfcCSV_Write_Main, so the caller can tell success (0)
    ''' from cancel (1), same-file cancel (2) and other failures.
    ''' </summary>
    Private Function FncPDFFile_Out() As Integer


        Dim intPDF_Status As Integer
        '----------------------------------------------------

        gobjCommDB.mstrCSV_Write_Title = _
        Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"

        ' The output folder comes from gstrIniPDF_PATH rather than from a fixed path.
        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH
        gobjCommDB.mstrCSV_Write_Name = _
        Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"

        ' The filter uses the "description|pattern" form of a Windows file dialog filter, and the
        ' check value holds the matching upper-case extension.
        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"

        ' All the mstrCSV_Write_* settings must be set before this call, and the status is read
        ' only after it returns.
        gobjCommDB.pfcCSV_Write_Main()

        ' The status is copied into a local variable so that the Select Case and the Return use
        ' the same value.
        intPDF_Status = gobjCommDB.mintCSV_Write_Status

        ' Each status picks a message number: 0 uses 29, 1 uses 21, 2 uses 22 and any other value
        ' uses 20.
        Select Case intPDF_Status
            Case 0              '       処理ＯＫ
                With gobjCommDB
                    ' If FncGET_MSG returns False, mcntFPstrMsg keeps its earlier text, but the
                    ' status line is still redrawn.
                    If .FncGET_MSG(29, 29) = True Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                '*--- 状態表示（メッセージ部）表示 ---*
                CntFP.cntsubFP_Disp(5)
            Case 1              '    キャンセル
                '----メッセージボックス 処理
                With gobjCommDB
                    If .FncGET_MSG(21, 21) = True Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    '*--- 状態表示（メッセージ部）表示 ---*
                    CntFP.cntsubFP_Disp(5)
                End With
            Case 2              '   同一ファイル取り消し
                '----メッセージボックス 処理
                With gobjCommDB
                    If .FncGET_MSG(22, 22) = True Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    '*--- 状態表示（メッセージ部）表示 ---*
                    CntFP.cntsubFP_Disp(5)
                End With
            ' Any status other than 0, 1 or 2, whether negative or larger, is shown as a failure.
            Case Else                        '       処理ＮＧ
                '----メッセージボックス 処理
                With gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    '*--- 状態表示（メッセージ部）表示 ---*
                    CntFP.cntsubFP_Disp(5)
                End With
        End Select

        Return intPDF_Status
        '----------------------------------------------------

    End Function


    ''' <summary>
    ''' 対象ＸＭＬ構造体
    ''' </summary>
    Public Structure XmlData
        '** ヘダー部 **
        Public Xml名称 As String                     '名称
        Public Xmlタイトル As String                 'タイトル
        Public Xml種別 As String                     '種別
        Public Xmlヘダー As String                   'ヘダー

        ''' <summary>
        ''' Every member is a String, so amounts, quantities and dates such as 数量, 原価 and 処理日付 are
        ''' held as text. Any conversion to numbers has to happen in code that uses the structure.
        ''' </summary>
        Public Xml処理日付 As String                 '処理日付
        Public Xml店舗 As String                     '店舗
        Public Xmlレジ As String                     'レジ
        Public Xml区分 As String                     '区分
        Public Xml履歴 As String                     '履歴
        Public Xmlカード As String                   'カード
        Public Xml伝票日付 As String                 '伝票日付
        Public Xml伝票番号 As String                 '伝票番号
        Public Xml行番号 As String                   '行番号
        Public Xml担当者 As String                   '担当者
        Public Xml仕入先 As String                   '仕入先

        Public Xmlメーカー As String                 'メーカー
        Public Xml部門 As String                     '部門
        Public Xml部門客数 As String                 '部門客数
        Public Xml商品 As String                     '商品
        Public Xmlミックス As String                 'ミックス
        Public Xml委託 As String                     '委託
        Public Xml特売 As String                     '特売
        Public Xml税区分 As String                   '税区分
        Public Xml数量 As String                     '数量
        Public Xml原価 As String                     '原価
        Public Xml原価S As String                    '原価単価
        Public Xml売価 As String                     '売価
        Public Xml売価S As String                    '売価単価
        Public Xml売上売価 As String                 '売上売価
        Public Xml売上売価S As String                '売上売価S

        Public Xml原価合計 As String                 '原価合計
        Public Xml原価合計S As String                '原価合計S
        Public Xml売価合計 As String                 '売価合計
        Public Xml売価合計S As String                '売価合計S
        Public Xml売上売価合計 As String             '売上売価計
        Public Xml売上売価合計S As String            '売上売価計S

        Public Xml値引区分 As String                 '値引区分 
        Public Xml値引 As String                     '値引
        Public Xml値引S As String                    '値引S

        '       xml項目でないもの
        Public Xml小計按分 As String                        '小計レベル按分
        ''' <summary>
        ''' These three members hold values that are not read from XML items, yet they sit in the
        ''' same record as the XML-read items.
        ''' </summary>
        Public Xmlミックス按分 As String                    'ミックスレベル按分
        Public Xml税金按分 As String                        '消費税／レシート再計算

        '       追加済み項目
        Public Xml客層 As String                            '客層
        Public Xml客層1 As String                            '客層1
        Public Xml売上時刻 As String                        '売上時刻

        Public Xml在庫更新 As String                        '在庫更新
        '       65項目追加分
        Public Xml品番 As String                        '品番
        Public Xmlカラー As String                      'カラー
        Public Xmlサイズ As String                      'サイズ
        Public Xml季節 As String                      '季節
        Public Xmlカラー名称 As String                      'カラー名称
        Public Xmlサイズ名称 As String                      'サイズ名称

        Public XmlDummy As String                           'ダミー
        'レシート展開追加
        Public Xml売価税コード As String               '売価税コード
        Public Xml売価税率 As String                   '売価税率
        Public Xml原価税コード As String               '原価税コード
        Public Xml原価税率 As String                   '原価税率

        '計項目追加
        Public Xml計1 As String                   '計値１
        Public Xml計2 As String                   '計値２
        Public Xml計3 As String                   '計値３
        Public Xml計4 As String                   '計値４
        Public Xml計5 As String                   '計値５
        Public Xml計6 As String                   '計値６

        Public Xml計7 As String                   '計値７

        Public Xml計8 As String                   '計値８

        Public Xml計9 As String                   '計値９
        Public Xml計10 As String                   '計値10

        ''' <summary>
        ''' The read, OK and error file names are stored in each record, next to the item values.
        ''' </summary>
        Public Xml読込ファイル As String            '読込ファイル追加対応
        Public Xml正常ファイル As String            '正常ファイル追加対応
        Public Xmlエラーファイル As String            'エラーファイル追加対応

        Public Xml帳票ヘッダーA As String                   '帳票ヘッダー
        Public Xmlプリンター As String                   'プリンター

    End Structure

End Class
