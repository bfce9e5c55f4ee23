''' <summary>起動、F10 読込、F12 実行、F3 中止、F1 終了、コマンドライン 1</summary>
Public Class ImportTests

    ''' <summary>
    ''' Slips 1001 (two lines) and 1002 (one line); F12 turns these into 2 urtzh rows and 3 urtzm
    ''' rows, as the F12 test asserts.
    ''' </summary>
    Public Const GOOD As String =
        "1,20261215,101500,1001,1,1,1,4901234567894,,10,2,108,86,216,1,5001" & vbLf &
        "1,20261215,101500,1001,2,1,1,4901234567801,,20,1,550,330,550,1,5001" & vbLf &
        "1,20261215,103000,1002,1,2,1,4901234567894,,10,3,108,86,324,1,0"
    Private Const OK_DIR As String = "/tmp/H0591MT/READ_OK_FILE/"

    <Fact>
    Public Sub Start_ShowsHeaderKeysAndPaths_AndDeletesOldBackups()
        ' The first start cleans the folders, so only the two backups written next are in OK_DIR.
        StartForm()
        File.WriteAllText(OK_DIR & "OK_売上File_" & Format(Today.AddDays(-31), "yyyyMMdd") & ".csv", "")
        File.WriteAllText(OK_DIR & "OK_売上File_" & Format(Today.AddDays(-30), "yyyyMMdd") & ".csv", "")
        ' Restart without cleaning so startup sees the backups; the 31-day-old one is deleted and
        ' the 30-day-old one kept, which pins the age limit.
        StartForm(blnClean:=False)
        UI(Sub()
               ' Slot 8 is formatted to five digits because the header may hold the code unpadded
               ' (SettingTests sees 1 there).
               Assert.Equal({"売上ＣＳＶ取込処理", "H0591MT", "00001", "山田 太郎"},
                            {Frm.CntHP.mcntHP_NAME(0), Frm.CntHP.mcntHP_NAME(1), Format(CLng(Frm.CntHP.mcntHP_NAME(8)), "00000"), Frm.CntHP.mcntHP_NAME(9)})
               ' Before anything is read, F10 is on and F12 is off.
               Assert.True(Frm.CntFP.mcntFPintF_FUNC(10))
               Assert.False(Frm.CntFP.mcntFPintF_FUNC(12))
           End Sub)
        Assert.Equal("/tmp/H0591MT/READ_FILE\URIAGE.CSV", Ctl("txtRead_File").Text)
        Assert.Equal({OK_DIR & "OK_売上File_" & Format(Today.AddDays(-30), "yyyyMMdd") & ".csv"}, Directory.GetFiles(OK_DIR))
    End Sub

    <Fact>
    Public Sub F10_CountsLines_F12_RegistersSlipsAndWritesFiles_ThenSlipsAreRegistered()
        StartForm(GOOD & vbLf & "1,20261215,103000,1003,1,9,1,4901234567894,,10,3,108,86,324,1,0")
        Press(10)
        Assert.Equal({"3", "1"}, {Ctl("lblOK_Co").Text, Ctl("lblNG_CO").Text})
        UI(Sub() Assert.True(Frm.CntFP.mcntFPintF_FUNC(12)))
        ' Set on the UI thread before F12 so registration runs unattended; the test below shows
        ' that unattended runs raise no dialogs.
        UI(Sub() gblnAutoRun = True)
        Press(12)
        ' The NG line is not processed: 3 processed and 3 registered.
        Assert.Equal({"3", "3"}, {Ctl("lblSyori_Co").Text, Ctl("lblTouroku_Co").Text})
        Assert.Equal(2L, Query("SELECT count(*) FROM urtzh").Rows(0)(0))
        Assert.Equal(3L, Query("SELECT count(*) FROM urtzm").Rows(0)(0))
        ' F12 removes the input file and backs up the good lines in a file named with today's
        ' date, each starting with 正常 and the line number.
        Assert.False(File.Exists("/tmp/H0591MT/READ_FILE/URIAGE.CSV"))
        Dim strOK() As String = File.ReadAllLines(OK_DIR & "OK_売上File_" & Format(Now, "yyyyMMdd") & ".csv")
        Assert.Equal(3, strOK.Length)
        Assert.StartsWith("正常,1,", strOK(0).TrimStart(ChrW(&HFEFF)))
        ' The NG file holds the error type, line number and reason, then the raw input line.
        Assert.Equal({"未処理エラー,4,レジ(9),1,20261215,103000,1003,1,9,1,4901234567894,,10,3,108,86,324,1,0"},
                     File.ReadAllLines("/tmp/H0591MT/READ_NG_FILE/NG_売上File.csv").Select(Function(s) s.TrimStart(ChrW(&HFEFF))))

        ' 同じ伝票をもう一度読むと登録済み
        WriteCSV(GOOD)
        ' F3 clears the screen; reading the same slips again counts all three lines as already
        ' registered.
        Press(3)
        Press(10)
        Assert.Equal({"0", "3"}, {Ctl("lblOK_Co").Text, Ctl("lblNG_CO").Text})
        ' gudtURTZ(1) holds the first data line; index 0 is not a line, which is why Errs in
        ' RuleTests skips it.
        UI(Sub() Assert.Contains("登録済み", gudtURTZ(1).mstrErr))
    End Sub

    <Fact>
    Public Sub F10_WithoutInputFileOrOfAnotherKind_LoadsNothing()
        StartForm()
        UI(Sub() gblnAutoRun = True)
        Press(10)
        ' With no input file, only the log says there was nothing to process; the OK count stays
        ' blank.
        Assert.EndsWith("処理対象はありませんでした。", File.ReadAllLines("/tmp/H0591MT/LOG/H0591MT.log").Last())
        Assert.Equal("", Ctl("lblOK_Co").Text)

        ' 1行目が定義の種別と違う：無人実行ではメッセージなしで読込を止め、ファイルを放す
        WriteCSV(GOOD)
        Dim strTitle As New List(Of String)
        ' The timer is kept because no dialog is expected; it is stopped after F10 so it cannot
        ' answer a later one.
        Dim t As System.Windows.Forms.Timer = AnswerDialogs(strTitle, Click("OK"))
        UI(Sub()
               ' Flag 1 enables the first-line kind check; the kind set here does not match the
               ' header line, so reading stops.
               gint1LineFlag = 1
               gstr種別 = "売上データ"
           End Sub)
        Press(10)
        UI(Sub() t.Stop())
        Assert.Empty(strTitle)
        Assert.Equal("", Ctl("lblOK_Co").Text)
        ' Turning the check off lets the same file load its three lines.
        UI(Sub() gint1LineFlag = 0)
        Press(10)
        Assert.Equal("3", Ctl("lblOK_Co").Text)
    End Sub

    <Fact>
    Public Sub F3_ResetsScreen()
        StartForm(GOOD)
        Press(10)
        Press(3)
        Assert.Equal("", Ctl("lblOK_Co").Text)
        UI(Sub() Assert.Equal({True, False}, {Frm.CntFP.mcntFPintF_FUNC(10), Frm.CntFP.mcntFPintF_FUNC(12)}))
    End Sub

    <Fact>
    Public Sub F1_ClosesAndWritesOperatorToSettings()
        StartForm()
        UI(Sub() glngIni担当者 = 3)
        Press(1)
        UI(Sub() Assert.False(Frm.Visible))
        Dim strIni As String = File.ReadAllText(Path.Combine(Application.StartupPath, "INI", "共通設定.xml"))
        ' F1 stores the operator code, padded to five digits, and the last CSV write folder in the
        ' shared settings XML.
        Assert.Contains("<Xml担当者>00003</Xml担当者>", strIni)
        Assert.Contains("<XmlCSV_WRITE_PATHLast>/tmp/H0591MT/CSV</XmlCSV_WRITE_PATHLast>", strIni)
    End Sub

    <Fact>
    Public Sub CommandLine1_ReadsRegistersLogsAndCloses()
        StartForm(GOOD)
        UI(Sub() Frm.Close())
        ' Runs the exe with argument 1 in a separate mono process; MONO_IOMAP=all lets Mono map
        ' backslash paths and case differences onto real files.
        Dim p As New ProcessStartInfo("mono", "H0591MT.exe 1") With {.UseShellExecute = False, .WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory}
        p.EnvironmentVariables("MONO_IOMAP") = "all"
        Using proc As Process = Process.Start(p)
            ' Allows 90 seconds for the unattended read and registration; exit code 0 and two
            ' urtzh rows show both ran.
            Assert.True(proc.WaitForExit(90000))
            Assert.Equal(0, proc.ExitCode)
        End Using
        Assert.Equal(2L, Query("SELECT count(*) FROM urtzh").Rows(0)(0))
        Dim strLog() As String = File.ReadAllLines("/tmp/H0591MT/LOG/H0591MT.log")
        Assert.EndsWith("自動実行終了しました。", strLog.Last())
        ' The log must show the start of the automatic run and, as its last line, the end.
        Assert.Contains(strLog, Function(s) s.EndsWith("自動実行開始しました。"))
    End Sub

End Class
