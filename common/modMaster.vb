Imports System.Data.OracleClient

''' <summary>The master classes' one-row read.</summary>
Friend Module modMaster

   ''' <summary>The first row strSql gives with the parameters (name, value, name, value …); Nothing when there is none.</summary>
   Friend Function fncRow_Get(ByVal cnn As OracleConnection, ByVal strSql As String, ByVal ParamArray objPara() As Object) As DataRow
      Dim dtb As New DataTable
      Using cmd As New OracleCommand(strSql, cnn)
         For intI = 0 To objPara.Length - 2 Step 2
            cmd.Parameters.AddWithValue(CStr(objPara(intI)), objPara(intI + 1))
         Next
         Using adp As New OracleDataAdapter(cmd)
            adp.Fill(dtb)
         End Using
      End Using
      If dtb.Rows.Count = 0 Then Return Nothing
      Return dtb.Rows(0)
   End Function

End Module
