Namespace cls共通TAX

    ''' <summary>
    ''' Tax in and out: the tax is rounded by mintInType (0 half up, 1 up, 2 down) to mintInKeta
    ''' decimals; mintTAX is the rate in percent.
    ''' </summary>
    Public Class mcls共通TAX
        Public mintInKeta As Integer
        Public mintInType As Integer
        Public mintTAX As Integer
        Public mdecTAXOutData As Decimal
        Public mdecTAXInData As Decimal

        '税抜 → 税込
        Public Sub subTAXIN()
            mdecTAXInData = mdecTAXOutData + fncHasu(mdecTAXOutData * mintTAX / 100D)
        End Sub

        '税込 → 税抜
        Public Sub subTAXOut()
            mdecTAXOutData = mdecTAXInData - fncHasu(mdecTAXInData * mintTAX / (100D + mintTAX))
        End Sub

        Private Function fncHasu(ByVal decTax As Decimal) As Decimal
            Dim decScale As Decimal = CDec(10 ^ mintInKeta)
            Select Case mintInType
                Case 1 '切り上げ
                    Return Math.Sign(decTax) * Math.Ceiling(Math.Abs(decTax) * decScale) / decScale
                Case 2 '切り捨て
                    Return Math.Truncate(decTax * decScale) / decScale
                Case Else '四捨五入
                    Return Math.Round(decTax, mintInKeta, MidpointRounding.AwayFromZero)
            End Select
        End Function
    End Class

End Namespace

Namespace clsJAN

    ''' <summary>
    ''' GS1 modulus-10 check digit test of mlngInJAN; 0 passes.
    ''' </summary>
    Public Class mclsJAN
        Public mlngInJAN As Long

        Public Function fncＪＡＮ_Chk() As Boolean
            Dim strJAN As String = CStr(mlngInJAN)
            Dim intSum As Integer = 0
            Dim i As Integer

            If mlngInJAN = 0 Then Return True
            For i = strJAN.Length - 2 To 0 Step -1
                intSum += CInt(strJAN.Substring(i, 1)) * If((strJAN.Length - 2 - i) Mod 2 = 0, 3, 1)
            Next
            Return (10 - intSum Mod 10) Mod 10 = CInt(strJAN.Substring(strJAN.Length - 1))
        End Function
    End Class

End Namespace
