' Stand-in for Oracle's client and server: the members of System.Data.OracleClient that IB6201
' calls, each handed on to PostgreSQL through Npgsql. The connection string is Npgsql's.
Imports Npgsql

Namespace System.Data.OracleClient

    Public Class OracleConnection
        Friend mcnn As New NpgsqlConnection

        Public Property ConnectionString As String
            Get
                Return mcnn.ConnectionString
            End Get
            Set(value As String)
                mcnn.ConnectionString = value
            End Set
        End Property

        Public ReadOnly Property State As ConnectionState
            Get
                Return mcnn.State
            End Get
        End Property

        Public Sub Open()
            mcnn.Open()
        End Sub

        Public Sub Close()
            mcnn.Close()
        End Sub

        Public Function BeginTransaction() As OracleTransaction
            Return New OracleTransaction With {.mtrn = mcnn.BeginTransaction()}
        End Function
    End Class

    Public Class OracleTransaction
        Friend mtrn As NpgsqlTransaction

        Public Sub Commit()
            mtrn.Commit()
        End Sub

        Public Sub Rollback()
            mtrn.Rollback()
        End Sub
    End Class

    Public Class OracleCommand
        Friend mcmd As New NpgsqlCommand

        Public ReadOnly Property Parameters As New OracleParameterCollection

        Public Sub New(ByVal strSQL As String, ByVal cnn As OracleConnection)
            mcmd.CommandText = strSQL
            ' In this stub a Nothing connection throws here, whereas the library's OracleCommand
            ' accepts Nothing and waits for Connection to be set.
            mcmd.Connection = cnn.mcnn
            Parameters.mcmd = mcmd
        End Sub

        ''' <summary>
        ''' In this stub the property is write-only, while the library's Transaction can also be
        ''' read.
        ''' </summary>
        Public WriteOnly Property Transaction As OracleTransaction
            Set(value As OracleTransaction)
                mcmd.Transaction = If(value Is Nothing, Nothing, value.mtrn)
            End Set
        End Property

        Public Function ExecuteNonQuery() As Integer
            Return mcmd.ExecuteNonQuery()
        End Function

        Public Function ExecuteScalar() As Object
            Return mcmd.ExecuteScalar()
        End Function
    End Class

    Public Class OracleParameterCollection
        Friend mcmd As NpgsqlCommand

        ''' <summary>The name is given without the colon that marks it in the SQL.</summary>
        Public Sub AddWithValue(ByVal strName As String, ByVal objValue As Object)
            mcmd.Parameters.AddWithValue(strName, If(objValue, DBNull.Value))
        End Sub
    End Class

    Public Class OracleDataAdapter
        Private mdad As NpgsqlDataAdapter

        Public Sub New(ByVal cmd As OracleCommand)
            mdad = New NpgsqlDataAdapter(cmd.mcmd)
        End Sub

        Public Function Fill(ByVal dt As DataTable) As Integer
            Return mdad.Fill(dt)
        End Function
    End Class

End Namespace
