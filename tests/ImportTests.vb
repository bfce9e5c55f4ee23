''' <summary>起動、F10 読込、F12 実行、F3、F1、コマンドライン 1</summary>
Public Class ImportTests

    Private Const GOOD As String =
        "1,20261215,101500,1001,1,1,1,4901234567894,,10,2,108,86,216,1,5001" & vbLf &
        "1,20261215,101500,1001,2,1,1,4901234567801,,20,1,550,330,550,1,5001" & vbLf &
        "1,20261215,103000,1002,1,2,1,4901234567894,,10,3,108,86,324,1,0"

    <Fact>
    Public Sub Start_ShowsHeaderKeysAndPaths()
        StartForm()
        UI(Sub()
               Assert.Equal("売上ＣＳＶ取込処理", Frm.CntHP.mcntHP_NAME(0))
               Assert.Equal("H0591MT", Frm.CntHP.mcntHP_NAME(1))
               Assert.Equal("山田 太郎", Frm.CntHP.mcntHP_NAME(9))
               Assert.True(Frm.CntFP.mcntFPintF_FUNC(10))
               Assert.False(Frm.CntFP.mcntFPintF_FUNC(12))
           End Sub)
        Assert.Equal("/tmp/H0591MT/READ_FILE\URIAGE.CSV", Ctl("txtRead_File").Text)
    End Sub

    <Fact>
    Public Sub F10_CountsGoodLines_F12_RegistersSlips()
        StartForm(GOOD)
        Press(10)
        Assert.Equal("3", Ctl("lblOK_Co").Text)
        Assert.Equal("0", Ctl("lblNG_CO").Text)
        UI(Sub() gblnAutoRun = True)
        Press(12)
        Assert.Equal(2L, Query("SELECT count(*) FROM urtzh").Rows(0)(0))
        Assert.Equal(3L, Query("SELECT count(*) FROM urtzm").Rows(0)(0))
        Assert.False(File.Exists("/tmp/H0591MT/READ_FILE/URIAGE.CSV"))
    End Sub

End Class
