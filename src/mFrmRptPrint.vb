''' <summary>
''' Runs RptMT1284_Out and, by gintPrintType as the screen sets it, shows it (1), prints it at
''' once (2) or writes the PDF chosen in the save dialog (3).
''' </summary>
Public Class mFrmRptPrint

	Private Sub mFrmRptPrint_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
		
		Dim rpt As New RptMT1284_Out
		rpt.Run()
		
		Select Case gintPrintType
			Case 1 '表示
				vwrRpt.Document = rpt.Document
			Case 2 '即印字
				' The screen definition's printer comes first, then the settings', then the default.
				If gstrPrinterNm <> "" Then
					rpt.Document.Print(gstrPrinterNm)
				Else
					rpt.Document.Print(gstrIniプリンター)
				End If
				Me.Close()
			Case 3 'PDF
				rpt.Document.ExportPdf(gobjCommDB.mstrCSV_Write_File_Name)
				Me.Close()
		End Select
		
	End Sub
	
End Class
