Imports Frmプリント範囲

''' <summary>The print-range dialog, filled from the definition lines the host writes on first start.</summary>
Public Class DialogTests
   Implements IDisposable

   ''' <summary>The form's own key handling, reached as a key press reaches it.</summary>
   Private Class KeyForm
      Inherits mFrmプリント範囲
      ''' <summary>
      ''' Calls the protected OnKeyDown directly, then DoEvents, so messages the handler posts are
      ''' processed before the test inspects the form.
      ''' </summary>
      Public Sub Press(ByVal keyData As Keys)
         OnKeyDown(New KeyEventArgs(keyData))
         Application.DoEvents()
      End Sub
   End Class

   'mFrmMT2145.subXML_NoFile の定義行（使うものだけ）
   Const C_店舗 As String = "Dummy,店舗コード*:   ,0001,003,0220,0124,0001,0001,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"
   Const C_年月 As String = "Dummy,基準年月*:     ,0001,000,0220,0176,0002,0001,0900,00000,0002,年月                  ,000000001,0000000000000,0000000999999,0000000008,00000000,年月を設定してください。                                   ,                  ,"
   Const C_日付 As String = "Dummy,基準日付*:     ,0001,001,0220,0202,0003,0001,0900,00000,0002,日付                  ,000000000,0000000000000,0000099999999,0000000007,00000000,日付を設定してください。                                   ,                  ,"
   Const C_大分類 As String = "Dummy,大分類*:     ,0000,004,0220,0232,0000,0001,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"
   Const C_部門 As String = "Dummy,部門*:         ,0001,006,0220,0282,0005,0001,0005,00001,0000,部門                  ,000000001,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                     ,                  ,"
   ''' <summary>
   ''' After the leading word, field 1 is the group's flag (1 here, 0 in チェック2 and ラジオ3) and field 2
   ''' its title. Fields 3 to 6 give its location and size, and then come six captions, each as
   ''' flag, X, Y and text, as Group reads them.
   ''' </summary>
   Const C_チェック1 As String = "Use     ,1,プリント店舗,220,520,590,062,1,152,024,個別店舗  ,1,388,024,店舗合計  ,0,588,024,NotUse    ,0,788,024,NotUse    ,0,588,024,NotUse    ,0,588,024,box6    ,,,"
   Const C_チェック2 As String = "使用禁止,0,プリント店舗,222,400,590,062,1,152,024,個別店舗  ,1,388,024,店舗合計  ,0,588,024,NotUse    ,0,788,024,NotUse    ,0,588,024,NotUse    ,0,588,024,box6    ,,,"
   Const C_ラジオ1 As String = "　Use     ,1,集計単位　　,820,114,190,200,1,040,030,分類別    ,1,040,070,部門別    ,1,040,110,メーカー別,1,040,150,クラス別  ,0,588,024,NotUse    ,0,588,024,NotUse  ,,,"
   Const C_ラジオ2 As String = "　Use     ,1,期間指定    ,020,114,190,300,1,040,040,日 次     ,1,040,080,週        ,1,040,120,月　次    ,1,040,160,４半期    ,1,040,200,年　次    ,1,040,240,期間指定,,,"
   Const C_ラジオ3 As String = "　使用禁止,0,集計範囲    ,820,340,190,200,1,040,030,本年度　  ,1,040,070,前１２ヶ月,1,040,110,前１２週  ,1,040,150,前１２日　,0,040,190,NotUse    ,0,040,240,NotUse  ,,,"

   ''' <summary>
   ''' Each test gets a new instance and so a new form, which the constructor builds and shows and
   ''' Dispose disposes.
   ''' </summary>
   Private ReadOnly frm As New KeyForm
   ''' <summary>
   ''' Every value raised by Frmプリント範囲_Out, in the order raised.
   ''' </summary>
   Private ReadOnly lstOut As New List(Of Integer)

   Public Sub New()
      frm.gobjCommDB = New clsCommDB.mclsCommDB
      ' The date and staff are set before the definitions, so the defaults shown derive from them:
      ' 20240315 becomes 2024/03 and 2024/03/15, and staff 7 comes back as glngIni担当者.
      frm.gobjCommDB.mintSYSDATE = 20240315
      frm.gobjCommDB.Xml初期設定.Xml担当者 = 7
      ' Array index intI - 1 fills slot intI, so C_部門 lands in slot 6, and the Nothing leaves slot
      ' 5 undefined; its txt分類From is expected hidden.
      Dim strItem() As String = {C_店舗, C_年月, C_日付, C_大分類, Nothing, C_部門}
      For intI = 1 To strItem.Length
         If strItem(intI - 1) IsNot Nothing Then Item(frm.gudt項目Data(intI), Split(strItem(intI - 1), ","))
      Next
      Group(frm.gudtチェックボックス項目Data(1), Split(C_チェック1, ","))
      Group(frm.gudtチェックボックス項目Data(2), Split(C_チェック2, ","))
      Group(frm.gudtラジオボックス項目Data(1), Split(C_ラジオ1, ","))
      Group(frm.gudtラジオボックス項目Data(2), Split(C_ラジオ2, ","))
      Group(frm.gudtラジオボックス項目Data(3), Split(C_ラジオ3, ","))
      frm.gudtチェックボックス項目Data(1).mblnchkNm1_Chk = True
      frm.gudtラジオボックス項目Data(1).mblnchkNm2_Chk = True
      frm.gudtラジオボックス項目Data(2).mblnchkNm6_Chk = True
      ' The values the tests expect fit Shift adding 12: Shift+F1 is 13 and Shift+F5 is 17, both
      ' enabled here, while F9 and Shift+F2 (14) are not and raise nothing.
      For Each intKey In {1, 3, 5, 6, 7, 8, 13, 17}
         frm.Fkey(intKey) = True
      Next
      frm.subFkey_Function()
      AddHandler frm.Frmプリント範囲_Out, Sub(e) lstOut.Add(e)
      frm.Show()
      Application.DoEvents()
   End Sub

   Public Sub Dispose() Implements IDisposable.Dispose
      frm.Dispose()
   End Sub

   'sub各項目定義変換処理 と同じ変換
   Private Shared Sub Item(ByRef udt As mFrmプリント範囲.項目, ByVal s() As String)
      With udt
         ' Each string field is converted on assignment to the member's type, so "0001" becomes 1;
         ' ByRef makes the writes land in the form's array element itself.
         .mstrName = s(1) : .mintFlag = s(2) : .mintKey = s(3) : .mintPosX = s(4) : .mintPosY = s(5)
         .mintIndex = s(6) : .mintTabStop = s(7) : .mintHome = s(8) : .mintOrder = s(9) : .mintNoteFlag = s(10)
         .mstrNoteContents = s(11) : .mintToTxtFlag = s(12) : .mlngInitFrom = s(13) : .mlngInitTo = s(14)
         .mintNnsMaxByte = s(15) : .mintCopyFlag = s(16) : .mstrMemo1 = s(17) : .mstrMemo2 = s(18)
      End With
   End Sub

   'subチェックボックス定義変換処理 / subラジオボックス定義変換処理 と同じ変換
   Private Shared Sub Group(ByRef udt As mFrmプリント範囲.チェックボックス項目, ByVal s() As String)
      With udt
         .mintFlag = s(1) : .mstrGbxNm = s(2) : .mintLocationX = s(3) : .mintLocationY = s(4)
         .mintSizeWidth = s(5) : .mintSizeHeight = s(6)
         ' Flags such as "1" and "0" convert to True and False.
         .mblnchkNm1Flag = s(7) : .mintchkNm1_X = s(8) : .mintchkNm1_Y = s(9) : .mstrchkNm1 = s(10)
         .mblnchkNm2Flag = s(11) : .mintchkNm2_X = s(12) : .mintchkNm2_Y = s(13) : .mstrchkNm2 = s(14)
         .mblnchkNm3Flag = s(15) : .mintchkNm3_X = s(16) : .mintchkNm3_Y = s(17) : .mstrchkNm3 = s(18)
         .mblnchkNm4Flag = s(19) : .mintchkNm4_X = s(20) : .mintchkNm4_Y = s(21) : .mstrchkNm4 = s(22)
         .mblnchkNm5Flag = s(23) : .mintchkNm5_X = s(24) : .mintchkNm5_Y = s(25) : .mstrchkNm5 = s(26)
         .mblnchkNm6Flag = s(27) : .mintchkNm6_X = s(28) : .mintchkNm6_Y = s(29) : .mstrchkNm6 = s(30)
      End With
   End Sub

   <Fact>
   Public Sub Dialog_ShowsTheDefinedItemsAndGroups()
      Assert.True(frm.txt店舗From.Visible And frm.txt店舗To.Visible And frm.txt部門To.Visible And frm.txt日付From.Visible)
      Assert.False(frm.txt大分類From.Visible Or frm.txt分類From.Visible Or frm.txtレジFrom.Visible)
      ' The store item's initial range 0 to 99999 shows as five digits, matching the 0000000005 in
      ' its mintNnsMaxByte field.
      Assert.Equal("00000", frm.txt店舗From.Text)
      Assert.Equal("99999", frm.txt店舗To.Text)
      Assert.Equal("2024/03", frm.txt年月From.Text)
      Assert.Equal("2024/03/15", frm.txt日付From.Text)
      ' Item 6 of the period group, 期間指定, is checked in the constructor and leaves the To date
      ' open; choosing item 1, 日次, disables it.
      Assert.True(frm.txt日付To.Enabled)          '期間指定
      frm.rbn2_1.Checked = True
      Assert.False(frm.txt日付To.Enabled)
      Dim lst As New List(Of String)
      For Each ctl As Control In frm.Controls
         If TypeOf ctl Is GroupBox AndAlso ctl.Visible Then lst.Add(ctl.Text)
      Next
      lst.Sort()
      ' The titles are padded with full-width spaces in the definitions, yet are expected here
      ' without them.
      Assert.Equal({"プリント店舗", "期間指定", "集計単位"}, lst.ToArray())
      Assert.True(frm.chk1_1.Checked And frm.chk1_2.Visible And Not frm.chk1_2.Checked)
      Assert.True(frm.rbn1_2.Checked And frm.rbn1_4.Visible)
      Assert.Equal(7L, frm.glngIni担当者)
   End Sub

   <Fact>
   Public Sub Dialog_FromAboveToSetsTheError()
      frm.txt部門From.Text = "0100"
      frm.txt部門To.Text = "0050"
      ' From 0100 above To 0050 sets the error flag, and F5 is still expected to raise Out once,
      ' with 5.
      frm.Press(Keys.F5)
      Assert.True(frm.mblnERR_On)
      Assert.Equal({5}, lstOut.ToArray())
      frm.txt部門To.Text = "0200"
      frm.Press(Keys.F5)
      Assert.False(frm.mblnERR_On)
      frm.ActiveControl = frm.txt部門From
      ' Retyping From as 0300 while To holds 0200 passes Enter on From without error and moves the
      ' focus to To. Only Enter on To compares the pair, sets the error and keeps the focus there.
      frm.txt部門From.Text = "0300"             'To の前に From を打ち直す
      frm.Press(Keys.Enter)
      Assert.False(frm.mblnERR_On)
      Assert.Same(frm.txt部門To, frm.ActiveControl)
      frm.Press(Keys.Enter)
      Assert.True(frm.mblnERR_On)
      Assert.Same(frm.txt部門To, frm.ActiveControl)
   End Sub

   <Fact>
   Public Sub Dialog_EnabledKeysRaiseOut()
      frm.Press(Keys.F9)
      frm.Press(Keys.F2 Or Keys.Shift)
      frm.Press(Keys.F6)
      frm.Press(Keys.F5 Or Keys.Shift)
      ' Only F6 and Shift+F5 are in the enabled list, so only 6 and 17 are raised.
      Assert.Equal({6, 17}, lstOut.ToArray())
   End Sub

   <Fact>
   Public Sub Dialog_F3RestoresTheEntries()
      frm.txt店舗From.Text = "123"
      frm.Press(Keys.F3)
      Assert.Equal("00000", frm.txt店舗From.Text)
      ' F3 restores the initial value and sets mblnChk_Cancel, and it raises no Out even though
      ' key 3 is enabled.
      Assert.True(frm.mblnChk_Cancel)
      Assert.Empty(lstOut)
   End Sub

   <Fact>
   Public Sub Dialog_ShiftF1ChangesTheStaff()
      ' The tick scans the open forms every 100 ms and answers the first password form it finds;
      ' stopping the timer first keeps a later tick from answering again.
      Dim tmr As New Timer With {.Interval = 100}
      AddHandler tmr.Tick,
         Sub()
            For Each f As Form In Application.OpenForms
               Dim pw As cls共通.mFrmPassWord = TryCast(f, cls共通.mFrmPassWord)
               If pw IsNot Nothing Then
                  tmr.Stop()
                  pw.mlng担当者 = 321
                  pw.AcceptButton.PerformClick()
                  Exit For
               End If
            Next
         End Sub
      tmr.Start()
      frm.Press(Keys.F1 Or Keys.Shift)
      tmr.Dispose()
      Assert.Equal(321L, frm.glngIni担当者)
      ' The new staff number also shows as 00321, zero-padded to five digits.
      Assert.Equal("00321", frm.CntHP.mcntHP_NAME(8))
   End Sub

End Class
