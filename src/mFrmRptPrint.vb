''' <summary>
''' The report form. gFrmプリント範囲_Out makes it before the totals exist, so the report is made when
''' the form loads. gintPrintType: 1 shows it until the user closes the form, 2 prints it to
''' gstrPrinterNm (the default printer when empty), 3 saves it as PDF to the file chosen in the save
''' dialog.
''' </summary>
Public Class mFrmRptPrint

   Private mrptOut As RptMT2145_Out

   Private Sub mFrmRptPrint_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
      Me.Text = gstrPGMID & Replace(Replace(gHeaderTitle, "　", ""), " ", "")
      mrptOut = New RptMT2145_Out
      mrptOut.Run()
      If gintPrintType = 1 Then
         viewer.Document = mrptOut.Document
      End If
   End Sub

   Private Sub mFrmRptPrint_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
      Select Case gintPrintType
         Case 2
            Dim strPrinter As String = gstrPrinterNm
            If String.IsNullOrEmpty(strPrinter) Then
               strPrinter = New System.Drawing.Printing.PrinterSettings().PrinterName
            End If
            mrptOut.Document.Print(strPrinter)
            Me.Close()
         Case 3
            Call New DataDynamics.ActiveReports.Export.Pdf.PdfExport().Export(mrptOut.Document, gobjCommDB.mstrCSV_Write_File_Name)
            Me.Close()
      End Select
   End Sub

End Class
