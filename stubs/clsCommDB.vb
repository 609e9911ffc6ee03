' Stand-in for the maker's shared library clsCommDB: settings file, database connection,
' messages, save dialog and CSV lines, as MT1284 calls them.
Imports System.Data.OracleClient
Imports System.Xml.Serialization

Namespace clsCommDB

    Public Class mclsCommDB
        Public Const C_初期設定_File As String = "MATE初期設定.xml"

        Public mstrPATH As String
        Public gintSYS_TYPE As Integer
        Public mstrSYSTEM_DIR As String
        Public mcnnMate As New OracleConnection
        Public mintPrintSEQ_999 As Integer
        Public mintSYSDATE As Integer
        Public mintSYSDATE_Time As Integer
        Public mstrMsg_1 As String

        Public mstrCSV_Write_Title As String
        Public mstrCSV_Write_Path As String
        Public mstrCSV_Write_Name As String
        Public mstrCSV_Write_Filter As String
        Public mstrCSV_Write_Filter_Chk As String
        Public mstrCSV_Write_File_Name As String
        Public mintCSV_Write_Status As Integer

        Public Xml初期設定 As Xml初期設定Data

        Public Structure Xml初期設定Data
            Public Xml会社 As String
            Public Xml店舗 As String
            Public Xml名称 As String
            Public Xml端末 As String
            Public Xml端末名称 As String
            Public Xml担当者 As String
            Public Xml複数起動 As String
            Public Xmlオラクル As String
            Public XmlCSV_READ_PATH As String
            Public XmlCSV_READ_PATHLast As String
            Public XmlCSV_READ_Last As String
            Public XmlCSV_WRITE_PATH As String
            Public XmlCSV_WRITE_PATHLast As String
            Public XmlCSV_WRITE_Last As String
            Public XmlEXCEL_PATH As String
            Public XmlPDF_PATH As String
            Public XmlLOG_PATH As String
            Public XmlLOG As String
            Public Xml端末Level As String
            Public Xml担当Level As String
            Public XmlメンテMode As String
            Public Xml実行チェック As String
            Public XmlSuperPassWord As String
            Public XmlPrintNo As String
            Public Xml検索 As String
            Public Xml処理店舗 As String
            Public Xmlプリンター As String
            Public Xml週開始曜日 As String
            Public Xml下代表示 As String
            Public XmlTotalPage As String
        End Structure

        Private Shared Shift_JIS As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")
        Private Shared serializer As New XmlSerializer(GetType(Xml初期設定Data))

        Private Function fnc初期設定_File() As String
            Return Path.Combine(mstrPATH, "INI", C_初期設定_File)
        End Function

        ''' <summary>Reads the settings file from the INI folder under mstrPATH.</summary>
        Public Function pfc共通開始(ByVal obj As Object) As Boolean
            Try
                Using sr As New StreamReader(fnc初期設定_File(), Shift_JIS)
                    Xml初期設定 = CType(serializer.Deserialize(sr), Xml初期設定Data)
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Writes the settings back to the file they came from.</summary>
        Public Sub psb共通終了()
            Using sw As New StreamWriter(fnc初期設定_File(), False, Shift_JIS)
                serializer.Serialize(sw, Xml初期設定)
            End Using
        End Sub

        Public Function pfcDBOpen() As Boolean
            Try
                mcnnMate = New OracleConnection
                mcnnMate.ConnectionString = Xml初期設定.Xmlオラクル
                mcnnMate.Open()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Runs strSql on cnn with the values as :P0, :P1 … (used by the other stubs too).</summary>
        Friend Shared Function fncSelect(ByVal cnn As OracleConnection, ByVal strSql As String, ByVal ParamArray objValues() As Object) As DataTable
            Dim cmd As New OracleCommand(strSql, cnn)
            For intI As Integer = 0 To objValues.Length - 1
                cmd.Parameters.AddWithValue("P" & intI, objValues(intI))
            Next
            Dim dt As New DataTable
            Call New OracleDataAdapter(cmd).Fill(dt)
            Return dt
        End Function

        ''' <summary>Sets mintSYSDATE (yyyyMMdd) and mintSYSDATE_Time (HHmmss) from the database.</summary>
        Public Sub pfcGetSysdate()
            Dim dtr As DataRow = fncSelect(mcnnMate, "SELECT TO_CHAR(LOCALTIMESTAMP, 'YYYYMMDD') AS D, TO_CHAR(LOCALTIMESTAMP, 'HH24MISS') AS T").Rows(0)
            mintSYSDATE = CInt(dtr("D"))
            mintSYSDATE_Time = CInt(dtr("T"))
        End Sub

        ''' <summary>Sets mstrMsg_1 to message intFrom; False when there is none.</summary>
        Public Function FncGET_MSG(ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
            Dim dt As DataTable = fncSelect(mcnnMate, "SELECT MSG FROM MSGMF WHERE CD = :P0", intFrom)
            If dt.Rows.Count = 0 Then
                mstrMsg_1 = ""
                Return False
            End If
            mstrMsg_1 = dt.Rows(0)("MSG").ToString
            Return True
        End Function

        ''' <summary>Asks for the file to write: status 0 chosen, 1 error, 2 cancelled.</summary>
        Public Sub pfcCSV_Write_Main()
            Try
                Using dlg As New SaveFileDialog
                    dlg.Title = mstrCSV_Write_Title
                    If Directory.Exists(mstrCSV_Write_Path) Then dlg.InitialDirectory = mstrCSV_Write_Path
                    dlg.FileName = mstrCSV_Write_Name
                    dlg.Filter = mstrCSV_Write_Filter
                    If dlg.ShowDialog() <> DialogResult.OK Then
                        mintCSV_Write_Status = 2
                        Return
                    End If
                    mstrCSV_Write_File_Name = dlg.FileName
                End Using
                If Not mstrCSV_Write_File_Name.ToUpper.EndsWith(mstrCSV_Write_Filter_Chk.ToUpper) Then
                    mstrCSV_Write_File_Name &= mstrCSV_Write_Filter_Chk.ToLower
                End If
                mstrCSV_Write_Path = Path.GetDirectoryName(mstrCSV_Write_File_Name)
                mintCSV_Write_Status = 0
            Catch ex As Exception
                mintCSV_Write_Status = 1
            End Try
        End Sub

        ''' <summary>Writes one line to the chosen file in Shift_JIS; blnAppend False starts it anew.</summary>
        Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strData As String) As Boolean
            Try
                Using sw As New StreamWriter(mstrCSV_Write_File_Name, blnAppend, Shift_JIS)
                    sw.Write(strData.TrimEnd(ControlChars.Cr, ControlChars.Lf) & vbCrLf)
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function
    End Class

End Namespace
