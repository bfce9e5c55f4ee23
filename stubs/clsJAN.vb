'Replacement for the maker's JAN library: the JAN/EAN check digit (modulus 10, weights 3 and 1
'from the right).
Namespace clsJAN

    Public Class mclsJAN
        Public mlngInJAN As Long

        ''' <summary>最終桁がチェックデジットとして正しければ True（13桁まで）</summary>
        Public Function fncＪＡＮ_Chk() As Boolean
            Dim strJAN As String = mlngInJAN.ToString()
            If mlngInJAN <= 0 OrElse strJAN.Length > 13 Then Return False
            Dim intSum As Integer = 0
            For i As Integer = 1 To strJAN.Length - 1
                intSum += CInt(Val(strJAN.Substring(strJAN.Length - 1 - i, 1))) * If(i Mod 2 = 1, 3, 1)
            Next
            Return (10 - intSum Mod 10) Mod 10 = CInt(Val(Right(strJAN, 1)))
        End Function
    End Class

End Namespace
