Option Explicit On
Option Compare Binary

Namespace clsTANTO

    ''' <summary>担当者マスター (TANTO)</summary>
    Public Class mclsTANTO
        Inherits clsMASTER.mclsMASTER

        Public mlngCD As Long
        Public mstrTANTO_Name As String
        ''' <summary>0 is no password.</summary>
        Public mintPassWord As Integer
        Public mintLevel As Integer

        ''' <summary>Fills dt's CD column with the company's staff codes.</summary>
        Public Function fncSQL_DataTable_Index_Get(ByVal dt As DataTable) As Boolean
            Return fncSQL_Fill("SELECT CD FROM TANTO WHERE KAISYA = :KAISYA ORDER BY CD", dt, "KAISYA", mintKAISYA)
        End Function

        ''' <summary>True when staff mlngCD is in the company; its name, password and level are then read.</summary>
        Public Function fncTANTO_Check() As Boolean
            Dim dt As New DataTable

            If Not fncSQL_Fill("SELECT NM, PASSWD, TLEVEL FROM TANTO WHERE KAISYA = :KAISYA AND CD = :CD", dt, "KAISYA", mintKAISYA, "CD", mlngCD) Then
                Return False
            End If
            mstrTANTO_Name = dt.Rows(0)("NM").ToString
            mintPassWord = dt.Rows(0)("PASSWD")
            mintLevel = dt.Rows(0)("TLEVEL")
            Return True
        End Function

    End Class

End Namespace
