Imports System.IO
Imports System.Text
Imports System.Xml.Serialization
Imports System.Data.OracleClient

Namespace clsCommDB

   ''' <summary>
   ''' The suite's common class: the environment file, the database connection, the server date,
   ''' messages and the CSV / PDF save dialog and line writer. One shared instance serves a program.
   ''' </summary>
   Public Class mclsCommDB

      ''' <summary>The environment file's values. The field names are the file's element names.</summary>
      Public Structure Xml初期設定Data
         Public Xml会社 As Integer
         Public Xml店舗 As Integer
         Public Xml名称 As String
         Public Xml端末 As Integer
         Public Xml端末名称 As String
         Public Xml担当者 As Long
         Public Xml複数起動 As Integer
         Public Xmlオラクル As String
         Public XmlCSV_READ_PATH As String
         Public XmlCSV_READ_PATHLast As String
         Public XmlCSV_READ_Last As Integer
         Public XmlCSV_WRITE_PATH As String
         Public XmlCSV_WRITE_PATHLast As String
         Public XmlCSV_WRITE_Last As Integer
         Public XmlEXCEL_PATH As String
         Public XmlPDF_PATH As String
         Public XmlLOG_PATH As String
         Public XmlLOG As String
         Public Xml端末Level As Integer
         Public Xml担当Level As Integer
         Public XmlメンテMode As Integer
         Public Xml実行チェック As Boolean
         Public XmlSuperPassWord As Integer
         Public XmlPrintNo As Integer
         Public Xml検索 As Integer
         Public Xml処理店舗 As Integer
         Public Xmlプリンター As String
         Public Xml週開始曜日 As Integer
         Public Xml下代表示 As Integer
         Public XmlTotalPage As Integer
      End Structure

      Const C_初期設定_File As String = "\INI\初期設定.xml"

      Public mstrPATH As String = ""
      Public Xml初期設定 As Xml初期設定Data
      Public mcnnMate As New OracleConnection

      Public mintSYSDATE As Integer
      Public mintSYSDATE_Time As Integer
      Public mstrMsg_1 As String = ""
      Public mintPrintSEQ_999 As Integer

      '保存ダイアログ
      Public mstrCSV_Write_Title As String = ""
      Public mstrCSV_Write_Path As String = ""
      Public mstrCSV_Write_Name As String = ""
      Public mstrCSV_Write_Filter As String = ""
      Public mstrCSV_Write_Filter_Chk As String = ""
      Public mstrCSV_Write_File_Name As String = ""
      Public mintCSV_Write_Status As Integer

      Private ReadOnly Shift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")
      Private ReadOnly serializer As New XmlSerializer(GetType(Xml初期設定Data))

      ''' <summary>Reads the environment file; False when it is missing or unreadable.</summary>
      Public Function pfc共通開始() As Boolean
         Dim strFile As String = mstrPATH & C_初期設定_File
         If File.Exists(strFile) = False Then
            Return False
         End If
         Try
            Using sr As New StreamReader(strFile, Shift_JIS)
               Xml初期設定 = CType(serializer.Deserialize(sr), Xml初期設定Data)
            End Using
            Return True
         Catch ex As Exception
            Return False
         End Try
      End Function

      ''' <summary>Writes the environment file back.</summary>
      Public Sub psb共通終了()
         Using sw As New StreamWriter(mstrPATH & C_初期設定_File, False, Shift_JIS)
            serializer.Serialize(sw, Xml初期設定)
         End Using
      End Sub

      ''' <summary>Opens the connection named by Xmlオラクル; False on failure.</summary>
      Public Function pfcDBOpen() As Boolean
         Try
            mcnnMate.ConnectionString = Xml初期設定.Xmlオラクル
            mcnnMate.Open()
            Return True
         Catch ex As Exception
            Return False
         End Try
      End Function

      ''' <summary>The database server's date (yyyymmdd) and time (hhmmss).</summary>
      Public Sub pfcGetSysdate()
         Dim row As DataRow = fncRow_Get(mcnnMate, "SELECT TO_CHAR(SYSDATE,'YYYYMMDD') AS D, TO_CHAR(SYSDATE,'HH24MISS') AS T FROM DUAL")
         mintSYSDATE = CInt(row("D"))
         mintSYSDATE_Time = CInt(row("T"))
      End Sub

      ''' <summary>Reads messages intFrom to intTo; mstrMsg_1 takes the first one's text. False when none.</summary>
      Public Function FncGET_MSG(ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
         mstrMsg_1 = ""
         Dim row As DataRow = fncRow_Get(mcnnMate, "SELECT MSG_1 FROM MSG WHERE NO BETWEEN :MSGFROM AND :MSGTO ORDER BY NO", "MSGFROM", intFrom, "MSGTO", intTo)
         If row Is Nothing Then Return False
         mstrMsg_1 = row("MSG_1").ToString()
         Return True
      End Function

      ''' <summary>
      ''' The save dialog: OK gives the file (extension added when missing) and its folder with
      ''' status 0, Cancel status 1, an error status 9.
      ''' </summary>
      Public Sub pfcCSV_Write_Main()
         Try
            Using dlg As New SaveFileDialog()
               dlg.Title = mstrCSV_Write_Title
               If mstrCSV_Write_Path <> "" AndAlso Directory.Exists(mstrCSV_Write_Path) Then
                  dlg.InitialDirectory = mstrCSV_Write_Path
               End If
               dlg.FileName = mstrCSV_Write_Name
               dlg.Filter = mstrCSV_Write_Filter
               If dlg.ShowDialog() = DialogResult.OK Then
                  mstrCSV_Write_File_Name = dlg.FileName
                  If mstrCSV_Write_File_Name.ToUpperInvariant().EndsWith(mstrCSV_Write_Filter_Chk.ToUpperInvariant()) = False Then
                     mstrCSV_Write_File_Name = mstrCSV_Write_File_Name & mstrCSV_Write_Filter_Chk
                  End If
                  mstrCSV_Write_Path = Path.GetDirectoryName(mstrCSV_Write_File_Name)
                  mintCSV_Write_Status = 0
               Else
                  mintCSV_Write_Status = 1
               End If
            End Using
         Catch ex As Exception
            mintCSV_Write_Status = 9
         End Try
      End Sub

      ''' <summary>Writes one line to mstrCSV_Write_File_Name in Shift_JIS; a new file when blnAppend is False.</summary>
      Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strData As String) As Boolean
         Try
            Using sw As New StreamWriter(mstrCSV_Write_File_Name, blnAppend, Shift_JIS)
               sw.WriteLine(strData)
            End Using
            Return True
         Catch ex As IOException
            Return False
         Catch ex As UnauthorizedAccessException
            Return False
         End Try
      End Function

   End Class

End Namespace
