' Stand-in for the maker's master lookup library clsTANTO: the members MT1284 calls, reading
' the tables of src/DB/ with parameters.
Imports System.Data.OracleClient
Imports clsCommDB

Namespace clsTANTO
    Public Class mclsTANTO
        Public mcnnMate As OracleConnection
        Public mobjcommDB As mclsCommDB
        Public mintKAISYA As Integer
        Public mlngCD As Long
        Public mstrTANTO_Name As String
        Public mintPassWord As Integer
        Public mintLevel As Integer

        ''' <summary>Finds staff mlngCD of company mintKAISYA and sets its name, password (0 for none) and level.</summary>
        Public Function fncTANTO_Check() As Boolean
            Dim dt As DataTable = mclsCommDB.fncSelect(mcnnMate, "SELECT NM, PASSWORD, LEVEL FROM TANTO WHERE KAISYA = :P0 AND CD = :P1", mintKAISYA, mlngCD)
            If dt.Rows.Count = 0 Then Return False
            mstrTANTO_Name = dt.Rows(0)("NM").ToString
            mintPassWord = CInt(If(IsDBNull(dt.Rows(0)("PASSWORD")), 0, dt.Rows(0)("PASSWORD")))
            mintLevel = CInt(If(IsDBNull(dt.Rows(0)("LEVEL")), 0, dt.Rows(0)("LEVEL")))
            Return True
        End Function
    End Class
End Namespace
