Option Explicit On
Option Compare Binary

Namespace clsBUMON

    Public Structure BUMONデータ
        Dim mintKAISYA As Integer
        Dim mintCD As Integer
        Dim mintTAXNO As Integer
        ''' <summary>Sales-tax class; 2 leaves the price as it is.</summary>
        Dim mintURITAX As Integer
    End Structure

    ''' <summary>部門マスター (BUMON)</summary>
    Public Class mclsBUMON
        Inherits clsMASTER.mclsMASTER

        Public mudtBUMON(0) As BUMONデータ

        ''' <summary>Fills dt's CD column with the company's department codes.</summary>
        Public Function fncSQL_DataTable_Index_Get(ByVal dt As DataTable) As Boolean
            Return fncSQL_Fill("SELECT CD FROM BUMON WHERE KAISYA = :KAISYA ORDER BY CD", dt, "KAISYA", mintKAISYA)
        End Function

        Public Sub sub部門_Clear_All()
            mudtBUMON(0) = New BUMONデータ
        End Sub

        ''' <summary>True when department mudtBUMON(0).mintCD exists; its tax number and sales-tax class are then read.</summary>
        Public Function fnc部門_get() As Boolean
            Dim dt As New DataTable

            With mudtBUMON(0)
                If Not fncSQL_Fill("SELECT TAXNO, URITAX FROM BUMON WHERE KAISYA = :KAISYA AND CD = :CD", dt, "KAISYA", .mintKAISYA, "CD", .mintCD) Then
                    Return False
                End If
                .mintTAXNO = dt.Rows(0)("TAXNO")
                .mintURITAX = dt.Rows(0)("URITAX")
            End With
            Return True
        End Function

    End Class

End Namespace
