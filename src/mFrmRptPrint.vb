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

   ' Print types 2 and 3 do their work from a timer's tick: Mono's modal loop notices a Close() made in
   ' Shown only at the next window message, which the tick is.
   Private WithEvents mtmrOut As New Timer With {.Interval = 1}

   Private Sub mFrmRptPrint_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
      mtmrOut.Start()
   End Sub

   Private Sub mtmrOut_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mtmrOut.Tick
      mtmrOut.Stop()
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
