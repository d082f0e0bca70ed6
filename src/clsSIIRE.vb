Option Explicit On
Option Compare Binary

Namespace clsSIIRE

    ''' <summary>仕入先マスター (SIIRE)</summary>
    Public Class mclsSIIRE
        Inherits clsMASTER.mclsMASTER

        ''' <summary>Fills dt's CD column with the company's 仕入先 codes.</summary>
        Public Function fncSQL_DataTable_Index_Get(ByVal dt As DataTable) As Boolean
            Return fncSQL_Fill("SELECT CD FROM SIIRE WHERE KAISYA = :KAISYA ORDER BY CD", dt, "KAISYA", mintKAISYA)
        End Function

    End Class

End Namespace
