Imports System.IO

Partial Public Class mFrmH0591MT
    Inherits System.Windows.Forms.Form

    '************************************************************************************************
    '機能      : 古いバックアップ（正常）ファイルの削除
    '
    '機能説明  : 正常ファイルは日毎のバックアップ（名称_yyyyMMdd.csv）。定義のFlag（0030）を保存日数
    '            とし、それより前の日付のバックアップをフォルダから削除する。
    '************************************************************************************************
    Private Sub SubOK_FIle_Delete()

        ' Entry 202 supplies the backup folder, the file-name prefix, and in intFlag the number of
        ' days to keep.
        Dim strFolder As String = gudt項目Data(202).strDummy
        Dim strName As String = gudt項目Data(202).strName & "_"
        Dim intDays As Integer = gudt項目Data(202).intFlag
        Dim datFile As Date

        If Not Directory.Exists(strFolder) Then
            Exit Sub
        End If

        For Each strFile As String In Directory.GetFiles(strFolder, strName & "*.csv")
            ' The text after the prefix must parse exactly as yyyyMMdd, so files named prefix_
            ' with other text are left alone.
            If Date.TryParseExact(Mid(Path.GetFileNameWithoutExtension(strFile), Len(strName) + 1), "yyyyMMdd", Nothing, Globalization.DateTimeStyles.None, datFile) Then
                ' The comparison is strict. With intDays 7, a file dated 7 days ago is kept and
                ' one dated 8 days ago is deleted. With 0, anything before today is deleted.
                If datFile < Today.AddDays(-intDays) Then
                    File.Delete(strFile)
                    gobjCommDB.psbログ出力("バックアップファイルを削除しました。" & strFile)
                End If
            End If
        Next

    End Sub

End Class
