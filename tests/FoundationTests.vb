Imports System.IO
Imports System.Text

''' <summary>The common class, the master lookups and the period bounds. Rows use company 9.</summary>
Public Class FoundationTests

   ''' <summary>
   ''' With 締日 20 and 期首 4, 20240315 falls in the month closing on March 20 (20240221 to 20240320),
   ''' in the quarter from 20231221 and in the fiscal year from 20230321. 20240325 is past the
   ''' closing day, so it belongs to the April period and opens the new fiscal year on 20240321.
   ''' </summary>
   <Theory>
   <InlineData(20240315, 20, 4, 20240221, 20240320, 20231221, 20240320, 20230321, 20240320)>
   <InlineData(20240325, 20, 4, 20240321, 20240420, 20240321, 20240620, 20240321, 20250320)>
   <InlineData(20240215, 0, 4, 20240201, 20240229, 20240101, 20240331, 20230401, 20240331)>
   <InlineData(20240215, 31, 0, 20240201, 20240229, 20240101, 20240331, 20240101, 20241231)>
   <InlineData(20240301, 30, 1, 20240301, 20240330, 20231231, 20240330, 20231231, 20241230)>
   <InlineData(20240331, 30, 1, 20240331, 20240430, 20240331, 20240630, 20231231, 20241230)>
   Public Sub 月_四半期_年の範囲(intDate As Integer, int締日 As Integer, int期首 As Integer,
                                 m1 As Integer, m2 As Integer, q1 As Integer, q2 As Integer, y1 As Integer, y2 As Integer)
      ' 締日 0 and 31 both give calendar months (February 2024 ends on the 29th), and 期首 0 starts
      ' the year in January, as 期首 1 does. With 締日 30 the February period ends on the 29th, so
      ' 20240301 opens March, while 20240331 is past the 30th and opens April.
      Dim obj As New cls共通.mCls日付管理
      obj.mintStartDate = intDate
      obj.mintEndDate = intDate
      obj.mint締日 = int締日
      obj.mint期首 = int期首
      ' Start and end are the same day, so a single date is placed, and the call must report
      ' success.
      Assert.True(obj.Fnc年月範囲取得())
      Assert.Equal({m1, m2, q1, q2, y1, y2},
                   {obj.mintStart月日付, obj.mintEnd月日付, obj.mintStart４半日付, obj.mintEnd４半日付, obj.mintStart年日付, obj.mintEnd年日付})
   End Sub

   ''' <summary>
   ''' 20240515 is a Wednesday. 週開始 0 and 1 start weeks on Sunday (0512), 2 on Monday and 4 on the
   ''' Wednesday itself. 5 means Thursday, which comes after the date, so that week runs back to
   ''' 0509 through 0515.
   ''' </summary>
   <Theory>
   <InlineData(0, 20240512, 20240518)>
   <InlineData(1, 20240512, 20240518)>
   <InlineData(2, 20240513, 20240519)>
   <InlineData(4, 20240515, 20240521)>
   <InlineData(5, 20240509, 20240515)>
   Public Sub 週の範囲(int週開始 As Integer, intStart As Integer, intEnd As Integer)
      Dim obj As New cls共通.mCls日付管理
      obj.mintStartDate = 20240515   '水曜日
      obj.mint週開始 = int週開始
      Assert.True(obj.Fnc日付範囲取得())
      Assert.Equal(intStart, obj.mintStart週日付)
      Assert.Equal(intEnd, obj.mintEnd週日付)
   End Sub

   <Fact>
   Public Sub 商品_店舗ロック()
      ' One product is stored in two rows: TENPO 0 with every attribute and HINBAN NULL, and TENPO
      ' 5 with the name only.
      TestDb.Exec("DELETE FROM SYOHN WHERE KAISYA = 9",
                  "INSERT INTO SYOHN (KAISYA, TENPO, CD, NM, HINBAN, COLOR, COLONO, SSIZE, SIZENO, MAKER) VALUES (9, 0, 4900000000001, '全店商品', NULL, '赤', 3, 'M', 2, 77)",
                  "INSERT INTO SYOHN (KAISYA, TENPO, CD, NM) VALUES (9, 5, 4900000000001, '店舗商品')")
      Try
         Using cnn = TestDb.Open()
            Dim obj As New clsSYOHN.mclsSYOHN With {.mcnnMate = cnn}
            Dim fnc = Function(intLock As Integer, intTenpo As Integer) As Boolean
                         obj.mintSyohnTenpoLock = intLock
                         ' The record is cleared before each lookup, so what is asserted after a
                         ' call comes either from that call or from the clear.
                         obj.sub商品_Clear_All()
                         obj.mudtSYOHN(0).mintKAISYA = 9
                         obj.mudtSYOHN(0).mintTENPO = intTenpo
                         obj.mudtSYOHN(0).mlngCD = 4900000000001
                         Return obj.fnc商品_get()
                      End Function
            ' With lock 0 the TENPO 5 row is passed over in favour of the TENPO 0 one, and its
            ' NULL HINBAN is read as an empty string.
            Assert.True(fnc(0, 5))
            Assert.Equal("全店商品", obj.mudtSYOHN(0).mstrNM)
            Assert.Equal("", obj.mudtSYOHN(0).mstrHINBAN)
            Assert.Equal("赤", obj.mudtSYOHN(0).mstrCOLOR)
            Assert.Equal({3, 2, 77}, {obj.mudtSYOHN(0).mintCOLONO, obj.mudtSYOHN(0).mintSIZENO, obj.mudtSYOHN(0).mintMAKER})
            ' With lock 1 the store's own row is found; store 6, which has none, fails with an
            ' empty name instead of falling back to TENPO 0.
            Assert.True(fnc(1, 5))
            Assert.Equal("店舗商品", obj.mudtSYOHN(0).mstrNM)
            Assert.False(fnc(1, 6))
            Assert.Equal("", obj.mudtSYOHN(0).mstrNM)
         End Using
      Finally
         ' Deleting in Finally removes the company 9 rows even when an assertion fails; the same
         ' delete also runs first, to clear rows left by an interrupted run.
         TestDb.Exec("DELETE FROM SYOHN WHERE KAISYA = 9")
      End Try
   End Sub

   <Fact>
   Public Sub 部門_分類_その他名_システム()
      TestDb.Exec("DELETE FROM BUMON WHERE KAISYA = 9", "DELETE FROM BUNRI WHERE KAISYA = 9",
                  "DELETE FROM SNAME WHERE KAISYA = 9", "DELETE FROM SYSTM WHERE KAISYA = 9",
                  "INSERT INTO BUMON (KAISYA, CD, NAME, GRUP) VALUES (9, 10, '食品部門', 3)",
                  "INSERT INTO BUNRI (KAISYA, CD, NAME, GRUP) VALUES (9, 3, '食品', 1)",
                  "INSERT INTO SNAME (KAISYA, MAIN, SUB, NAME, VALUE1) VALUES (9, 999, 40, '店舗ロック', 1)",
                  "INSERT INTO SYSTM (KAISYA, HAJIME, SIME) VALUES (9, 4, 20)")
      Try
         Using cnn = TestDb.Open()
            ' fncBumon_Check reads the name through mintKaisya and mintCd, while fnc部門_get below
            ' works from the mudtBUMON(0) record.
            Dim objBumon As New clsBUMON.mclsBUMON With {.mcnnMate = cnn, .mintKaisya = 9, .mintCd = 10}
            Assert.True(objBumon.fncBumon_Check())
            Assert.Equal("食品部門", objBumon.mstrBumon_Name)
            objBumon.mintCd = 11
            Assert.False(objBumon.fncBumon_Check())
            objBumon.sub部門_Clear_All()
            objBumon.mudtBUMON(0).mintKAISYA = 9
            objBumon.mudtBUMON(0).mintCD = 10
            Assert.True(objBumon.fnc部門_get())
            Assert.Equal(3, objBumon.mudtBUMON(0).mintGRUP)

            Dim objBunri As New clsBUNRI.mclsBUNRI With {.mcnnMate = cnn}
            objBunri.sub分類_Clear_All()
            objBunri.mudtBUNRI(0).mintKAISYA = 9
            ' The department's GRUP, 3, serves as the classification code, which chains the two
            ' lookups to the BUNRI row whose GRUP is 1.
            objBunri.mudtBUNRI(0).mintCD = objBumon.mudtBUMON(0).mintGRUP
            Assert.True(objBunri.fnc分類_get())
            Assert.Equal(1, objBunri.mudtBUNRI(0).mintGRUP)

            Dim objSname As New clsSNAME.mclsSNAME With {.mcnnMate = cnn}
            objSname.mudtSNAME(0).mintKAISYA = 9
            objSname.mudtSNAME(0).mintMAIN = 999
            objSname.mudtSNAME(0).mlngSUB = 40
            Assert.True(objSname.fncその他名_get())
            Assert.Equal(1D, objSname.mudtSNAME(0).mdecVALUE1)
            ' No SNAME row has SUB 49, so the lookup reports False.
            objSname.mudtSNAME(0).mlngSUB = 49
            Assert.False(objSname.fncその他名_get())

            Dim objSystm As New clsSYSTM.mclsSYSTM With {.mcnnMate = cnn}
            objSystm.subシステム_Clear_All()
            objSystm.mudtSYSTM(0).mintKAISYA = 9
            Assert.True(objSystm.fncシステム_get())
            Assert.Equal({4, 20}, {objSystm.mudtSYSTM(0).mintHAJIME, objSystm.mudtSYSTM(0).mintSIME})
         End Using
      Finally
         TestDb.Exec("DELETE FROM BUMON WHERE KAISYA = 9", "DELETE FROM BUNRI WHERE KAISYA = 9",
                     "DELETE FROM SNAME WHERE KAISYA = 9", "DELETE FROM SYSTM WHERE KAISYA = 9")
      End Try
   End Sub

   <Fact>
   Public Sub メッセージ読込()
      Dim obj As New clsCommDB.mclsCommDB
      obj.Xml初期設定.Xmlオラクル = TestDb.ConnectionString
      ' pfcDBOpen opens mcnnMate with the connection string held in Xmlオラクル, and the Finally
      ' closes it again.
      Assert.True(obj.pfcDBOpen())
      Try
         ' Message 15 is not inserted here, so it must already exist in the test database; the
         ' range 99990 to 99999 finds nothing and leaves mstrMsg_1 empty.
         Assert.True(obj.FncGET_MSG(15, 15))
         Assert.Equal("該当するデータがありません。", obj.mstrMsg_1)
         Assert.False(obj.FncGET_MSG(99990, 99999))
         Assert.Equal("", obj.mstrMsg_1)
      Finally
         obj.mcnnMate.Close()
      End Try
   End Sub

   ' The class builds "\INI\…" paths: under Mono this needs MONO_IOMAP=all.
   <Fact>
   Public Sub 環境ファイル_書いて読む()
      ' A directory unique to this run, with the INI folder the class writes into made beforehand.
      Dim strDir As String = Path.Combine(Path.GetTempPath(), "mt2145_" & Guid.NewGuid().ToString("N"))
      Directory.CreateDirectory(Path.Combine(strDir, "INI"))
      Try
         Dim obj As New clsCommDB.mclsCommDB With {.mstrPATH = strDir}
         ' No 初期設定.xml exists yet, so starting reports False; ending then writes the values set in
         ' between, and a second instance reads them back.
         Assert.False(obj.pfc共通開始())
         obj.Xml初期設定.Xml会社 = 9
         obj.Xml初期設定.Xml名称 = "本店"
         obj.Xml初期設定.Xml担当者 = 123
         obj.Xml初期設定.Xml実行チェック = True
         obj.psb共通終了()
         Assert.True(File.Exists(Path.Combine(strDir, "INI", "初期設定.xml")))

         Dim obj2 As New clsCommDB.mclsCommDB With {.mstrPATH = strDir}
         Assert.True(obj2.pfc共通開始())
         Assert.Equal(9, obj2.Xml初期設定.Xml会社)
         Assert.Equal("本店", obj2.Xml初期設定.Xml名称)
         Assert.Equal(123L, obj2.Xml初期設定.Xml担当者)
         Assert.True(obj2.Xml初期設定.Xml実行チェック)
      Finally
         Directory.Delete(strDir, True)
      End Try
   End Sub

   <Fact>
   Public Sub CSV行_新規と追記()
      Dim strFile As String = Path.GetTempFileName()
      Try
         Dim obj As New clsCommDB.mclsCommDB With {.mstrCSV_Write_File_Name = strFile}
         Dim sjis As Encoding = Encoding.GetEncoding("Shift_JIS")
         ' Each False write replaces the file, so the first line is gone after the second call,
         ' and the True write appends.
         Assert.True(obj.pfcCSV_Write_Item("MT2145", False, "古い行"))
         Assert.True(obj.pfcCSV_Write_Item("MT2145", False, "店舗,売上"))
         Assert.True(obj.pfcCSV_Write_Item("MT2145", True, "1,１００"))
         ' The byte count matches Shift_JIS with no byte-order mark: 9 bytes for 店舗,売上, 8 for
         ' 1,１００ with its full-width digits, plus the two newlines.
         Assert.Equal(sjis.GetBytes("店舗,売上" & Environment.NewLine & "1,１００" & Environment.NewLine).Length, CInt(New FileInfo(strFile).Length))
         Assert.Equal({"店舗,売上", "1,１００"}, File.ReadAllLines(strFile, sjis))
      Finally
         File.Delete(strFile)
      End Try
   End Sub

End Class
