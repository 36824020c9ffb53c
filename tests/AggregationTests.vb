Imports Frm集計明細

''' <summary>mFrm集計明細 totals URTZM rows of company 9 in November 2030, set up as the program does.</summary>
Public Class AggregationTests
   Implements IDisposable

   ''' <summary>
   ''' Covers both November and December 2030, so the December row the constructor inserts is
   ''' removed as well; HIZUKE is compared as a yyyymmdd number.
   ''' </summary>
   Const C_削除 As String = "DELETE FROM URTZM WHERE KAISYA = 9 AND HIZUKE BETWEEN 20301101 AND 20301231"

   Public Sub New()
      ' xUnit builds a new instance for each test, so every test starts from the delete and these
      ' seven rows, and Dispose removes them again. The 20301201 row lies outside every range the
      ' tests use. The two store 9002 rows share every key except URKIN (100 and 80), so they stay
      ' as two output rows.
      TestDb.Exec(C_削除,
         Row(9001, 20301101, 10, 100, 1, 100, 1, 100, 60, 40),
         Row(9001, 20301102, 10, 100, 1, 100, 2, 200, 120, 80),
         Row(9001, 20301102, 10, 200, 1, 100, 4, 400, 240, 160),
         Row(9001, 20301103, 20, 200, 2, 50, 3, 150, 90, 60),
         Row(9002, 20301101, 10, 100, 1, 100, 5, 500, 300, 200),
         Row(9002, 20301101, 10, 100, 1, 80, 1, 80, 50, 30),
         Row(9001, 20301201, 10, 100, 1, 100, 9, 900, 500, 400))
   End Sub

   Public Sub Dispose() Implements IDisposable.Dispose
      TestDb.Exec(C_削除)
   End Sub

   Private Shared Function Row(ByVal intTenpo As Integer, ByVal intHizuke As Integer, ByVal intBumon As Integer, ByVal intMaker As Integer,
                               ByVal intSyohn As Integer, ByVal intUrkin As Integer, ByVal intKosu As Integer, ByVal intUrkei As Integer,
                               ByVal intDkei As Integer, ByVal intSori As Integer) As String
      ' Every value is an Integer formatted into the SQL, and KAISYA is fixed at 9 to match the
      ' delete.
      Return String.Format("INSERT INTO URTZM (KAISYA, TENPO, HIZUKE, BUMON, MAKER, SYOHN, URKIN, KOSU, URKEI, DKEI, SORI) " &
                           "VALUES (9, {0}, {1}, {2}, {3}, {4}, {5}, {6}, {7}, {8}, {9})",
                           intTenpo, intHizuke, intBumon, intMaker, intSyohn, intUrkin, intKosu, intUrkei, intDkei, intSori)
   End Function

   ''' <summary>The parameters sub集計明細_共通項目作成 sets, grouped by slot intSlot, over a date range.</summary>
   Private Shared Sub SetParams(ByVal frm As mFrm集計明細, ByVal intSlot As Integer, ByVal lngFrom As Long, ByVal lngTo As Long)
      With frm
         .subPara_new()
         .gintDataTableNo = 1
         .WindowState = FormWindowState.Minimized
         ' Group order 0 to 3 uses slots 3, intSlot, 10 and 21. In the expected rows these keys
         ' appear as GTENPO, the slot's own column (GBUMON for 6, GMAKER for 8), GSYOHN and
         ' GURKIN, which is also the order the rows are sorted in.
         .gPara基本(3).intGroup = 0
         .gPara基本(intSlot).intGroup = 1
         .gPara基本(10).intGroup = 2
         .gPara基本(21).intGroup = 3
         .gPara取得(51).blnGetFlag = True
         .gPara明細(1).blnGetFlag = True
         .gPara明細(2).blnGetFlag = True
         .gPara明細(4).blnGetFlag = True
         .gPara明細(7).blnGetFlag = True
         .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_1) */ "
         ' Slot 1 carries the date range; the expected results show that rows outside lngFrom to
         ' lngTo are left out, the 20301201 row among them.
         .gPara基本(1).blnWhereFlag = True
         .gPara基本(1).lngFrom = lngFrom
         .gPara基本(1).lngTo = lngTo
      End With
   End Sub

   ''' <summary>Each row as "key|key|…|kosu|urkei|dkei|sori", in the table's order.</summary>
   Private Shared Function Rows(ByVal frm As mFrm集計明細, ByVal strGroup As String) As String()
      Dim lst As New List(Of String)
      For Each dROW As DataRow In frm.gudtOutTable_1.Rows
         ' The key and total columns must come back as Decimal; CInt below would accept other
         ' numeric types, so without these checks a change of type would go unnoticed.
         Assert.IsType(Of Decimal)(dROW("GTENPO"))
         Assert.IsType(Of Decimal)(dROW("URIALL_SORI"))
         lst.Add(String.Join("|", CInt(dROW("GTENPO")), CInt(dROW(strGroup)), CInt(dROW("GSYOHN")), CInt(dROW("GURKIN")),
                             CInt(dROW("URIALL_KOSU")), CInt(dROW("URIALL_URKEI")), CInt(dROW("URIALL_DKEI")), CInt(dROW("URIALL_SORI"))))
      Next
      Return lst.ToArray()
   End Function

   <Fact>
   Public Sub Aggregation_ByDepartment_OneRowPerStoreDepartmentProductPrice()
      Using cnn = TestDb.Open(), frm As New mFrm集計明細
         frm.gcnnMate = cnn
         SetParams(frm, 6, 20301101, 20301130)
         frm.ShowDialog()
         ' Store 9001, department 10, product 1 at price 100 sums three rows across makers 100 and
         ' 200 and two dates: KOSU 1+2+4 = 7, URKEI 100+200+400 = 700, DKEI 60+120+240 = 420, SORI
         ' 40+80+160 = 280.
         Assert.Equal(New String() {"9001|10|1|100|7|700|420|280", "9001|20|2|50|3|150|90|60",
                                    "9002|10|1|80|1|80|50|30", "9002|10|1|100|5|500|300|200"}, Rows(frm, "GBUMON"))
      End Using
   End Sub

   <Fact>
   Public Sub Aggregation_ByMaker_GroupsByMaker()
      Using cnn = TestDb.Open(), frm As New mFrm集計明細
         frm.gcnnMate = cnn
         SetParams(frm, 8, 20301101, 20301130)
         frm.ShowDialog()
         ' Split by maker, the same three rows give 1+2 = 3 pieces for maker 100 and 4 for maker
         ' 200; maker 200 also holds the product 2 row at price 50.
         Assert.Equal(New String() {"9001|100|1|100|3|300|180|120", "9001|200|1|100|4|400|240|160", "9001|200|2|50|3|150|90|60",
                                    "9002|100|1|80|1|80|50|30", "9002|100|1|100|5|500|300|200"}, Rows(frm, "GMAKER"))
      End Using
   End Sub

   <Fact>
   Public Sub Aggregation_WhereRangeOnCode_LeavesOtherRowsOut()
      Using cnn = TestDb.Open(), frm As New mFrm集計明細
         frm.gcnnMate = cnn
         SetParams(frm, 6, 20301101, 20301130)
         frm.ShowDialog()
         Assert.Equal(4, frm.gudtOutTable_1.Rows.Count)
         ' The same form runs again with fresh parameters, as each period routine does.
         SetParams(frm, 6, 20301101, 20301130)
         frm.gPara基本(6).blnWhereFlag = True
         frm.gPara基本(6).lngFrom = 20
         frm.gPara基本(6).lngTo = 20
         frm.ShowDialog()
         Assert.Equal(New String() {"9001|20|2|50|3|150|90|60"}, Rows(frm, "GBUMON"))
      End Using
   End Sub

   <Fact>
   Public Sub Aggregation_NoMatchingRows_GivesEmptyTable()
      Using cnn = TestDb.Open(), frm As New mFrm集計明細
         frm.gcnnMate = cnn
         ' Starting on 20301104 leaves out the rows of 1101 to 1103 as well as the 1201 row, so
         ' nothing matches, yet the table must still carry its columns.
         SetParams(frm, 6, 20301104, 20301130)
         frm.ShowDialog()
         Assert.Equal(0, frm.gudtOutTable_1.Rows.Count)
         Assert.True(frm.gudtOutTable_1.Columns.Contains("GTENPO"))
      End Using
   End Sub
End Class
