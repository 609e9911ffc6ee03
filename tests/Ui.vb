' Test helpers: one UI thread for every form, answers to modal windows, the screen's private
' members, the test rows (company 9, store 9) and the settings file the program starts on.
Imports System.Reflection
Imports System.Threading
Imports Npgsql

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module Ui
    ''' <summary>
    ''' Hidden control that owns the one UI thread; every Invoke goes through it, and it lives for
    ''' the whole test run.
    ''' </summary>
    Private mctl As Control
    ''' <summary>
    ''' Exception handed over from Application.ThreadException; Run reads it and clears it after
    ''' each act.
    ''' </summary>
    Private merr As Exception
    Public ReadOnly SJIS As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' Used only by Sql, through Npgsql, to write the test rows.
    ''' </summary>
    Public Const Cnn As String = "Host=127.0.0.1;Database=mate;Username=nns_mate;Password=nns_mate"

    ''' <summary>Runs act on the UI thread and passes on what it or an event handler throws.</summary>
    Public Sub Run(ByVal act As Action)
        ' The first call starts the thread. Reading Handle creates the window handle on that
        ' thread, which Invoke needs, and ready makes the caller wait until it exists.
        ' Application.Run with no form keeps the message loop going, and IsBackground lets the
        ' process end anyway.
        If mctl Is Nothing Then
            Dim ready As New ManualResetEvent(False)
            Dim thd As New Thread(Sub()
                                      mctl = New Control
                                      AddHandler Application.ThreadException, Sub(s, e) merr = e.Exception
                                      Dim h As IntPtr = mctl.Handle
                                      ready.Set()
                                      Application.Run()
                                  End Sub) With {.IsBackground = True}
            thd.SetApartmentState(ApartmentState.STA)
            thd.Start()
            ready.WaitOne()
        End If
        Dim err As Exception = Nothing
        ' Invoke waits until the lambda has finished, so err can be read just after.
        mctl.Invoke(Sub()
                        Try
                            act()
                        Catch ex As Exception
                            err = ex
                        End Try
                        ' An exception in an event handler reaches Application.ThreadException instead.
                        If err Is Nothing Then err = merr
                        merr = Nothing
                    End Sub)
        ' The message carries err.ToString, so the UI thread's stack trace reaches the test
        ' output.
        If err IsNot Nothing Then Throw New Exception(err.ToString, err)
    End Sub

    ''' <summary>Runs act; each modal window it opens is noted (a message box by its text) and handed to the next answer, or closed.</summary>
    Public Function Dialogs(ByVal act As Action, ByVal ParamArray answers() As Action(Of Form)) As List(Of String)
        ' The WinForms timer ticks on the UI thread, and ticks still arrive while a modal window's
        ' own loop runs inside act. That is how windows opened by act get answered, checked every
        ' 150 ms.
        Dim seen As New List(Of String)
        Dim queue As New Queue(Of Action(Of Form))(answers)
        Dim handled As New HashSet(Of Form)
        Dim tmr As New System.Windows.Forms.Timer With {.Interval = 150}
        AddHandler tmr.Tick, Sub()
                                 ' A handled form that has been hidden drops out of the set, so
                                 ' the same form object shown again is answered again.
                                 handled.RemoveWhere(Function(f) Not f.Visible)
                                 For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                                     ' HashSet.Add is False for a form already handled, so no
                                     ' window is answered twice while it stays open.
                                     If f.Visible AndAlso f.Modal AndAlso handled.Add(f) Then
                                         ' A form with a private msgbox_text field is noted by
                                         ' that text; any other form is noted by its title.
                                         Dim fi As FieldInfo = f.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                         seen.Add(If(fi Is Nothing, f.Text, CStr(fi.GetValue(f))))
                                         ' Answers are used in the order the windows appear; once
                                         ' they run out, later windows are just closed.
                                         If queue.Count > 0 Then queue.Dequeue()(f) Else f.Close()
                                     End If
                                 Next
                             End Sub
        tmr.Start()
        Try
            act()
        Finally
            ' Disposing stops the timer, so nothing is answered after act returns, even when act
            ' throws.
            tmr.Dispose()
        End Try
        Return seen
    End Function

    ''' <summary>
    ''' Depth-first in Controls order, so nested children are included after their parent.
    ''' </summary>
    Public Function Find(Of T As Control)(ByVal parent As Control) As List(Of T)
        Dim lst As New List(Of T)
        For Each c As Control In parent.Controls
            If TypeOf c Is T Then lst.Add(CType(c, T))
            lst.AddRange(Find(Of T)(c))
        Next
        Return lst
    End Function

    Public Sub Click(ByVal f As Form, ByVal strText As String)
        ' First throws InvalidOperationException when no button has that text.
        Find(Of Button)(f).First(Function(b) b.Text = strText).PerformClick()
    End Sub

    ''' <summary>Picks the row whose code is strCode in the master search.</summary>
    Public Function Pick(ByVal strCode As String) As Action(Of Form)
        ' The item's Text is the code column, and First throws when no listed row has strCode.
        Return Sub(f)
                   Find(Of ListView)(f)(0).Items.Cast(Of ListViewItem).First(Function(i) i.Text = strCode).Selected = True
                   Click(f, "OK")
               End Sub
    End Function

    ''' <summary>Notes the codes the master search lists into lst, then hands the window to answer.</summary>
    Public Function Listed(ByVal lst As List(Of String), ByVal answer As Action(Of Form)) As Action(Of Form)
        Return Sub(f)
                   lst.AddRange(Find(Of ListView)(f)(0).Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
                   answer(f)
               End Sub
    End Function

    ''' <summary>
    ''' Closes without pressing OK; in the master search that leaves nothing picked, and for a
    ''' message box it dismisses it.
    ''' </summary>
    Public ReadOnly Ok As Action(Of Form) = Sub(f) f.Close()

    Public Function Type(ByVal strText As String) As Action(Of Form)
        Return Sub(f)
                   ' Uses the window's first text box, which in the password dialog is the only
                   ' one.
                   Find(Of TextBox)(f)(0).Text = strText
                   Click(f, "OK")
               End Sub
    End Function

    ''' <summary>Answers the save dialog with the file strFile.</summary>
    Public Function SaveAs(ByVal strFile As String) As Action(Of Form)
        Return Sub(f)
                   ' The editable combo box is taken as the file-name box; the Save button's text
                   ' depends on the UI language.
                   Find(Of ComboBox)(f).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = strFile
                   Find(Of Button)(f).First(Function(b) b.Text = "Save" OrElse b.Text = "保存").PerformClick()
               End Sub
    End Function

    Public Function Member(ByVal obj As Object, ByVal strName As String) As Object
        Dim flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance
        Dim pi As PropertyInfo = obj.GetType.GetProperty(strName, flags)
        ' A property is tried before a field. When neither exists, GetField gives Nothing and the
        ' call throws NullReferenceException.
        Return If(pi IsNot Nothing, pi.GetValue(obj), obj.GetType.GetField(strName, flags).GetValue(obj))
    End Function

    ''' <summary>Calls the screen's own (private) handler.</summary>
    Public Function Handler(ByVal obj As Object, ByVal strName As String, ByVal ParamArray args() As Object) As Object
        ' Looked up by name alone, so an overloaded name would throw AmbiguousMatchException.
        Return obj.GetType.GetMethod(strName, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(obj, args)
    End Function

    Public Sub Key(ByVal frm As mFrmMT1284, ByVal strControl As String, ByVal k As Keys)
        Dim ctl As Control = CType(Member(frm, strControl), Control)
        ' Focus is set first, so the handler sees the box as active, as after a real key press.
        frm.ActiveControl = ctl
        ' Enter goes through the box's own key handling, as the keyboard does; Home reaches the form first (KeyPreview).
        If k = Keys.Return Then Handler(ctl, "OnKeyDown", New KeyEventArgs(k)) Else Handler(frm, "FrmMt1284_KeyDown", ctl, New KeyEventArgs(k))
    End Sub

    Public Sub Sql(ByVal strSql As String)
        ' Each call opens its own connection; one string may hold several statements separated by
        ' semicolons, as Rows sends.
        Using c As New NpgsqlConnection(Cnn)
            c.Open()
            Call New NpgsqlCommand(strSql, c).ExecuteNonQuery()
        End Using
    End Sub

    Public Sub Rows()
        ' Every company-9 row of the seven tables is deleted, then fresh rows are written. Staff
        ' 901 has password 0 and level 3, and 902 has 4321 and 5. There are two brands and the
        ' three MAIN 999 switches, all 0. Colour and size names exist for code 1. There are five
        ' styles, BUMON rows pair 901 to 904 with TAXMF 91 to 94, and the SYOHN codes have 13, 12
        ' and 11 digits.
        Sql("DELETE FROM TANTO WHERE KAISYA = 9; DELETE FROM MAKER WHERE KAISYA = 9; DELETE FROM SNAME WHERE KAISYA = 9;" &
            "DELETE FROM HINBAN WHERE KAISYA = 9; DELETE FROM SYOHN WHERE KAISYA = 9; DELETE FROM BUMON WHERE KAISYA = 9; DELETE FROM TAXMF WHERE KAISYA = 9;" &
            "INSERT INTO TANTO VALUES (9, 901, '試験一郎', 0, 3), (9, 902, '試験二郎', 4321, 5);" &
            "INSERT INTO MAKER VALUES (9, 91, 'ブランド九一'), (9, 92, 'ブランド九二');" &
            "INSERT INTO SNAME VALUES (9, 999, 398, '', 0), (9, 999, 49, '', 0), (9, 999, 50, '', 0), (9, 8, 1, '赤', 0), (9, 6, 1, 'ＦＲＥＥ', 0);" &
            "INSERT INTO HINBAN VALUES (9, 91, 'T0', '商品T0', '赤', 901, 1000), (9, 92, 'T2', '商品T2', '青', 901, 1234)," &
            " (9, 92, 'X2', '商品X2', '青', 902, 1234), (9, 92, 'X3', '商品X3', '青', 903, 1234), (9, 92, 'X4', '商品X4', '青', 904, 1234);" &
            "INSERT INTO BUMON VALUES (9, 901, 91), (9, 902, 92), (9, 903, 93), (9, 904, 94);" &
            "INSERT INTO TAXMF VALUES (9, 91, 0, 1, 8, 10), (9, 92, 0, 2, 8, 10), (9, 93, 0, 0, 8, 10), (9, 94, 20000101, 1, 8, 10);" &
            "INSERT INTO SYOHN VALUES (9, 9, 4901234567894, 'T0', 91, 'あか', 1, 'フリー', 1, 1000, 1100)," &
            " (9, 9, 123456789012, 'T1', 91, 'しろ', 2, 'Ｍ', 2, 500, 550), (9, 9, 12345678905, 'T1', 91, 'しろ', 1, 'Ｓ', 1, 500, 550)")
    End Sub

    Public ReadOnly Property IniDir As String
        Get
            Return Path.Combine(Application.StartupPath, "INI")
        End Get
    End Property

    ''' <summary>Writes the shipped settings file for company 9, store 9 and the staff, and resets the module as a new start has it.</summary>
    Public Function Start(Optional ByVal lngStaff As Long = 901, Optional ByVal strTotalPage As String = "0", Optional ByVal answers() As Action(Of Form) = Nothing, Optional ByVal seen As List(Of String) = Nothing) As mFrmMT1284
        ' The shipped copy beside the test assembly is read each time, so what an earlier test
        ' wrote, such as F1's save, does not carry over. Each search string includes the following
        ' '<', so only the exact value 1 or 0 is replaced; a string not found leaves that setting
        ' unchanged.
        Dim strIni As String = File.ReadAllText(Path.Combine(Path.GetDirectoryName(New Uri(GetType(Ui).Assembly.CodeBase).LocalPath), "INI", "MATE初期設定.xml"), SJIS)
        strIni = strIni.Replace("<Xml会社>1<", "<Xml会社>9<").Replace("<Xml店舗>1<", "<Xml店舗>9<").Replace("<Xml担当者>1<", "<Xml担当者>" & lngStaff & "<").Replace("<XmlTotalPage>0<", "<XmlTotalPage>" & strTotalPage & "<")
        Directory.CreateDirectory(IniDir)
        File.WriteAllText(Path.Combine(IniDir, "MATE初期設定.xml"), strIni, SJIS)
        Dim frm As mFrmMT1284 = Nothing
        ' The module's globals are reset on the UI thread before the form is built from them.
        Run(Sub()
                gobjCommDB = New clsCommDB.mclsCommDB
                gobjTanto = New clsTANTO.mclsTANTO
                gobjMaker = New clsMAKER.mclsMAKER
                gdtbMaker = Nothing
                gblnChk_Cancel = False
                gdtbMain = New DataTable
                mcnnMate = New System.Data.OracleClient.OracleConnection
                frm = New mFrmMT1284
                ' Windows opened during start (staff search, password, messages) are answered in
                ' turn. DoEvents lets the messages queued by Show run before the timer stops.
                Dim lst As List(Of String) = Dialogs(Sub()
                                                         frm.Show()
                                                         Application.DoEvents()
                                                     End Sub, If(answers, New Action(Of Form)() {}))
                If seen IsNot Nothing Then seen.AddRange(lst)
            End Sub)
        Return frm
    End Function

    ''' <summary>Enters styles as the user does: text, then Enter.</summary>
    Public Function Enter(ByVal frm As mFrmMT1284, ByVal ParamArray strHinban() As String) As List(Of String)
        Dim seen As New List(Of String)
        Run(Sub()
                For Each s As String In strHinban
                    CType(Member(frm, "txtHINBAN"), TextBox).Text = s
                    ' Each style gets its own Dialogs, so the messages come back in the order the
                    ' styles were entered.
                    seen.AddRange(Dialogs(Sub() Key(frm, "txtHINBAN", Keys.Return)))
                Next
            End Sub)
        Return seen
    End Function

    Public Function Cells(ByVal frm As mFrmMT1284, ByVal strKey As String) As List(Of String)
        Dim lst As New List(Of String)
        Run(Sub()
                For i As Integer = 0 To frm.mrsMEISAI.MaxMRows - 1
                    ' One entry per row counted by MaxMRows; Convert.ToString turns a Nothing
                    ' value into an empty string.
                    lst.Add(Convert.ToString(frm.mrsMEISAI(i, strKey).Value))
                Next
            End Sub)
        Return lst
    End Function

    ''' <summary>Presses function key n as the user does, answering the windows it opens.</summary>
    Public Function FKey(ByVal frm As mFrmMT1284, ByVal n As Integer, ByVal ParamArray answers() As Action(Of Form)) As List(Of String)
        Dim seen As List(Of String) = Nothing
        ' F1 to F12 are consecutive Keys values, so n = 8 gives Keys.F8. The form is passed as
        ' sender.
        Run(Sub() seen = Dialogs(Sub() Handler(frm, "FrmMt1284_KeyDown", frm, New KeyEventArgs(Keys.F1 + n - 1)), answers))
        Return seen
    End Function

    Public ReadOnly Property DefinitionFile As String
        Get
            Return Application.StartupPath & "\INI\MT1284_JANBOOK印刷.xml"
        End Get
    End Property

    Public Sub Close(ByVal frm As mFrmMT1284)
        ' Closing runs on the UI thread, which owns the form.
        Run(Sub() frm.Close())
    End Sub
End Module
