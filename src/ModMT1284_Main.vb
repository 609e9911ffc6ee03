' Holds program-wide state that the rest of the program reads and writes: one Oracle connection,
' single shared instances of the helper classes and the master lookup form, settings fields,
' function-key numbers, print colors, layout constants, result tables and fixed-size structure
' arrays. Every member is Public in a Module, so any form can change any of them at any time, and
' nothing here controls who assigns what or in which order. Field initializers run in declaration
' order when the module is first used, so gintMax項目 must stay declared above gudt項目Data. The
' settings fields keep their type defaults (0, Nothing, False) until other code assigns them.
Imports System.Data.OracleClient
Imports GrapeCity.Win.ElTabelle
Imports clsCommDB
Imports clsTANTO
Imports clsMAKER
Imports clsSNAME
Imports clsHINBAN
Imports frmMASTER_GET
Imports cntFkeyPanel
Module ModMT1284_Main

    Public gstrName As String = "NNS_MATE"                      'DBユーザー
    Public gstrVER As String = ""                               'DBVer
    Public gstrPGMID As String = "MT1284"                      'PGMID

    ''' <summary>
    ''' Created with no connection string, so opening it, closing it and setting its connection
    ''' string are left to the code that uses it. Every caller shares this one object.
    ''' </summary>
    Public mcnnMate As New OracleConnection                     'OLたち接続
    Public gobjCommDB As New mclsCommDB                         '汎用クラス
    Public gobjTanto As New mclsTANTO                           '担当汎用クラス
    Public gobjMaker As New mclsMAKER                           'Maker汎用クラス
    Public gobjSname As New mclsSNAME                           'Sname汎用クラス
    Public gobjHinban As New clsHINBAN.mclsHINBAN               'Hinban汎用クラス
    '===========
    Public gobjPassWord As New cls共通.mFrmPassWord
    Public gFrmMs_Get As New mfrmMASTER_GET
    ''' <summary>
    ''' Read only once, when gudt項目Data below is sized: the value 2 gives an upper bound of 2, so
    ''' that array has three elements (0 to 2). Assigning a new value later does not resize the
    ''' array.
    ''' </summary>
    Public gintMax項目 As Integer = 2
    '===========

    Public gcntFP As New Global.cntFkeyPanel.cntFkeyPanel
    ''' <summary>
    ''' An upper bound of 24 gives 25 flags, indices 0 to 24, so every key constant in this module
    ''' (1 to 17) can index it directly. None of these constants uses index 0.
    ''' </summary>
    Public gFkey(24) As Boolean                                 'F1-F12           


    ' Ｆｋｅｙ署名定数定義==================================================
    Public Const F終了 As Integer = 1
    Public Const F中止 As Integer = 3
    Public Const F印刷 As Integer = 5
    Public Const F即印刷 As Integer = 6
    Public Const FＰＤＦ As Integer = 7
    Public Const FＣＳＶ As Integer = 8
    Public Const F担当 As Integer = 13
    Public Const F設定 As Integer = 17
    '=========================================================

    'INI情報
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    Public glngIni担当者 As Long
    Public gintInt複数起動 As Integer
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String '検収データTo上代パス
    Public gstrIniCSV_READ_PATHLast As String '検収データTo上代最終パス
    Public gintIniCSV_READ_Last As Integer 'CSV_READ情報不変値
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String '検収データFrom上代最終パス
    Public gintIniCSV_WRITE_Last As Integer 'CSV_WRITE情報不変値
    Public gstrIniEXCEL_PATH As String 'EXCELファイル作成パス(INIファイル)
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String 'LOGファイルパス(レジ読込情報)
    Public gstrIniLOG As String
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    Public gintIni処理店舗 As Integer '検品入力店舗変更可・不可 
    Public gstrIniプリンター As String 'プリンター情報
    Public gintIni週開始曜日 As Integer
    Public gintIniTotalPage As Integer
    Public gintIni下代表示 As Integer '0:非表示 1:表示

    Public gintPrintType As Integer '0:印刷後、1:即印刷、2：PDF
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer
    Public gstrAPL_PATH As String
    Public gHeaderTitle As String '見出しのセット（各画面で変わる。）

    Public gdtbMaker As DataTable
    Public gintCOLOR_Type As Integer
    Public gintSIZE_Type As Integer
    Public gintUKIN_Type As Integer
    Public gblnChk_Cancel As Boolean
    Public gblnERR_On As Boolean
    Public gconCONTROL As Object

    Public Const C_Left_A As Integer = 144
    Public Const C_Left_B As Integer = 246
    Public Const C_Left_C As Integer = 266


    Public Const C_ComboBoxX_From As Integer = 333
    ''' <summary>
    ''' This evaluates to 146, the base 20 plus 126. The height follows C_ComboBoxWidth_Org, so if
    ''' that constant were changed to 24, the height would become 24 while the width stayed 146,
    ''' because the width uses its own literal 20.
    ''' </summary>
    Public Const C_ComboBoxWidth As Integer = 20 + 126
    Public Const C_ComboBoxWidth_Org As Integer = 20
    Public Const C_ComboBoxHeight As Integer = C_ComboBoxWidth_Org

    Public gdecRec_Cnt As Decimal = 0
    '   20090305
    Public gstrPrinterNm As String


    'Fkey_Print　定義
    Public Const C_F終了 As Integer = 1
    Public Const C_F中止 As Integer = 3
    Public Const C_F印刷 As Integer = 5
    Public Const C_F即印刷 As Integer = 6
    Public Const C_FＰＤＦ As Integer = 7
    Public Const C_FＣＳＶ As Integer = 8
    Public Const C_F再分析 As Integer = 9
    Public Const C_F実行 As Integer = 12
    Public Const C_F担当 As Integer = 13
    Public Const C_F設定 As Integer = 17


    Public Const C_メーカー As Integer = 1
    Public Const C_品番 As Integer = 2

    Public Const C_ヘッダー1 As Integer = 1

    ''' <summary>
    ''' The four strong colors are paired by suffix with the four pale B colors below (表示, 即印字, ＰＤＦ,
    ''' ＣＳＶ).
    ''' </summary>
    Public gcolF表示 As System.Drawing.Color = System.Drawing.Color.FromArgb(40, 255, 40)
    Public gcolF即印字 As System.Drawing.Color = System.Drawing.Color.FromArgb(255, 130, 0)
    Public gcolFＰＤＦ As System.Drawing.Color = System.Drawing.Color.FromArgb(255, 0, 130)
    Public gcolFＣＳＶ As System.Drawing.Color = System.Drawing.Color.FromArgb(0, 130, 255)
    Public gcolB表示 As System.Drawing.Color = System.Drawing.Color.FromArgb(190, 255, 190)
    Public gcolB即印字 As System.Drawing.Color = System.Drawing.Color.FromArgb(255, 255, 190)
    Public gcolBＰＤＦ As System.Drawing.Color = System.Drawing.Color.FromArgb(255, 190, 255)
    Public gcolBＣＳＶ As System.Drawing.Color = System.Drawing.Color.FromArgb(190, 255, 255)

    ''' <summary>
    ''' Both tables start empty, with no columns, so their schema comes from whichever code fills
    ''' them first.
    ''' </summary>
    Public gdtbMain As New DataTable
    Public gdtbMain_Total As New DataTable

    ''' <summary>
    ''' An upper bound of 5 gives six command strings, indices 0 to 5.
    ''' </summary>
    Public gudtCommandData(5) As Command項目
    Public Structure Command項目
        Public mstrCommand As String
    End Structure

    ''' <summary>
    ''' An upper bound of 4 gives five header records, each with 31 names numbered 0 to 30. Members
    ''' declared with Dim in a Structure are Public, so callers set them directly.
    ''' </summary>
    Public gudt帳票ヘッダー項目Data(4) As 帳票ヘッダー項目
    Public Structure 帳票ヘッダー項目
        Dim mstrHeaderNm0 As String
        Dim mstrHeaderNm1 As String
        Dim mstrHeaderNm2 As String
        Dim mstrHeaderNm3 As String
        Dim mstrHeaderNm4 As String
        Dim mstrHeaderNm5 As String
        Dim mstrHeaderNm6 As String
        Dim mstrHeaderNm7 As String
        Dim mstrHeaderNm8 As String
        Dim mstrHeaderNm9 As String
        Dim mstrHeaderNm10 As String
        Dim mstrHeaderNm11 As String
        Dim mstrHeaderNm12 As String
        Dim mstrHeaderNm13 As String
        Dim mstrHeaderNm14 As String
        Dim mstrHeaderNm15 As String
        Dim mstrHeaderNm16 As String
        Dim mstrHeaderNm17 As String
        Dim mstrHeaderNm18 As String
        Dim mstrHeaderNm19 As String
        Dim mstrHeaderNm20 As String
        Dim mstrHeaderNm21 As String
        Dim mstrHeaderNm22 As String
        Dim mstrHeaderNm23 As String
        Dim mstrHeaderNm24 As String
        Dim mstrHeaderNm25 As String
        Dim mstrHeaderNm26 As String
        Dim mstrHeaderNm27 As String
        Dim mstrHeaderNm28 As String
        Dim mstrHeaderNm29 As String
        Dim mstrHeaderNm30 As String
    End Structure


    Public gudt項目Data(gintMax項目) As 項目
    ''' <summary>
    ''' Each element is a value type. Copying gudt項目Data(i) into a local and changing the copy
    ''' leaves the array unchanged, so changes must be assigned through the array index.
    ''' </summary>
    Public Structure 項目
        Dim mstrName As String
        Dim mintFlag As Integer
        Dim mintKey As Integer
        Dim mintPosX As Integer
        Dim mintPosY As Integer
        Dim mintIndex As Integer
        Dim mintTabStop As Integer
        Dim mintHome As Integer
        Dim mintOrder As Integer
        Dim mintNoteFlag As Integer
        Dim mstrNoteContents As String
        Dim mintToTxtFlag As Integer
        Dim mlngInitFrom As Long
        Dim mlngInitTo As Long
        '（半角64バイト,全角32文字）
        '20170327桁数を元に戻す
        Dim mintNnsMaxByte As Integer

        Dim mintCopyFlag As Integer

        Dim mstrMemo1 As String '// 20090216
        Dim mstrMemo2 As String '// 20090216
    End Structure
End Module
