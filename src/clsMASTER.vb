Option Explicit On
Option Compare Binary

Imports System.Data.OracleClient

Namespace clsMASTER

    ''' <summary>
    ''' What every master class shares: the connection, the common class, the company and the
    ''' SELECT that reads a master.
    ''' </summary>
    Public MustInherit Class mclsMASTER

        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mintKAISYA As Integer

        ''' <summary>
        ''' Runs strSQL with objParam as name, value pairs (names without the colon) and fills dt;
        ''' True when a row was read.
        ''' </summary>
        Protected Function fncSQL_Fill(ByVal strSQL As String, ByVal dt As DataTable, ByVal ParamArray objParam() As Object) As Boolean
            Dim cmd As New OracleCommand(strSQL, mcnnMate)

            For intI As Integer = 0 To objParam.Length - 2 Step 2
                cmd.Parameters.AddWithValue(objParam(intI), objParam(intI + 1))
            Next

            Return New OracleDataAdapter(cmd).Fill(dt) > 0
        End Function

    End Class

End Namespace
