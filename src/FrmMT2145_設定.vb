Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' The program's setting (key 17): its printer. It is kept as Xmlプリンター in the screen file,
''' used as gstrPrinterNm and shown in header slot 11.
''' </summary>
Public Class FrmMT2145_設定

   Dim mstr画面定義_File As String = "\INI\MT2145_商品売上売単価.xml"         'データファイル名称
   Dim Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
   Dim serializer As New XmlSerializer(GetType(mFrmMT2145.XmlData))

   Private Sub FrmMT2145_設定_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
      For Each strPrinter As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
         cmbプリンター.Items.Add(strPrinter)
      Next
      cmbプリンター.Text = gstrPrinterNm
   End Sub

   Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
      Dim strFile As String = gstrAPL_PATH & mstr画面定義_File
      Dim udtXml As mFrmMT2145.XmlData

      ' The file was read or written at start-up; only its printer changes.
      Using sr As New StreamReader(strFile, Shift_JIS)
         udtXml = CType(serializer.Deserialize(sr), mFrmMT2145.XmlData)
      End Using
      udtXml.Xmlプリンター = cmbプリンター.Text.Trim()
      Using sw As New StreamWriter(strFile, False, Shift_JIS)
         serializer.Serialize(sw, udtXml)
      End Using

      gstrPrinterNm = udtXml.Xmlプリンター
      gFrmプリント範囲.CntHP.mcntHP_NAME(11) = gstrPrinterNm
      gFrmプリント範囲.CntHP.mcntHP_Disp()

      Me.DialogResult = DialogResult.OK
      Me.Close()
   End Sub

End Class
