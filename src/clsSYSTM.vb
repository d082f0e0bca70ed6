Option Explicit On
Option Compare Binary

Namespace clsSYSTM

    Public Structure SYSTMデータ
        Dim mintKAISYA As Integer
        ''' <summary>Rounding kind: 0 down, 1 half up, 2 up.</summary>
        Dim mintHASU As Integer
    End Structure

    ''' <summary>システムマスター (SYSTM)</summary>
    Public Class mclsSYSTM
        Inherits clsMASTER.mclsMASTER

        Public mudtSYSTM(0) As SYSTMデータ

        Public Sub subシステム_Clear_All()
            mudtSYSTM(0) = New SYSTMデータ
        End Sub

        ''' <summary>True when the system row of mudtSYSTM(0).mintKAISYA exists; mintHASU is then read.</summary>
        Public Function fncシステム_get() As Boolean
            Dim dt As New DataTable

            If Not fncSQL_Fill("SELECT HASU FROM SYSTM WHERE KAISYA = :KAISYA", dt, "KAISYA", mudtSYSTM(0).mintKAISYA) Then
                Return False
            End If
            mudtSYSTM(0).mintHASU = dt.Rows(0)("HASU")
            Return True
        End Function

    End Class

End Namespace
