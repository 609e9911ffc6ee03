' One test a job, through the screen's own handlers, against the test rows of company 9.
Public Class JobTests
    ''' <summary>
    ''' xUnit builds a new instance for every test, so each test starts from the company-9 rows that
    ''' Rows writes, whatever the test before it changed.
    ''' </summary>
    Public Sub New()
        Ui.Rows()
    End Sub

    <Fact>
    Public Sub Start_ReadsSettingsSwitchesAndShowsHeaderAndKeys()
        ' VALUE1 of SUB 398 and 50 set to 1 before start is read back below as 1, 0, 1 in
        ' gintUKIN_Type, gintCOLOR_Type and gintSIZE_Type, with SUB 49 left at 0.
        Sql("UPDATE SNAME SET VALUE1 = 1 WHERE KAISYA = 9 AND MAIN = 999 AND SUB IN (398, 50)")
        Dim frm As mFrmMT1284 = Start()
        Run(Sub()
                ' Header slots 0, 1, 4, 8 and 9 are the title, DB user, store, staff code and
                ' staff name; the enabled keys are F1, F3 and F5 to F8, and the brand drop-down's
                ' table holds the two MAKER rows.
                Assert.Equal({"JANBOOK印刷", "NNS_MATE", "9", "901", "試験一郎"}, {0, 1, 4, 8, 9}.Select(Function(i) frm.CntHP.mcntHP_NAME(i)))
                Assert.Equal({1, 3, 5, 6, 7, 8}, Enumerable.Range(1, 12).Where(Function(i) frm.CntFP.mcntFPintF_FUNC(i)))
                Assert.Equal({1, 0, 1}, {gintUKIN_Type, gintCOLOR_Type, gintSIZE_Type})
                Assert.Equal(2, CType(frm.cboMAKER.DataSource, DataTable).Rows.Count)
            End Sub)
        Close(frm)
    End Sub

    ''' <summary>
    ''' Traced from Rows: T0 has one SYOHN row with a 13-digit code (type 0). T1 has two, with 11
    ''' and 12 digits (type 1), but no HINBAN row, so its name is blank. T2 has no SYOHN row, so it
    ''' adds one type-2 row with code 0 and the HINBAN price 1234. Colour and size names come from
    ''' SNAME MAIN 8 and 6 for code 1; the T1 row with code 2 has no such row and shows a blank.
    ''' </summary>
    <Fact>
    Public Sub Style_AppendsVariantsOfAllThreeTypes()
        Dim frm As mFrmMT1284 = Start()
        Assert.Empty(Enter(frm, "T0", "T1", "T2"))
        Assert.Equal({"4901234567894", "12345678905", "123456789012", "0"}, Cells(frm, "SYOHN_CD"))
        Assert.Equal({"0", "1", "1", "2"}, Cells(frm, "TYPE_CD"))
        Assert.Equal({"赤", "赤", " ", " "}, Cells(frm, "COLOR_NM"))
        Assert.Equal({"ＦＲＥＥ", "ＦＲＥＥ", " ", " "}, Cells(frm, "SSIZE_NM"))
        Assert.Equal({"1000", "500", "500", "1234"}, Cells(frm, "UKIN"))
        Assert.Equal({"商品T0", " ", " ", "商品T2"}, Cells(frm, "SYOHN_NM"))
        ' Focus stays in the style box after the entries, and an unknown style and an empty one
        ' each give one message.
        Run(Sub() Assert.Same(Member(frm, "txtHINBAN"), frm.ActiveControl))
        Assert.Equal({"品番が登録されていません。", "品番を入力してください。"}, Enter(frm, "NONE", ""))
        Run(Sub() Assert.Same(Member(frm, "txtHINBAN"), frm.ActiveControl))
        Close(frm)
    End Sub

    ''' <summary>
    ''' Staff 555 has no TANTO row, so start opens the master search. 902 has password 4321, so
    ''' typing 1 gives the wrong-password message, which Ok closes, and the search opens again. The
    ''' second pick with 4321 is accepted, and level 5 comes from 902's TANTO row.
    ''' </summary>
    <Fact>
    Public Sub Staff_UnregisteredSearches_WrongPasswordSaysSoAndSearchesAgain()
        Dim seen As New List(Of String)
        Dim frm As mFrmMT1284 = Start(555, answers:={Pick("902"), Type("1"), Ok, Pick("902"), Type("4321")}, seen:=seen)
        Assert.Equal({"マスタ検索", "パスワード", "パスワードが違います。", "マスタ検索", "パスワード"}, seen)
        Run(Sub() Assert.Equal({"902", "試験二郎"}, {frm.CntHP.mcntHP_NAME(8), frm.CntHP.mcntHP_NAME(9)}))
        Assert.Equal(5, gintIni担当Level)
        Close(frm)
    End Sub

    ''' <summary>
    ''' There is one pass per input. 92 shows its MAKER name. 99 has no row, and letters are not
    ''' checked, so both leave the label blank and the text as typed. Blank text becomes 0.
    ''' </summary>
    <Fact>
    Public Sub Brand_TypedShowsNameOnLeaving_BlankBecomesInitFrom_LettersSkipCheck()
        Dim frm As mFrmMT1284 = Start()
        Run(Sub()
                Dim txt As TextBox = CType(Member(frm, "txtMAKER"), TextBox)
                For Each s As String In {"92", "99", "", "abc"}
                    txt.Text = s
                    Key(frm, "txtMAKER", Keys.Return)
                    Assert.Equal({If(s = "92", "ブランド九二", ""), If(s = "", "0", s)}, {frm.lblMAKERNM.Text, txt.Text})
                Next
            End Sub)
        Close(frm)
    End Sub

    ''' <summary>
    ''' Home in the brand box opens the master search, which lists both company-9 brands. Setting
    ''' SelectedIndex in code does not raise SelectionChangeCommitted, which WinForms fires only on
    ''' a user's choice, so the test calls the handler itself.
    ''' </summary>
    <Fact>
    Public Sub Brand_SearchAndDropDownFillCodeAndName()
        Dim frm As mFrmMT1284 = Start()
        Dim lst As New List(Of String)
        Run(Sub()
                Dialogs(Sub() Key(frm, "txtMAKER", Keys.Home), Listed(lst, Pick("92")))
                Assert.Equal({"92", "ブランド九二"}, {CType(Member(frm, "txtMAKER"), TextBox).Text, frm.lblMAKERNM.Text})
                frm.cboMAKER.SelectedIndex = 0
                Handler(frm, "cboMAKER_SelectionChangeCommitted", frm.cboMAKER, EventArgs.Empty)
                Assert.Equal({"91", "ブランド九一"}, {CType(Member(frm, "txtMAKER"), TextBox).Text, frm.lblMAKERNM.Text})
            End Sub)
        Assert.Equal({"91", "92"}, lst)
        Close(frm)
    End Sub

    ''' <summary>
    ''' With no brand typed, Home in the style box first opens a brand search. After 92 is picked, a
    ''' second search lists only brand 92's styles, and the picked T2 is entered as if typed. The
    ''' first search window must already be disposed when the test checks it.
    ''' </summary>
    <Fact>
    Public Sub Style_SearchAsksBrandFirstThenListsItsStylesAndAppendsPick()
        Dim frm As mFrmMT1284 = Start()
        Dim lst As New List(Of String)
        Dim dlg As Form = Nothing
        Run(Sub()
                Dim seen As List(Of String) = Dialogs(Sub() Key(frm, "txtHINBAN", Keys.Home), Sub(f)
                                                                                               dlg = f
                                                                                               Pick("92")(f)
                                                                                           End Sub, Listed(lst, Pick("T2")))
                Assert.Equal({"マスタ検索", "マスタ検索"}, seen)
                Assert.True(dlg.IsDisposed)
            End Sub)
        Assert.Equal({"T2", "X2", "X3", "X4"}, lst)
        Assert.Equal({"T2"}, Cells(frm, "HINBAN"))
        Close(frm)
    End Sub

    ''' <summary>
    ''' T1 gives two rows. The first click leaves only 12345678905, so the removed row is
    ''' 123456789012, the active one. The second click empties the grid, and the third finds no row
    ''' and gives the only message.
    ''' </summary>
    <Fact>
    Public Sub DeleteRow_RemovesActiveRow_WithNoRowSaysSo()
        Dim frm As mFrmMT1284 = Start()
        Enter(frm, "T1")
        Dim seen As List(Of String) = Nothing
        Run(Sub() seen = Dialogs(Sub()
                                     frm.btnDeleteRow.PerformClick()
                                     Assert.Equal({"12345678905"}, Enumerable.Range(0, frm.mrsMEISAI.MaxMRows).Select(Function(i) frm.mrsMEISAI(i, "SYOHN_CD").Value.ToString))
                                     frm.btnDeleteRow.PerformClick()
                                     frm.btnDeleteRow.PerformClick()
                                 End Sub))
        Assert.Equal({"品番が入力されていません。"}, seen)
        Close(frm)
    End Sub

    ''' <summary>
    ''' F3 empties both the grid and the brand box.
    ''' </summary>
    <Fact>
    Public Sub Cancel_F3ClearsInputsAndGrid()
        Dim frm As mFrmMT1284 = Start()
        Enter(frm, "T0")
        Run(Sub() CType(Member(frm, "txtMAKER"), TextBox).Text = "91")
        FKey(frm, 3)
        Assert.Empty(Cells(frm, "HINBAN"))
        Run(Sub() Assert.Equal("", CType(Member(frm, "txtMAKER"), TextBox).Text))
        Close(frm)
    End Sub
End Class

Public Class OutputTests
    Public Sub New()
        Ui.Rows()
    End Sub

    ''' <summary>
    ''' Preview, print, PDF and CSV (F5 to F8) each refuse an empty grid with the same single
    ''' message and open no other window.
    ''' </summary>
    <Fact>
    Public Sub Outputs_WithEmptyGridSaySo()
        Dim frm As mFrmMT1284 = Start()
        For Each n As Integer In {5, 6, 7, 8}
            Assert.Equal({"品番が入力されていません。"}, FKey(frm, n))
        Next
        Close(frm)
    End Sub

    <Fact>
    Public Sub Csv_F8WritesTitleHeaderAndRows_CancelSaysSo()
        ' A new GUID in the name keeps runs from meeting an old file.
        Dim strFile As String = Path.Combine(Path.GetTempPath, "mt1284_" & Guid.NewGuid.ToString("N") & ".csv")
        Dim frm As mFrmMT1284 = Start()
        Enter(frm, "T0", "T2")
        FKey(frm, 8, SaveAs(strFile))
        ' Expected lines are the title with the program id, then the header, then one line per
        ' grid row. T0 has colour number 1 and a blank last column. T2 has blanks for colour and
        ' size, code 0 and the not-registered note.
        Assert.Equal({"JANBOOK印刷(MT1284)", "品番,商品名,売価(税抜),カラー番号,カラー名,サイズ名,商品コード",
                      "T0,商品T0,1000,1,赤,ＦＲＥＥ,4901234567894, ", "T2,商品T2,1234,0, , ,0,商品MF内登録なし"}, File.ReadAllLines(strFile, SJIS))
        ' GetTempPath ends in a slash, and the remembered CSV folder is kept without one.
        Assert.Equal(Path.GetTempPath.TrimEnd("/"c), gstrIniCSV_WRITE_PATHLast)
        Run(Sub() Assert.Equal("ＣＳＶファイルの作成が終了しました。", frm.CntFP.mcntFPstrMsg))
        ' Ok only closes the save window, which counts as cancelling the job.
        FKey(frm, 8, Ok)
        Run(Sub() Assert.Equal("処理を中止しました。", frm.CntFP.mcntFPstrMsg))
        Close(frm)
    End Sub

    ''' <summary>
    ''' T1 has two grid rows, yet three styles give three pages.
    ''' </summary>
    <Fact>
    Public Sub Pdf_F7WritesOnePageAStyle()
        Dim strFile As String = Path.Combine(Path.GetTempPath, "mt1284_" & Guid.NewGuid.ToString("N") & ".pdf")
        Dim frm As mFrmMT1284 = Start()
        Enter(frm, "T0", "T1", "T2")
        FKey(frm, 7, SaveAs(strFile))
        Dim strPdf As String = File.ReadAllText(strFile, Text.Encoding.ASCII)
        Assert.StartsWith("%PDF", strPdf)
        ' The \b keeps /Type /Pages, the page tree node, out of the count.
        Assert.Equal(3, Text.RegularExpressions.Regex.Matches(strPdf, "/Type\s*/Page\b").Count)
        FKey(frm, 7, Ok)
        Run(Sub() Assert.Equal("処理を中止しました。", frm.CntFP.mcntFPstrMsg))
        Close(frm)
    End Sub

    <Fact>
    Public Sub Preview_F5ShowsThePages()
        Dim frm As mFrmMT1284 = Start()
        Enter(frm, "T0", "T1")
        Dim intPages As Integer
        ' The preview window holds one PictureBox per page; closing it lets FKey return.
        FKey(frm, 5, Sub(f)
                         intPages = Find(Of PictureBox)(f).Count
                         f.Close()
                     End Sub)
        Assert.Equal(2, intPages)
        Close(frm)
    End Sub

    ''' <summary>
    ''' Printing shows up only as a new file in $HOME/PDF. The test counts the files first, expects
    ''' F6 to give no message, and after closing the form polls every half second for up to 30
    ''' seconds until the count grows.
    ''' </summary>
    <Fact>
    Public Sub Print_F6PutsAJobOnThePdfQueue()
        Dim strDir As String = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")
        Dim intBefore As Integer = If(Directory.Exists(strDir), Directory.GetFiles(strDir).Length, 0)
        Dim frm As mFrmMT1284 = Start()
        Enter(frm, "T0")
        Assert.Empty(FKey(frm, 6))
        Close(frm)
        Dim tmEnd As Date = Now.AddSeconds(30)
        While Now < tmEnd AndAlso If(Directory.Exists(strDir), Directory.GetFiles(strDir).Length, 0) <= intBefore
            Threading.Thread.Sleep(500)
        End While
        Assert.True(Directory.GetFiles(strDir).Length > intBefore)
    End Sub

    ''' <summary>
    ''' Starting as unregistered staff 555 and picking 901 makes F1 write 901, its TANTO level 3 and
    ''' the CSV folder set just before into the settings file. The Oracle connection must then be
    ''' closed and the form gone.
    ''' </summary>
    <Fact>
    Public Sub Exit_F1WritesStaffLevelAndCsvFolderBackAndCloses()
        Dim frm As mFrmMT1284 = Start(555, answers:={Pick("901")})
        Run(Sub() gstrIniCSV_WRITE_PATHLast = "/var/tmp")
        FKey(frm, 1)
        Dim strIni As String = File.ReadAllText(Path.Combine(IniDir, "MATE初期設定.xml"), SJIS)
        Assert.Contains("<Xml担当者>901</Xml担当者>", strIni)
        Assert.Contains("<Xml担当Level>3</Xml担当Level>", strIni)
        Assert.Contains("<XmlCSV_WRITE_PATHLast>/var/tmp</XmlCSV_WRITE_PATHLast>", strIni)
        Assert.Equal(ConnectionState.Closed, mcnnMate.State)
        Run(Sub() Assert.True(frm.IsDisposed OrElse Not frm.Visible))
    End Sub
End Class
