''' <summary>Shift+F5 設定（対象店舗）、Shift+F1 担当者（パスワード）</summary>
Public Class SettingTests

    ''' <summary>
    ''' Selects the single list row whose text equals strCD and presses 選択.
    ''' </summary>
    Private Shared Function Pick(ByVal strCD As String) As Action(Of Form)
        Return Sub(f)
                   Dim lvw As ListView = f.Controls.OfType(Of ListView)().Single()
                   lvw.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = strCD).Selected = True
                   Click("選択")(f)
               End Sub
    End Function

    ''' <summary>
    ''' Types into the dialog's only text box and presses OK.
    ''' </summary>
    Private Shared Function PassWord(ByVal strPass As String) As Action(Of Form)
        Return Sub(f)
                   f.Controls.OfType(Of TextBox)().Single().Text = strPass
                   Click("OK")(f)
               End Sub
    End Function

    ''' <summary>
    ''' The operator code and name as the header shows them; the code is unpadded or padded as the
    ''' program set it.
    ''' </summary>
    Private Shared Function HeaderOperator() As String
        Dim str As String = Nothing
        UI(Sub() str = Frm.CntHP.mcntHP_NAME(8) & " " & Frm.CntHP.mcntHP_NAME(9))
        Return str
    End Function

    <Fact>
    Public Sub ShiftF5_TargetStoresNeededByF12WhenItem2FlagIs0()
        StartForm(ImportTests.GOOD)
        ' With item 2's flag at 0, target stores must be set; none are set yet, so F12 shows a
        ' message and registers nothing.
        UI(Sub() gudt項目Data(2).intFlag = 0)
        Press(10)
        Dim strTitle As New List(Of String)
        Dim strMsg As New List(Of String)
        AnswerDialogs(Nothing, Sub(f)
                                   strMsg.Add(MessageText(f))
                                   Click("OK")(f)
                               End Sub)
        Press(12)
        Assert.Equal(0L, Query("SELECT count(*) FROM urtzh").Rows(0)(0))

        Press(3)
        Dim strShown As New List(Of String)
        ' The second answer handles the store picker opened from inside the settings dialog;
        ' AnswerDialogs can answer it because the first answer runs from the message queue.
        AnswerDialogs(strTitle,
                      Sub(f)
                          strShown.Add(f.Controls("lbl名称").Text)
                          CType(f.Controls("btn店舗選択"), Button).PerformClick()
                          strShown.Add(f.Controls("lbl名称").Text & " " & String.Join(" ", CType(f.Controls("lst店舗"), ListBox).Items.Cast(Of String)))
                          Click("閉じる")(f)
                      End Sub,
                      Sub(f)
                          Dim clb As CheckedListBox = f.Controls.OfType(Of CheckedListBox)().Single()
                          strShown.Add(String.Join(" ", clb.Items.Cast(Of String)))
                          ' Checks the first store, 00001, which then shows as 対象店舗指定 00001 in the
                          ' settings dialog.
                          clb.SetItemChecked(0, True)
                          Click("設定")(f)
                      End Sub)
        ' 17 is Shift+F5.
        Press(17)
        UI(Sub() gblnAutoRun = True)
        Press(10)
        Press(12)
        Assert.Equal({"対象店舗が設定されていません。"}, strMsg)
        Assert.Equal({"設定", "店舗選択"}, strTitle)
        Assert.Equal({"対象店舗自由", "00001 本店 00002 駅前店 00003 郊外店", "対象店舗指定 00001"}, strShown)
        Assert.Equal(2L, Query("SELECT count(*) FROM urtzh").Rows(0)(0))
    End Sub

    <Fact>
    Public Sub ShiftF1_PickOperator_PasswordRightAndWrong_F12CarriesTheHeaderOperator()
        StartForm(ImportTests.GOOD)
        AnswerDialogs(Nothing, Sub(f) f.Close())
        ' Closing the picker keeps the operator from the settings, shown unpadded as 1; choosing
        ' one pads the code, as in 00002.
        Press(13)
        Assert.Equal("1 山田 太郎", HeaderOperator())

        AnswerDialogs(Nothing, Pick("2"), PassWord("1234"))
        Press(13)
        Assert.Equal("00002 佐藤 花子", HeaderOperator())

        Dim strMsg As String = Nothing
        ' Wrong password: the message is acknowledged, the picker opens again, and operator 3 is
        ' picked with no password answer queued.
        AnswerDialogs(Nothing, Pick("2"), PassWord("9999"), Sub(f)
                                                              strMsg = MessageText(f)
                                                              Click("OK")(f)
                                                          End Sub, Pick("3"))
        Press(13)
        Assert.Equal("パスワードが違います。担当者入力できません", strMsg)
        Assert.Equal("00003 鈴木 一郎", HeaderOperator())

        ' 担当者を CSV から読まない定義では、登録する伝票は画面の担当者
        UI(Sub()
               ' With item 13's flag at 0 the operator is not read from the CSV, so every
               ' registered slip carries the header operator 3.
               gudt項目Data(13).intFlag = 0
               gblnAutoRun = True
           End Sub)
        Press(10)
        Press(12)
        Assert.Equal({3L}, Query("SELECT DISTINCT tanto FROM urtzh").Rows.Cast(Of DataRow).Select(Function(r) r(0)))
    End Sub

    <Fact>
    Public Sub Start_UnknownOperatorInSettings_OpensThePicker()
        StartForm()
        UI(Sub() Frm.Close())
        Dim strIni As String = Path.Combine(Application.StartupPath, "INI", "共通設定.xml")
        ' An operator code that the picker's list lacks (00099) makes startup open the picker.
        File.WriteAllText(strIni, File.ReadAllText(strIni).Replace("<Xml担当者>00001<", "<Xml担当者>00099<"))
        Dim strTitle As New List(Of String)
        AnswerDialogs(strTitle, Pick("3"))
        StartForm(blnClean:=False)
        Assert.Equal({"担当者選択"}, strTitle)
        Assert.Equal("3 鈴木 一郎", HeaderOperator())
    End Sub

End Class
