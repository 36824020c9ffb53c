Imports System.Data.OracleClient

Namespace clsSYSTM

   ''' <summary>The system master (SYSTM): a company's first month of the fiscal year and closing day.</summary>
   Public Class mclsSYSTM

      ''' <summary>One system row.</summary>
      Public Structure システム項目
         Public mintKAISYA As Integer
         Public mintHAJIME As Integer
         Public mintSIME As Integer
      End Structure

      Public mcnnMate As OracleConnection
      Public mobjcommDB As clsCommDB.mclsCommDB

      Public mudtSYSTM(0) As システム項目

      ''' <summary>Empties mudtSYSTM(0).</summary>
      Public Sub subシステム_Clear_All()
         ReDim mudtSYSTM(0)
      End Sub

      ''' <summary>Fills mudtSYSTM(0) from its key mintKAISYA; False when there is no such row.</summary>
      Public Function fncシステム_get() As Boolean
         Dim row As DataRow = fncRow_Get(mcnnMate, "SELECT COALESCE(HAJIME, 0) AS HAJIME, COALESCE(SIME, 0) AS SIME FROM SYSTM WHERE KAISYA = :KAISYA", "KAISYA", mudtSYSTM(0).mintKAISYA)
         If row Is Nothing Then Return False
         mudtSYSTM(0).mintHAJIME = CInt(row("HAJIME"))
         mudtSYSTM(0).mintSIME = CInt(row("SIME"))
         Return True
      End Function

   End Class

End Namespace
