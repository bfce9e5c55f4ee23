'Replacements for the maker's shared dialogs: the master picker, the password entry and the
'store selection.

Namespace frmMASTER_GET
    ''' <summary>マスタ選択（14:担当者）</summary>
    Public Class mfrmMASTER_GET
        Inherits Form

        Public mobjCmn As clsCommDB.mclsCommDB
        Public mcnnMate As NpgsqlConnection
        Public mblnInCond1_Flag As Boolean
        Public mstrInCond1_Name As String
        Public mlngInCond1_From As Long
        Public mlngInCond1_To As Long
        Public mblnInCond2_Flag As Boolean
        Public mstrInCond2_Name As String
        Public mlngInCond2_From As Long
        Public mlngInCond2_To As Long
        Public mintInMaster As Integer
        Public mintInKaisya As Integer
        Public mblnOutFlag As Boolean               '選択した時 True
        Public mlngOutCD As Long                    '選択したコード

        Friend WithEvents lvwList As New ListView With {.Name = "lvwList", .View = View.Details, .FullRowSelect = True, .MultiSelect = False, .Dock = DockStyle.Fill}
        Friend WithEvents btnOK As New Button With {.Name = "btnOK", .Text = "選択", .Dock = DockStyle.Bottom}

        Public Sub New()
            Text = "マスタ選択"
            Size = New Size(420, 420)
            StartPosition = FormStartPosition.CenterParent
            lvwList.Columns.Add("コード", 100)
            lvwList.Columns.Add("名称", 280)
            Controls.Add(lvwList)
            Controls.Add(btnOK)
            AcceptButton = btnOK
        End Sub

        Private Sub mfrmMASTER_GET_Load(sender As Object, e As EventArgs) Handles Me.Load
            mblnOutFlag = False
            lvwList.Items.Clear()
            If mintInMaster = 14 Then
                Text = "担当者選択"
                For Each r As DataRow In fncQuery(mcnnMate, "SELECT cd, name FROM tanto WHERE kaisya = @p0 ORDER BY cd", mintInKaisya).Rows
                    lvwList.Items.Add(New ListViewItem({CStr(r("cd")), CStr(r("name"))}))
                Next
            End If
        End Sub

        Private Sub subSelect() Handles btnOK.Click, lvwList.DoubleClick
            If lvwList.SelectedItems.Count = 0 Then Exit Sub
            mlngOutCD = CLng(lvwList.SelectedItems(0).Text)
            mblnOutFlag = True
            Close()
        End Sub
    End Class
End Namespace

Namespace frmPassWord
    ''' <summary>パスワード入力</summary>
    Public Class mfrmPassWord
        Inherits Form

        Public mintPassWord As Integer               '入力された番号

        Friend WithEvents txtPassWord As New TextBox With {.Name = "txtPassWord", .UseSystemPasswordChar = True, .Dock = DockStyle.Top}
        Friend WithEvents btnOK As New Button With {.Name = "btnOK", .Text = "OK", .Dock = DockStyle.Bottom}

        Public Sub New()
            Text = "パスワード"
            Size = New Size(260, 110)
            StartPosition = FormStartPosition.CenterParent
            Controls.Add(txtPassWord)
            Controls.Add(btnOK)
            AcceptButton = btnOK
        End Sub

        Private Sub mfrmPassWord_Shown(sender As Object, e As EventArgs) Handles Me.Shown
            txtPassWord.Text = ""
            mintPassWord = 0
            txtPassWord.Focus()
        End Sub

        Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
            mintPassWord = CInt(Val(txtPassWord.Text))
            Close()
        End Sub
    End Class
End Namespace

Namespace frm店舗選択
    Public Structure udtTENPO_SET
        Public intCd As Integer
        Public blnTSEL As Boolean                   '選択
    End Structure

    ''' <summary>対象店舗の選択（会社の店舗に印を付ける）</summary>
    Public Class mfrm店舗選択
        Inherits Form

        Public mcnnMate As NpgsqlConnection
        Public gobjcommDB As clsCommDB.mclsCommDB
        Public mstr名称 As String                   '選択の名称
        Public mintTenpo_Max As Integer             '選択した店舗の一覧の件数（0:未設定）
        Public mudtTENPO_SET() As udtTENPO_SET = {}

        Friend WithEvents clbTenpo As New CheckedListBox With {.Name = "clbTenpo", .CheckOnClick = True, .Dock = DockStyle.Fill}
        Friend WithEvents btnOK As New Button With {.Name = "btnOK", .Text = "設定", .Dock = DockStyle.Bottom}
        Private mintCd() As Integer = {}

        Public Sub New()
            Text = "店舗選択"
            Size = New Size(360, 420)
            StartPosition = FormStartPosition.CenterParent
            Controls.Add(clbTenpo)
            Controls.Add(btnOK)
        End Sub

        ''' <summary>全解除</summary>
        Public Sub subProc_Ｇ全解除()
            mintTenpo_Max = 0
            mudtTENPO_SET = {}
        End Sub

        Private Sub mfrm店舗選択_Load(sender As Object, e As EventArgs) Handles Me.Load
            Dim dt As DataTable = fncQuery(mcnnMate, "SELECT cd, name FROM tenpo WHERE kaisya = @p0 ORDER BY cd", CInt(gobjcommDB.Xml初期設定.Xml会社))
            clbTenpo.Items.Clear()
            ReDim mintCd(dt.Rows.Count - 1)
            For i As Integer = 0 To dt.Rows.Count - 1
                mintCd(i) = CInt(dt.Rows(i)("cd"))
                Dim blnSel As Boolean = Array.Exists(mudtTENPO_SET, Function(t) t.intCd = mintCd(i) AndAlso t.blnTSEL)
                clbTenpo.Items.Add(Format(mintCd(i), "00000") & " " & CStr(dt.Rows(i)("name")), blnSel)
            Next
        End Sub

        Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
            ReDim mudtTENPO_SET(mintCd.Length - 1)
            For i As Integer = 0 To mintCd.Length - 1
                mudtTENPO_SET(i).intCd = mintCd(i)
                mudtTENPO_SET(i).blnTSEL = clbTenpo.GetItemChecked(i)
            Next
            mintTenpo_Max = If(clbTenpo.CheckedItems.Count = 0, 0, mintCd.Length)
            mstr名称 = If(mintTenpo_Max = 0, "対象店舗自由", "対象店舗指定")
            DialogResult = DialogResult.OK
        End Sub
    End Class
End Namespace
