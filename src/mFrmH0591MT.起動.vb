' Startup for this form: Load runs the common start, opens or reuses the database connection and
' hands that connection and the common DB object to every master and table object. Load then
' copies the XML initial settings into globals and reads the rounding, daily business type and
' store lock values from the system and misc-name records. Shown must follow Load, because it
' formats the version, store, terminal and staff values that Load filled in. Shown reads the
' screen definition and builds the file paths, then sets up the header and function-key panels and
' waits for a staff number. In auto-run mode it then reads the CSV, executes and closes the form.
' Key handlers swap the key panel while Shift is held and forward F1–F24 as slots 1–24.
Partial Public Class mFrmH0591MT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A failure of either the common start or the database open ends the whole process with End,
    ''' so nothing after that point runs.
    ''' </summary>
    Private Sub mFrmH0591MT_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        gstrVER = "Ver " & Me.ProductVersion
        gstrAPL_PATH = Application.StartupPath

        ''共通開始
        gobjCommDB.mstrPATH = gstrAPL_PATH          ''アプリケーション・パスを設定
        ' mstrPATH is assigned just before this call, so the common start can use the application
        ' path.
        If gobjCommDB.pfc共通開始() = False Then
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End

        End If

        ' This compares State with Closed and then compares the Boolean result with True. mcnnMate
        ' must already reference a connection object, because its State is read before anything is
        ' assigned to it.
        If mcnnMate.State = ConnectionState.Closed = True Then
            If gobjCommDB.pfcDBOpen = False Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End

            Else
                ' mblnDBOpen is True only when this form opened the connection itself; when an
                ' open connection was passed in, it is pushed into the common object instead and
                ' the flag stays False.
                mcnnMate = gobjCommDB.mcnnMate          ''DBコネクトを取得
                mblnDBOpen = True

            End If
        Else
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False

        End If

        ' Whichever branch ran, gobjCommDB.mcnnMate now holds the live connection, so every object
        ' below shares that one connection.
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate    ''店舗MST
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate    ''部門MST
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate    ''担当者MST
        gobjSiire.mcnnMate = gobjCommDB.mcnnMate    ''仕入先MST
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate    ''システム
        gobjMaker.mcnnMate = gobjCommDB.mcnnMate    ''メーカー
        gobjClass.mcnnMate = gobjCommDB.mcnnMate    ''クラス
        gobjHinban.mcnnMate = gobjCommDB.mcnnMate    ''品番
        gobjSname.mcnnMate = gobjCommDB.mcnnMate    ''その他名称
        gobjSyohn.mcnnMate = gobjCommDB.mcnnMate    ''正札変更履歴
        gobjTaxMF.mcnnMate = gobjCommDB.mcnnMate    ''消費税MST
        gobjRegMF.mcnnMate = gobjCommDB.mcnnMate    ''品区MST
        gobjKMF.mcnnMate = gobjCommDB.mcnnMate      ''決済種別MST
        gobjMIXMT.mcnnMate = gobjCommDB.mcnnMate    ''混在部門決済種別
        gFrm店舗選択.mcnnMate = gobjCommDB.mcnnMate      ''店舗選択
        gobjURTZ.mcnnMate = gobjCommDB.mcnnMate     ''売上ヘッダーT

        ' The store-selection form receives the common object through a field named gobjcommDB
        ' rather than mobjcommDB.
        gobjTenpo.mobjcommDB = gobjCommDB           ''店舗MST
        gobjBumon.mobjcommDB = gobjCommDB           ''部門MST
        gobjTanto.mobjcommDB = gobjCommDB           ''担当者MST
        gobjSiire.mobjcommDB = gobjCommDB           ''仕入先MST
        gobjSystm.mobjcommDB = gobjCommDB           ''システム
        gobjMaker.mobjcommDB = gobjCommDB           ''メーカー
        gobjClass.mobjcommDB = gobjCommDB           ''クラス
        gobjHinban.mobjcommDB = gobjCommDB           ''品番
        gobjSname.mobjcommDB = gobjCommDB           ''その他名称
        gobjSyohn.mobjcommDB = gobjCommDB           ''正札変更履歴
        gobjTaxMF.mobjcommDB = gobjCommDB           ''消費税MST
        gobjRegMF.mobjcommDB = gobjCommDB           ''品区MST
        gobjKMF.mobjcommDB = gobjCommDB             ''決済種別
        gobjMIXMT.mobjcommDB = gobjCommDB           ''混在部門決済種別
        gFrm店舗選択.gobjcommDB = gobjCommDB             ''店舗選択
        gobjURTZ.mobjcommDB = gobjCommDB            ''売上ヘッダーT

        ' This call fills mintSYSDATE and mintSYSDATE_Time, which are read on the next two lines.
        gobjCommDB.pfcGetSysdate()
        gintSTART_Date = gobjCommDB.mintSYSDATE                 ''開始日付をキープ
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time            ''開始時刻をキープ

        ' The company value is used below as the lookup key, and the store, terminal and staff
        ' values are shown in the header during Shown.
        gintIni会社 = gobjCommDB.Xml初期設定.Xml会社
        gintIni店舗 = gobjCommDB.Xml初期設定.Xml店舗
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = gobjCommDB.Xml初期設定.Xml端末
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者
        gintIni複数起動 = gobjCommDB.Xml初期設定.Xml複数起動
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = gobjCommDB.Xml初期設定.XmlCSV_READ_Last
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG
        gintIni端末Level = gobjCommDB.Xml初期設定.Xml端末Level
        gintIni担当Level = gobjCommDB.Xml初期設定.Xml担当Level
        gintIniメンテMode = gobjCommDB.Xml初期設定.XmlメンテMode
        gblnIni実行chk = gobjCommDB.Xml初期設定.Xml実行チェック
        gintIniSuperPassWord = gobjCommDB.Xml初期設定.XmlSuperPassWord
        gintIniPrintNo = gobjCommDB.Xml初期設定.XmlPrintNo
        gintIni検索 = gobjCommDB.Xml初期設定.Xml検索
        gintIni処理店舗 = gobjCommDB.Xml初期設定.Xml処理店舗
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni週開始曜日 = gobjCommDB.Xml初期設定.Xml週開始曜日
        gintIni下代表示 = gobjCommDB.Xml初期設定.Xml下代表示
        gintIniTotalPage = gobjCommDB.Xml初期設定.XmlTotalPage

        ' mintHasu is reset first so that it stays 0 when the system record is not found.
        mintHasu = 0

        ' The clear runs first, so the fetch is keyed only by the company set next.
        With gobjSystm
            .subシステム_Clear_All()                 ''項目クリア
            .mudtSYSTM(0).mintKAISYA = gintIni会社      ''会社
            If .fncシステム_get() = True Then
                mintHasu = .mudtSYSTM(0).mintHASU      ''[A]小計の端数
                gintURDENGYO = .mudtSYSTM(0).mintURDENGYO       ''売上日計業態
                ' Worked example: a stored value of 0 becomes 98, and a stored 5 becomes 3. When
                ' the record is missing, gintURDENGYO keeps whatever value it already had.
                If gintURDENGYO = 0 Then
                    gintURDENGYO = 98                           ''夜業態
                Else
                    gintURDENGYO = gintURDENGYO - 2             ''日計
                End If
            End If
        End With

        ' The lock defaults to 0 and is overwritten only when the misc-name record with main 999
        ' and sub 40 exists.
        gobjSyohn.mintSyohnTenpoLock = 0

        With gobjSname      ''その他名称
            .mudtSNAME(0).mintKAISYA = gintIni会社      ''会社
            .mudtSNAME(0).mintMAIN = 999       ''名称区分
            .mudtSNAME(0).mlngSUB = 40          ''名称取得キー
            If .fncその他名_get = True Then
                ' Convert.ToInt32 rounds a Decimal to the nearest even integer, so 2.5 gives 2 and
                ' 3.5 gives 4. A value outside the Int32 range throws OverflowException.
                gobjSyohn.mintSyohnTenpoLock = Convert.ToInt32(.mudtSNAME(0).mdecVALUE1)
            End If
        End With

    End Sub

    Private Sub FrmH0591MT_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim i As Integer
        ' This clears indices 0 through 80, which is 81 flags.
        For i = 0 To 80
            gobjSyohn.mbln有効(i) = False
        Next
        mstrCommand = Command()             ''[2]呼び出し時のコマンドラインを取得する（開始時）

        subXml_画面定義_Read()
        ' Items 201–203 come from the screen definition read just above, so that read must come
        ' first. The OK file gets today's date as yyyyMMdd plus .csv, the NG file gets .csv with
        ' no date, and the read file gets no extension added.
        gstrReadFile = gudt項目Data(201).strDummy & "\" & gudt項目Data(201).strName
        gstrOKFile = gudt項目Data(202).strDummy & "\" & gudt項目Data(202).strName & "_" & Format(Now, "yyyyMMdd") & ".csv"
        gstrNGFile = gudt項目Data(203).strDummy & "\" & gudt項目Data(203).strName & ".csv"


        ''ここまでデータセットする項目
        CntHP.mcntHP_Init()

        CntFP.mcntFP_Init()

        ' The window caption is blanked; the title is shown in the header control instead.
        Text = " "                                  ''画面タイトル画面抹消
        CntHP.mcntHP_NAME(0) = gHeaderTitle         ''画面タイトル設定
        CntHP.mcntHP_NAME(1) = gstrPGMID            ''プログラムＩＤ
        CntHP.mcntHP_NAME(2) = gstrVER              ''バージョン
        CntHP.mcntHP_NAME(3) = "店舗番号:"
        ' The format "####0" always prints at least one digit, so 0 shows as "0" and 123 as "123".
        CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")
        CntHP.mcntHP_NAME(5) = "端末番号:"
        CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")
        CntHP.mcntHP_NAME(7) = "担当者:"
        CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")
        CntHP.mcntHP_Disp()

        ''Ｆキーへの設定
        CntFP.mcntFPintF_FUNC(0) = True
        ' Slots 1–12 carry the plain key labels. Slots 13, 17 and 21 sit at 12 plus the key number
        ' and are labelled F1, F5 and F9 with a trailing space.
        CntFP.mcntFPintF_FUNC(1) = True
        CntFP.mcntFPstrL_NAME(1) = "F1"
        CntFP.mcntFPstrB_NAME(1) = "終了"
        CntFP.mcntFPcolBColor(1) = Color.LightCoral
        CntFP.mcntFPcolFColor(1) = Color.Black
        CntFP.mcntFPintF_FUNC(3) = True
        CntFP.mcntFPstrL_NAME(3) = "F3"
        CntFP.mcntFPstrB_NAME(3) = "中止"
        CntFP.mcntFPcolBColor(3) = Color.LightPink
        CntFP.mcntFPcolFColor(3) = Color.Red
        CntFP.mcntFPintF_FUNC(5) = True
        CntFP.mcntFPstrL_NAME(5) = "F5"
        CntFP.mcntFPstrB_NAME(5) = "ｴﾗｰ表示"
        CntFP.mcntFPcolBColor(5) = gcolBフリー
        CntFP.mcntFPcolFColor(5) = gcolFフリー
        CntFP.mcntFPintF_FUNC(6) = True
        CntFP.mcntFPstrL_NAME(6) = "F6"
        CntFP.mcntFPstrB_NAME(6) = "ｴﾗｰ印字"
        CntFP.mcntFPcolBColor(6) = gcolB新規
        CntFP.mcntFPcolFColor(6) = gcolF新規
        CntFP.mcntFPintF_FUNC(7) = True
        CntFP.mcntFPstrL_NAME(7) = "F7"
        CntFP.mcntFPstrB_NAME(7) = "ｴﾗｰＰＤＦ"
        CntFP.mcntFPcolBColor(7) = gcolB変更
        CntFP.mcntFPcolFColor(7) = gcolF変更
        CntFP.mcntFPintF_FUNC(8) = True
        CntFP.mcntFPstrL_NAME(8) = "F8"
        CntFP.mcntFPstrB_NAME(8) = "ｴﾗｰCSV"
        CntFP.mcntFPcolBColor(8) = gcolB削除
        CntFP.mcntFPcolFColor(8) = gcolF削除
        CntFP.mcntFPintF_FUNC(9) = True
        CntFP.mcntFPstrL_NAME(9) = "F9"
        CntFP.mcntFPstrB_NAME(9) = "定義確認"
        CntFP.mcntFPcolBColor(9) = gcolB印字
        CntFP.mcntFPcolFColor(9) = gcolF印字
        CntFP.mcntFPintF_FUNC(10) = True
        CntFP.mcntFPstrL_NAME(10) = "F10"
        CntFP.mcntFPstrB_NAME(10) = "読込"
        CntFP.mcntFPcolBColor(10) = Color.LightGray
        CntFP.mcntFPcolFColor(10) = Color.Black
        ' F11 is labelled Search but is left disabled.
        CntFP.mcntFPintF_FUNC(11) = False
        CntFP.mcntFPstrL_NAME(11) = "F11"
        CntFP.mcntFPstrB_NAME(11) = "検索"
        CntFP.mcntFPcolBColor(11) = Color.LightGray
        CntFP.mcntFPcolFColor(11) = Color.Black
        CntFP.mcntFPintF_FUNC(12) = True
        CntFP.mcntFPstrL_NAME(12) = "F12"
        CntFP.mcntFPstrB_NAME(12) = "実行"
        CntFP.mcntFPcolBColor(12) = Color.WhiteSmoke
        CntFP.mcntFPcolFColor(12) = Color.DarkGreen
        CntFP.mcntFPintF_FUNC(13) = True
        CntFP.mcntFPstrL_NAME(13) = "F1 "
        CntFP.mcntFPstrB_NAME(13) = "担当者"
        CntFP.mcntFPcolBColor(13) = Color.LightGray
        CntFP.mcntFPcolFColor(13) = Color.Black
        CntFP.mcntFPintF_FUNC(21) = True
        CntFP.mcntFPstrL_NAME(21) = "F9 "
        CntFP.mcntFPstrB_NAME(21) = "定義変更"
        CntFP.mcntFPcolBColor(21) = Color.LightPink
        CntFP.mcntFPcolFColor(21) = Color.Red
        CntFP.mcntFPintF_FUNC(17) = True
        CntFP.mcntFPstrL_NAME(17) = "F5 "
        CntFP.mcntFPstrB_NAME(17) = "設定"
        CntFP.mcntFPcolBColor(17) = Color.LightGray
        CntFP.mcntFPcolFColor(17) = Color.Black


        ' Fkey keeps a copy of these initial statuses so that subFkey_Function can restore them
        ' later.
        For i = 1 To 24
            Fkey(i) = CntFP.mcntFPintF_FUNC(i)  ''初期キーステータス
        Next i
        CntFP.cntsubFP_Disp(1)

        sub画面初期化()

        ' This runs after gstrOKFile has been built above.
        SubOK_FIle_Delete()


        mblnChk_Cancel = False               ''O.K.印字中止
        subTANTO_Get(False)
        CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")
        ' The loop exits only once header slot 8 holds a positive number, so it depends on
        ' subTANTO_Get updating that slot. CLng throws if the text is not numeric.
        Do While CLng(CntHP.mcntHP_NAME(8)) <= 0
            subTANTO_Get(False)
        Loop

        CntHP.mcntHP_Disp()
        SubDataTable_set()

        ' Execution runs only when the CSV read succeeds, and each failure goes to the error log.
        ' The form closes afterwards whether or not either step failed.
        If gblnAutoRun = True Then
            gobjCommDB.psbログ出力("自動実行開始しました。")
            If FncCSV読込処理() = True Then
                If Fnc実行処理() = False Then
                    gobjCommDB.psbログ出力ERR_LOG(gstrPGMID, "実行処理失敗しました。", Nothing)
                End If
            Else
                gobjCommDB.psbログ出力ERR_LOG(gstrPGMID, "読込処理失敗しました。", Nothing)
            End If
            gobjCommDB.psbログ出力("自動実行終了しました。")
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' This restores the key statuses saved in Fkey during Shown and redraws panel 1.
    ''' </summary>
    Private Sub subFkey_Function()
        Dim i As Integer
        For i = 1 To 24
            CntFP.mcntFPintF_FUNC(i) = Fkey(i)        ''初期キーステータス
        Next i
        CntFP.cntsubFP_Disp(1)


    End Sub


    ''' <summary>
    ''' This remembers the active control when a text box is left; no Handles clause wires it here.
    ''' </summary>
    Private Sub subTextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
        mconCONTROL = Me.ActiveControl
    End Sub

    Private Sub FrmH0591MT_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.ShiftKey Then
            CntFP.cntsubFP_Disp(2)
        ElseIf e.KeyCode >= System.Windows.Forms.Keys.F1 And _
                e.KeyCode <= System.Windows.Forms.Keys.F24 Then
            ' Key codes F1 to F24 run from 112 to 135, so subtracting 111 gives slots 1–24; for
            ' example, F12 (123) becomes 12.
            CntFP.cntFkey_Down_Chk(e.KeyCode - 111)
        ElseIf (e.KeyCode = Keys.Home) Then     ''ファンクションキーなし（HOME) *VER2.4,2.7
        End If
    End Sub

    Private Sub subForcus実行(ByVal intTabIndex As Integer)
    End Sub

    Private Sub FrmH0591MT_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' Releasing Shift switches back to panel 1. Handled is set for every key-up event, not
        ' only Shift.
        If e.KeyCode = Keys.ShiftKey Then
            CntFP.cntsubFP_Disp(1)
        End If
        e.Handled = True
    End Sub

    Private Sub CntFP_cntFkey_Mouse(ByVal e As Boolean, ByVal intI As Integer) Handles CntFP.cntFkey_Mouse
    End Sub
End Class
