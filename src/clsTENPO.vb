Option Explicit On
Option Compare Binary

Namespace clsTENPO

    Public Structure TENPOデータ
        Dim mintKAISYA As Integer
        Dim mintCD As Integer
        Dim mstrNM As String
    End Structure

    ''' <summary>店舗マスター (TENPO)</summary>
    Public Class mclsTENPO
        Inherits clsMASTER.mclsMASTER

        ''' <summary>Fills dt's CD column with the company's store codes.</summary>
        Public Function fncSQL_DataTable_Index_Get(ByVal dt As DataTable) As Boolean
            ' False when the company has no store, since fncSQL_Fill is True only when at least
            ' one row is read; the codes come in ascending order and are added after any rows dt
            ' already holds.
            Return fncSQL_Fill("SELECT CD FROM TENPO WHERE KAISYA = :KAISYA ORDER BY CD", dt, "KAISYA", mintKAISYA)
        End Function

    End Class

End Namespace
