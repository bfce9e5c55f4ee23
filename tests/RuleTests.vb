''' <summary>読込のチェック・伝票のまとめ・金額と税の算出・集計行</summary>
Public Class RuleTests

    Private Shared Function Errs() As String()
        Dim str() As String = Nothing
        ' Each data line's error code and text as code:text, read on the UI thread; index 0 of
        ' gudtURTZ is skipped because data lines start at 1.
        UI(Sub() str = gudtURTZ.Skip(1).Select(Function(u) u.mintERR & ":" & u.mstrErr).ToArray())
        Return str
    End Function

    <Fact>
    Public Sub F10_FieldAndMasterChecks()
        ' Each of the first eleven lines breaks one rule and is matched in order with strExpect:
        ' store 9, month 13, two rejected JAN codes, 区分 4, a total of 200 where 2 × 108 = 216,
        ' quantity abc, operator 0, a six-digit store, an empty store, and a line of only five
        ' fields. The twelfth, with an 8-digit JAN and 2 × 54 = 108, passes.
        StartForm(
            "9,20261215,101500,2001,1,1,1,4901234567894,,10,2,108,86,216,1,0" & vbLf &
            "1,20261332,101500,2002,1,1,1,4901234567894,,10,2,108,86,216,1,0" & vbLf &
            "1,20261215,101500,2003,1,1,1,4901234567890,,10,2,108,86,216,1,0" & vbLf &
            "1,20261215,101500,2004,1,1,1,4901234567825,,10,2,108,86,216,1,0" & vbLf &
            "1,20261215,101500,2005,1,1,4,4901234567894,,10,2,108,86,216,1,0" & vbLf &
            "1,20261215,101500,2006,1,1,1,4901234567894,,10,2,108,86,200,1,0" & vbLf &
            "1,20261215,101500,2007,1,1,1,4901234567894,,10,abc,108,86,216,1,0" & vbLf &
            "1,20261215,101500,2008,1,1,1,4901234567894,,10,2,108,86,216,0,0" & vbLf &
            "123456,20261215,101500,2009,1,1,1,4901234567894,,10,2,108,86,216,1,0" & vbLf &
            ",20261215,101500,2010,1,1,1,4901234567894,,10,2,108,86,216,1,0" & vbLf &
            "1,20261215,101500,2011,1" & vbLf &
            "1,20261215,101500,2012,1,1,1,49012347,,10,2,54,21,108,1,0")
        Press(10)
        Dim str() As String = Errs()
        Dim strExpect() As String = {"店舗(9)", "処理日付(DATE)", "商品(4901234567890)", "商品(4901234567825)", "区分(C)",
                                     "売上売価合計税込(C)", "数量(N)", "担当者(Z)", "店舗(B)", "店舗(Nu)", "全体長(5)"}
        For i As Integer = 0 To strExpect.Length - 1
            ' Error code 9 marks a failed line, and the text must name the rule it broke.
            Assert.StartsWith("9:", str(i))
            Assert.Contains(strExpect(i), str(i))
        Next
        Assert.Equal("0:", str(11))
        ' One passing line and eleven failing ones.
        Assert.Equal({"1", "11"}, {Ctl("lblOK_Co").Text, Ctl("lblNG_CO").Text})

        ' ミックス按分（17 列目）は区分 3 の行だけ
        Press(3)
        WriteCSV("1,20261215,101500,2013,1,1,3,4901234567894,,10,2,108,86,216,1,0,50" & vbLf &
                 "1,20261215,101500,2014,1,1,1,4901234567894,,10,2,108,86,216,1,0,50")
        UI(Sub()
               ' Defines item 40 as column 17 and widens the line to 17 columns, so the extra
               ' value is read and checked.
               gudt項目Data(40).intFlag = 1
               gudt項目Data(40).intColam = 17
               gintMaxColumn = 17
           End Sub)
        Press(10)
        str = Errs()
        ' The 区分 3 line accepts the column 17 value; the 区分 1 line rejects it.
        Assert.Equal("0:", str(0))
        Assert.Contains("ミックス按分(C)", str(1))
    End Sub

    <Fact>
    Public Sub F10_SlipWithBadLineAndDuplicateSlip()
        StartForm(
            "1,20261215,101500,3003,1,1,1,4901234567894,,10,2,108,86,216,1,0" & vbLf &
            "1,20261215,101500,3001,1,1,1,4901234567894,,10,2,108,86,216,1,0" & vbLf &
            "1,20261215,101500,3001,2,1,1,4901234567801,,20,1,550,330,550,1,0" & vbLf &
            "1,20261215,101500,3002,1,1,1,4901234567894,,10,2,108,86,216,1,0" & vbLf &
            "1,20261215,101500,3002,2,1,1,4901234567890,,20,1,550,330,550,1,0" & vbLf &
            "1,20261215,101500,3004,1,1,1,4901234567894,,10,2,108,86,216,1,0" & vbLf &
            "1,20261215,101500,3003,1,1,1,4901234567894,,10,2,108,86,216,1,0")
        ' 中止して同じファイルをもう一度読んでも同じ結果
        For intRead As Integer = 1 To 2
            ' The second pass after F3 must give the same marks, so nothing from the first read
            ' may carry over.
            If intRead = 2 Then Press(3)
            Press(10)
            Dim str() As String = Errs()
            Assert.Equal({"9:,(伝票重複)", "0:", "0:", "9:,(伝票内エラー)"}, str.Take(4))
            Assert.StartsWith("9:,", str(4))
            Assert.Equal({"0:", "9:,(伝票重複)"}, str.Skip(5))
        Next
    End Sub

    <Fact>
    Public Sub F10_PricesAndTaxFromTaxIncludedTotal_RateByDate()
        StartForm(
            "1,20261215,101500,4001,1,1,1,4901234567894,,10,2,108,86,216,1,0" & vbLf &
            "1,20190930,101500,4002,1,1,1,4901234567801,,20,1,540,330,540,1,0" & vbLf &
            "1,20191001,101500,4003,1,1,1,4901234567801,,20,1,550,330,550,1,0")
        Press(10)
        UI(Sub()
               With gudtURTZ(1)
                   ' 216 at 8% gives 200 before tax, 100 each for quantity 2, and 216 / 2 = 108
                   ' each with tax; cost 86 / 1.08 = 79.629 is kept as 79.62, 79.62 × 2 = 159.24,
                   ' and 86 × 2 = 172.
                   Assert.Equal({8D, 200D, 100D, 216D, 108D, 200D, 79.62D, 159.24D, 172D},
                                {.mdecTAXRATE, .mdecURKEI, .mdecURKIN, .mdecUKEIS, .mdecUKINS, .mdecUKEI, .mdecDKIN, .mdecDKEI, .mdecDKEIS})
               End With
               ' The rate follows the date: 540 on 20190930 is taxed at 8% and 550 on 20191001 at
               ' 10%, and both give 500 before tax.
               Assert.Equal({8D, 500D}, {gudtURTZ(2).mdecTAXRATE, gudtURTZ(2).mdecURKEI})
               Assert.Equal({10D, 500D}, {gudtURTZ(3).mdecTAXRATE, gudtURTZ(3).mdecURKEI})
           End Sub)
    End Sub

    <Fact>
    Public Sub F12_SummaryRows_PaymentsAndTaxes()
        StartForm(
            "1,20261215,101500,5001,1,1,1,4901234567894,,10,2,108,86,216,1,0,0,0" & vbLf &
            "1,20261215,101500,5001,2,1,1,4901234567801,,20,1,550,330,550,1,0,500,266" & vbLf &
            "1,20261215,103000,5002,1,1,1,4901234567801,,20,1,550,330,550,1,0,0,0")
        ' 計1・計2 を 17・18 列目から読む定義
        UI(Sub()
               ' Items 101 and 102 read columns 17 and 18 as 計1 and 計2.
               gudt項目Data(101).intFlag = 1
               gudt項目Data(102).intFlag = 1
               gintMaxColumn = 18
               gblnAutoRun = True
           End Sub)
        Press(10)
        Press(12)
        Dim dt As DataTable = Query("SELECT denp, gyo, dkubn, data1, data2, data3, data4, data6, data8, data11 FROM urtzt ORDER BY denp, gyo")
        Dim str() As String = dt.Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray.Select(Function(o) CDec(o).ToString("0.##")))).ToArray()
        Assert.Equal({"5001 1 0 1 3 766 0 0 766 66",
                      "5001 2 1 500 0 0 0 0 0 0",
                      "5001 3 2 266 0 0 0 0 0 0",
                      "5001 4 101 8 2 0 216 16 0 0",
                      "5001 5 101 10 1 0 550 50 0 0",
                      "5002 1 0 1 1 550 0 0 550 50",
                      "5002 2 1 550 0 0 0 0 0 0",
                      "5002 3 101 10 1 0 550 50 0 0"}, str)
        ' The operator comes from column 15 of the CSV, which is 1.
        Assert.Equal(1L, Query("SELECT tanto FROM urtzh WHERE denp = 5001").Rows(0)(0))
    End Sub

End Class
