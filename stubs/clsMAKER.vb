' Stand-in for the maker's master lookup library clsMAKER: the members MT1284 calls, reading
' the tables of src/DB/ with parameters.
Imports System.Data.OracleClient
Imports clsCommDB

Namespace clsMAKER
    Public Class mclsMAKER
        Public mcnnMate As OracleConnection
        Public mobjcommDB As mclsCommDB
        Public mintKaisya As Integer

        ''' <summary>Fills dt (CD, NM) with the brands of company mintKaisya in code order.</summary>
        Public Function fncSQL_DataTable_Index_Get(ByVal dt As DataTable) As Boolean
            For Each dtr As DataRow In mclsCommDB.fncSelect(mcnnMate, "SELECT CD, NM FROM MAKER WHERE KAISYA = :P0 ORDER BY CD", mintKaisya).Rows
                dt.Rows.Add(CInt(dtr("CD")), dtr("NM").ToString)
            Next
            Return True
        End Function
    End Class
End Namespace
