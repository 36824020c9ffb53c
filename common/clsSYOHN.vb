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
         Dim row As DataRow = fncRow_Get(mcnnMate, "SELECT NM, HINBAN, COLOR, COALESCE(COLONO, 0) AS COLONO, SSIZE, COALESCE(SIZENO, 0) AS SIZENO, COALESCE(MAKER, 0) AS MAKER FROM SYOHN WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND CD = :CD", "KAISYA", mudtSYOHN(0).mintKAISYA, "TENPO", intTenpo, "CD", mudtSYOHN(0).mlngCD)
         If row Is Nothing Then Return False
         mudtSYOHN(0).mstrNM = row("NM").ToString()
         mudtSYOHN(0).mstrHINBAN = row("HINBAN").ToString()
         mudtSYOHN(0).mstrCOLOR = row("COLOR").ToString()
         mudtSYOHN(0).mintCOLONO = CInt(row("COLONO"))
         mudtSYOHN(0).mstrSSIZE = row("SSIZE").ToString()
         mudtSYOHN(0).mintSIZENO = CInt(row("SIZENO"))
         mudtSYOHN(0).mintMAKER = CInt(row("MAKER"))
         Return True
      End Function

   End Class

End Namespace
