''' <summary>F11 検索（読込ファイルの選択）、F8 ｴﾗｰCSV</summary>
Public Class FileTests

    Private Const ERR_LINE As String = "1,20261215,103000,1003,1,9,1,4901234567894,,10,3,108,86,324,1,0"

    <Fact>
    Public Sub F11_ChosenFileIsReadByF10()
        StartForm()
        Dim strFile As String = "/tmp/H0591MT/CSV/other.CSV"
        ' Written beside, not over, the default URIAGE.CSV, so an OK count of 3 after F10 can only
        ' come from the file chosen with F11.
        File.WriteAllText(strFile, CSV_HEAD & vbLf & ImportTests.GOOD & vbLf)
        Dim strTitle As New List(Of String)
        Dim strFolder As New List(Of String)
        ' ChooseFile records the folder the dialog opens in, which the next assert expects to be
        ' READ_FILE.
        AnswerDialogs(strTitle, ChooseFile(strFile, strFolder))
        Press(11)
        Assert.Equal({"売上ＣＳＶ取込処理_H0591MT.csv", "READ_FILE"}, {strTitle(0), strFolder(0)})
        Assert.Equal(strFile, Ctl("txtRead_File").Text)
        Press(10)
        Assert.Equal("3", Ctl("lblOK_Co").Text)
    End Sub

    <Fact>
    Public Sub F8_WritesErrorLines_CancelAndNotOverwriteLeaveFile()
        ' Four data lines: the three GOOD lines pass and ERR_LINE is the only error, so the
        ' written CSV has one error row, numbered 4.
        StartForm(ImportTests.GOOD & vbLf & ERR_LINE)
        Press(10)
        Dim strFile As String = "/tmp/H0591MT/PDF/err.csv"
        Dim strTitle As New List(Of String)
        Dim strFolder As New List(Of String)
        AnswerDialogs(strTitle, ChooseFile(strFile, strFolder))
        Press(8)
        Assert.Equal({"売上ＣＳＶ取込処理ＣＳＶ書出し", "CSV"}, {strTitle(0), strFolder(0)})
        ' Lines are compared after dropping a leading byte order mark, so the check holds whether
        ' or not the program writes one.
        Assert.Equal({"売上ＣＳＶ取込処理(H0591MT)",
                      "ライン,処理日,店舗,レジ番号,伝票番号,行,商品,エラータイプ,",
                      "4,20261215,1,9,1003,1,4901234567894,未処理エラー,,レジ(9),"},
                     File.ReadAllLines(strFile).Select(Function(s) s.TrimStart(ChrW(&HFEFF))))
        UI(Sub() Assert.Equal({"ＣＳＶを書き出しました。", "/tmp/H0591MT/PDF"}, {Frm.CntFP.mcntFPstrMsg, gstrIniCSV_WRITE_PATHLast}))

        ' Replaced with known text so the later Cancel and No answers can be shown to leave the
        ' file untouched.
        File.WriteAllText(strFile, "keep")
        AnswerDialogs(Nothing, Click("Cancel"))
        Press(8)
        UI(Sub() Assert.Equal("処理を取り消しました。", Frm.CntFP.mcntFPstrMsg))
        ' Choosing the existing file brings an overwrite question, and answering No must keep the
        ' file as it is.
        AnswerDialogs(Nothing, ChooseFile(strFile), Click("No"))
        Press(8)
        UI(Sub() Assert.Equal("既にあるファイルは上書きしませんでした。", Frm.CntFP.mcntFPstrMsg))
        Assert.Equal("keep", File.ReadAllText(strFile))
    End Sub

End Class
