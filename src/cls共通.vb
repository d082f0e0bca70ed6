Option Explicit On
Option Compare Binary

Namespace cls共通

    ''' <summary>Converts between tax-out and tax-in amounts at mintTAX percent.</summary>
    Public Class mclsTAX

        Public mdecTAXOutData As Decimal
        Public mdecTAXInData As Decimal
        ''' <summary>Rounding kind: 0 down, 1 half up, 2 up.</summary>
        Public mintInType As Integer
        ''' <summary>Decimal places kept.</summary>
        Public mintInKeta As Integer
        ''' <summary>Rate in %.</summary>
        Public mintTAX As Integer

        Public Sub subTAXIN()
            mdecTAXInData = fncHASU(mdecTAXOutData * (100 + mintTAX) / 100)
        End Sub

        Public Sub subTAXOut()
            mdecTAXOutData = fncHASU(mdecTAXInData * 100 / (100 + mintTAX))
        End Sub

        ''' <summary>Rounds to mintInKeta places by mintInType; down and up go toward and away from zero.</summary>
        Private Function fncHASU(ByVal decData As Decimal) As Decimal
            Dim decKeta As Decimal = 10 ^ mintInKeta

            Select Case mintInType
                Case 1
                    Return Math.Round(decData, mintInKeta, MidpointRounding.AwayFromZero)
                Case 2
                    Return Math.Sign(decData) * Math.Ceiling(Math.Abs(decData) * decKeta) / decKeta
                Case Else
                    Return Math.Truncate(decData * decKeta) / decKeta
            End Select
        End Function

    End Class

End Namespace
