Imports System.Data.OracleClient

Namespace clsSYOHN

   ''' <summary>The product master (SYOHN): one product's row.</summary>
   Public Class mclsSYOHN

      ''' <summary>One product row.</summary>
      Public Structure 商品項目
         Public mintKAISYA As Integer
         Public mintTENPO As Integer
         Public mlngCD As Long
         Public mstrNM As String
         Public mstrHINBAN As String
         Public mstrCOLOR As String
         Public mintCOLONO As Integer
         Public mstrSSIZE As String
         Public mintSIZENO As Integer
         Public mintMAKER As Integer
      End Structure

      Public mcnnMate As OracleConnection
      Public mobjcommDB As clsCommDB.mclsCommDB

      ''' <summary>1 = the product master is kept per store; otherwise one master for all (store 0).</summary>
      Public mintSyohnTenpoLock As Integer

      Public mudtSYOHN(0) As 商品項目

      ''' <summary>Empties mudtSYOHN(0).</summary>
      Public Sub sub商品_Clear_All()
         ReDim mudtSYOHN(0)
         mudtSYOHN(0).mstrNM = ""
         mudtSYOHN(0).mstrHINBAN = ""
         mudtSYOHN(0).mstrCOLOR = ""
         mudtSYOHN(0).mstrSSIZE = ""
      End Sub

      ''' <summary>
      ''' Fills mudtSYOHN(0) from its keys mintKAISYA / mintTENPO / mlngCD; the store is 0 unless
      ''' mintSyohnTenpoLock is 1. False when there is no such product.
      ''' </summary>
      Public Function fnc商品_get() As Boolean
         Dim intTenpo As Integer = 0
         If mintSyohnTenpoLock = 1 Then
            intTenpo = mudtSYOHN(0).mintTENPO
         End If
         Using cmd As New OracleCommand("SELECT NM, HINBAN, COLOR, COALESCE(COLONO, 0) AS COLONO, SSIZE, COALESCE(SIZENO, 0) AS SIZENO, COALESCE(MAKER, 0) AS MAKER" &
                                        " FROM SYOHN WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND CD = :CD", mcnnMate)
            cmd.Parameters.AddWithValue("KAISYA", mudtSYOHN(0).mintKAISYA)
            cmd.Parameters.AddWithValue("TENPO", intTenpo)
            cmd.Parameters.AddWithValue("CD", mudtSYOHN(0).mlngCD)
            Using rdr As OracleDataReader = cmd.ExecuteReader()
               If rdr.Read() Then
                  mudtSYOHN(0).mstrNM = rdr("NM").ToString()
                  mudtSYOHN(0).mstrHINBAN = rdr("HINBAN").ToString()
                  mudtSYOHN(0).mstrCOLOR = rdr("COLOR").ToString()
                  mudtSYOHN(0).mintCOLONO = CInt(rdr("COLONO"))
                  mudtSYOHN(0).mstrSSIZE = rdr("SSIZE").ToString()
                  mudtSYOHN(0).mintSIZENO = CInt(rdr("SIZENO"))
                  mudtSYOHN(0).mintMAKER = CInt(rdr("MAKER"))
                  Return True
               End If
            End Using
         End Using
         Return False
      End Function

   End Class

End Namespace
