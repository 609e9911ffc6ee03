' Stand-in for the maker's master search dialog frmMASTER_GET: lists the codes and names of
' master mintInMaster (14 staff, 9 brands, 30 styles) for the company within condition 1.
Imports System.Data.OracleClient
Imports clsCommDB

Namespace frmMASTER_GET

    Public Class mfrmMASTER_GET
        Inherits Form

        Public mobjCmn As mclsCommDB
        Public mcnnMate As OracleConnection
        Public mintInMaster As Integer
        Public mintInKaisya As Integer
        Public mblnInCond1_Flag As Boolean
        Public mstrInCond1_Name As String
        Public mlngInCond1_From As Long
        Public mlngInCond1_To As Long
        Public mblnInCond2_Flag As Boolean
        Public mstrInCond2_Name As String
        Public mlngInCond2_From As Long
        Public mlngInCond2_To As Long
        ''' <summary>1 lists brands in code order, else by name.</summary>
        Public intDispSort_09 As Integer

        Public mblnOutFlag As Boolean
        Public mlngOutCD As Long
        Public mstrOutCD As String
        Public mstrOutNM As String

        Private mlblCond As New Label With {.Bounds = New Rectangle(8, 10, 120, 20)}
        Private mtxtFrom As New TextBox With {.Bounds = New Rectangle(130, 8, 100, 20)}
        Private mtxtTo As New TextBox With {.Bounds = New Rectangle(250, 8, 100, 20)}
        Private mlvwList As New ListView With {.Bounds = New Rectangle(8, 36, 420, 300), .View = View.Details, .FullRowSelect = True, .MultiSelect = False, .HideSelection = False}
        Private mbtnOK As New Button With {.Text = "OK", .Bounds = New Rectangle(268, 344, 76, 26)}
        Private mbtnCancel As New Button With {.Text = "キャンセル", .Bounds = New Rectangle(352, 344, 76, 26), .DialogResult = DialogResult.Cancel}

        Public Sub New()
            Text = "マスタ検索"
            ClientSize = New Size(436, 378)
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterParent
            KeyPreview = True
            CancelButton = mbtnCancel
            mlvwList.Columns.Add("コード", 120)
            mlvwList.Columns.Add("名称", 280)
            Controls.AddRange(New Control() {mlblCond, mtxtFrom, New Label With {.Text = "～", .Bounds = New Rectangle(232, 10, 16, 20)}, mtxtTo, mlvwList, mbtnOK, mbtnCancel})
            AddHandler mbtnOK.Click, AddressOf subPick
            AddHandler mlvwList.DoubleClick, AddressOf subPick
            AddHandler mtxtFrom.Leave, AddressOf subList
            AddHandler mtxtTo.Leave, AddressOf subList
        End Sub

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            mblnOutFlag = False
            mlblCond.Text = mstrInCond1_Name
            mtxtFrom.Text = CStr(mlngInCond1_From)
            mtxtTo.Text = CStr(mlngInCond1_To)
            mtxtFrom.ReadOnly = Not mblnInCond1_Flag
            mtxtTo.ReadOnly = Not mblnInCond1_Flag
            subList(Nothing, Nothing)
            ActiveControl = mlvwList
        End Sub

        ''' <summary>Lists the master's rows for the company within the range of condition 1.</summary>
        Private Sub subList(ByVal sender As Object, ByVal e As EventArgs)
            Dim strSql As String
            Select Case mintInMaster
                Case 14
                    strSql = "SELECT CD, NM FROM TANTO WHERE KAISYA = :P0 AND CD BETWEEN :P1 AND :P2 ORDER BY CD"
                Case 9
                    strSql = "SELECT CD, NM FROM MAKER WHERE KAISYA = :P0 AND CD BETWEEN :P1 AND :P2 ORDER BY " & If(intDispSort_09 = 1, "CD", "NM, CD")
                Case 30
                    strSql = "SELECT HINBAN AS CD, MAX(NM) AS NM FROM HINBAN WHERE KAISYA = :P0 AND MAKER BETWEEN :P1 AND :P2 GROUP BY HINBAN ORDER BY HINBAN"
                Case Else
                    Return
            End Select
            mlvwList.Items.Clear()
            Dim dt As DataTable = mclsCommDB.fncSelect(mcnnMate, strSql, mintInKaisya, CLng(Val(mtxtFrom.Text)), CLng(Val(mtxtTo.Text)))
            For Each dtr As DataRow In dt.Rows
                mlvwList.Items.Add(New ListViewItem(New String() {dtr("CD").ToString, dtr("NM").ToString}))
            Next
            If mlvwList.Items.Count > 0 Then mlvwList.Items(0).Selected = True
        End Sub

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.KeyCode = Keys.Return AndAlso ActiveControl Is mlvwList Then subPick(Nothing, Nothing)
        End Sub

        Private Sub subPick(ByVal sender As Object, ByVal e As EventArgs)
            If mlvwList.SelectedItems.Count = 0 Then Return
            mstrOutCD = mlvwList.SelectedItems(0).SubItems(0).Text
            mlngOutCD = CLng(Val(mstrOutCD))
            mstrOutNM = mlvwList.SelectedItems(0).SubItems(1).Text
            mblnOutFlag = True
            DialogResult = DialogResult.OK
        End Sub
    End Class

End Namespace
