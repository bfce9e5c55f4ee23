Option Explicit On

''' <summary>
''' 画面定義の確認（F9、読取専用）と変更（Shift+F9）
''' </summary>
''' <remarks>
''' XmlData の各項目を１行に、カンマ区切りの各部分を列に表示する。
''' 変更時は保存で XML ファイル（Shift_JIS）を書き直し、メイン画面の定義と項目データを更新する。
''' デザイナーを使わず、コントロールは New で作成する。
''' </remarks>
Public Class FrmH0591MT_変更
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Load treats a value whose fields are all Nothing as unset and takes the main form's
    ''' definition instead. Save replaces this with the edited copy and also copies it to the main
    ''' form.
    ''' </summary>
    Public mXml画面定義 As mFrmH0591MT.XmlData     '対象画面定義（変更時は呼出元が設定）
    ''' <summary>
    ''' Set this before ShowDialog, because Load reads it once to choose the title, whether the grid
    ''' can be edited, and whether the save button is shown.
    ''' </summary>
    Public gblnRead_only As Boolean                 'True：確認のみ
    ''' <summary>
    ''' Load resets this to False, and only btn保存_Click sets it True, just before closing. The
    ''' caller reads it after ShowDialog returns.
    ''' </summary>
    Public gblnSetFlag As Boolean                   'True：保存した

    Friend WithEvents dgv定義 As DataGridView
    Friend WithEvents btn保存 As Button
    Friend WithEvents btn閉じる As Button
    Private pnlButton As Panel

    ''' <summary>
    ''' Row intI of the grid, mfiArr(intI) and mintCnt(intI) all refer to the same field, and each
    ''' row's Tag holds the same FieldInfo.
    ''' </summary>
    Private mfiArr As System.Reflection.FieldInfo()     'XmlData の項目（宣言順）
    ''' <summary>
    ''' Save joins exactly this many cells per row, so text typed into cells past the original count
    ''' is dropped. For example, "a,b,c" gives 3, and only cells 1 to 3 are joined back.
    ''' </summary>
    Private mintCnt As Integer()                        '各項目の元の部分数（Nothing は 0）

    ' 部分の列見出し（１０番目以降は番号）
    Private ReadOnly mstrHead As String() = {"ダミー/フォルダ", "名称/ファイル", "Flag", "Col", "Check", "Num", "Zero", "Byte", "NULL"}

    Public Sub New()
        MyBase.New()

        Me.Name = "FrmH0591MT_変更"
        Me.Text = "画面定義"
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ClientSize = New Size(1000, 600)
        Me.KeyPreview = True

        dgv定義 = New DataGridView
        With dgv定義
            .Name = "dgv定義"
            .Dock = DockStyle.Fill
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToResizeRows = False
            .RowHeadersVisible = False
            .SelectionMode = DataGridViewSelectionMode.CellSelect
        End With

        btn保存 = New Button
        With btn保存
            .Name = "btn保存"
            .Text = "保存"
            .Size = New Size(100, 30)
            .Location = New Point(10, 8)
        End With

        btn閉じる = New Button
        With btn閉じる
            .Name = "btn閉じる"
            .Text = "閉じる"
            .Size = New Size(100, 30)
            .Location = New Point(120, 8)
        End With

        pnlButton = New Panel
        With pnlButton
            .Name = "pnlButton"
            .Dock = DockStyle.Bottom
            .Height = 46
            .Controls.Add(btn保存)
            .Controls.Add(btn閉じる)
        End With

        ' 後から追加した下部パネルが先にドッキングされ、一覧は残りを埋める
        Me.Controls.Add(dgv定義)
        Me.Controls.Add(pnlButton)
        ' Esc triggers the close button, which closes without saving.
        Me.CancelButton = btn閉じる
    End Sub

#Region " 表示 "
    Private Sub FrmH0591MT_変更_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim intI As Integer
        Dim intJ As Integer
        Dim intMax As Integer
        Dim strVal As String
        Dim strArr As String()
        Dim objBox As Object

        gblnSetFlag = False

        '定義が渡されていない場合は、メイン画面の定義
        If fnc未設定(mXml画面定義) Then
            mXml画面定義 = mFrmH0591MT.mXml画面定義
        End If

        '項目を宣言順に取得
        mfiArr = GetType(mFrmH0591MT.XmlData).GetFields(System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Instance)
        ' Reflection does not promise an order for GetFields, so the fields are sorted by metadata
        ' token to follow declaration order.
        Array.Sort(mfiArr, Function(a, b) a.MetadataToken.CompareTo(b.MetadataToken))
        ReDim mintCnt(mfiArr.Length - 1)

        '部分数の最大
        objBox = mXml画面定義
        ' Starting at the header count means at least nine part columns always exist. If the
        ' longest field has 12 parts, columns 0 to 11 are made, and those from 9 onward are titled
        ' with a number only.
        intMax = mstrHead.Length
        For intI = 0 To mfiArr.Length - 1
            ' A Nothing field counts as 0 parts, but an empty string counts as 1, because
            ' splitting "" gives one empty element.
            strVal = CType(mfiArr(intI).GetValue(objBox), String)
            If strVal Is Nothing Then
                mintCnt(intI) = 0
            Else
                mintCnt(intI) = strVal.Split(","c).Length
            End If
            If mintCnt(intI) > intMax Then intMax = mintCnt(intI)
        Next

        '列作成
        dgv定義.Columns.Clear()
        dgv定義.Rows.Clear()
        dgv定義.Columns.Add("col項目", "項目")
        dgv定義.Columns(0).ReadOnly = True
        ' Frozen keeps the item-name column visible while the part columns scroll sideways.
        dgv定義.Columns(0).Frozen = True
        dgv定義.Columns(0).DefaultCellStyle.BackColor = Color.Gainsboro
        For intJ = 0 To intMax - 1
            If intJ < mstrHead.Length Then
                dgv定義.Columns.Add("col" & intJ.ToString, intJ.ToString & " " & mstrHead(intJ))
            Else
                dgv定義.Columns.Add("col" & intJ.ToString, intJ.ToString)
            End If
        Next
        For intJ = 0 To dgv定義.Columns.Count - 1
            dgv定義.Columns(intJ).SortMode = DataGridViewColumnSortMode.NotSortable
        Next

        '行作成（１項目１行）
        For intI = 0 To mfiArr.Length - 1
            dgv定義.Rows.Add()
            dgv定義.Rows(intI).Cells(0).Value = mfiArr(intI).Name
            dgv定義.Rows(intI).Tag = mfiArr(intI)
            If mintCnt(intI) > 0 Then
                strArr = CType(mfiArr(intI).GetValue(objBox), String).Split(","c)
                For intJ = 0 To strArr.Length - 1
                    dgv定義.Rows(intI).Cells(intJ + 1).Value = strArr(intJ)
                Next
            End If
        Next
        dgv定義.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)

        '確認のみ／変更
        If gblnRead_only Then
            Me.Text = "画面定義確認"
            dgv定義.ReadOnly = True
            btn保存.Visible = False
            btn保存.Enabled = False
            btn閉じる.Text = "閉じる"
        Else
            Me.Text = "画面定義変更"
            dgv定義.ReadOnly = False
            ' Column 0 is set read-only again after the grid-wide setting, so item names stay
            ' fixed while the parts can be edited.
            dgv定義.Columns(0).ReadOnly = True
            btn保存.Visible = True
            btn保存.Enabled = True
            btn閉じる.Text = "取消"
        End If
    End Sub

    '   機能：定義が何も設定されていないか
    '***************************************************************************
    Private Function fnc未設定(ByVal udt As mFrmH0591MT.XmlData) As Boolean
        ' An empty string counts as set here, so only a definition whose fields are all Nothing is
        ' treated as not passed in.
        Dim objBox As Object = udt
        For Each fi As System.Reflection.FieldInfo In GetType(mFrmH0591MT.XmlData).GetFields()
            If fi.GetValue(objBox) IsNot Nothing Then Return False
        Next
        Return True
    End Function
#End Region

#Region " 保存 "
    Private Sub btn保存_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn保存.Click
        Dim intI As Integer
        ' Object 型で渡すと VB が GetObjectValue で写しを作り、SetValue が写しに効くため ValueType で持つ
        Dim objBox As ValueType
        Dim FRA As System.IO.StreamWriter

        ' EndEdit commits the cell being edited, so its text is included in the join.
        dgv定義.EndEdit()

        '各行の部分をカンマで結合し、構造体へ設定
        objBox = mXml画面定義
        For intI = 0 To dgv定義.Rows.Count - 1
            ' Rows that were Nothing at load are skipped, so those fields stay Nothing even if
            ' text was typed into them.
            If mintCnt(intI) > 0 Then
                CType(dgv定義.Rows(intI).Tag, System.Reflection.FieldInfo).SetValue(objBox, fnc行結合(intI))
            End If
        Next
        mXml画面定義 = CType(objBox, mFrmH0591MT.XmlData)

        'ファイル書込（subXML_NoFile と同じ）
        FRA = New System.IO.StreamWriter(mFrmH0591MT.mstrXml画面定義_File, False, mFrmH0591MT.Shift_JIS)
        mFrmH0591MT.serializer.Serialize(FRA, mXml画面定義)
        FRA.Close()

        'メイン画面の定義と項目データ、ファイルパス（メイン画面の Shown と同じ）
        mFrmH0591MT.mXml画面定義 = mXml画面定義
        mFrmH0591MT.subXml_to_項目Data()
        gstrReadFile = gudt項目Data(201).strDummy & "\" & gudt項目Data(201).strName
        gstrOKFile = gudt項目Data(202).strDummy & "\" & gudt項目Data(202).strName & "_" & Format(Now, "yyyyMMdd") & ".csv"
        gstrNGFile = gudt項目Data(203).strDummy & "\" & gudt項目Data(203).strName & ".csv"

        gblnSetFlag = True
        Me.Close()
    End Sub

    '   機能：１行の部分（元の部分数）をカンマで結合
    '***************************************************************************
    Private Function fnc行結合(ByVal intI As Integer) As String
        ' If a cell holds Nothing, String.Join treats it as empty. For example, cells "A", empty
        ' and "C" give "A,,C".
        Dim strArr(mintCnt(intI) - 1) As String
        For intJ As Integer = 0 To strArr.Length - 1
            strArr(intJ) = CStr(dgv定義.Rows(intI).Cells(intJ + 1).Value)
        Next
        Return String.Join(",", strArr)
    End Function
#End Region

#Region " 閉じる "
    Private Sub btn閉じる_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn閉じる.Click
        '保存せずに閉じる（gblnSetFlag は False のまま）
        Me.Close()
    End Sub
#End Region

End Class
