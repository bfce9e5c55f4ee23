'Replacement for the maker's common tax library: prices with and without tax at a rate in
'percent, rounded to a number of decimals (0 down, 1 half up, 2 up).
Namespace cls共通

    Public Class mclsTAX
        Public mintInKeta As Integer            '小数桁
        Public mintInType As Integer            '端数 0:切捨 1:四捨五入 2:切上
        Public mintTAX As Integer               '税率(%)
        Public mdecTAXOutData As Decimal        '税抜額
        Public mdecTAXInData As Decimal         '税込額

        Public Function GetPriceWithTax(ByVal decPrice As Decimal, ByVal decRate As Decimal, ByVal intKeta As Integer, ByVal intType As Integer) As Decimal
            Return fncRound(decPrice * (100 + decRate) / 100, intKeta, intType)
        End Function

        Public Function GetPriceWithoutTax(ByVal decPrice As Decimal, ByVal decRate As Decimal, ByVal intKeta As Integer, ByVal intType As Integer) As Decimal
            Return fncRound(decPrice * 100 / (100 + decRate), intKeta, intType)
        End Function

        ''' <summary>税抜額 → 税込額</summary>
        Public Sub subTAXIN()
            mdecTAXInData = GetPriceWithTax(mdecTAXOutData, mintTAX, mintInKeta, mintInType)
        End Sub

        ''' <summary>税込額 → 税抜額</summary>
        Public Sub subTAXOut()
            mdecTAXOutData = GetPriceWithoutTax(mdecTAXInData, mintTAX, mintInKeta, mintInType)
        End Sub

        Private Shared Function fncRound(ByVal decValue As Decimal, ByVal intKeta As Integer, ByVal intType As Integer) As Decimal
            Dim decScale As Decimal = CDec(10 ^ intKeta)
            Select Case intType
                Case 0
                    Return Decimal.Truncate(decValue * decScale) / decScale
                Case 2
                    Return Math.Ceiling(Math.Abs(decValue) * decScale) / decScale * Math.Sign(decValue)
                Case Else
                    Return Math.Round(decValue, intKeta, MidpointRounding.AwayFromZero)
            End Select
        End Function
    End Class

End Namespace
