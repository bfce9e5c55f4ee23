Imports System.Collections.Concurrent
Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program's form on one UI thread, as the program itself does, and gives the tests the
''' database and the files the form works on.
''' </summary>
Public Module TestHelper

    ''' <summary>
    ''' The header line that WriteCSV puts above every input body; the first-line kind check in
    ''' ImportTests meets this line.
    ''' </summary>
    Public Const CSV_HEAD As String = "店舗,日付,時刻,伝票,行,レジ,区分,JAN,予備,部門,数量,単価,原価,金額,担当者,カード"
    ''' <summary>
    ''' The local PostgreSQL database whose sales tables the tests truncate and query.
    ''' </summary>
    Public Const CONNECTION As String = "Host=127.0.0.1;Port=5432;Username=h0591mt;Password=h0591mt;Database=h0591mt"

    ''' <summary>
    ''' Work items for the single UI thread, which runs them in the order added.
    ''' </summary>
    Private ReadOnly mobjQueue As New BlockingCollection(Of Action)
    Friend mexDialog As Exception               'a dialog answer that failed
    ''' <summary>
    ''' Initialised on first use of the module, so the UI thread exists before any UI call.
    ''' </summary>
    Private ReadOnly mobjThread As Thread = fncStartThread()

    Private Function fncStartThread() As Thread
        ' The loop runs for the life of the test process; IsBackground lets the process exit
        ' without ending it.
        Dim t As New Thread(Sub()
                                For Each a In mobjQueue.GetConsumingEnumerable()
                                    a()
                                Next
                            End Sub) With {.IsBackground = True}
        ' Windows Forms dialogs need a single-threaded apartment thread.
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        Return t
    End Function

    ''' <summary>UIスレッドで実行（例外は呼出側へ）</summary>
    Public Sub UI(ByVal a As Action)
        ' Runs a on the UI thread and blocks until it finishes, so it must not be called from that
        ' thread, where done.Wait would block the only consumer. An exception from a, or else one
        ' left by a dialog answer, is rethrown wrapped; Interlocked.Exchange clears the stored one
        ' so it is reported once.
        Dim ex As Exception = Nothing
        Using done As New ManualResetEventSlim
            mobjQueue.Add(Sub()
                              Try
                                  a()
                              Catch e As Exception
                                  ex = e
                              End Try
                              done.Set()
                          End Sub)
            done.Wait()
        End Using
        If ex Is Nothing Then ex = Threading.Interlocked.Exchange(mexDialog, Nothing)
        If ex IsNot Nothing Then Throw New Exception("UI: " & ex.Message, ex)
    End Sub

    ''' <summary>
    ''' The program's default form instance, created on first access, which must happen on the UI
    ''' thread.
    ''' </summary>
    Public ReadOnly Property Frm As mFrmH0591MT
        Get
            Return H0591MT.My.MyProject.Forms.mFrmH0591MT
        End Get
    End Property

    ''' <summary>
    ''' 前の画面を閉じ、共通変数を初期状態に戻し、売上テーブルを空にして画面を開く（Load と Shown）。
    ''' blnClean False: the settings, the definition and the folders stay as the last run left them.
    ''' The program reads its INI folder beside the running exe, which here is the test host.
    ''' </summary>
    Public Sub StartForm(Optional ByVal strCSV As String = Nothing, Optional ByVal blnClean As Boolean = True)
        UI(Sub()
               ' The backing field is checked first, since reading Frm would create a new form.
               If H0591MT.My.MyProject.Forms.m_mFrmH0591MT IsNot Nothing AndAlso Frm.Visible Then Frm.Close()
               ' Replaces each public static reference-type field that has a parameterless
               ' constructor with a new instance; value types, strings and arrays have no such
               ' constructor and are not touched here, so gblnAutoRun is reset by hand.
               For Each f As FieldInfo In GetType(mdlH0591MT).GetFields(BindingFlags.Public Or BindingFlags.Static)
                   If Not f.IsLiteral AndAlso Not f.FieldType.IsValueType AndAlso f.FieldType.GetConstructor(Type.EmptyTypes) IsNot Nothing Then
                       f.SetValue(Nothing, Activator.CreateInstance(f.FieldType))
                   End If
               Next
               gblnAutoRun = False
               ' The program reads INI beside the running exe; clean runs copy the test's INI
               ' files over it, undoing settings a previous test wrote.
               Dim strIni As String = Path.Combine(Application.StartupPath, "INI")
               Directory.CreateDirectory(strIni)
               For Each s In If(blnClean, Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "INI")), {})
                   File.Copy(s, Path.Combine(strIni, Path.GetFileName(s)), True)
               Next
               ' Only these folders are emptied; PRINT and LOG are left as they are.
               For Each d In If(blnClean, {"READ_FILE", "READ_OK_FILE", "READ_NG_FILE", "CSV", "PDF"}, {})
                   For Each s In Directory.GetFiles("/tmp/H0591MT/" & d)
                       File.Delete(s)
                   Next
               Next
               ' Empties the three sales tables so counts start at zero.
               Exec("TRUNCATE urtzh, urtzm, urtzt")
               If strCSV IsNot Nothing Then WriteCSV(strCSV)
               ' Show plus DoEvents lets Load and Shown run before UI returns.
               Frm.Show()
               Application.DoEvents()
           End Sub)
    End Sub

    ''' <summary>取込ファイル（ヘダー行付き）を書く</summary>
    Public Sub WriteCSV(ByVal strBody As String)
        ' Trim drops surrounding newlines, so the file is always the header, the body and one
        ' trailing LF.
        File.WriteAllText("/tmp/H0591MT/READ_FILE/URIAGE.CSV", CSV_HEAD & vbLf & strBody.Trim() & vbLf)
    End Sub

    ''' <summary>Ｆキーパネルのキーを押す（13～24 は Shift の２ページ目）</summary>
    Public Sub Press(ByVal intKey As Integer)
        ' Keys 13 to 24 switch to page 2 and press 1 to 12 there; for example, 17 becomes key 5 on
        ' page 2.
        UI(Sub()
               Frm.CntFP.cntsubFP_Disp(If(intKey > 12, 2, 1))
               Frm.CntFP.cntFkey_Down_Chk(If(intKey > 12, intKey - 12, intKey))
               Application.DoEvents()
           End Sub)
    End Sub

    Public Function Ctl(ByVal strName As String) As Control
        Dim c As Control = Nothing
        ' Searches all nested controls; First throws if no control has the name.
        UI(Sub() c = Frm.Controls.Find(strName, True).First())
        Return c
    End Function

    Public Function Query(ByVal strSQL As String) As DataTable
        Dim dt As New DataTable
        ' The adapter opens and closes the connection itself; Query and Exec run on the test
        ' thread, not the UI thread.
        Using cnn As New Npgsql.NpgsqlConnection(CONNECTION), da As New Npgsql.NpgsqlDataAdapter(strSQL, cnn)
            da.Fill(dt)
        End Using
        Return dt
    End Function

    Public Sub Exec(ByVal strSQL As String)
        Using cnn As New Npgsql.NpgsqlConnection(CONNECTION), cmd As New Npgsql.NpgsqlCommand(strSQL, cnn)
            cnn.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

End Module

''' <summary>
''' Answers the modal dialogs that the next key opens, one answer each, from a timer of the UI
''' thread (the timer runs inside the dialog's own message loop).
''' </summary>
Public Module DialogHelper

    ''' <summary>
    ''' 開いた順に answers を１つずつ実行する（画面のタイトルを strTitles に残す）。
    ''' Returns the timer, to be stopped where the key may open no dialog.
    ''' </summary>
    Public Function AnswerDialogs(ByVal strTitles As List(Of String), ByVal ParamArray answers() As Action(Of Form)) As System.Windows.Forms.Timer
        ' 150 ms between looks for a new dialog; it ticks on the UI thread, also while a modal
        ' dialog's loop runs.
        Dim t As New System.Windows.Forms.Timer With {.Interval = 150}
        UI(Sub()
               Dim q As New Queue(Of Action(Of Form))(answers)
               Dim done As New HashSet(Of Form)
               AddHandler t.Tick, Sub()
                                      ' The latest visible form that is neither the main form nor
                                      ' already answered; done keeps a dialog whose answer is
                                      ' still pending from being answered twice.
                                      Dim f As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x IsNot Frm AndAlso x.Visible AndAlso Not done.Contains(x))
                                      If f Is Nothing Then Exit Sub
                                      done.Add(f)
                                      strTitles?.Add(f.Text)
                                      ' Answers are used in the order the dialogs are found; the
                                      ' timer stops after the last one, so any further dialog
                                      ' stays open.
                                      Dim a As Action(Of Form) = q.Dequeue()
                                      If q.Count = 0 Then t.Stop()
                                      ' Run from the message queue, so that a dialog the answer opens is answered too.
                                      f.BeginInvoke(New MethodInvoker(Sub()
                                                                          Try
                                                                              a(f)
                                                                          Catch ex As Exception
                                                                              ' Kept for UI to rethrow; closing the dialog ends
                                                                              ' its modal loop so the key press returns.
                                                                              mexDialog = ex
                                                                              f.Close()
                                                                          End Try
                                                                      End Sub))
                                  End Sub
               t.Start()
           End Sub)
        Return t
    End Function

    ''' <summary>ファイルダイアログでファイル名を入れて開く／保存する</summary>
    Public Function ChooseFile(ByVal strFile As String, Optional ByVal strFolders As List(Of String) = Nothing) As Action(Of Form)
        Return Sub(f)
                   strFolders?.Add(DialogFolder(f))
                   ' The editable combo box is the file name field; AcceptButton then opens or
                   ' saves.
                   f.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = strFile
                   CType(f.AcceptButton, Button).PerformClick()
               End Sub
    End Function

    ''' <summary>文字のボタンを押す（Cancel、No など。パネルの中のボタンも）</summary>
    Public Function Click(ByVal strButton As String) As Action(Of Form)
        ' Looks at top-level controls and their direct children, matching text without the &
        ' mnemonic mark; First throws if none matches.
        Return Sub(f) f.Controls.Cast(Of Control).SelectMany(Function(c) c.Controls.Cast(Of Control).Prepend(c)).OfType(Of Button)().
                   First(Function(b) b.Text.Replace("&", "") = strButton).PerformClick()
    End Function

    ''' <summary>メッセージボックスの文言（Mono の MessageBox は文言を自分で描く）</summary>
    Public Function MessageText(ByVal f As Form) As String
        ' Reads the private field msgbox_text of Mono's message box form by reflection.
        Return CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f))
    End Function

    ''' <summary>ファイルダイアログの「場所」</summary>
    Public Function DialogFolder(ByVal f As Form) As String
        ' Mono's file dialog shows its folder in a combo box of type DirComboBox.
        Return f.Controls.OfType(Of ComboBox)().First(Function(c) c.GetType().Name = "DirComboBox").Text
    End Function

End Module
