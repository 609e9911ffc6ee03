' The rules and error paths the jobs rest on: switches, tax rounding, screen definition,
' report switches and the staff check's other branches.
Imports AR = DataDynamics.ActiveReports

Public Class RuleTests
    Public Sub New()
        Ui.Rows()
    End Sub

    <Fact>
    Public Sub Price_WithTaxSwitch_RoundsByHasuAndTakesRate2FromZdate()
        ' With SUB 398 on, styles without a SYOHN row are priced from HINBAN's 1234 by the TAXMF
        ' row their BUMON row points to. 901→91 and 902→92 give 1333 from 1332.72. 903→93, whose
        ' fourth column is 0, truncates to 1332. 904→94 has a past ZDATE of 20000101, so the
        ' second rate 10 gives 1357.4, which becomes 1357. T0 has a SYOHN row and shows its stored
        ' 1100.
        Sql("UPDATE SNAME SET VALUE1 = 1 WHERE KAISYA = 9 AND MAIN = 999 AND SUB = 398")
        Dim frm As mFrmMT1284 = Start()
        Enter(frm, "T2", "X2", "X3", "X4", "T0")
        Assert.Equal({"1333", "1333", "1332", "1357", "1100"}, Cells(frm, "UKIN"))
        Close(frm)
    End Sub

    <Fact>
    Public Sub Names_WithSwitchesComeFromTheRow()
        ' With SUB 49 and 50 on, the colour and size names are taken from the SYOHN row (あか, フリー)
        ' instead of SNAME MAIN 8 and 6.
        Sql("UPDATE SNAME SET VALUE1 = 1 WHERE KAISYA = 9 AND MAIN = 999 AND SUB IN (49, 50)")
        Dim frm As mFrmMT1284 = Start()
        Enter(frm, "T0")
        Assert.Equal({"あか", "フリー"}, {Cells(frm, "COLOR_NM")(0), Cells(frm, "SSIZE_NM")(0)})
        Close(frm)
    End Sub

    ''' <summary>
    ''' Staff 902 from the settings file is accepted with no window, though its TANTO row has a
    ''' password. Staff 0 opens the search, and closing it opens it again. 901, whose password is 0,
    ''' is then taken with no password window.
    ''' </summary>
    <Fact>
    Public Sub Staff_FromSettingsAcceptedWithoutPassword_CancelledSearchOpensAgain()
        Dim seen As New List(Of String)
        Dim frm As mFrmMT1284 = Start(902, seen:=seen)
        Assert.Empty(seen)
        Run(Sub() Assert.Equal("試験二郎", frm.CntHP.mcntHP_NAME(9)))
        Close(frm)
        frm = Start(0, answers:={Ok, Pick("901")}, seen:=seen)
        Assert.Equal({"マスタ検索", "マスタ検索"}, seen)
        Run(Sub() Assert.Equal("試験一郎", frm.CntHP.mcntHP_NAME(9)))
        Close(frm)
    End Sub

    ''' <summary>
    ''' Closing the brand search without a pick gives the brand-first message instead of a style
    ''' search.
    ''' </summary>
    <Fact>
    Public Sub StyleSearch_WithoutBrandPickSaysBrandFirst()
        Dim frm As mFrmMT1284 = Start()
        Dim seen As List(Of String) = Nothing
        Run(Sub() seen = Dialogs(Sub() Key(frm, "txtHINBAN", Keys.Home), Ok))
        Assert.Equal({"マスタ検索", "品番検索を使用する場合はブランドを入力してください。"}, seen)
        Close(frm)
    End Sub

    <Fact>
    Public Sub Definition_EditedChangesScreen_BrokenSaysSoAndCloses()
        Try
            Dim frm As mFrmMT1284 = Start()
            Run(Sub() Assert.Equal({"品番 *:", "128"}, {frm.lblHINBAN.Text, CStr(CType(Member(frm, "txtHINBAN"), TextBox).Top)}))
            Close(frm)
            Dim strDef As String = File.ReadAllText(DefinitionFile, SJIS)
            ' The edits rename the style label, change its position numbers, turn the brand line's
            ' 0001 into 0000 and set the printer.
            strDef = strDef.Replace("品番 *:", "スタイル *:").Replace(",0288,0128,", ",0300,0140,").Replace("ブランド *:       ,0001,", "ブランド *:       ,0000,").Replace("<Xmlプリンター />", "<Xmlプリンター>PDF</Xmlプリンター>")
            File.WriteAllText(DefinitionFile, strDef, SJIS)
            frm = Start()
            Dim lst As New List(Of String)
            Run(Sub()
                    ' After the edits, the box sits at Top 140 and Left 444, the brand drop-down
                    ' has no table, and the style search goes straight to every style of company
                    ' 9.
                    Assert.Equal({"スタイル *:", "140", "444", "PDF"}, {frm.lblHINBAN.Text, CStr(CType(Member(frm, "txtHINBAN"), TextBox).Top), CStr(CType(Member(frm, "txtHINBAN"), TextBox).Left), gstrPrinterNm})
                    Assert.Null(frm.cboMAKER.DataSource)
                    Dialogs(Sub() Key(frm, "txtHINBAN", Keys.Home), Listed(lst, Ok))
                End Sub)
            Assert.Equal({"T0", "T2", "X2", "X3", "X4"}, lst)
            Close(frm)
            ' A file cut off mid-tag gives the read-error message, and the form closes.
            File.WriteAllText(DefinitionFile, "<XmlData><Xml名称>", SJIS)
            Dim seen As New List(Of String)
            frm = Start(seen:=seen)
            Assert.Equal({"画面定義ファイルが読めません。処理を終了します。"}, seen)
            Run(Sub() Assert.True(frm.IsDisposed OrElse Not frm.Visible))
        Finally
            ' The file is deleted however the test ends, so neither the edited nor the broken
            ' definition is left for later tests.
            File.Delete(DefinitionFile)
        End Try
    End Sub

    <Fact>
    Public Sub Report_TotalPageSwitchHidesPageNumberAndCountsOverReport()
        ' TotalPage 1 in the settings hides the page number and its label and makes the total-page
        ' box count over the whole report.
        Dim frm As mFrmMT1284 = Start(strTotalPage:="1")
        Enter(frm, "T0")
        Run(Sub()
                ' Fncデータ取得実行 runs first so the report has the entered rows; one style gives one
                ' page.
                Handler(frm, "Fncデータ取得実行")
                Dim rpt As New RptMT1284_Out
                rpt.Run()
                Assert.False(CType(Member(rpt, "txtPage"), AR.TextBox).Visible)
                Assert.False(CType(Member(rpt, "Label5"), AR.Label).Visible)
                Assert.Equal(AR.SummaryRunning.All, CType(Member(rpt, "txtTotalPage"), AR.TextBox).SummaryRunning)
                Assert.Equal(1, rpt.Document.Pages.Count)
            End Sub)
        Close(frm)
    End Sub

    <Fact>
    Public Sub Report_BarcodeStyleFollowsCodeLength_NoneForType2()
        ' This row gives T1 a third code, of ten digits.
        Sql("INSERT INTO SYOHN VALUES (9, 9, 1234567890, 'T1', 91, 'しろ', 3, 'Ｌ', 3, 500, 550)")
        Dim frm As mFrmMT1284 = Start()
        Enter(frm, "T0", "T1", "T2")
        Dim lst As New List(Of String)
        Run(Sub()
                Handler(frm, "Fncデータ取得実行")
                Dim rpt As New RptMT1284_Out
                ' DataInitialize and FetchData are called by hand instead of Run, so each record's
                ' barcode style, field and code box can be read straight after it is fetched. The
                ' single FetchEventArgs is reused until EOF.
                Handler(rpt, "RptMT1284_Out_DataInitialize", rpt, EventArgs.Empty)
                Dim e As New AR.ActiveReport.FetchEventArgs
                Do
                    Handler(rpt, "RptMT1284_Out_FetchData", rpt, e)
                    If e.EOF Then Exit Do
                    lst.Add(CType(Member(rpt, "Barcode"), AR.Barcode).Style.ToString & " " & rpt.Fields("BARCODE").Value.ToString & " " & CType(Member(rpt, "txtSYOHN_CD"), AR.TextBox).Visible & " " & CType(Member(rpt, "txtSYOHN_CD"), AR.TextBox).OutputFormat)
                Loop
            End Sub)
        ' T0's 13-digit code gives EAN_13. T1's 11-digit code gives UPC_A with a leading 0, and
        ' its 12-digit code UPC_A. The ten-digit code gives no barcode but still shows its number.
        ' T2 gives no barcode and a hidden number.
        Assert.Equal({"EAN_13 4901234567894 True ##-#####-#####-#", "UPC_A 012345678905 True #####-#####-#", "UPC_A 123456789012 True ##-#####-#####-#",
                      "None 123456789012 True ", "None 123456789012 False "}, lst)
        Close(frm)
    End Sub
End Class
