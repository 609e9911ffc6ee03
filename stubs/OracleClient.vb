' Stand-in for System.Data.OracleClient (the Oracle client): the members MT1284 and the stubs
' call, handing on to Npgsql against the local PostgreSQL that replaces the Oracle server.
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
    End Class

    ''' <summary>SQL with :NAME parameters, run on an OracleConnection.</summary>
    Public Class OracleCommand
        Friend mcmd As NpgsqlCommand

        Public Sub New(strSql As String, cnn As OracleConnection)
            mcmd = New NpgsqlCommand(strSql, cnn.mcnn)
        End Sub

        Public ReadOnly Property Parameters As NpgsqlParameterCollection
            Get
                Return mcmd.Parameters
            End Get
        End Property
    End Class

    Public Class OracleDataAdapter
        Private madp As NpgsqlDataAdapter

        Public Sub New(cmd As OracleCommand)
            madp = New NpgsqlDataAdapter(cmd.mcmd)
        End Sub

        Public Function Fill(dt As DataTable) As Integer
            Return madp.Fill(dt)
        End Function
    End Class

End Namespace
