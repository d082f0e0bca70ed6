Option Explicit On
Option Compare Binary

Namespace clsTAXMF

    ''' <summary>税マスター (TAXMF)</summary>
    Public Class mclsTAXMF
        Inherits clsMASTER.mclsMASTER

        Public mintCD As Integer
        ''' <summary>Switch date yyyyMMdd (0 none): RITU1 applies before it, RITU2 from it.</summary>
        Public mintZDATE As Integer
        Public mdecRITU1 As Decimal
        Public mdecRITU2 As Decimal

        ''' <summary>True when tax number mintCD exists; its switch date and rates are then read.</summary>
        Public Function fncTAXMF_Check() As Boolean
            Dim dt As New DataTable

            If Not fncSQL_Fill("SELECT ZDATE, RITU1, RITU2 FROM TAXMF WHERE KAISYA = :KAISYA AND CD = :CD", dt, "KAISYA", mintKAISYA, "CD", mintCD) Then
                Return False
            End If
            mintZDATE = dt.Rows(0)("ZDATE")
            mdecRITU1 = dt.Rows(0)("RITU1")
            mdecRITU2 = dt.Rows(0)("RITU2")
            Return True
        End Function

    End Class

End Namespace
