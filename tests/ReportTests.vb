''' <summary>F5 ｴﾗｰ表示、F6 ｴﾗｰ印字、F7 ｴﾗｰＰＤＦ（35 行のエラーは２頁）</summary>
Public Class ReportTests

    Private Shared Sub StartWithErrors()
        ' 35 lines of distinct slips 6001 to 6035, each with register 9, so every line is an
        ' error; 35 error rows fill two pages.
        StartForm(String.Join(vbLf, Enumerable.Range(1, 35).Select(Function(i) "1,20261215,101500," & (6000 + i) & ",1,9,1,4901234567894,,10,2,108,86,216,1,0")))
        Press(10)
    End Sub

    ''' <summary>
    ''' Runs pdfinfo and reads the number after the 6-character Pages: label.
    ''' </summary>
    Private Shared Function PdfPages(ByVal strFile As String) As Integer
        Dim p As New ProcessStartInfo("pdfinfo", strFile) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using proc As Process = Process.Start(p)
            Dim strOut As String = proc.StandardOutput.ReadToEnd()
            Return CInt(strOut.Split({vbLf}, StringSplitOptions.None).First(Function(s) s.StartsWith("Pages:")).Substring(6).Trim())
        End Using
    End Function

    <Fact>
    Public Sub F5_ShowsPagesOnScreen()
        StartWithErrors()
        Dim strPage As New List(Of String)
        AnswerDialogs(Nothing, Sub(f)
                                   ' The first label one level down shows the page as n / total;
                                   ' it is read before and after 次頁.
                                   Dim lbl As Label = f.Controls.Cast(Of Control).SelectMany(Function(c) c.Controls.Cast(Of Control)).OfType(Of Label)().First()
                                   strPage.Add(lbl.Text)
                                   Click("次頁")(f)
                                   strPage.Add(lbl.Text)
                                   Click("閉じる")(f)
                               End Sub)
        Press(5)
        Assert.Equal({"1 / 2", "2 / 2"}, strPage)
    End Sub

    <Fact>
    Public Sub F6_PrintsThePagesOnTheDefaultPrinter()
        ' StartForm does not clear PRINT, and Single() below needs exactly one PDF, the one from
        ' this run.
        For Each s In Directory.GetFiles("/tmp/H0591MT/PRINT")
            File.Delete(s)
        Next
        StartWithErrors()
        Press(6)
        UI(Sub() Assert.Equal("印刷を終了しました。", Frm.CntFP.mcntFPstrMsg))
        Dim sw As Stopwatch = Stopwatch.StartNew()
        ' Printed output appears asynchronously, so poll every half second for up to 30 seconds,
        ' then wait a second more so the file is complete before pdfinfo reads it.
        Do While Directory.GetFiles("/tmp/H0591MT/PRINT", "*.pdf").Length = 0 AndAlso sw.ElapsedMilliseconds < 30000
            Threading.Thread.Sleep(500)
        Loop
        Threading.Thread.Sleep(1000)
        Assert.Equal(2, PdfPages(Directory.GetFiles("/tmp/H0591MT/PRINT", "*.pdf").Single()))
    End Sub

    <Fact>
    Public Sub F7_WritesThePdf_CancelWritesNothing()
        StartWithErrors()
        Dim strFile As String = "/tmp/H0591MT/PDF/err.PDF"
        Dim strTitle As New List(Of String)
        AnswerDialogs(strTitle, ChooseFile(strFile))
        Press(7)
        Assert.Equal("売上ＣＳＶ取込処理ＰＤＦ書出し", strTitle(0))
        UI(Sub() Assert.Equal("ＰＤＦを書き出しました。", Frm.CntFP.mcntFPstrMsg))
        Assert.Equal(2, PdfPages(strFile))

        File.Delete(strFile)
        ' Cancelling the save dialog must write nothing, which the deleted file lets the test
        ' check.
        AnswerDialogs(Nothing, Click("Cancel"))
        Press(7)
        UI(Sub() Assert.Equal("処理を取り消しました。", Frm.CntFP.mcntFPstrMsg))
        Assert.False(File.Exists(strFile))
    End Sub

End Class
