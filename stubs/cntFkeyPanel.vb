'Replacement for the maker's function-key panel control: twelve key buttons in two pages
'(page 2 holds keys 13 to 24 and shows while Shift is held), a message line and a progress bar.
Namespace cntFkeyPanel

    Public Class cntFkeyPanel
        Inherits UserControl

        Public Event cntFkey_Down(ByVal e As Integer)
        Public Event cntFkey_Mouse(ByVal e As Boolean, ByVal intI As Integer)

        Public mcntFPintF_FUNC(24) As Boolean       'キー有効
        Public mcntFPstrL_NAME(24) As String        'キー名（F1 など）
        Public mcntFPstrB_NAME(24) As String        'ボタン名
        Public mcntFPcolBColor(24) As Color
        Public mcntFPcolFColor(24) As Color
        Public mcntFPstrMsg As String = ""          'メッセージ
        Public mcntFPintPbar(1) As Integer          '(0)最大 (1)値

        Private mintPage As Integer = 1
        Private ReadOnly mbtnKey(12) As Button
        Private ReadOnly mlblMsg As New Label
        Private ReadOnly mpbr As New ProgressBar

        Public Sub New()
            For i As Integer = 1 To 12
                Dim btn As New Button
                btn.Name = "btnF" & i
                btn.Tag = i
                btn.SetBounds(4 + (i - 1) * 84, 44, 80, 52)
                AddHandler btn.Click, AddressOf subKey_Click
                AddHandler btn.MouseEnter, Sub(s, ev) RaiseEvent cntFkey_Mouse(True, fncKeyNo(CInt(CType(s, Button).Tag)))
                AddHandler btn.MouseLeave, Sub(s, ev) RaiseEvent cntFkey_Mouse(False, fncKeyNo(CInt(CType(s, Button).Tag)))
                mbtnKey(i) = btn
                Controls.Add(btn)
            Next
            mlblMsg.Name = "lblMsg"
            mlblMsg.SetBounds(4, 2, 660, 20)
            mpbr.Name = "pbrBar"
            mpbr.SetBounds(4, 22, 660, 18)
            Controls.Add(mlblMsg)
            Controls.Add(mpbr)
        End Sub

        ''' <summary>表示中のページでのキー番号（２ページ目は 12 + n）</summary>
        Private Function fncKeyNo(ByVal intN As Integer) As Integer
            If mintPage = 2 AndAlso intN <= 12 Then Return 12 + intN
            Return intN
        End Function

        Public Sub mcntFP_Init()
            For i As Integer = 0 To 24
                mcntFPintF_FUNC(i) = False
                mcntFPstrL_NAME(i) = ""
                mcntFPstrB_NAME(i) = ""
                mcntFPcolBColor(i) = SystemColors.Control
                mcntFPcolFColor(i) = SystemColors.ControlText
            Next
            mcntFPstrMsg = ""
            mcntFPintPbar(0) = 0
            mcntFPintPbar(1) = 0
        End Sub

        ''' <summary>1:１ページ目 2:２ページ目 5:メッセージ 6:プログレスバー</summary>
        Public Sub cntsubFP_Disp(ByVal intMode As Integer)
            Select Case intMode
                Case 1, 2
                    mintPage = intMode
                    For i As Integer = 1 To 12
                        Dim n As Integer = fncKeyNo(i)
                        With mbtnKey(i)
                            .Text = mcntFPstrL_NAME(n) & vbCrLf & mcntFPstrB_NAME(n)
                            .BackColor = mcntFPcolBColor(n)
                            .ForeColor = mcntFPcolFColor(n)
                            .Enabled = mcntFPintF_FUNC(n)
                        End With
                    Next
                Case 5
                    mlblMsg.Text = mcntFPstrMsg
                Case 6
                    mpbr.Maximum = Math.Max(0, mcntFPintPbar(0))
                    mpbr.Value = Math.Min(Math.Max(0, mcntFPintPbar(1)), mpbr.Maximum)
            End Select
        End Sub

        Public Sub cntsubFP_Focus(ByVal intN As Integer)
            If intN >= 1 AndAlso intN <= 12 Then mbtnKey(intN).Focus()
        End Sub

        ''' <summary>キーが有効なら押されたことを通知する</summary>
        Public Sub cntFkey_Down_Chk(ByVal intN As Integer)
            Dim n As Integer = fncKeyNo(intN)
            If n >= 1 AndAlso n <= 24 AndAlso mcntFPintF_FUNC(n) Then
                RaiseEvent cntFkey_Down(n)
            End If
        End Sub

        Private Sub subKey_Click(ByVal sender As Object, ByVal e As EventArgs)
            cntFkey_Down_Chk(CInt(CType(sender, Button).Tag))
        End Sub

    End Class

End Namespace
