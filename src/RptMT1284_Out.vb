' Prints the rows of the shared table gdtbMain_Total as an ActiveReports report, one detail record
' per row. The constructor loads the layout and binds each section control by position.
' DataInitialize then sets page-number display, declares the report fields and fills the header
' values. FetchData is called once per record; it copies the next row into the fields, picks a
' barcode style from the product code, and moves the cursor mintI forward until every row is used.
' Both event handlers also write progress counts to gcntFP.
Imports MT1284.ModMT1284_Main

Public Class RptMT1284_Out
    Inherits DataDynamics.ActiveReports.ActiveReport

    ''' <summary>
    ''' Index of the next row FetchData will read; it starts at 0 and only FetchData increases it.
    ''' </summary>
    Dim mintI As Integer = 0
    ''' <summary>
    ''' The row count is read once, when the report object is created, so gdtbMain_Total must
    ''' already be filled by then; rows added later are never printed.
    ''' </summary>
    Dim mintDetailMax As Integer = gdtbMain_Total.Rows.Count
    ''' <summary>
    ''' Holds the row currently being copied into the fields.
    ''' </summary>
    Dim mRow_M As DataRow

    Public Sub New()
        MyBase.New()
        InitializeReport()
    End Sub

    Private WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader = Nothing
    Private WithEvents grhHINBAN As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail = Nothing
    Private WithEvents GroupFooter1 As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents grfHINBAN As DataDynamics.ActiveReports.PageFooter = Nothing
    Private lblDATE As DataDynamics.ActiveReports.Label
    Private txtHead As DataDynamics.ActiveReports.TextBox
    Private txtPage As DataDynamics.ActiveReports.TextBox
    Private txtTotalPage As DataDynamics.ActiveReports.TextBox
    Private Label5 As DataDynamics.ActiveReports.Label
    Private Label6 As DataDynamics.ActiveReports.Label
    Private Label1 As DataDynamics.ActiveReports.Label
    Private Label3 As DataDynamics.ActiveReports.Label
    Private Label4 As DataDynamics.ActiveReports.Label
    Private txtPGMID As DataDynamics.ActiveReports.TextBox
    Private txtVer As DataDynamics.ActiveReports.TextBox
    Private txtSEQ As DataDynamics.ActiveReports.TextBox
    Private txtSYOHN_NM As DataDynamics.ActiveReports.TextBox
    Private txtHINBAN As DataDynamics.ActiveReports.TextBox
    Private Barcode As DataDynamics.ActiveReports.Barcode
    Private txtSYOHN_CD As DataDynamics.ActiveReports.TextBox
    Private txtUKIN As DataDynamics.ActiveReports.TextBox
    Private txtSSIZE_NM As DataDynamics.ActiveReports.TextBox
    Private txtCOLOR_NM As DataDynamics.ActiveReports.TextBox
    Private txtCOLONO As DataDynamics.ActiveReports.TextBox
    Private Line As DataDynamics.ActiveReports.Line
    Private txtTYPE_NM As DataDynamics.ActiveReports.TextBox

    Public Sub InitializeReport()
        ' The layout is read from a resource embedded in this assembly; the section and control
        ' lookups below only work after it has loaded.
        Me.LoadLayout(Me.GetType, "MT1284.RptMT1284_Out.rpx")
        Me.PageHeader = CType(Me.Sections("PageHeader"), DataDynamics.ActiveReports.PageHeader)
        Me.grhHINBAN = CType(Me.Sections("grhHINBAN"), DataDynamics.ActiveReports.GroupHeader)
        Me.Detail = CType(Me.Sections("Detail"), DataDynamics.ActiveReports.Detail)
        Me.GroupFooter1 = CType(Me.Sections("GroupFooter1"), DataDynamics.ActiveReports.GroupFooter)
        Me.grfHINBAN = CType(Me.Sections("grfHINBAN"), DataDynamics.ActiveReports.PageFooter)
        ' Controls are bound by their index within each section, so reordering controls in the
        ' layout binds the wrong control or makes the cast fail.
        Me.lblDATE = CType(Me.PageHeader.Controls(0), DataDynamics.ActiveReports.Label)
        Me.txtHead = CType(Me.PageHeader.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.txtPage = CType(Me.PageHeader.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.txtTotalPage = CType(Me.PageHeader.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.Label5 = CType(Me.PageHeader.Controls(4), DataDynamics.ActiveReports.Label)
        Me.Label6 = CType(Me.PageHeader.Controls(5), DataDynamics.ActiveReports.Label)
        Me.Label1 = CType(Me.PageHeader.Controls(6), DataDynamics.ActiveReports.Label)
        Me.Label3 = CType(Me.PageHeader.Controls(7), DataDynamics.ActiveReports.Label)
        Me.Label4 = CType(Me.PageHeader.Controls(8), DataDynamics.ActiveReports.Label)
        Me.txtPGMID = CType(Me.PageHeader.Controls(9), DataDynamics.ActiveReports.TextBox)
        Me.txtVer = CType(Me.PageHeader.Controls(10), DataDynamics.ActiveReports.TextBox)
        Me.txtSEQ = CType(Me.PageHeader.Controls(11), DataDynamics.ActiveReports.TextBox)
        Me.txtSYOHN_NM = CType(Me.grhHINBAN.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.txtHINBAN = CType(Me.grhHINBAN.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.Barcode = CType(Me.Detail.Controls(0), DataDynamics.ActiveReports.Barcode)
        Me.txtSYOHN_CD = CType(Me.Detail.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.txtUKIN = CType(Me.Detail.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.txtSSIZE_NM = CType(Me.Detail.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.txtCOLOR_NM = CType(Me.Detail.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.txtCOLONO = CType(Me.Detail.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.Line = CType(Me.Detail.Controls(6), DataDynamics.ActiveReports.Line)
        Me.txtTYPE_NM = CType(Me.Detail.Controls(7), DataDynamics.ActiveReports.TextBox)
    End Sub

    Private Sub RptMT1284_Out_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DataInitialize
        '開始ページの調整
        If gintIniTotalPage = 1 Then
            Label6.Left = 6.188F
            txtTotalPage.SummaryRunning = DataDynamics.ActiveReports.SummaryRunning.All
            txtPage.Visible = False
            Label5.Visible = False
        End If

        'フィールドの埋め込み
        Me.Fields.Add("PGMID")
        Me.Fields.Add("VER")
        Me.Fields.Add("SEQ")
        Me.Fields.Add("DATE")
        Me.Fields.Add("TITLE")
        Me.Fields.Add("HINBAN")
        Me.Fields.Add("SYOHN_NM")
        Me.Fields.Add("UKIN")
        Me.Fields.Add("SYOHN_CD")
        Me.Fields.Add("COLO_NO")
        Me.Fields.Add("COLOR_NM")
        Me.Fields.Add("SSIZE_NM")
        Me.Fields.Add("TYPE_NM")
        Me.Fields.Add("BARCODE")

        'ヘッダー項目
        Me.Fields("TITLE").Value = gHeaderTitle
        Me.Fields("PGMID").Value = gstrPGMID
        Me.Fields("VER").Value = gstrVER
        ' The format "#######0" prints the sequence number without grouping and keeps a single 0,
        ' so 0 prints "0" and 42 prints "42".
        Me.Fields("SEQ").Value = Format(gobjCommDB.mintPrintSEQ_999, "#######0")
        Me.Fields("DATE").Value = Format(Now, "印字日時 : yyyy年MM月dd日 HH:mm:ss")

        'クリスタルレポートのピッチ
        gcntFP.mcntFPintPbar(0) = mintDetailMax
    End Sub

    Private Sub RptMT1284_Out_FetchData(ByVal sender As Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles Me.FetchData
        ' With an empty table, the first call already sets EOF, so no detail lines are printed.
        If mintI > mintDetailMax - 1 Then
            eArgs.EOF = True
            Exit Sub
        End If

        '****************************************************
        '明細表の作成
        '****************************************************
        mRow_M = gdtbMain_Total.Rows(mintI)

        Me.Fields("HINBAN").Value = mRow_M("HINBAN")
        Me.Fields("SYOHN_NM").Value = mRow_M("SYOHN_NM")
        Me.Fields("UKIN").Value = mRow_M("UKIN")
        Me.Fields("SYOHN_CD").Value = mRow_M("SYOHN_CD")
        Me.Fields("COLO_NO").Value = mRow_M("COLO_NO")
        Me.Fields("COLOR_NM").Value = mRow_M("COLOR_NM")
        Me.Fields("SSIZE_NM").Value = mRow_M("SSIZE_NM")

        ' TYPE_CD must convert to an integer, because CInt throws on a non-numeric value or
        ' DBNull. Only codes below 2 show a barcode.
        If CInt(mRow_M("TYPE_CD")) < 2 Then
            '種別コードが０or１の場合、バーコードを表示する
            Me.txtSYOHN_CD.Visible = True
            '桁数に応じてバーコードの表示形式を切り替える
            Select Case mRow_M("SYOHN_CD").ToString.Length
                ' A 13-digit code is printed as EAN-13, and its pattern groups the digits 2-5-5-1.
                Case 13
                    Me.Barcode.Style = DataDynamics.ActiveReports.BarCodeStyle.EAN_13
                    Me.Fields("BARCODE").Value = mRow_M("SYOHN_CD")
                    Me.txtSYOHN_CD.OutputFormat = "##-#####-#####-#"
                Case 12
                    ' A 12-digit code uses UPC-A and keeps the same 13-digit display pattern.
                    Me.Barcode.Style = DataDynamics.ActiveReports.BarCodeStyle.UPC_A
                    Me.Fields("BARCODE").Value = mRow_M("SYOHN_CD")
                    Me.txtSYOHN_CD.OutputFormat = "##-#####-#####-#"
                Case 11
                    Me.Barcode.Style = DataDynamics.ActiveReports.BarCodeStyle.UPC_A
                    'The length of the parameter 'EAN13' must be 12 characters (including 1 check-digit).
                    '先頭に0をつけることで、無理やり13桁でバーコードリーダーに読ませることにする
                    Me.Fields("BARCODE").Value = mRow_M("SYOHN_CD").ToString.PadLeft(12, "0"c)
                    ' The barcode gets the code with a leading zero, for example "12345678901"
                    ' becomes "012345678901". The displayed text keeps 11 digits, grouped 5-5-1.
                    Me.txtSYOHN_CD.OutputFormat = "#####-#####-#"
                Case Else
                    ' Any other length gets no barcode and plain digits, so nothing of the previous
                    ' row's barcode is printed.
                    Me.Barcode.Style = DataDynamics.ActiveReports.BarCodeStyle.None
                    Me.txtSYOHN_CD.OutputFormat = Nothing
            End Select
            ' This value overwrites the SYOHN_CD field set earlier in this handler, so the padded
            ' value only reaches the barcode field.
            Me.Fields("SYOHN_CD").Value = mRow_M("SYOHN_CD") '表示するときは先頭0をつけずに表示する
        Else
            '上記以外はバーコードを表示しない
            Me.txtSYOHN_CD.Visible = False
            ' Codes of 2 or more hide the code text and clear the barcode style for this row.
            Me.Barcode.Style = DataDynamics.ActiveReports.BarCodeStyle.None
        End If

        Me.Fields("TYPE_NM").Value = mRow_M("TYPE_NM")

        'クリスタルレポートのピッチ
        mintI = mintI + 1
        ' mintI is increased only after the row is read, so the next call reads the following row,
        ' and the new value also equals the number of rows done.
        gcntFP.mcntFPintPbar(1) = mintI
        gcntFP.cntsubFP_Disp(6)

        ' Setting EOF to False makes the engine print the values just loaded and then call
        ' FetchData again.
        eArgs.EOF = False
    End Sub

End Class
