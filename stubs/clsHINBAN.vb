' Stand-in for the maker's master lookup library clsHINBAN: the members MT1284 calls, reading
' the tables of src/DB/ with parameters.
Imports System.Data.OracleClient
Imports clsCommDB

Namespace clsHINBAN
    Public Class mclsHINBAN
        Public mcnnMate As OracleConnection
        Public mobjcommDB As mclsCommDB

        ''' <summary>Fills dt from strSql; False on a database error.</summary>
        Public Function fncSQL_DataTable(ByVal strSql As String, ByVal dt As DataTable) As Boolean
            Try
                Call New OracleDataAdapter(New OracleCommand(strSql, mcnnMate)).Fill(dt)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function
    End Class
End Namespace
