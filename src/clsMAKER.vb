Option Explicit On
Option Compare Binary

Namespace clsMAKER

    ''' <summary>メーカーマスター (MAKER)</summary>
    Public Class mclsMAKER
        Inherits clsMASTER.mclsMASTER

        ''' <summary>Fills dt's CD column with the company's メーカー codes.</summary>
        Public Function fncSQL_DataTable_Index_Get(ByVal dt As DataTable) As Boolean
            Return fncSQL_Fill("SELECT CD FROM MAKER WHERE KAISYA = :KAISYA ORDER BY CD", dt, "KAISYA", mintKAISYA)
        End Function

    End Class

End Namespace
