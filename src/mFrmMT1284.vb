' Drives a screen that collects product rows by hinban into a grid and sends them to a report
' preview, an immediate print, a PDF or a CSV file. At load it opens or borrows the shared
' database connection and reads company settings into globals. It then loads a Shift_JIS XML
' screen definition whose comma lines are split into the global item, report-header and command
' tables that position the brand and hinban inputs. Each hinban lookup appends rows to the grid.
' Each output key first copies the grid into gdtbMain_Total, which the CSV writer reads row by
' row.
Imports System.Drawing.Printing
Imports System.Data.OracleClient
Imports DataDynamics.ActiveReports
Imports System.IO
Imports System.Xml.Serialization
Imports VB = Microsoft.VisualBasic

Public Class mFrmMT1284

	'---------------------------
	'DBアクセス用変数
	'---------------------------
	
	'DBオープン有無フラグ用
	Private mblnDBOpen As Boolean
	
	'--------------------------
	'他処理呼出用変数
	'--------------------------
	Private mstrCommand As String
	
	'----------------
	'レコード宣言
	'----------------
	
	Public mXml画面定義 As XmlData
	''' <summary>
	''' Relative path of the screen definition. subXml_画面定義_Read prefixes it with either the system
	''' directory or the application startup path.
	''' </summary>
	Public mstr画面定義_File As String = "\INI\MT1284_JANBOOK印刷.xml"
	''' <summary>
	''' Resolved full path of the definition file. subXML_NoFile writes a default definition back to
	''' this same path when none exists.
	''' </summary>
	Public mstrXml画面定義_File As String
	
	''' <summary>
	''' Both reading and writing of the definition file use this encoding, so a file saved in
	''' another encoding would not deserialize its Japanese text correctly.
	''' </summary>
	Public Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
	''' <summary>
	''' One serializer for XmlData, used for both the read in subXml_画面定義_Read and the default write
	''' in subXML_NoFile.
	''' </summary>
	Public serializer As New System.Xml.Serialization.XmlSerializer(GetType(XmlData))
	
	''' <summary>
	''' Runs the CSV export: sets up the shared save-file dialog fields on gobjCommDB, runs it, and
	''' on status 0 writes the title line, the column line and one line per gdtbMain_Total row. The
	''' path that was used is remembered for the next run only when every write succeeds.
	''' </summary>
	Private Sub subＣＳＶ書出処理()
		'-------------------------------------------------------------------------------
		'   機能　　：ＣＳＶ書出処理
		'   備考　　：
		'-----------------------------------------------------------------------------------------------------------------------
		Dim intCSV_Write_Status As Integer
		
		' Message 26 is shown in the function panel before the save dialog opens and again after
		' it succeeds, while the data lines are being written.
		If gobjCommDB.FncGET_MSG(26, 26) Then
			CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
		End If
		CntFP.cntsubFP_Disp(5)
		
		' Both full-width and half-width spaces are removed from the report title before it is
		' used. With the default title "JANBOOK印刷" the dialog title becomes "JANBOOK印刷ＣＳＶ書出し".
		gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"
		
		If gintIniCSV_WRITE_Last = 1 Then
			gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
		Else
			gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
		End If
		
		' Default file name is the space-stripped title, an underscore, the program ID and ".csv",
		' for example "JANBOOK印刷_" followed by gstrPGMID and ".csv".
		gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"
		
		gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
		gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"
		' The dialog result comes back in mintCSV_Write_Status: 0 means a path was chosen, 1 an
		' error, 2 a cancel. Any other value falls through to message 20.
		Call gobjCommDB.pfcCSV_Write_Main()
		
		' Status is copied into a local before branching so that each branch tests the same value.
		intCSV_Write_Status = gobjCommDB.mintCSV_Write_Status
		
		If intCSV_Write_Status = 0 Then
			If gobjCommDB.FncGET_MSG(26, 26) Then
				CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
			End If
			CntFP.cntsubFP_Disp(5)
			
			' The head and item writes are chained, so a failed title line stops the export before
			' any data line is written.
			If fncCSV_Write_Head() Then
				If fncCSV_Write_Item() Then
					If gobjCommDB.FncGET_MSG(27, 27) Then
						CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
					End If
					CntFP.cntsubFP_Disp(5)
					' Stored only after both writes return True. FormClosed later saves this value
					' into the initial-settings XML.
					gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
				End If
			End If
			
		ElseIf intCSV_Write_Status = 1 Then '"1" エラー
			' Message 21 goes to the function panel instead of a message box, unlike the per-line
			' write failures, which use MsgBox.
			If gobjCommDB.FncGET_MSG(21, 21) Then
				CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
			End If
			CntFP.cntsubFP_Disp(5)
			
		ElseIf intCSV_Write_Status = 2 Then '"2" 中止
			If gobjCommDB.FncGET_MSG(23, 23) Then
				CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
			End If
			CntFP.cntsubFP_Disp(5)
			
		Else
			If gobjCommDB.FncGET_MSG(20, 20) Then
				CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
			End If
			CntFP.cntsubFP_Disp(5)
			
		End If
		
	End Sub
	
	''' <summary>
	''' Writes the first CSV line, "title(program ID)" followed by CRLF, and then the column-name
	''' line. It returns False if either write fails.
	''' </summary>
	Private Function fncCSV_Write_Head() As Boolean
		
		Dim blnRet As Boolean
		' The line ends with an explicit vbCrLf, while the other lines are passed without one and
		' left to pfcCSV_Write_Item.
		Dim strData As String = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbCrLf
		
		' This is the only call in the file that passes False as the second argument. All later
		' lines of the same export pass True.
		If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strData) Then
			If fncCSV_Write_Title() Then
				blnRet = True
			Else
				blnRet = False
			End If
		Else
			If gobjCommDB.FncGET_MSG(20, 20) Then
				MsgBox(gobjCommDB.mstrMsg_1)
			End If
			blnRet = False
		End If
		
		Return blnRet
		
	End Function
	
	''' <summary>
	''' Builds the column-name line from the report-header entry at C_ヘッダー1, which was filled from
	''' the definition's Xml帳票ヘッダーA line.
	''' </summary>
	Private Function fncCSV_Write_Title() As Boolean
		
		Dim blnRet As Boolean
		Dim strData As String = ""
		' Index into gudt帳票ヘッダー項目Data. It is the same constant that subXml_to_項目Data uses when it
		' converts header line A.
		Dim intI As Integer = C_ヘッダー1
		
		strData = strData & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm1 & ","
		strData = strData & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm2 & ","
		' The price column label follows the same price type that chose UKIN or UKINS in the SQL.
		' With the default header line, Nm3 is "売価(税抜)" and Nm4 is "売価(税込)".
		If gintUKIN_Type = 0 Then
			strData = strData & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm3 & ","
		Else
			strData = strData & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm4 & ","
		End If
		strData = strData & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm5 & ","
		strData = strData & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm6 & ","
		strData = strData & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm7 & ","
		' The last header field has no trailing comma, so the line has no empty final column.
		strData = strData & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm8
		
		' The True flag is the same one the data lines use. A failure shows message 20 in a
		' message box and returns False.
		If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData) Then
			blnRet = True
		Else
			If gobjCommDB.FncGET_MSG(20, 20) Then
				MsgBox(gobjCommDB.mstrMsg_1)
			End If
			blnRet = False
		End If
		
		Return blnRet
		
	End Function
	
	''' <summary>
	''' Writes one CSV line per row of gdtbMain_Total in table order and advances the function-panel
	''' progress bar for each line. It stops at the first failed write.
	''' </summary>
	Private Function fncCSV_Write_Item() As Boolean
		
		Dim blnRet As Boolean
		Dim intCnt As Integer = 0
		Dim dtrDATA As DataRow
		
		' Progress bar slot 0 holds the total and slot 1 the current count. For 25 rows the bar
		' goes from 0/25 to 25/25.
		CntFP.mcntFPintPbar(0) = gdtbMain_Total.Rows.Count
		CntFP.mcntFPintPbar(1) = intCnt
		
		blnRet = True
		
		' An empty table writes nothing and still returns True, so the caller reports success with
		' only the title and column lines in the file.
		For Each dtrDATA In gdtbMain_Total.Rows
			Dim strData As String
			strData = ""
			strData = strData & dtrDATA("HINBAN").ToString & ","
			strData = strData & dtrDATA("SYOHN_NM").ToString & ","
			strData = strData & dtrDATA("UKIN").ToString & ","
			strData = strData & dtrDATA("COLO_NO").ToString & ","
			strData = strData & dtrDATA("COLOR_NM").ToString & ","
			strData = strData & dtrDATA("SSIZE_NM").ToString & ","
			strData = strData & dtrDATA("SYOHN_CD").ToString & ","
			' Fields are joined with commas and no quoting, so a comma inside a product, colour or
			' type name shifts the following columns in the CSV.
			strData = strData & dtrDATA("TYPE_NM").ToString
			
			intCnt = intCnt + 1
			CntFP.mcntFPintPbar(1) = intCnt
			CntFP.cntsubFP_Disp(6)
			
			' On failure the loop exits at once, and the rows written before it stay in the file.
			If Not gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData) Then
				If gobjCommDB.FncGET_MSG(20, 20) Then
					MsgBox(gobjCommDB.mstrMsg_1)
				End If
				blnRet = False
				Exit For
			End If
		Next
		
		Return blnRet
		
	End Function
	
	''' <summary>
	''' Single-line write helper with the same failure handling as the item loop: message 20 in a
	''' message box, and False returned.
	''' </summary>
	Private Function FncCSV_Write(ByVal strData As String) As Boolean
		
		Dim blnRet As Boolean = True
		
		If Not gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData) Then
			If gobjCommDB.FncGET_MSG(20, 20) Then
				MsgBox(gobjCommDB.mstrMsg_1)
			End If
			blnRet = False
		End If
		
		Return blnRet
		
	End Function
	
	''' <summary>
	''' Locates, loads and applies the screen definition. The parsing and control layout run only
	''' after mXml画面定義 holds either the file contents or the built-in default.
	''' </summary>
	Private Sub subXml_画面定義_Read()
		
		' This value is replaced in both branches below, so the branches decide the final path.
		mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
		
		' On system type 1 a copy in the system directory takes priority, and the application path
		' is used only when that file does not exist.
		If gobjCommDB.gintSYS_TYPE = 1 Then
			mstrXml画面定義_File = gobjCommDB.mstrSYSTEM_DIR & mstr画面定義_File
			If Not File.Exists(mstrXml画面定義_File) Then
				mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
			End If
		Else
			mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
		End If
		
		Dim sr As StreamReader
		
		' Deserialization, field splitting and control layout all sit inside this Try. A malformed
		' file, a short comma line or a non-numeric field ends in message 90 and closes the form.
		If File.Exists(mstrXml画面定義_File) Then
			sr = New StreamReader(mstrXml画面定義_File, Shift_JIS)
			Try
				' The reader is closed explicitly on both paths, because no Using block disposes
				' it.
				mXml画面定義 = CType(serializer.Deserialize(sr), XmlData)
				sr.Close()
				subXml_to_項目Data()
				sub画面項目セット処理()
			Catch ex As Exception
				If gobjCommDB.FncGET_MSG(90, 90) Then
					MsgBox(gobjCommDB.mstrMsg_1)
				End If
				sr.Close()
				' Closing here happens during Load. The Shown handler checks IsDisposed so that it
				' does not touch controls afterwards.
				Me.Close()
			End Try
		Else
			' When no file is found, a default definition is written to the resolved path and then
			' parsed like a read file, so the next start finds it.
			subXML_NoFile()
			subXml_to_項目Data()
			sub画面項目セット処理()
		End If
		
	End Sub
	
	''' <summary>
	''' Fills mXml画面定義 with the built-in definition lines and saves them as XML. Each item line
	''' keeps the field order that sub各項目定義変換処理 reads by index.
	''' </summary>
	Private Sub subXML_NoFile()
		
		' Column legend only. Field 0 is Dummy, then Name, Flag, Key, PosX, PosY, Index, TabStop,
		' Home, Order, NoteFlag, NoteContents, ToTxtFlag, InitFrom, InitTo, NnsMaxByte, CopyFlag,
		' Memo1 and Memo2. This line is not itself converted.
		mXml画面定義.Xml名称 = "Dummy,Name                  ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"
		mXml画面定義.Xmlタイトル = "Dummy,                  ,0001,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,JANBOOK印刷                                                 ,              ,"
		' Brand line: Flag 0001 becomes 1, so the brand controls are shown. They sit at X 288 and
		' Y 96. Home 0009 becomes master number 9 for the picker, input is limited to 5 bytes, and
		' InitFrom 0 is the value an empty box takes.
		mXml画面定義.Xmlメーカー = "Dummy,ブランド *:       ,0001,003,0288,0096,0001,0001,0009,00000,0000,ブランド              ,000000000,0000000000000,0000000099999,0000000005,00000000,任意入力項目になります。品番検索を使用する場合はブランドを設定してください。,                  ,"
		' Hinban line: shown at X 288 and Y 128, with picker master 30 and a 15-byte limit. The
		' Memo1 text is the prompt shown in lblMemo1 when the box gets focus.
		mXml画面定義.Xml品番 = "Dummy,品番 *:               ,0001,003,0288,0128,0002,0001,0030,00000,0000,品番                  ,000000000,0000000000000,0000000099999,0000000015,00000000,品番を設定してください。                                   ,                  ,"
		' Report header line A. Field 0 "CSV" is trimmed into HeaderNm0 and the labels follow from
		' index 1. The trailing commas give the 31 fields (indexes 0–30) that sub帳票ヘッダー項目定義変換処理
		' needs.
		mXml画面定義.Xml帳票ヘッダーA = "CSV      ,品番,商品名,売価(税抜),売価(税込),カラー番号,カラー名,サイズ名,商品コード,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
		mXml画面定義.Xml帳票ヘッダーB = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
		mXml画面定義.Xml帳票ヘッダーC = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
		mXml画面定義.Xml帳票ヘッダーD = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
		' An empty printer name is copied into gstrPrinterNm by subXml_to_項目Data.
		mXml画面定義.Xmlプリンター = ""
		
		' Overwrites any file at the path (append is False), using the same Shift_JIS encoding the
		' reader expects.
		Dim sw As New StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
		serializer.Serialize(sw, mXml画面定義)
		sw.Close()
		
	End Sub
	
	''' <summary>
	''' Splits each definition line on commas and stores the fields in the global item tables. The
	''' title goes to index 0, brand to C_メーカー, hinban to C_品番 and header A to C_ヘッダー1. The
	''' command-line text is split last.
	''' </summary>
	Private Sub subXml_to_項目Data()
		
		' sub各項目定義変換処理 reassigns mintHome from field 8 of the title line right after this.
		gudt項目Data(0).mintHome = 14
		
		' Title line at index 0. Its Memo1 field becomes the report title in sub画面項目セット処理, for
		' example "JANBOOK印刷" after RTrim.
		Dim strData() As String = Split(mXml画面定義.Xmlタイトル, ",")
		sub各項目定義変換処理(strData, 0)
		
		strData = Split(mXml画面定義.Xmlメーカー, ",")
		sub各項目定義変換処理(strData, C_メーカー)
		
		strData = Split(mXml画面定義.Xml品番, ",")
		sub各項目定義変換処理(strData, C_品番)
		
		strData = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
		sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー1)
		
		' Printer name from the definition, held globally for the report form.
		gstrPrinterNm = mXml画面定義.Xmlプリンター
		
		' mstrCommand must be set by Load before this point. An empty command line splits into one
		' empty field.
		strData = Split(mstrCommand, ",")
		subＣｏｍｍａｎｄ項目定義変換処理(strData)
		
	End Sub
	
	''' <summary>
	''' Copies one split item line into gudt項目Data(intI) by fixed position. The array needs at least
	''' 19 elements (0–18), and the numeric fields must pass CInt or CLng.
	''' </summary>
	Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)
		
		gudt項目Data(intI).mstrName = strData(1)
		' Numeric fields tolerate zero padding: "0288" becomes 288 and "0000000099999" becomes
		' 99999.
		gudt項目Data(intI).mintFlag = CInt(strData(2))
		gudt項目Data(intI).mintKey = CInt(strData(3))
		gudt項目Data(intI).mintPosX = CInt(strData(4))
		gudt項目Data(intI).mintPosY = CInt(strData(5))
		gudt項目Data(intI).mintIndex = CInt(strData(6))
		gudt項目Data(intI).mintTabStop = CInt(strData(7))
		gudt項目Data(intI).mintHome = CInt(strData(8))
		gudt項目Data(intI).mintOrder = CInt(strData(9))
		gudt項目Data(intI).mintNoteFlag = CInt(strData(10))
		gudt項目Data(intI).mstrNoteContents = strData(11)
		' ToTxtFlag is read only for items with Flag 1. Hidden items get 0 whatever the file
		' holds.
		If gudt項目Data(intI).mintFlag = 1 Then
			gudt項目Data(intI).mintToTxtFlag = CInt(strData(12))
		Else
			gudt項目Data(intI).mintToTxtFlag = 0
		End If
		' InitFrom also serves as the value txtMAKER_LostFocus puts into an empty brand box.
		' InitTo is stored for the item.
		gudt項目Data(intI).mlngInitFrom = CLng(strData(13))
		gudt項目Data(intI).mlngInitTo = CLng(strData(14))
		gudt項目Data(intI).mintNnsMaxByte = CInt(strData(15))
		gudt項目Data(intI).mintCopyFlag = CInt(strData(16))
		gudt項目Data(intI).mstrMemo1 = strData(17)
		gudt項目Data(intI).mstrMemo2 = strData(18)
		
	End Sub
	
	''' <summary>
	''' Copies up to the first five comma fields of the command line into gudtCommandData(1) to (5).
	''' Any further fields are ignored. For "A,B", slot 1 gets "A", slot 2 gets "B", and slots 3–5
	''' are left unchanged.
	''' </summary>
	Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)
		
		Dim intI As Integer
		
		' The upper bound follows the split result, so a shorter command line assigns fewer slots.
		For intI = 0 To strData.GetUpperBound(0)
			Select Case intI
				Case 0
					gudtCommandData(1).mstrCommand = strData(0)
				Case 1
					gudtCommandData(2).mstrCommand = strData(1)
				Case 2
					gudtCommandData(3).mstrCommand = strData(2)
				Case 3
					gudtCommandData(4).mstrCommand = strData(3)
				Case 4
					gudtCommandData(5).mstrCommand = strData(4)
			End Select
		Next
		
	End Sub
	
	''' <summary>
	''' Copies one split report-header line into the 31 HeaderNm fields of the given entry by
	''' position. Fewer than 31 fields raises an index error, which the Try in subXml_画面定義_Read
	''' catches.
	''' </summary>
	Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)
		
		' Only field 0 is trimmed. The label fields keep their spaces as written.
		gudt帳票ヘッダー項目Data(intI).mstrHeaderNm0 = strData(0).Trim
		gudt帳票ヘッダー項目Data(intI).mstrHeaderNm1 = strData(1)
		gudt帳票ヘッダー項目Data(intI).mstrHeaderNm2 = strData(2)
		gudt帳票ヘッダー項目Data(intI).mstrHeaderNm3 = strData(3)
		gudt帳票ヘッダー項目Data(intI).mstrHeaderNm4 = strData(4)
		gudt帳票ヘッダー項目Data(intI).mstrHeaderNm5 = strData(5)
		gudt帳票ヘッダー項目Data(intI).mstrHeaderNm6 = strData(6)
		gudt帳票ヘッダー項目Data(intI).mstrHeaderNm7 = strData(7)
		gudt帳票ヘッダー項目Data(intI).mstrHeaderNm8 = strData(8)
		gudt帳票ヘッダー項目Data(intI).mstrHeaderNm9 = strData(9)
		gudt帳票ヘッダー項目Data(intI).mstrHeaderNm10 = strData(10)
		gudt帳票ヘッダー項目Data(intI).mstrHeaderNm11 = strData(11)
		gudt帳票ヘッダー項目Data(intI).mstrHeaderNm12 = strData(12)
		gudt帳票ヘッダー項目Data(intI).mstrHeaderNm13 = strData(13)
		gudt帳票ヘッダー項目Data(intI).mstrHeaderNm14 = strData(14)
		gudt帳票ヘッダー項目Data(intI).mstrHeaderNm15 = strData(15)
		gudt帳票ヘッダー項目Data(intI).mstrHeaderNm16 = strData(16)
		gudt帳票ヘッダー項目Data(intI).mstrHeaderNm17 = strData(17)
		gudt帳票ヘッダー項目Data(intI).mstrHeaderNm18 = strData(18)
		gudt帳票ヘッダー項目Data(intI).mstrHeaderNm19 = strData(19)
		gudt帳票ヘッダー項目Data(intI).mstrHeaderNm20 = strData(20)
		gudt帳票ヘッダー項目Data(intI).mstrHeaderNm21 = strData(21)
		gudt帳票ヘッダー項目Data(intI).mstrHeaderNm22 = strData(22)
		gudt帳票ヘッダー項目Data(intI).mstrHeaderNm23 = strData(23)
		gudt帳票ヘッダー項目Data(intI).mstrHeaderNm24 = strData(24)
		gudt帳票ヘッダー項目Data(intI).mstrHeaderNm25 = strData(25)
		gudt帳票ヘッダー項目Data(intI).mstrHeaderNm26 = strData(26)
		gudt帳票ヘッダー項目Data(intI).mstrHeaderNm27 = strData(27)
		gudt帳票ヘッダー項目Data(intI).mstrHeaderNm28 = strData(28)
		gudt帳票ヘッダー項目Data(intI).mstrHeaderNm29 = strData(29)
		gudt帳票ヘッダー項目Data(intI).mstrHeaderNm30 = strData(30)
		
	End Sub
	
	''' <summary>
	''' Saves the staff, staff level and last CSV folder back into the shared settings and releases
	''' the shared objects. This happens only when this form opened the connection itself.
	''' </summary>
	Private Sub mFrmMT1284_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		
		' When Load found the connection already open, mblnDBOpen is False and the connection and
		' the global helpers are left alone for their owner.
		If mblnDBOpen Then
			
			' The settings XML holds strings, so the numbers are formatted. Staff 1234 is stored
			' as "1234".
			gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "#0")
			gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
			gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast
			
			Call gobjCommDB.psb共通終了()
			
			' Closed after psb共通終了 so that the common end routine still has an open connection.
			gobjCommDB.mcnnMate.Close()
			
			' Clearing the globals means any later code in the process that uses these objects
			' needs them re-created.
			gobjCommDB = Nothing
			gobjTanto = Nothing
			gobjMaker = Nothing
			gFrmMs_Get = Nothing
			
		End If
		
	End Sub
	
	''' <summary>
	''' Startup: records the version and application path, then runs the common start. It opens or
	''' reuses the master connection and shares it with the helper objects. It loads settings and
	''' three SNAME switches, then builds the screen from the definition file. Either startup
	''' failure ends the process with End.
	''' </summary>
	Private Sub mFrmMT1284_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		'-------------------------------------------------------------------------------
		'   初期処理
		'-----------------------------------------------------------------------------------------------------------------------
		'   機能　　：初期処理を行う
		'   備考　　：
		'-----------------------------------------------------------------------------------------------------------------------
		
		gstrVER = "Ver " & Me.ProductVersion
		
		'アプリケーションのパスを取得
		gstrAPL_PATH = System.Windows.Forms.Application.StartupPath
		' The common object needs the startup path before pfc共通開始 runs.
		gobjCommDB.mstrPATH = gstrAPL_PATH
		
		'-------------------------------------------------------
		'   プログラム開始処理
		'-------------------------------------------------------
		If gobjCommDB.pfc共通開始(Nothing) = False Then
			MsgBox("プログラム開始できませんでした。強制終了いたします。")
			End
		End If
		
		'-------------------------------------------------------
		'   データベースオープン処理
		'-------------------------------------------------------
		
		'マスタベース未オープンの場合
		If mcnnMate.State = ConnectionState.Closed Then
			
			' A closed connection is opened through gobjCommDB and copied into mcnnMate, and this
			' form becomes responsible for closing it (mblnDBOpen = True).
			If gobjCommDB.pfcDBOpen <> True Then
				MsgBox("データベースに接続できませんでした。強制終了いたします。")
				End
			Else
				
				' mcnnMate keeps a reference to the connection object that gobjCommDB opened.
				mcnnMate = gobjCommDB.mcnnMate
				
				mblnDBOpen = True
			End If
			
			'マスタベースオープン済
		Else
			
			' The already open connection is handed to gobjCommDB, and mblnDBOpen stays False so
			' that FormClosed does not close it.
			gobjCommDB.mcnnMate = mcnnMate
			mblnDBOpen = False
		End If
		
		' Every lookup object must point at the same connection and common object before its first
		' query, which for gobjSname is the type lookups just below.
		gobjMaker.mcnnMate = gobjCommDB.mcnnMate
		gobjHinban.mcnnMate = gobjCommDB.mcnnMate
		gobjSname.mcnnMate = gobjCommDB.mcnnMate
		gobjTanto.mcnnMate = gobjCommDB.mcnnMate
		
		' The helpers reach shared services such as messages through this reference.
		gobjMaker.mobjcommDB = gobjCommDB
		gobjHinban.mobjcommDB = gobjCommDB
		gobjSname.mobjcommDB = gobjCommDB
		gobjTanto.mobjcommDB = gobjCommDB
		
		' The database system date is also used in FncEditHinbanSql to choose between the two tax
		' rates.
		Call gobjCommDB.pfcGetSysdate()
		
		gintSTART_Date = gobjCommDB.mintSYSDATE
		gintSTART_Time = gobjCommDB.mintSYSDATE_Time
		' Settings are stored as strings and converted here. A non-numeric value makes CInt or
		' CLng throw during Load.
		gintIni会社 = CInt(gobjCommDB.Xml初期設定.Xml会社)
		gintIni店舗 = CInt(gobjCommDB.Xml初期設定.Xml店舗)
		gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
		gintIni端末 = CInt(gobjCommDB.Xml初期設定.Xml端末)
		gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
		glngIni担当者 = CLng(gobjCommDB.Xml初期設定.Xml担当者)
		gintInt複数起動 = CInt(gobjCommDB.Xml初期設定.Xml複数起動)
		gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
		gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
		gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
		gintIniCSV_READ_Last = CInt(gobjCommDB.Xml初期設定.XmlCSV_READ_Last)
		gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
		gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
		gintIniCSV_WRITE_Last = CInt(gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last)
		gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
		gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
		gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
		gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG
		
		gintIni端末Level = CInt(gobjCommDB.Xml初期設定.Xml端末Level)
		gintIni担当Level = CInt(gobjCommDB.Xml初期設定.Xml担当Level)
		gintIniメンテMode = CInt(gobjCommDB.Xml初期設定.XmlメンテMode)
		gblnIni実行chk = CBool(gobjCommDB.Xml初期設定.Xml実行チェック)
		gintIniSuperPassWord = CInt(gobjCommDB.Xml初期設定.XmlSuperPassWord)
		gintIniPrintNo = CInt(gobjCommDB.Xml初期設定.XmlPrintNo)
		gintIni検索 = CInt(gobjCommDB.Xml初期設定.Xml検索)
		gintIni処理店舗 = CInt(gobjCommDB.Xml初期設定.Xml処理店舗)
		gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
		gintIni週開始曜日 = CInt(gobjCommDB.Xml初期設定.Xml週開始曜日)
		gintIni下代表示 = CInt(gobjCommDB.Xml初期設定.Xml下代表示)
		gintIniTotalPage = CInt(gobjCommDB.Xml初期設定.XmlTotalPage)
		
		'売価種別設定
		gintUKIN_Type = 0
		' Price type: company record with MAIN 999 and SUB 398. When it is found, VALUE1 picks
		' UKIN or UKINS in the SQL and the CSV price label. When it is not found, the type stays
		' 0.
		With gobjSname
			.mudtSNAME(0).mintKAISYA = gintIni会社
			.mudtSNAME(0).mintMAIN = 999
			.mudtSNAME(0).mlngSUB = 398
			' The record is read into slot 0 of mudtSNAME. That slot is overwritten by each of the
			' three lookups, so each value is copied out right away.
			If .fncその他名_get = True Then
				gintUKIN_Type = .mudtSNAME(0).mdecVALUE1
			End If
		End With
		
		'カラー名称種別設定
		gintCOLOR_Type = 0
		' Colour name type from SUB 49. A value of 0 takes colour names from SNAME MAIN 8, and any
		' other value uses the COLOR column of the product row.
		With gobjSname
			.mudtSNAME(0).mintKAISYA = gintIni会社
			.mudtSNAME(0).mintMAIN = 999
			.mudtSNAME(0).mlngSUB = 49
			If .fncその他名_get = True Then
				gintCOLOR_Type = .mudtSNAME(0).mdecVALUE1
			End If
		End With
		
		'ｻｲｽﾞ名称種別設定
		gintSIZE_Type = 0
		' Size name type from SUB 50. A value of 0 takes size names from SNAME MAIN 6, and any
		' other value uses the SSIZE column.
		With gobjSname
			.mudtSNAME(0).mintKAISYA = gintIni会社
			.mudtSNAME(0).mintMAIN = 999
			.mudtSNAME(0).mlngSUB = 50
			If .fncその他名_get = True Then
				gintSIZE_Type = .mudtSNAME(0).mdecVALUE1
			End If
		End With
		
		'他処理呼出用変数
		mstrCommand = Command()
		
		' mstrCommand must already be set here, because subXml_to_項目Data splits it into
		' gudtCommandData. The definition must also be loaded before the brand check below, which
		' reads gudt項目Data(C_メーカー).mintFlag from it.
		subXml_画面定義_Read()
		
		' Builds the column layout of gdtbMain and gdtbMain_Total. Fncデータ取得実行 fills the latter
		' with the grid rows before each output.
		Call SubMainDataTable_Set()
		
		' The brand list is loaded and bound only when the definition shows the brand item.
		' Otherwise gdtbMaker stays Nothing and fncMaker_Nm_Get returns Nothing for every code.
		If gudt項目Data(C_メーカー).mintFlag = 1 Then
			
			Call subGetMakerNM()
			
			cboMAKER.DataSource = gdtbMaker
			cboMAKER.DisplayMember = "NM"
		End If
		
	End Sub
	
	''' <summary>
	''' First display: sets the header and function-key panels, configures the grid and clears the
	''' inputs. It then keeps asking for a staff member until a positive staff code is in the
	''' header.
	''' </summary>
	Private Sub FrmMT1284_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
		'-------------------------------------------------------------------------------
		'   初期表示処理
		'-----------------------------------------------------------------------------------------------------------------------
		'   機能　　：初期表示処理を行う
		'   備考　　：
		'-----------------------------------------------------------------------------------------------------------------------
		
		' Under Mono, Shown is still raised after Load closed the form (broken screen definition).
		If Me.IsDisposed Then Exit Sub
		
		' Both panels are initialised before their arrays are filled, and the fill is then shown
		' with mcntHP_Disp and cntsubFP_Disp.
		Call CntHP.mcntHP_Init()
		Call CntFP.mcntFP_Init()
		
		'ヘッダー情報セット
		
		CntHP.mcntHP_NAME(0) = gHeaderTitle
		' Header slots 0–8 hold the title, name, version, and the store, terminal and staff labels
		' with their values. Store 12 is shown as "12" by the "####0" format.
		CntHP.mcntHP_NAME(1) = gstrName
		CntHP.mcntHP_NAME(2) = gstrVER
		CntHP.mcntHP_NAME(3) = "店舗番号:"
		CntHP.mcntHP_NAME(4) = VB.Format(gintIni店舗, "####0")
		CntHP.mcntHP_NAME(5) = "端末番号:"
		CntHP.mcntHP_NAME(6) = VB.Format(gintIni端末, "####0")
		CntHP.mcntHP_NAME(7) = "担当者:"
		CntHP.mcntHP_NAME(8) = VB.Format(glngIni担当者, "####0")
		
		Call CntHP.mcntHP_Disp()
		
		' Only keys 1, 3, 5, 6, 7 and 8 are enabled here. The index matches the number passed by
		' cntFkey_Down_Chk, so F5 maps to slot 5.
		CntFP.mcntFPintF_FUNC(0) = True
		CntFP.mcntFPintF_FUNC(1) = True
		CntFP.mcntFPstrL_NAME(1) = "F1"
		CntFP.mcntFPstrB_NAME(1) = "終了"
		CntFP.mcntFPcolBColor(1) = System.Drawing.Color.LightCoral
		CntFP.mcntFPcolFColor(1) = System.Drawing.Color.Black
		CntFP.mcntFPintF_FUNC(3) = True
		CntFP.mcntFPstrL_NAME(3) = "F3"
		CntFP.mcntFPstrB_NAME(3) = "中止"
		CntFP.mcntFPcolBColor(3) = System.Drawing.Color.LightPink
		CntFP.mcntFPcolFColor(3) = System.Drawing.Color.Red
		
		CntFP.mcntFPintF_FUNC(5) = True
		CntFP.mcntFPstrL_NAME(5) = "F5"
		CntFP.mcntFPstrB_NAME(5) = "表示"
		CntFP.mcntFPcolBColor(5) = gcolB表示
		CntFP.mcntFPcolFColor(5) = gcolF表示
		
		CntFP.mcntFPintF_FUNC(6) = True
		CntFP.mcntFPstrL_NAME(6) = "F6"
		CntFP.mcntFPstrB_NAME(6) = "即印字"
		CntFP.mcntFPcolBColor(6) = gcolB即印字
		CntFP.mcntFPcolFColor(6) = gcolF即印字
		
		CntFP.mcntFPintF_FUNC(7) = True
		CntFP.mcntFPstrL_NAME(7) = "F7"
		CntFP.mcntFPstrB_NAME(7) = "ＰＤＦ"
		CntFP.mcntFPcolBColor(7) = gcolBＰＤＦ
		CntFP.mcntFPcolFColor(7) = gcolFＰＤＦ
		
		CntFP.mcntFPintF_FUNC(8) = True
		CntFP.mcntFPstrL_NAME(8) = "F8"
		CntFP.mcntFPstrB_NAME(8) = "ＣＳＶ"
		CntFP.mcntFPcolBColor(8) = gcolBＣＳＶ
		CntFP.mcntFPcolFColor(8) = gcolFＣＳＶ
		
		Dim intI As Integer
		
		' Saves the enabled state of every key into gFkey, so that subFkey_Function can restore it
		' after the staff picker.
		For intI = 1 To 24
			gFkey(intI) = CntFP.mcntFPintF_FUNC(intI)
		Next 
		
		Call CntFP.cntsubFP_Disp(1)
		
		With Me.mrsMEISAI
			
			.AlternateMRowColor = True
			' Alternate rows are drawn white and light cyan.
			.MRowColorPattern = New System.Drawing.Color(1) {System.Drawing.Color.White, System.Drawing.Color.FromArgb(192, 255, 255)}
			
			'手動削除(F4)
			.Shortcuts.Add(System.Windows.Forms.Keys.F4, New Integer(0) {-1})
			
			'列ヘッダー行の高さの変更を許可する設定
			.ColumnHeaders.AllowResize = GrapeCity.Win.ElTabelle.DirectionMode.None
			
			' The grid is set up for overwrite editing, arrow keys leave the grid, users cannot
			' add rows, and rows are shown as a multi-row sheet. Rows are added only by
			' SubChkHinban.
			.EditType = GrapeCity.Win.ElTabelle.EditType.Overwrite
			
			.ExitOnArrows = True
			
			.AllowUserToAddMRows = False
			
			.ViewMode = GrapeCity.Win.ElTabelle.MViewMode.MSheet
			
		End With
		
		' Inputs and grid start empty, and focus starts on the brand box.
		txtMAKER.Text = Nothing
		lblMAKERNM.Text = Nothing
		txtHINBAN.Text = Nothing
		mrsMEISAI.Clear()
		
		txtMAKER.Focus()
		
		' Loads the saved staff code into the header, where subTANTO_Get reads it.
		CntHP.mcntHP_NAME(8) = VB.Format(glngIni担当者, "####0")
		Call subTANTO_Get(False)
		' Runs until the header holds a code above 0. The check without a password can open the
		' staff picker, and a picker cancel leaves the code unchanged, so the loop asks again.
		While CLng(CntHP.mcntHP_NAME(8)) <= 0
			Call subTANTO_Get(False)
		End While
		CntHP.mcntHP_Disp()
	End Sub
	
	''' <summary>
	''' Form-level keys: F1–F24 go to the function panel. Home opens the master picker for the brand
	''' or hinban box that has focus.
	''' </summary>
	Private Sub FrmMt1284_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		'-------------------------------------------------------------------------------
		'   キーダウン処理
		'-----------------------------------------------------------------------------------------------------------------------
		'   機能　　：キーダウン処理を行う
		'   備考　　：
		'-----------------------------------------------------------------------------------------------------------------------
		'    KeyCode   KeyDown キーコード
		'    Shift     SHIFT,CTRLキーの状態
		
		
		'Shiftキーのみでは処理を行わない
		If e.KeyCode = System.Windows.Forms.Keys.ShiftKey Then Exit Sub
		
		Select Case e.KeyCode
			
			' Keys.F1 has code 112, so subtracting 111 gives the key number 1–24. F5 (116) becomes
			' 5, which the panel raises back as cntFkey_Down(5).
			Case System.Windows.Forms.Keys.F1 To System.Windows.Forms.Keys.F24
				
				CntFP.Focus()
				' The panel takes focus first, so the active text box loses focus and its
				' LostFocus check runs before the key action.
				CntFP.cntFkey_Down_Chk(e.KeyCode - 111)
				
			Case System.Windows.Forms.Keys.Home
				
				' The control is chosen by its Name string, so a renamed control would no longer
				' respond to Home.
				Dim strControl_Name As String
				strControl_Name = Me.ActiveControl.Name
				
				Select Case strControl_Name
					Case "txtMAKER"
						Call subタグ処理(CInt(Me.ActiveControl.Tag))
					Case "txtHINBAN"
						
						' The hinban picker filters on the brand code when the brand item is
						' shown, so a missing or unknown brand first opens the brand picker.
						If gudt項目Data(C_メーカー).mintFlag = 1 Then
							' Val of an empty or non-numeric text is 0. An unknown code gives
							' Nothing from fncMaker_Nm_Get, and either one sends the user to the
							' brand picker.
							If Val(txtMAKER.Text) = 0 Or fncMaker_Nm_Get(CInt(Val(txtMAKER.Text))) = Nothing Then
								Call subタグ処理(CInt(txtMAKER.Tag))
								' After the brand picker, the hinban picker opens only if the
								' chosen code resolves to a name. Otherwise a message asks for the
								' brand and returns focus to it.
								If fncMaker_Nm_Get(CInt(Val(txtMAKER.Text))) <> Nothing Then
									Call subタグ処理(CInt(txtHINBAN.Tag))
								Else
									MsgBox("品番検索を使用する場合はブランドを入力してください。", MsgBoxStyle.OkOnly, gstrPGMID)
									txtMAKER.Focus()
									txtMAKER.SelectAll()
								End If
							Else
								Call subタグ処理(CInt(txtHINBAN.Tag))
							End If
						Else
							Call subタグ処理(CInt(txtHINBAN.Tag))
						End If
						
				End Select
				
		End Select
		
	End Sub
	
	''' <summary>
	''' Runs the action for the function key number raised by the panel. Every output key requires
	''' at least one grid row and refills gdtbMain_Total from the grid before handing off, then
	''' resets the progress bar and returns focus to hinban.
	''' </summary>
	Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
		'-------------------------------------------------------------------------------
		'   キーダウン処理
		'-----------------------------------------------------------------------------------------------------------------------
		'   機能　　：キーダウン処理を行う
		'   備考　　：
		'-----------------------------------------------------------------------------------------------------------------------
		'    Intex   KeyDown Index
		
		Select Case e
			
			' Closing runs FormClosed, which releases the connection when this form opened it.
			Case F終了 '終了
				
				Me.Close()
				
			' Cancel empties the inputs and removes every grid row by setting MaxMRows to 0 before
			' Clear.
			Case F中止 '中止
				
				txtMAKER.Text = Nothing
				lblMAKERNM.Text = Nothing
				txtHINBAN.Text = Nothing
				mrsMEISAI.MaxMRows = 0
				mrsMEISAI.Clear()
				txtMAKER.Focus()
				
			' Print type 1 is set before the report form opens, and the report form reads the type
			' to decide how to output. This key is labelled 表示 (display).
			Case F印刷 '表示
				
				'マルチＲｏｗシートに１件以上のデータが存在するかどうか？
				If mrsMEISAI.MaxMRows > 0 Then
					
					'データ取得処理を実行成功
					If Fncデータ取得実行() Then
						
						'帳票作成処理を行う
						gintPrintType = 1
						' Shown modally, so the code below runs only after the report form closes.
						My.Forms.mFrmRptPrint.ShowDialog()
						' Assigning Nothing to a My.Forms entry disposes the default instance, so
						' the next key press gets a fresh report form.
						My.Forms.mFrmRptPrint = Nothing
						
					End If
				Else
					
					Call SubNo_Data()
					Call CntFP.cntsubFP_Disp(5)
					
				End If
				
				CntFP.mcntFPintPbar(0) = 0
				CntFP.mcntFPintPbar(1) = 0
				Call CntFP.cntsubFP_Disp(6)
				txtHINBAN.Focus()
				txtHINBAN.SelectAll()
				
			' Print type 2 is the immediate-print path with the same preconditions as display.
			Case F即印刷 '即印字
				
				'マルチＲｏｗシートに１件以上のデータが存在するかどうか？
				If mrsMEISAI.MaxMRows > 0 Then
					
					'データ取得処理を実行成功
					If Fncデータ取得実行() Then
						
						'帳票作成処理を行う
						gintPrintType = 2
						My.Forms.mFrmRptPrint.ShowDialog()
						My.Forms.mFrmRptPrint = Nothing
						
					End If
				Else
					
					Call SubNo_Data()
					Call CntFP.cntsubFP_Disp(5)
					
				End If
				
				CntFP.mcntFPintPbar(0) = 0
				CntFP.mcntFPintPbar(1) = 0
				Call CntFP.cntsubFP_Disp(6)
				txtHINBAN.Focus()
				txtHINBAN.SelectAll()
				
			' PDF asks for the file path first through subPDFFile_Out and opens the report form
			' with type 3 only when that returns 0 (path chosen).
			Case FＰＤＦ 'PDF
				
				'マルチＲｏｗシートに１件以上のデータが存在するかどうか？
				If mrsMEISAI.MaxMRows > 0 Then
					
					'データ取得処理を実行成功
					If Fncデータ取得実行() Then
						
						'PDF書込処理を行う
						If subPDFFile_Out() = 0 Then
							'帳票作成処理を行う
							gintPrintType = 3
							My.Forms.mFrmRptPrint.ShowDialog()
							My.Forms.mFrmRptPrint = Nothing
						End If
					End If
				Else
					
					Call SubNo_Data()
					Call CntFP.cntsubFP_Disp(5)
					
				End If
				
				CntFP.mcntFPintPbar(0) = 0
				CntFP.mcntFPintPbar(1) = 0
				Call CntFP.cntsubFP_Disp(6)
				txtHINBAN.Focus()
				txtHINBAN.SelectAll()
				
			' CSV writes gdtbMain_Total directly through subＣＳＶ書出処理 and does not open the report
			' form.
			Case FＣＳＶ 'CSV
				
				'マルチＲｏｗシートに１件以上のデータが存在するかどうか？
				If mrsMEISAI.MaxMRows > 0 Then
					
					'データ取得処理を実行成功
					If Fncデータ取得実行() Then
						
						'CSV書込処理を行う
						Call subＣＳＶ書出処理()
					End If
					
				Else
					
					Call SubNo_Data()
					Call CntFP.cntsubFP_Disp(5)
					
				End If
				
				CntFP.mcntFPintPbar(0) = 0
				CntFP.mcntFPintPbar(1) = 0
				Call CntFP.cntsubFP_Disp(6)
				txtHINBAN.Focus()
				txtHINBAN.SelectAll()
				
		End Select
		
	End Sub
	
	''' <summary>
	''' Restores the enabled state of the function keys from gFkey, saved in Shown, and redraws the
	''' panel.
	''' </summary>
	Private Sub subFkey_Function()
		
		Dim intI As Integer
		
		For intI = 1 To 24
			CntFP.mcntFPintF_FUNC(intI) = gFkey(intI)
		Next 
		
		Call CntFP.cntsubFP_Disp(1)
		
	End Sub
	
	''' <summary>
	''' Shared GotFocus for both text boxes. The control's Tag is its index into gudt項目Data. A box
	''' with TabStop 0 in the definition passes focus on, and any other box shows its Memo1 help
	''' text.
	''' </summary>
	Private Sub subTextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMAKER.GotFocus, txtHINBAN.GotFocus
		'-------------------------------------------------------------------------------
		'   テキストボックス フォーカス・ゲット処理
		'-----------------------------------------------------------------------------------------------------------------------
		'   機能　　：テキストボックス フォーカス・ゲット処理を行う
		'   備考　　：
		'-----------------------------------------------------------------------------------------------------------------------
		Dim intTag As Integer
		' The Tag must hold a numeric index. An empty Tag makes CInt fail here.
		intTag = CInt(CType(sender, System.Windows.Forms.TextBox).Tag)
		' gblnChk_Cancel is set before moving on, so the LostFocus check of the box being skipped
		' does not run.
		If gudt項目Data(intTag).mintTabStop = 0 Then
			'タブストップではない場合
			gblnChk_Cancel = True
			Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
		Else
			'タブストップの場合
			lblMemo1.Text = gudt項目Data(intTag).mstrMemo1
		End If
		
	End Sub
	
	Private Sub subTextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMAKER.Leave, txtHINBAN.Leave
		'-------------------------------------------------------------------------------
		'   テキストボックス フォーカス・ロスト処理
		'-----------------------------------------------------------------------------------------------------------------------
		'   機能　　：テキストボックス フォーカス・ロスト処理を行う
		'   備考　　：
		'-----------------------------------------------------------------------------------------------------------------------
		If gblnERR_On Then
			Exit Sub
		End If
		
		' Records the control that now has focus in the shared gconCONTROL.
		gconCONTROL = Me.ActiveControl
		
		'フォーカスＯＦＦ時、文字選択を解除する
		CType(sender, System.Windows.Forms.TextBox).SelectionLength = 0
	End Sub
	
	''' <summary>
	''' A mouse click selects the whole text so that typing replaces it.
	''' </summary>
	Private Sub subTextBox_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtMAKER.MouseClick, txtHINBAN.MouseClick
		'-------------------------------------------------------------------------------
		'   テキストボックス マウスクリック処理
		'-----------------------------------------------------------------------------------------------------------------------
		'   機能　　：テキストボックス マウスクリック処理を行う
		'   備考　　：
		'-----------------------------------------------------------------------------------------------------------------------
		
		'テキストを全選択する
		CType(sender, System.Windows.Forms.TextBox).SelectAll()
	End Sub
	
	''' <summary>
	''' Opens the master picker for an item only when its definition gives a master number above 0
	''' in the Home field.
	''' </summary>
	Private Sub subタグ処理(ByVal intTag As Integer)
		'-----------------------------------------------------------------------------------------------------------------------
		'   機能　　：ファンクション・オン処理を行う
		'   備考　　：
		'-----------------------------------------------------------------------------------------------------------------------
		If gudt項目Data(intTag).mintHome > 0 Then
			Call subHome_Key_Down(intTag)
		End If
		
	End Sub
	
	''' <summary>
	''' Shown when an output key is pressed with an empty grid. It also resets the progress count
	''' and redraws the bar.
	''' </summary>
	Private Sub SubNo_Data()
		'-------------------------------------------------------------------------------
		'   機能　　：商品データがない場合の処理
		'-----------------------------------------------------------------------------------------------------------------------
		MsgBox("品番が入力されていません。", MsgBoxStyle.OkOnly, gstrPGMID)
		txtHINBAN.Focus()
		CntFP.mcntFPintPbar(1) = 0
		Call CntFP.cntsubFP_Disp(6)
		txtHINBAN.Focus()
	End Sub
	
	''' <summary>
	''' Removes the grid row under the cursor. ActiveMRowIndex is -1 when no row is active, and then
	''' only a message is shown.
	''' </summary>
	Private Sub btnDeleteRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteRow.Click
		
		'********************
		'処理概要：手動削除処理
		'Ｒ　　値：無し
		'********************
		
		'選択中行を取得する
		Dim intTargetRow As Integer = mrsMEISAI.ActiveMRowIndex
		
		'選択中行が存在する場合
		If intTargetRow > -1 Then
			'行の削除処理
			mrsMEISAI.RemoveMRow(mrsMEISAI.ActiveMRowIndex, False)
			
		Else
			MsgBox("品番が入力されていません。", MsgBoxStyle.OkOnly, gstrPGMID)
			txtHINBAN.Focus()
		End If
	End Sub
	
	''' <summary>
	''' Enter in the hinban box looks up the typed hinban and appends its rows. An empty box only
	''' shows a message.
	''' </summary>
	Private Sub txtHINBAN_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtHINBAN.KeyDown
		'-------------------------------------------------------------------------------
		'   キーダウン処理
		'-----------------------------------------------------------------------------------------------------------------------
		'   機能　　：キーダウン処理を行う
		'   備考　　：
		'-----------------------------------------------------------------------------------------------------------------------
		'   KeyDown:キーコード
		'   Shift:シフトキー、コントロールキー、メタキーの状態
		
		Select Case e.KeyCode
			Case System.Windows.Forms.Keys.Return 'Returnキー
				
				If txtHINBAN.Text <> "" Then
					
					Call SubChkHinban()
					
				Else
					MsgBox("品番を入力してください。", MsgBoxStyle.OkOnly, gstrPGMID)
					txtHINBAN.Focus()
				End If
				
		End Select
		
	End Sub
	
	''' <summary>
	''' Runs the hinban query and appends every returned row to the end of the grid. Entering the
	''' same hinban again appends its rows a second time. After a hit the inputs are cleared, ready
	''' for the next code.
	''' </summary>
	Private Sub SubChkHinban()
		
		Dim dtbDATA As New DataTable
		Dim dtrDATA As DataRow
		
		' A query failure and a query with no rows give different messages. Only the failure
		' clears the hinban text.
		If gobjHinban.fncSQL_DataTable(FncEditHinbanSql(), dtbDATA) = True Then
			If 0 < dtbDATA.Rows.Count Then
				
				' BeginUpdate and EndUpdate enclose the row additions, so the grid redraws once
				' for the batch.
				mrsMEISAI.BeginUpdate()
				
				For Each dtrDATA In dtbDATA.Rows
					' Each row grows MaxMRows by one and fills the new last row, index MaxMRows −
					' 1. With 3 rows already present, the first result goes to row 3.
					mrsMEISAI.MaxMRows = mrsMEISAI.MaxMRows + 1
					mrsMEISAI(mrsMEISAI.MaxMRows - 1, "SYOHN_CD").Value = dtrDATA("SYOHN_CD")
					mrsMEISAI(mrsMEISAI.MaxMRows - 1, "SYOHN_NM").Value = dtrDATA("SYOHN_NM")
					mrsMEISAI(mrsMEISAI.MaxMRows - 1, "UKIN").Value = dtrDATA("UKIN")
					mrsMEISAI(mrsMEISAI.MaxMRows - 1, "HINBAN").Value = dtrDATA("HINBAN")
					mrsMEISAI(mrsMEISAI.MaxMRows - 1, "COLO_NO").Value = dtrDATA("COLO_NO")
					mrsMEISAI(mrsMEISAI.MaxMRows - 1, "COLOR_NM").Value = dtrDATA("COLOR_NM")
					mrsMEISAI(mrsMEISAI.MaxMRows - 1, "SSIZE_NM").Value = dtrDATA("SSIZE_NM")
					mrsMEISAI(mrsMEISAI.MaxMRows - 1, "TYPE_CD").Value = dtrDATA("TYPE_CD")
					mrsMEISAI(mrsMEISAI.MaxMRows - 1, "TYPE_NM").Value = dtrDATA("TYPE_NM")
					
				Next
				
				' Places the cursor on the HINBAN cell of the last added row and then moves one
				' cell forward.
				mrsMEISAI.ActiveCellKey = "HINBAN"
				mrsMEISAI.ActiveMRowIndex = mrsMEISAI.MaxMRows - 1
				mrsMEISAI.KeyAction(GrapeCity.Win.ElTabelle.MKeyAction.NextCell)
				mrsMEISAI.EndUpdate()
				
				' The brand box is cleared as well, so each lookup starts from empty inputs.
				txtMAKER.Text = ""
				lblMAKERNM.Text = ""
				txtHINBAN.Text = ""
				txtHINBAN.Focus()
				
			Else
				
				' The query ran but returned no rows for this company, store and hinban.
				MsgBox("品番が登録されていません。", MsgBoxStyle.OkOnly, gstrPGMID)
				txtHINBAN.Focus()
				
			End If
			
		Else
			
			MsgBox("商品マスタの取得に失敗しました。", MsgBoxStyle.OkOnly, gstrPGMID)
			txtHINBAN.Text = ""
			txtHINBAN.Focus()
			
		End If
		
	End Sub
	
	''' <summary>
	''' Builds the Oracle query for one hinban. Three UNION ALL branches give store products linked
	''' to a hinban record (type 0), store products with no hinban record (type 1), and hinban
	''' records with no product in this store (type 2). The outer query then adds product, colour
	''' and size names.
	''' </summary>
	Private Function FncEditHinbanSql() As String
		
		Dim strWk_Sql As String = Nothing
		' Single quotes are doubled before the text is placed in the literal, so "AB'C" becomes
		' 'AB''C'.
		Dim strHinban As String = Replace(txtHINBAN.Text, "'", "''")
		
		strWk_Sql = strWk_Sql & " SELECT  A.HINBAN" & vbNewLine
		
		strWk_Sql = strWk_Sql & "        ,COALESCE(B.NM, ' ') AS SYOHN_NM" & vbNewLine
		' The colour name comes from the SNAME join (alias C) when the colour type is 0, and from
		' the branch's own COLOR column otherwise. The join itself is added only for type 0 at the
		' end.
		If gintCOLOR_Type = 0 Then
			strWk_Sql = strWk_Sql & "        ,COALESCE(C.NM, ' ') AS COLOR_NM" & vbNewLine
		Else
			strWk_Sql = strWk_Sql & "        ,COALESCE(A.COLOR_NM, ' ') AS COLOR_NM" & vbNewLine
		End If
		strWk_Sql = strWk_Sql & "        ,A.COLO_NO" & vbNewLine
		' The size name follows the same pattern, using SNAME alias D for size type 0.
		If gintSIZE_Type = 0 Then
			strWk_Sql = strWk_Sql & "        ,COALESCE(D.NM, ' ') AS SSIZE_NM" & vbNewLine
		Else
			strWk_Sql = strWk_Sql & "        ,COALESCE(A.SSIZE_NM, ' ') AS SSIZE_NM" & vbNewLine
		End If
		strWk_Sql = strWk_Sql & "        ,A.SIZENO" & vbNewLine
		
		strWk_Sql = strWk_Sql & "        ,A.SYOHN_CD" & vbNewLine
		strWk_Sql = strWk_Sql & "        ,A.UKIN" & vbNewLine
		strWk_Sql = strWk_Sql & "        ,A.TYPE_CD" & vbNewLine
		strWk_Sql = strWk_Sql & "        ,A.TYPE_NM" & vbNewLine
		strWk_Sql = strWk_Sql & " FROM" & vbNewLine
		' Start of the inline view A. Its three branches return the same column list in the same
		' order, as UNION ALL requires.
		strWk_Sql = strWk_Sql & "(" & vbNewLine
		strWk_Sql = strWk_Sql & " SELECT  A.HINBAN" & vbNewLine
		strWk_Sql = strWk_Sql & "        ,COALESCE(A.COLOR, ' ') AS COLOR_NM" & vbNewLine
		strWk_Sql = strWk_Sql & "        ,COALESCE(A.COLONO, 0) AS COLO_NO" & vbNewLine
		strWk_Sql = strWk_Sql & "        ,COALESCE(A.SSIZE, ' ') AS SSIZE_NM" & vbNewLine
		strWk_Sql = strWk_Sql & "        ,COALESCE(A.SIZENO, 0) AS SIZENO" & vbNewLine
		
		strWk_Sql = strWk_Sql & "        ,A.CD AS SYOHN_CD" & vbNewLine
		' Price type 0 reads UKIN, and any other value reads UKINS. Both are aliased UKIN for the
		' outer query.
		If gintUKIN_Type = 0 Then
			strWk_Sql = strWk_Sql & "        ,COALESCE(A.UKIN, 0) AS UKIN" & vbNewLine
		Else
			strWk_Sql = strWk_Sql & "        ,COALESCE(A.UKINS, 0) AS UKIN" & vbNewLine
		End If
		strWk_Sql = strWk_Sql & "        ,0 AS TYPE_CD" & vbNewLine
		strWk_Sql = strWk_Sql & "        ,' ' AS TYPE_NM" & vbNewLine
		
		strWk_Sql = strWk_Sql & "        ,COALESCE(A.MAKER, 0) AS MAKER" & vbNewLine
		' Branch 0: product rows of the current company, store and hinban.
		strWk_Sql = strWk_Sql & " FROM    SYOHN A " & vbNewLine
		strWk_Sql = strWk_Sql & " WHERE   A.KAISYA = " & gintIni会社 & vbNewLine
		strWk_Sql = strWk_Sql & " AND     A.TENPO = " & gintIni店舗 & vbNewLine
		strWk_Sql = strWk_Sql & " AND     A.HINBAN = '" & strHinban & "'" & vbNewLine
		
		' This branch is limited to products that also have a HINBAN row with the same company,
		' maker and hinban. Branch 1 takes the rest.
		strWk_Sql = strWk_Sql & " AND     EXISTS " & vbNewLine
		strWk_Sql = strWk_Sql & "( " & vbNewLine
		strWk_Sql = strWk_Sql & " SELECT 'X' " & vbNewLine
		strWk_Sql = strWk_Sql & " FROM HINBAN B " & vbNewLine
		strWk_Sql = strWk_Sql & " WHERE   A.KAISYA = B.KAISYA " & vbNewLine
		strWk_Sql = strWk_Sql & " AND     A.MAKER = B.MAKER " & vbNewLine
		strWk_Sql = strWk_Sql & " AND     A.HINBAN = B.HINBAN " & vbNewLine
		strWk_Sql = strWk_Sql & ") " & vbNewLine
		
		' Branch 1 repeats the product query with NOT EXISTS and marks its rows with TYPE_CD 1.
		' Branches 0 and 1 together return each matching product row once.
		strWk_Sql = strWk_Sql & "UNION ALL " & vbNewLine
		strWk_Sql = strWk_Sql & " SELECT  A.HINBAN" & vbNewLine
		strWk_Sql = strWk_Sql & "        ,COALESCE(A.COLOR, ' ') AS COLOR_NM" & vbNewLine
		strWk_Sql = strWk_Sql & "        ,COALESCE(A.COLONO, 0) AS COLO_NO" & vbNewLine
		strWk_Sql = strWk_Sql & "        ,COALESCE(A.SSIZE, ' ') AS SSIZE_NM" & vbNewLine
		strWk_Sql = strWk_Sql & "        ,COALESCE(A.SIZENO, 0) AS SIZENO" & vbNewLine
		strWk_Sql = strWk_Sql & "        ,A.CD AS SYOHN_CD" & vbNewLine
		If gintUKIN_Type = 0 Then
			strWk_Sql = strWk_Sql & "        ,COALESCE(A.UKIN, 0) AS UKIN" & vbNewLine
		Else
			strWk_Sql = strWk_Sql & "        ,COALESCE(A.UKINS, 0) AS UKIN" & vbNewLine
		End If
		strWk_Sql = strWk_Sql & "        ,1 AS TYPE_CD" & vbNewLine
		strWk_Sql = strWk_Sql & "        ,'品番MF登録なし' AS TYPE_NM" & vbNewLine
		
		strWk_Sql = strWk_Sql & "        ,COALESCE(A.MAKER, 0) AS MAKER" & vbNewLine
		strWk_Sql = strWk_Sql & " FROM    SYOHN A " & vbNewLine
		strWk_Sql = strWk_Sql & " WHERE   A.KAISYA = " & gintIni会社 & vbNewLine
		strWk_Sql = strWk_Sql & " AND     A.TENPO = " & gintIni店舗 & vbNewLine
		strWk_Sql = strWk_Sql & " AND     A.HINBAN = '" & strHinban & "'" & vbNewLine
		
		' This branch keeps only products with no HINBAN row of the same company, maker and
		' hinban.
		strWk_Sql = strWk_Sql & " AND     NOT EXISTS " & vbNewLine
		strWk_Sql = strWk_Sql & "( " & vbNewLine
		strWk_Sql = strWk_Sql & " SELECT 'X' " & vbNewLine
		strWk_Sql = strWk_Sql & " FROM HINBAN B " & vbNewLine
		strWk_Sql = strWk_Sql & " WHERE   A.KAISYA = B.KAISYA " & vbNewLine
		strWk_Sql = strWk_Sql & " AND     A.MAKER = B.MAKER " & vbNewLine
		strWk_Sql = strWk_Sql & " AND     A.HINBAN = B.HINBAN " & vbNewLine
		strWk_Sql = strWk_Sql & ") " & vbNewLine
		
		' Branch 2 reads HINBAN itself for hinbans with no product in this store, so a hinban
		' registered without products still produces one row.
		strWk_Sql = strWk_Sql & "UNION ALL " & vbNewLine
		strWk_Sql = strWk_Sql & " SELECT  A.HINBAN" & vbNewLine
		strWk_Sql = strWk_Sql & "        ,COALESCE(A.COLOR, ' ') AS COLOR_NM" & vbNewLine
		' No product exists for these rows, so colour number, size and product code are fixed at 0
		' or blank.
		strWk_Sql = strWk_Sql & "        ,0 AS COLO_NO" & vbNewLine
		strWk_Sql = strWk_Sql & "        ,' ' AS SSIZE_NM" & vbNewLine
		strWk_Sql = strWk_Sql & "        ,0 AS SIZENO" & vbNewLine
		strWk_Sql = strWk_Sql & "        ,0 AS SYOHN_CD" & vbNewLine
		
		If gintUKIN_Type = 0 Then
			strWk_Sql = strWk_Sql & "        ,COALESCE(A.UKIN, 0) AS UKIN" & vbNewLine
		Else
			' For a price type other than 0, the tax-included price is computed here from UKIN and
			' the department's tax record. When UKIN is 0 or less the result is 0, and with no tax
			' number the result is UKIN unchanged.
			strWk_Sql = strWk_Sql & "        ,CASE WHEN COALESCE(A.UKIN,  0) > 0 THEN " & vbNewLine
			strWk_Sql = strWk_Sql & "         CASE WHEN COALESCE(C.TAXNO, 0) > 0 THEN  " & vbNewLine
			' RITU1 applies when ZDATE is 0 or later than the system date, and RITU2 applies
			' otherwise. ZDATE and the system date are compared as plain numbers.
			strWk_Sql = strWk_Sql & "         CASE WHEN COALESCE(D.ZDATE, 0) = 0 OR COALESCE(D.ZDATE, 0) > " & gobjCommDB.mintSYSDATE & " THEN COALESCE(A.UKIN,  0) +  " & vbNewLine
			' HASU 1 rounds the tax. For UKIN 1234 at rate 10 the tax is 123.4, giving ROUND 123
			' and a price of 1357.
			strWk_Sql = strWk_Sql & "         CASE COALESCE(D.HASU,  0)  WHEN  1 THEN   ROUND(COALESCE(A.UKIN, 0) * COALESCE(D.RITU1, 0) / 100) " & vbNewLine
			' HASU 2 adds 0.9 before truncating: 123.4 becomes 124, a price of 1358, while an
			' exact 100.0 stays 100.
			strWk_Sql = strWk_Sql & "                                    WHEN  2 THEN   TRUNC(COALESCE(A.UKIN, 0) * COALESCE(D.RITU1, 0) / 100 + 0.9) " & vbNewLine
			strWk_Sql = strWk_Sql & "                                            ELSE   TRUNC(COALESCE(A.UKIN, 0) * COALESCE(D.RITU1, 0) / 100) " & vbNewLine
			strWk_Sql = strWk_Sql & "         END           " & vbNewLine
			' The second rate uses the same three HASU cases, so HASU 0 or any other value
			' truncates: 123.4 becomes 123.
			strWk_Sql = strWk_Sql & "                                                                               ELSE COALESCE(A.UKIN,  0) +  " & vbNewLine
			strWk_Sql = strWk_Sql & "         CASE COALESCE(D.HASU,  0)  WHEN  1 THEN   ROUND(COALESCE(A.UKIN, 0) * COALESCE(D.RITU2, 0) / 100) " & vbNewLine
			strWk_Sql = strWk_Sql & "                                    WHEN  2 THEN   TRUNC(COALESCE(A.UKIN, 0) * COALESCE(D.RITU2, 0) / 100 + 0.9) " & vbNewLine
			strWk_Sql = strWk_Sql & "                                            ELSE   TRUNC(COALESCE(A.UKIN, 0) * COALESCE(D.RITU2, 0) / 100) " & vbNewLine
			strWk_Sql = strWk_Sql & "         END " & vbNewLine
			strWk_Sql = strWk_Sql & "         END " & vbNewLine
			' The department has no tax number above 0, so the price before tax is returned
			' unchanged.
			strWk_Sql = strWk_Sql & "                                            ELSE COALESCE(A.UKIN, 0) " & vbNewLine
			strWk_Sql = strWk_Sql & "         END " & vbNewLine
			' A price of 0 or less gives 0 rather than a tax calculation.
			strWk_Sql = strWk_Sql & "                                            ELSE 0  " & vbNewLine
			strWk_Sql = strWk_Sql & "         END AS UKINS " & vbNewLine
		End If
		strWk_Sql = strWk_Sql & "        ,2 AS TYPE_CD" & vbNewLine
		strWk_Sql = strWk_Sql & "        ,'商品MF内登録なし' AS TYPE_NM" & vbNewLine
		
		strWk_Sql = strWk_Sql & "        ,COALESCE(A.MAKER, 0) AS MAKER" & vbNewLine
		' BUMON is joined on the hinban's ITEM to get the tax number, and TAXMF on that number to
		' get rates, date and rounding. Both are outer joins, so a missing record leads to the
		' COALESCE defaults.
		strWk_Sql = strWk_Sql & " FROM    HINBAN A " & vbNewLine
		strWk_Sql = strWk_Sql & " LEFT OUTER JOIN BUMON C " & vbNewLine
		strWk_Sql = strWk_Sql & "  ON     (C.KAISYA = A.KAISYA " & vbNewLine
		strWk_Sql = strWk_Sql & "  AND     C.CD = A.ITEM) " & vbNewLine
		
		' When the department record is missing, C.TAXNO is null, so this join finds nothing and
		' the tax number condition falls to the untaxed result.
		strWk_Sql = strWk_Sql & " LEFT OUTER JOIN TAXMF D " & vbNewLine
		strWk_Sql = strWk_Sql & "  ON     (D.KAISYA = A.KAISYA " & vbNewLine
		strWk_Sql = strWk_Sql & "  AND     D.CD = C.TAXNO) " & vbNewLine
		
		strWk_Sql = strWk_Sql & " WHERE   A.KAISYA = " & gintIni会社 & vbNewLine
		strWk_Sql = strWk_Sql & " AND     A.HINBAN = '" & strHinban & "'" & vbNewLine
		
		' Excludes hinbans that already have a product in this store, because branches 0 and 1
		' return those.
		strWk_Sql = strWk_Sql & " AND     NOT EXISTS " & vbNewLine
		strWk_Sql = strWk_Sql & "( " & vbNewLine
		strWk_Sql = strWk_Sql & " SELECT 'X' " & vbNewLine
		strWk_Sql = strWk_Sql & " FROM SYOHN B " & vbNewLine
		strWk_Sql = strWk_Sql & " WHERE   A.KAISYA = B.KAISYA " & vbNewLine
		strWk_Sql = strWk_Sql & " AND     A.MAKER = B.MAKER " & vbNewLine
		strWk_Sql = strWk_Sql & " AND     A.HINBAN = B.HINBAN " & vbNewLine
		strWk_Sql = strWk_Sql & " AND     B.TENPO = " & gintIni店舗 & vbNewLine
		strWk_Sql = strWk_Sql & ") " & vbNewLine
		
		' Joins HINBAN again by company, maker and hinban to fetch the product name (B.NM). Type 1
		' rows have no match, so they get the blank from COALESCE.
		strWk_Sql = strWk_Sql & ") A" & vbNewLine
		strWk_Sql = strWk_Sql & "LEFT OUTER JOIN HINBAN B" & vbNewLine
		strWk_Sql = strWk_Sql & " ON    (B.KAISYA = " & gintIni会社 & vbNewLine
		strWk_Sql = strWk_Sql & " AND    A.MAKER = B.MAKER" & vbNewLine
		strWk_Sql = strWk_Sql & " AND    A.HINBAN = B.HINBAN)" & vbNewLine
		
		' Colour names come from SNAME MAIN 8 by colour number. SUB > 0 keeps colour number 0
		' unmatched, which gives a blank name.
		If gintCOLOR_Type = 0 Then
			strWk_Sql = strWk_Sql & "LEFT OUTER JOIN SNAME C" & vbNewLine
			strWk_Sql = strWk_Sql & " ON    (C.KAISYA = " & gintIni会社 & vbNewLine
			strWk_Sql = strWk_Sql & " AND    C.MAIN = 8" & vbNewLine
			strWk_Sql = strWk_Sql & " AND    C.SUB > 0" & vbNewLine
			strWk_Sql = strWk_Sql & " AND    A.COLO_NO = C.SUB)" & vbNewLine
		End If
		
		' Size names come from SNAME MAIN 6 by size number, and size number 0 likewise stays
		' blank.
		If gintSIZE_Type = 0 Then
			strWk_Sql = strWk_Sql & "LEFT OUTER JOIN SNAME D" & vbNewLine
			strWk_Sql = strWk_Sql & " ON    (D.KAISYA = " & gintIni会社 & vbNewLine
			strWk_Sql = strWk_Sql & " AND    D.MAIN = 6" & vbNewLine
			strWk_Sql = strWk_Sql & " AND    D.SUB > 0" & vbNewLine
			strWk_Sql = strWk_Sql & " AND    A.SIZENO = D.SUB)" & vbNewLine
		End If
		
		' Rows are sorted by hinban, colour, size and product code. Type 2 rows have 0 for all
		' three, so they sort first within their hinban.
		strWk_Sql = strWk_Sql & "ORDER BY A.HINBAN, A.COLO_NO, A.SIZENO, A.SYOHN_CD"
		
		Return strWk_Sql
		
	End Function
	
	''' <summary>
	''' Opens the master picker for item intTag, prepared with the item's master number and search
	''' conditions. It then applies the returned code: staff to the header, brand to the brand box,
	''' hinban to the box followed by an immediate lookup.
	''' </summary>
	Private Sub subHome_Key_Down(ByVal intTag As Integer)
		' The master number comes from field 8 (Home) of the item's definition line, for example 9
		' for brand with the default file.
		Dim intMaster_No As Integer = gudt項目Data(intTag).mintHome
		Dim frmMasterGet As New frmMASTER_GET.mfrmMASTER_GET
		
		With frmMasterGet
			.mobjCmn = gobjCommDB
			.mcnnMate = gobjCommDB.mcnnMate
			.mblnInCond1_Flag = False
			.mstrInCond1_Name = Nothing
			.mlngInCond1_From = 0
			.mlngInCond1_To = 0
			.mblnInCond2_Flag = False
			.mstrInCond2_Name = Nothing
			.mlngInCond2_From = 0
			.mlngInCond2_To = 0
			.mintInMaster = intMaster_No
			.mintInKaisya = gintIni会社
			' gblnChk_Cancel is set while the modal picker takes focus, so the text boxes'
			' LostFocus checks do not run against half-entered values.
			gblnChk_Cancel = True
			
			Select Case intTag
				
				Case 0 '担当者
					' Staff always uses master 14, whatever the title line's Home field holds.
					.mintInMaster = 14
					.mstrInCond1_Name = "担当者コード:"
					.mlngInCond1_From = 0
					.mlngInCond1_To = 99999
					
				Case C_メーカー 'メーカー
					
					.mstrInCond1_Name = "ブランド:"
					.mlngInCond1_From = 0
					.mlngInCond1_To = 99999
					.intDispSort_09 = 1
					
				Case C_品番 '品番
					
					' With the brand item hidden, the hinban picker offers a brand filter over
					' 0–999999999 that the user can change. With it shown, the filter is fixed to
					' the typed brand code.
					If gudt項目Data(C_メーカー).mintFlag = 0 Then
						.mblnInCond1_Flag = True
						.mstrInCond1_Name = Replace(gudt項目Data(C_メーカー).mstrName, "*", "")
						.mlngInCond1_From = 0
						.mlngInCond1_To = 999999999
					Else
						.mblnInCond1_Flag = False
						.mstrInCond1_Name = Replace(gudt項目Data(C_メーカー).mstrName, "*", "")
						' CInt needs a numeric brand text here. The Home key handler reaches this
						' point only after the brand code resolves to a name.
						.mlngInCond1_From = CInt(txtMAKER.Text)
						.mlngInCond1_To = CInt(txtMAKER.Text)
					End If
					
			End Select
			
			' gblnChk_Cancel is set again just before ShowDialog.
			gblnChk_Cancel = True
			.ShowDialog()
			
			' mblnOutFlag is True only when the picker returned a selection. A cancel keeps the
			' current inputs.
			If .mblnOutFlag Then
				
				'フラグがTrueの場合、取得データを設定する
				
				Select Case intTag
					
					Case 0
						' The chosen staff code goes into the header slot that subTANTO_Get reads.
						' gblnChk_Cancel is cleared so that the check runs, this time with the
						' password step.
						CntHP.mcntHP_NAME(8) = Format(.mlngOutCD, "####0")
						gblnChk_Cancel = False
						' subTANTO_Get can open this picker again on a wrong password or unknown
						' staff, so picker and check nest until a valid staff member is accepted
						' or the picker is cancelled.
						Call subTANTO_Get(True)
						Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
						Call subFkey_Function()
						
					Case C_メーカー
						
						' The brand code is formatted without padding. The name comes from the
						' picker rather than from gdtbMaker.
						txtMAKER.Text = Format(.mlngOutCD, "#0")
						lblMAKERNM.Text = .mstrOutNM.Trim
						Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
						
					Case C_品番
						
						txtHINBAN.Text = .mstrOutCD
						' The picked hinban is looked up and appended at once, as if Enter had
						' been pressed.
						SubChkHinban()
						
				End Select
				
			Else
				
				' After a cancelled staff picker the function keys are restored from gFkey.
				If intTag = 0 Then Call subFkey_Function()
				
			End If
			
		End With
		
		' The picker is created per call and disposed here.
		frmMasterGet.Dispose()
		frmMasterGet = Nothing
		
	End Sub
	
	''' <summary>
	''' Applies the loaded definition to the form: sets the report title from the title line, then
	''' places, sizes and shows the brand and hinban controls whose Flag is 1. Controls of other
	''' items keep their designer settings.
	''' </summary>
	Private Sub sub画面項目セット処理()
		
		Dim intI As Integer
		'帳票タイトル設定
		gHeaderTitle = RTrim(gudt項目Data(0).mstrMemo1)
		
		' Only the C_メーカー and C_品番 indexes inside 1..gintMax項目 change any control. Other indexes
		' do nothing here.
		For intI = 1 To gintMax項目
			Select Case intI
				
				Case C_メーカー 'メーカーコード
					
					If gudt項目Data(intI).mintFlag = 1 Then
						lblMAKER.Text = gudt項目Data(intI).mstrName.TrimEnd
						txtMAKER.TabIndex = gudt項目Data(intI).mintIndex
						' The integer TabStop becomes a Boolean, so 0 is False and any other value
						' is True. subTextBox_GotFocus also skips a box with TabStop 0.
						txtMAKER.TabStop = gudt項目Data(intI).mintTabStop
						txtMAKER.NnsMaxByte = gudt項目Data(intI).mintNnsMaxByte
						txtMAKER.MaxLength = gudt項目Data(intI).mintNnsMaxByte
						lblMAKER.Top = gudt項目Data(intI).mintPosY
						txtMAKER.Top = gudt項目Data(intI).mintPosY
						cboMAKER.Top = gudt項目Data(intI).mintPosY
						lblMAKERNM.Top = gudt項目Data(intI).mintPosY
						lblMAKER.Left = gudt項目Data(intI).mintPosX
						' Text box, combo and name label are placed at fixed offsets from the
						' item's X. With PosX 288 the text box sits at 288 + C_Left_A.
						txtMAKER.Left = gudt項目Data(intI).mintPosX + C_Left_A
						cboMAKER.Left = gudt項目Data(intI).mintPosX + C_Left_B
						lblMAKERNM.Left = gudt項目Data(intI).mintPosX + C_Left_C
						
						lblMAKER.Visible = True
						txtMAKER.Visible = True
						cboMAKER.Visible = True
						lblMAKERNM.Visible = True
					End If
					
				Case C_品番 '品番コード
					
					' A hinban item with Flag 0 stays as designed, and the Home key handler still
					' treats the box by name.
					If gudt項目Data(intI).mintFlag = 1 Then
						lblHINBAN.Text = gudt項目Data(intI).mstrName.TrimEnd
						txtHINBAN.TabIndex = gudt項目Data(intI).mintIndex
						txtHINBAN.TabStop = gudt項目Data(intI).mintTabStop
						txtHINBAN.NnsMaxByte = gudt項目Data(intI).mintNnsMaxByte
						txtHINBAN.MaxLength = gudt項目Data(intI).mintNnsMaxByte
						lblHINBAN.Top = gudt項目Data(intI).mintPosY
						txtHINBAN.Top = gudt項目Data(intI).mintPosY
						lblHINBAN.Left = gudt項目Data(intI).mintPosX
						txtHINBAN.Left = gudt項目Data(intI).mintPosX + C_Left_A
						lblHINBAN.Visible = True
						txtHINBAN.Visible = True
					End If
					
			End Select
		Next
		
	End Sub
	
	''' <summary>
	''' Defines the nine columns shared by the grid copy and the outputs, then makes gdtbMain_Total
	''' an empty copy of the same schema.
	''' </summary>
	Private Sub SubMainDataTable_Set()
		
		' Clear removes rows only, and the columns are added without checking, so this must run
		' only once per table instance.
		gdtbMain.Clear()
		
		' Each column gets a default so that a row added without a value holds 0 or "" rather than
		' DBNull.
		gdtbMain.Columns.Add("SYOHN_CD", GetType(Decimal))
		gdtbMain.Columns("SYOHN_CD").DefaultValue = 0
		gdtbMain.Columns.Add("SYOHN_NM", GetType(String))
		gdtbMain.Columns("SYOHN_NM").DefaultValue = ""
		
		gdtbMain.Columns.Add("UKIN", GetType(Decimal))
		gdtbMain.Columns("UKIN").DefaultValue = 0
		gdtbMain.Columns.Add("HINBAN", GetType(String))
		gdtbMain.Columns("HINBAN").DefaultValue = ""
		
		gdtbMain.Columns.Add("COLO_NO", GetType(Decimal))
		gdtbMain.Columns("COLO_NO").DefaultValue = 0
		gdtbMain.Columns.Add("COLOR_NM", GetType(String))
		gdtbMain.Columns("COLOR_NM").DefaultValue = ""
		
		gdtbMain.Columns.Add("SSIZE_NM", GetType(String))
		gdtbMain.Columns("SSIZE_NM").DefaultValue = ""
		
		gdtbMain.Columns.Add("TYPE_CD", GetType(Integer))
		gdtbMain.Columns("TYPE_CD").DefaultValue = 0
		gdtbMain.Columns.Add("TYPE_NM", GetType(String))
		gdtbMain.Columns("TYPE_NM").DefaultValue = ""
		
		' Clone copies the columns without the rows. The Clear that follows leaves the total table
		' empty until the first output.
		gdtbMain_Total = gdtbMain.Clone()
		gdtbMain_Total.Clear()
		
	End Sub
	
	''' <summary>
	''' Copies every grid row into gdtbMain_Total in grid order, which is the source the CSV writer
	''' and the report use. It returns True in every case.
	''' </summary>
	Private Function Fncデータ取得実行() As Boolean
		
		Dim i As Integer
		
		' The table is emptied first, so row i of the table matches grid row i during the copy.
		gdtbMain_Total.Clear()
		
		For i = 0 To mrsMEISAI.MaxMRows - 1
			
			' Rows.Add() with no values adds a row filled with the column defaults, which the
			' assignments below then overwrite.
			gdtbMain_Total.Rows.Add()
			gdtbMain_Total.Rows(i)("SYOHN_CD") = mrsMEISAI(i, "SYOHN_CD").Value
			gdtbMain_Total.Rows(i)("SYOHN_NM") = mrsMEISAI(i, "SYOHN_NM").Value
			gdtbMain_Total.Rows(i)("UKIN") = mrsMEISAI(i, "UKIN").Value
			gdtbMain_Total.Rows(i)("HINBAN") = mrsMEISAI(i, "HINBAN").Value
			gdtbMain_Total.Rows(i)("COLO_NO") = mrsMEISAI(i, "COLO_NO").Value
			gdtbMain_Total.Rows(i)("COLOR_NM") = mrsMEISAI(i, "COLOR_NM").Value
			gdtbMain_Total.Rows(i)("SSIZE_NM") = mrsMEISAI(i, "SSIZE_NM").Value
			
			gdtbMain_Total.Rows(i)("TYPE_CD") = mrsMEISAI(i, "TYPE_CD").Value
			gdtbMain_Total.Rows(i)("TYPE_NM") = mrsMEISAI(i, "TYPE_NM").Value
			
		Next
		
		' No path in this function returns False, so the callers' failure branch is not taken.
		Return True
		
	End Function
	
	''' <summary>
	''' Builds the brand list once: a table with CD as primary key and NM as the name, filled by
	''' gobjMaker for the current company. Later calls keep the existing table.
	''' </summary>
	Public Sub subGetMakerNM()
		
		Dim objKeys(0) As DataColumn
		
		' The Nothing check makes this a one-time load. The list does not refresh during the
		' session.
		If gdtbMaker Is Nothing Then
			
			'データセットのインスタンス化
			gdtbMaker = New DataTable
			
			' CD is made the primary key so that fncMaker_Nm_Get can use Rows.Find.
			objKeys(0) = gdtbMaker.Columns.Add("CD", GetType(Integer))
			gdtbMaker.PrimaryKey = objKeys
			gdtbMaker.Columns.Add("NM", GetType(String))
			
			' gobjMaker must already have the shared connection from Load before this query runs.
			With gobjMaker
				
				.mintKaisya = gintIni会社
				
				'SQL文の編集
				.fncSQL_DataTable_Index_Get(gdtbMaker)
				
			End With
			
		End If
		
	End Sub
	
	''' <summary>
	''' Returns the brand name for a code from gdtbMaker, or Nothing when the code is not in the
	''' list. Callers test the result against Nothing to decide whether a brand is valid.
	''' </summary>
	Public Function fncMaker_Nm_Get(ByVal intCd As Integer) As String
		
		Dim key(0) As Object
		Dim objRow As DataRow
		Dim strString As String = Nothing
		
		key(0) = intCd
		
		' Rows.Find needs the CD primary key set in subGetMakerNM; an unknown code returns
		' Nothing, and so does any code while the brand item is hidden and gdtbMaker unbuilt.
		If gdtbMaker IsNot Nothing Then objRow = gdtbMaker.Rows.Find(key)
		
		' Empty branch: when no row is found, strString keeps its initial Nothing.
		If objRow Is Nothing Then
			
		Else
			
			' NM is converted with ToString, so a null name gives an empty string rather than
			' Nothing.
			strString = objRow("NM").ToString
			
		End If
		
		Return strString
		
	End Function
	
	''' <summary>
	''' Double-clicking the brand box opens the brand picker through the same Home check as the
	''' keyboard.
	''' </summary>
	Private Sub txtMAKER_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMAKER.DoubleClick
		Call subタグ処理(CInt(txtMAKER.Tag))
	End Sub
	
	''' <summary>
	''' On leaving the brand box, an empty value is filled from the item's InitFrom and the name
	''' label is refreshed. The check is skipped when a picker or a skipped tab stop set
	''' gblnChk_Cancel, or when the box reports an input error.
	''' </summary>
	Private Sub txtMAKER_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMAKER.LostFocus
		gblnERR_On = False
		gconCONTROL = Me.ActiveControl
		
		' The lookup runs only when neither the cancel flag nor the box's own error flag is set.
		If Not (gblnChk_Cancel Or txtMAKER.NnsErrValue) Then
			
			' An empty box becomes InitFrom, which is "0" with the default definition, and the
			' error flag is raised.
			If txtMAKER.Text = Nothing Then
				txtMAKER.Text = CStr(gudt項目Data(C_メーカー).mlngInitFrom)
				gblnERR_On = True
			End If
			
			' A code not found in the list gives a blank name label.
			Dim intWK As Integer = CInt(txtMAKER.Text)
			
			lblMAKERNM.Text = fncMaker_Nm_Get(intWK)
			
		End If
		
		' The cancel flag is reset to the box's error state, so a clean exit clears it for the
		' next field.
		gblnChk_Cancel = txtMAKER.NnsErrValue
		
	End Sub
	
	''' <summary>
	''' Empty handler. Enter in the brand box does no lookup of its own.
	''' </summary>
	Private Sub txtMAKER_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtMAKER.KeyDown
		
	End Sub
	
	''' <summary>
	''' Clicking the brand label opens the picker unless the definition sets ToTxtFlag to 1 for the
	''' brand item.
	''' </summary>
	Private Sub lblMAKER_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblMAKER.MouseClick
		If gudt項目Data(C_メーカー).mintToTxtFlag = 1 Then
			Exit Sub
		End If
		Call subタグ処理(CInt(txtMAKER.Tag))
	End Sub
	
	''' <summary>
	''' While the list is open, the combo moves over the text box position (offset C_Left_A) and
	''' widens to C_ComboBoxWidth, showing up to 10 items.
	''' </summary>
	Private Sub cboMAKER_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboMAKER.DropDown
		cboMAKER.SetBounds(gudt項目Data(C_メーカー).mintPosX + C_Left_A, gudt項目Data(C_メーカー).mintPosY, C_ComboBoxWidth, C_ComboBoxHeight)
		cboMAKER.MaxDropDownItems = 10
	End Sub
	
	''' <summary>
	''' When the list closes, the combo returns to its resting offset and width, and focus moves on
	''' to hinban.
	''' </summary>
	Private Sub cboMAKER_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboMAKER.DropDownClosed
		cboMAKER.SetBounds(gudt項目Data(C_メーカー).mintPosX + C_Left_B, gudt項目Data(C_メーカー).mintPosY, C_ComboBoxWidth_Org, C_ComboBoxHeight)
		cboMAKER.Refresh()
		txtHINBAN.Focus()
	End Sub
	
	''' <summary>
	''' Copies the chosen brand into the text box and name label. SelectedIndex is used as a row
	''' index into gdtbMaker, so the combo's item order must match the table's row order.
	''' </summary>
	Private Sub cboMAKER_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboMAKER.SelectionChangeCommitted
		
		Dim objRow As DataRow
		
		' Row 0 of the table matches the first item in the list, as the table is bound without
		' sorting.
		objRow = gdtbMaker.Rows(cboMAKER.SelectedIndex)
		
		txtMAKER.Text = Format(CInt(objRow("CD")), "####0")
		lblMAKERNM.Text = fncMaker_Nm_Get(CInt(objRow("CD")))
		
	End Sub
	
	''' <summary>
	''' Checks the staff code in header slot 8 for the current company. With blnCheck False only
	''' existence is checked. With True, a staff member with a nonzero password must match it in the
	''' password dialog. An unknown staff or a wrong password opens the staff picker again.
	''' </summary>
	Private Sub subTANTO_Get(ByVal blnCheck As Boolean)
		'-------------------------------------------------------------------------------
		'   機能　　：担当者取得処理を行う
		'   備考　　：
		'-----------------------------------------------------------------------------------------------------------------------
		
		gblnERR_On = True
		
		' When gblnChk_Cancel is set, no check runs and only the header is redrawn.
		If gblnChk_Cancel = False Then
			
			Dim blnEXIST As Boolean
			Dim lngTANTO As Long
			lngTANTO = CLng(CntHP.mcntHP_NAME(8))
			
			gobjTanto.mintKAISYA = gintIni会社
			gobjTanto.mlngCD = lngTANTO
			' fncTANTO_Check also fills mintPassWord, mstrTANTO_Name and mintLevel on gobjTanto,
			' which the branches below and subTANTO_OK read.
			blnEXIST = gobjTanto.fncTANTO_Check
			
			If blnEXIST = True Then
				
				' The startup check (blnCheck False) accepts an existing staff member without
				' asking for a password.
				If blnCheck = False Then
					
					Call subTANTO_OK(lngTANTO)
					
				ElseIf gobjTanto.mintPassWord = 0 Then
					
					Call subTANTO_OK(lngTANTO)
					
				Else
					' Modal password entry. Its value is compared with the stored number, and a
					' match accepts the staff member.
					gobjPassWord.ShowDialog()
					If gobjTanto.mintPassWord = gobjPassWord.mintPassWord Then
						Call subTANTO_OK(lngTANTO)
					Else
						' Message 32 is shown for a wrong password, and the picker reopens.
						gobjCommDB.FncGET_MSG(32, 0)
						MsgBox(gobjCommDB.mstrMsg_1)
						gblnERR_On = True
						
						subHome_Key_Down(0)
						
					End If
				End If
				
			Else
				' The name slot shows the unregistered text, and the picker reopens so another
				' code can be chosen.
				CntHP.mcntHP_NAME(9) = "担当者未登録"
				gblnERR_On = True
				
				subHome_Key_Down(0)
				
			End If
			
		End If
		
		CntHP.mcntHP_Disp()
		gblnChk_Cancel = False
	End Sub
	
	''' <summary>
	''' Accepts a staff member: writes code and name to the header and stores code and level
	''' globally. FormClosed saves them, and it clears the error flag.
	''' </summary>
	Private Sub subTANTO_OK(ByVal lngTANTO As Long)
		
		CntHP.mcntHP_NAME(8) = VB.Format(lngTANTO, "#0")
		CntHP.mcntHP_NAME(9) = gobjTanto.mstrTANTO_Name
		glngIni担当者 = lngTANTO
		gintIni担当Level = gobjTanto.mintLevel
		gblnERR_On = False
		
	End Sub
	
	''' <summary>
	''' Asks for the PDF output path through the same save dialog used for CSV. It shows the
	''' matching panel message and returns the dialog status, which the PDF key needs to be 0 before
	''' the report runs.
	''' </summary>
	Private Function subPDFFile_Out() As Integer
		'-------------------------------------------------------------------------------
		'   機能　　：ＰＤＦ書出処理
		'   備考　　：
		'-----------------------------------------------------------------------------------------------------------------------
		
		gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"
		
		' The PDF dialog starts in the configured PDF folder every time, because no last-used path
		' is stored for PDF.
		gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH
		
		gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"
		
		gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
		gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"
		Call gobjCommDB.pfcCSV_Write_Main()
		
		Dim intCSV_Write_Status As Integer
		
		intCSV_Write_Status = gobjCommDB.mintCSV_Write_Status
		
		' Status 0 shows message 29. The file itself is written later by the report form using
		' print type 3.
		If intCSV_Write_Status = 0 Then
			If gobjCommDB.FncGET_MSG(29, 29) Then
				CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
			End If
			CntFP.cntsubFP_Disp(5)
			
		ElseIf intCSV_Write_Status = 1 Then '"1" エラー
			If gobjCommDB.FncGET_MSG(21, 21) Then
				CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
			End If
			CntFP.cntsubFP_Disp(5)
			
		ElseIf intCSV_Write_Status = 2 Then '"2" 中止
			
			If gobjCommDB.FncGET_MSG(23, 23) Then
				CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
			End If
			CntFP.cntsubFP_Disp(5)
			
		Else
			If gobjCommDB.FncGET_MSG(20, 20) Then
				CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
			End If
			CntFP.cntsubFP_Disp(5)
			
		End If
		
		' Returns the raw status, so callers can tell a cancel (2) from an error (1).
		Return intCSV_Write_Status
		
	End Function
	
#Region " レコード"
	''' <summary>
	''' Serialized form of the screen definition. Each field holds one comma-separated definition
	''' line, which subXml_to_項目Data splits by position.
	''' </summary>
	Public Structure XmlData
		Public Xml名称 As String
		Public Xmlタイトル As String
		Public Xmlメーカー As String
		Public Xml品番 As String
		Public Xml帳票ヘッダーA As String
		Public Xml帳票ヘッダーB As String
		Public Xml帳票ヘッダーC As String
		Public Xml帳票ヘッダーD As String
		Public Xmlプリンター As String
	End Structure
#End Region

End Class
