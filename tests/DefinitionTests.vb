''' <summary>F9 定義確認、Shift+F9 定義変更</summary>
Public Class DefinitionTests

    ''' <summary>
    ''' Returns the form's only direct-child DataGridView. Single throws when there is none or more
    ''' than one, so a second grid placed directly on the definition form would fail every test
    ''' here.
    ''' </summary>
    Private Shared Function Grid(ByVal f As Form) As DataGridView
        Return f.Controls.OfType(Of DataGridView)().Single()
    End Function

    ''' <summary>
    ''' Finds the row whose first cell equals the field name exactly. Single also throws on a
    ''' duplicated name, so each entry must appear once.
    ''' </summary>
    Private Shared Function Row(ByVal f As Form, ByVal strField As String) As DataGridViewRow
        Return Grid(f).Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells(0).Value) = strField)
    End Function

    <Fact>
    Public Sub F9_ListsEveryEntryReadOnly()
        StartForm()
        Dim obj As New List(Of Object)
        ' The handler is set before the key press so it can act on the form the key opens. obj is
        ' filled only from inside it, so an empty obj at the assert means no form came up.
        AnswerDialogs(Nothing, Sub(f)
                                   obj.AddRange({Grid(f).ReadOnly, Grid(f).Rows.Count, Row(f, "Xml数量").Cells(4).Value, Row(f, "Xml読込ファイル").Cells(2).Value})
                                   Click("閉じる")(f)
                               End Sub)
        Press(9)
        ' The fifth cell of Xml数量 holds "011", which the next test reads back as column 11.
        Assert.Equal(New Object() {True, 72, "011", "URIAGE.CSV"}, obj)
    End Sub

    <Fact>
    Public Sub ShiftF9_SavedChangeIsUsedByF10AndReadAtNextStart_CancelChangesNothing()
        StartForm()
        AnswerDialogs(Nothing, Sub(f)
                                   Row(f, "Xml数量").Cells(4).Value = "012"
                                   Click("取消")(f)
                               End Sub)
        ' Key 21 is Shift+F9, because the second key page numbers its keys 12 + n.
        Press(21)
        UI(Sub() Assert.Equal(11, gudt項目Data(23).intColam))
        AnswerDialogs(Nothing, Sub(f)
                                   Row(f, "Xml数量").Cells(4).Value = "009"
                                   Row(f, "Xml読込ファイル").Cells(2).Value = "URIAGE2.CSV"
                                   Click("保存")(f)
                               End Sub)
        ' After 保存, the read-file box shows the new name at once, without a restart.
        Press(21)
        Assert.Equal("/tmp/H0591MT/READ_FILE\URIAGE2.CSV", Ctl("txtRead_File").Text)
        ' With column 9 the quantity is taken from the ninth field, 2. The cancelled value, column
        ' 11, would have read 5.
        File.WriteAllText("/tmp/H0591MT/READ_FILE/URIAGE2.CSV", CSV_HEAD & vbLf & "1,20261215,101500,1001,1,1,1,4901234567894,2,10,5,108,86,216,1,0" & vbLf)
        Press(10)
        UI(Sub() Assert.Equal({0, 2D}, {gudtURTZ(1).mintERR, gudtURTZ(1).mdecKOSU}))

        ' Restarting without clearing means both saved values must be read back at start.
        StartForm(blnClean:=False)
        Assert.Equal("/tmp/H0591MT/READ_FILE\URIAGE2.CSV", Ctl("txtRead_File").Text)
        UI(Sub() Assert.Equal(9, gudt項目Data(23).intColam))
    End Sub

End Class
