''' <summary>
''' 設定（Shift+F5）：実行(F12)の対象店舗の選択。現在の選択を表示し、店舗選択を開く。
''' </summary>
Public Class FrmH0591MT_設定
    Inherits System.Windows.Forms.Form

    Friend WithEvents lbl名称 As New Label With {.Name = "lbl名称", .Dock = DockStyle.Top, .Height = 28}
    Friend WithEvents lst店舗 As New ListBox With {.Name = "lst店舗", .Dock = DockStyle.Fill}
    Friend WithEvents btn店舗選択 As New Button With {.Name = "btn店舗選択", .Text = "店舗選択", .Dock = DockStyle.Bottom}
    Friend WithEvents btn閉じる As New Button With {.Name = "btn閉じる", .Text = "閉じる", .Dock = DockStyle.Bottom}

    Public Sub New()
        Text = "設定"
        Size = New Size(360, 360)
        StartPosition = FormStartPosition.CenterParent
        ' Controls added later dock first, so the list fills the space left by the label and
        ' buttons, and btn閉じる sits at the very bottom.
        Controls.Add(lst店舗)
        Controls.Add(lbl名称)
        Controls.Add(btn店舗選択)
        Controls.Add(btn閉じる)
        CancelButton = btn閉じる
    End Sub

    Private Sub FrmH0591MT_設定_Load(sender As Object, e As EventArgs) Handles Me.Load
        sub表示()
    End Sub

    ''' <summary>現在の対象店舗（選択の名称と選んだ店舗）を表示</summary>
    Friend Sub sub表示()
        lbl名称.Text = gFrm店舗選択.mstr名称
        lst店舗.Items.Clear()
        ' Only stores flagged blnTSEL within the first mintTenpo_Max entries are listed. Each code
        ' is padded to five digits, so 123 shows as "00123".
        For intI As Integer = 0 To gFrm店舗選択.mintTenpo_Max - 1
            If gFrm店舗選択.mudtTENPO_SET(intI).blnTSEL Then
                lst店舗.Items.Add(Format(gFrm店舗選択.mudtTENPO_SET(intI).intCd, "00000"))
            End If
        Next
    End Sub

    Private Sub btn店舗選択_Click(sender As Object, e As EventArgs) Handles btn店舗選択.Click
        ' The shared selection form is reused, so its choices carry over. The list is redrawn
        ' after the dialog closes.
        gFrm店舗選択.ShowDialog(Me)
        sub表示()
    End Sub

    Private Sub btn閉じる_Click(sender As Object, e As EventArgs) Handles btn閉じる.Click
        Close()
    End Sub

End Class
