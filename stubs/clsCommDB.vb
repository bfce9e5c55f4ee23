'Replacement for the maker's common library clsCommDB: common settings file, database connection,
'database clock, message table, log file and the CSV/PDF file dialogs and writer.
Imports System.IO
Imports System.Xml.Serialization

Namespace clsCommDB

    ''' <summary>共通設定ファイル（INI\共通設定.xml）の内容</summary>
    Public Structure udt初期設定
        Public Xml会社 As String
        Public Xml店舗 As String
        Public Xml名称 As String
        Public Xml端末 As String
        Public Xml端末名称 As String
        Public Xml担当者 As String
        Public Xml複数起動 As String
        Public Xmlオラクル As String            'ＤＢ接続文字列
        Public XmlCSV_READ_PATH As String
        Public XmlCSV_READ_PATHLast As String
        Public XmlCSV_READ_Last As String
        Public XmlCSV_WRITE_PATH As String
        Public XmlCSV_WRITE_PATHLast As String
        Public XmlCSV_WRITE_Last As String
        Public XmlEXCEL_PATH As String
        Public XmlPDF_PATH As String
        Public XmlLOG_PATH As String
        Public XmlLOG As String                 'ログファイル名
        Public Xml端末Level As String
        Public Xml担当Level As String
        Public XmlメンテMode As String
        Public Xml実行チェック As String
        Public XmlSuperPassWord As String
        Public XmlPrintNo As String
        Public Xml検索 As String
        Public Xml処理店舗 As String
        Public Xmlプリンター As String
        Public Xml週開始曜日 As String
        Public Xml下代表示 As String
        Public XmlTotalPage As String
    End Structure

    Public Class mclsCommDB

        Public Const mstrINI_File As String = "共通設定.xml"

        Public mstrPATH As String                   'アプリケーション・パス
        Public Xml初期設定 As udt初期設定
        Public mcnnMate As NpgsqlConnection
        Public gintSYS_TYPE As Integer              '1:システムフォルダの定義を優先
        Public mstrSYSTEM_DIR As String = ""
        Public mintSYSDATE As Integer               'yyyyMMdd
        Public mintSYSDATE_Time As Integer          'HHmmss
        Public mstrMsg_1 As String

        Public mstrCSV_Read_Title As String
        Public mstrCSV_Read_Path As String
        Public mstrCSV_Read_File_Name As String
        Public mstrCSV_Raed_Name As String
        Public mintCSV_Read_Status As Integer       '0:選択 1:取消

        Public mstrCSV_Write_Title As String
        Public mstrCSV_Write_Path As String
        Public mstrCSV_Write_Name As String
        Public mstrCSV_Write_Filter As String
        Public mstrCSV_Write_Filter_Chk As String
        Public mstrCSV_Write_File_Name As String
        Public mintCSV_Write_Status As Integer      '0:選択 1:取消 2:上書きしない 3:失敗

        Private ReadOnly mobjSerializer As New XmlSerializer(GetType(udt初期設定))

        Private Function fncIniFile() As String
            Return Path.Combine(mstrPATH, "INI", mstrINI_File)
        End Function

        ''' <summary>共通開始：共通設定を読む。読めなければ False。</summary>
        Public Function pfc共通開始() As Boolean
            Try
                Using sr As New StreamReader(fncIniFile())
                    Xml初期設定 = CType(mobjSerializer.Deserialize(sr), udt初期設定)
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>共通終了：共通設定を書き戻す。</summary>
        Public Sub psb共通終了()
            Try
                Using sw As New StreamWriter(fncIniFile(), False)
                    mobjSerializer.Serialize(sw, Xml初期設定)
                End Using
            Catch ex As Exception
                psbログ出力ERR_LOG("", "共通設定を保存できませんでした。", ex)
            End Try
        End Sub

        Public Function pfcDBOpen() As Boolean
            Try
                mcnnMate = New NpgsqlConnection(Xml初期設定.Xmlオラクル)
                mcnnMate.Open()
                Return True
            Catch ex As Exception
                psbログ出力ERR_LOG("", "データベースに接続できませんでした。", ex)
                Return False
            End Try
        End Function

        ''' <summary>ＤＢの時計から日付・時刻を得る</summary>
        Public Sub pfcGetSysdate()
            Dim r As DataRow = fncRow(mcnnMate, "SELECT to_char(now(), 'YYYYMMDD') AS d, to_char(now(), 'HH24MISS') AS t")
            mintSYSDATE = CInt(r("d"))
            mintSYSDATE_Time = CInt(r("t"))
        End Sub

        ''' <summary>メッセージ表から intFrom～intTo の文言を mstrMsg_1 に得る</summary>
        Public Function FncGET_MSG(ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
            Try
                Dim dt As DataTable = fncQuery(mcnnMate, "SELECT msg FROM msg WHERE no BETWEEN @p0 AND @p1 ORDER BY no", intFrom, intTo)
                If dt.Rows.Count = 0 Then Return False
                mstrMsg_1 = String.Join(" ", (From r As DataRow In dt.Rows Select CStr(r("msg"))).ToArray())
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Sub psbログ出力(ByVal strMsg As String)
            subLog(strMsg)
        End Sub

        Public Sub psbログ出力ERR_LOG(ByVal strPGMID As String, ByVal strMsg As String, ByVal ex As Exception)
            subLog("ERR " & strPGMID & " " & strMsg & If(ex Is Nothing, "", " " & ex.Message))
        End Sub

        Private Sub subLog(ByVal strMsg As String)
            Try
                Dim strDir As String = Xml初期設定.XmlLOG_PATH
                If String.IsNullOrEmpty(strDir) Then Exit Sub
                Directory.CreateDirectory(strDir)
                File.AppendAllText(Path.Combine(strDir, Xml初期設定.XmlLOG), _
                                   Format(Now, "yyyy/MM/dd HH:mm:ss") & " " & strMsg & vbLf)
            Catch
            End Try
        End Sub

        ''' <summary>読込ファイル選択ダイアログ</summary>
        Public Sub pfcCSV_READ_Main()
            Using dlg As New OpenFileDialog
                dlg.Title = mstrCSV_Read_Title
                dlg.InitialDirectory = mstrCSV_Read_Path
                dlg.Filter = "CSVファイル(" & mstrCSV_Raed_Name & ")|" & mstrCSV_Raed_Name & "|すべてのファイル(*.*)|*.*"
                dlg.CheckFileExists = True
                If dlg.ShowDialog() = DialogResult.OK Then
                    mstrCSV_Read_File_Name = dlg.FileName
                    mintCSV_Read_Status = 0
                Else
                    mintCSV_Read_Status = 1
                End If
            End Using
        End Sub

        ''' <summary>書出ファイル選択ダイアログ</summary>
        Public Sub pfcCSV_Write_Main()
            Try
                Using dlg As New SaveFileDialog
                    dlg.Title = mstrCSV_Write_Title
                    dlg.InitialDirectory = mstrCSV_Write_Path
                    dlg.FileName = mstrCSV_Write_Name
                    dlg.Filter = mstrCSV_Write_Filter
                    dlg.OverwritePrompt = False
                    If dlg.ShowDialog() <> DialogResult.OK Then
                        mintCSV_Write_Status = 1
                        Exit Sub
                    End If
                    subCSV_Write_Set(dlg.FileName)
                End Using
            Catch ex As Exception
                psbログ出力ERR_LOG("", "書出ファイルを選択できませんでした。", ex)
                mintCSV_Write_Status = 3
            End Try
        End Sub

        ''' <summary>選ばれたファイルを書出先にする（既存ファイルは上書き確認）</summary>
        Private Sub subCSV_Write_Set(ByVal strFile As String)
            If Not strFile.EndsWith(mstrCSV_Write_Filter_Chk, StringComparison.OrdinalIgnoreCase) Then
                strFile = strFile & mstrCSV_Write_Filter_Chk
            End If
            If File.Exists(strFile) AndAlso _
               MsgBox(strFile & " は既にあります。上書きしますか？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, mstrCSV_Write_Title) <> MsgBoxResult.Yes Then
                mintCSV_Write_Status = 2
                Exit Sub
            End If
            mstrCSV_Write_File_Name = strFile
            mstrCSV_Write_Path = Path.GetDirectoryName(strFile)
            mintCSV_Write_Status = 0
        End Sub

        ''' <summary>mstrCSV_Write_File_Name に１行書く（blnAppend False で新規）</summary>
        Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strData As String) As Boolean
            Try
                Using sw As New StreamWriter(mstrCSV_Write_File_Name, blnAppend, System.Text.Encoding.Default)
                    sw.WriteLine(strData.TrimEnd(ChrW(13), ChrW(10)))
                End Using
                Return True
            Catch ex As Exception
                psbログ出力ERR_LOG(strPGMID, "ファイルに書き込めませんでした。" & mstrCSV_Write_File_Name, ex)
                Return False
            End Try
        End Function

    End Class

End Namespace
