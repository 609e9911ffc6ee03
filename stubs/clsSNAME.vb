' Stand-in for the maker's master lookup library clsSNAME: the members MT1284 calls, reading
' the tables of src/DB/ with parameters.
Imports System.Data.OracleClient
Imports clsCommDB

Namespace clsSNAME
    Public Class mclsSNAME
        Public mcnnMate As OracleConnection
        Public mobjcommDB As mclsCommDB
        Public mudtSNAME(0) As SNAME項目

        Public Structure SNAME項目
            Public mintKAISYA As Integer
            Public mintMAIN As Integer
            Public mlngSUB As Long
            Public mdecVALUE1 As Decimal
        End Structure

        ''' <summary>Reads the SNAME row keyed by mudtSNAME(0) into it; False when there is none.</summary>
        Public Function fncその他名_get() As Boolean
            With mudtSNAME(0)
                Dim dt As DataTable = mclsCommDB.fncSelect(mcnnMate, "SELECT VALUE1 FROM SNAME WHERE KAISYA = :P0 AND MAIN = :P1 AND SUB = :P2", .mintKAISYA, .mintMAIN, .mlngSUB)
                If dt.Rows.Count = 0 Then Return False
                .mdecVALUE1 = CDec(If(IsDBNull(dt.Rows(0)("VALUE1")), 0, dt.Rows(0)("VALUE1")))
            End With
            Return True
        End Function
    End Class
End Namespace
