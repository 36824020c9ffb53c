Imports System.ComponentModel
Imports System.Data.OracleClient
Imports System.Globalization

Namespace Frmプリント範囲

   ''' <summary>
   ''' The print-range dialog, the screen the user works in. The host fills the definition arrays,
   ''' the header and the keys; Load builds the entries and groups from them, and every output key
   ''' comes back through Frmプリント範囲_Out.
   ''' </summary>
   Public Class mFrmプリント範囲
      Inherits System.Windows.Forms.Form

      ''' <summary>One condition entry of the screen definition.</summary>
      Public Structure 項目
         Public mstrName As String
         Public mintFlag As Integer
         Public mintKey As Integer
         Public mintPosX As Integer
         Public mintPosY As Integer
         Public mintIndex As Integer
         Public mintTabStop As Integer
         Public mintHome As Integer
         Public mintOrder As Integer
         Public mintNoteFlag As Integer
         Public mstrNoteContents As String
         Public mintToTxtFlag As Integer
         Public mlngInitFrom As Long
         Public mlngInitTo As Long
         Public mintNnsMaxByte As Integer
         Public mintCopyFlag As Integer
         Public mstrMemo1 As String
         Public mstrMemo2 As String
      End Structure

      ''' <summary>A check box or radio group: the box and its buttons 1–6.</summary>
      Public Structure チェックボックス項目
         Public mintFlag As Integer
         Public mstrGbxNm As String
         Public mintLocationX As Integer
         Public mintLocationY As Integer
         Public mintSizeWidth As Integer
         Public mintSizeHeight As Integer
         Public mblnchkNm1Flag As Boolean
         Public mintchkNm1_X As Integer
         Public mintchkNm1_Y As Integer
         Public mstrchkNm1 As String
         Public mblnchkNm1_Chk As Boolean
         Public mblnchkNm2Flag As Boolean
         Public mintchkNm2_X As Integer
         Public mintchkNm2_Y As Integer
         Public mstrchkNm2 As String
         Public mblnchkNm2_Chk As Boolean
         Public mblnchkNm3Flag As Boolean
         Public mintchkNm3_X As Integer
         Public mintchkNm3_Y As Integer
         Public mstrchkNm3 As String
         Public mblnchkNm3_Chk As Boolean
         Public mblnchkNm4Flag As Boolean
         Public mintchkNm4_X As Integer
         Public mintchkNm4_Y As Integer
         Public mstrchkNm4 As String
         Public mblnchkNm4_Chk As Boolean
         Public mblnchkNm5Flag As Boolean
         Public mintchkNm5_X As Integer
         Public mintchkNm5_Y As Integer
         Public mstrchkNm5 As String
         Public mblnchkNm5_Chk As Boolean
         Public mblnchkNm6Flag As Boolean
         Public mintchkNm6_X As Integer
         Public mintchkNm6_Y As Integer
         Public mstrchkNm6 As String
         Public mblnchkNm6_Chk As Boolean
      End Structure

      ''' <summary>One command line field.</summary>
      Public Structure Command項目
         Public mstrConnand As String
      End Structure

      ''' <summary>
      ''' Raised with the key number (1 to 24) for every enabled key except 3 and 13, which are
      ''' handled inside the form; for any key other than 1 the boxes have already been checked, and
      ''' mblnERR_On tells the outcome.
      ''' </summary>
      Public Event Frmプリント範囲_Out(ByVal e As Integer)
      ''' <summary>
      ''' Raised once the form is shown and the first entry box has the focus.
      ''' </summary>
      Public Event Frmプリント範囲_ShownGo()

      Public mcnnMate As OracleConnection
      Public gobjCommDB As clsCommDB.mclsCommDB
      Public mstr画面定義_File As String = ""
      ''' <summary>
      ''' Load and the loops below read index 1 upward; index 0 of these definition arrays is never
      ''' used here.
      ''' </summary>
      Public gudtCommandData(5) As Command項目
      Public gudtチェックボックス項目Data(2) As チェックボックス項目
      Public gudtラジオボックス項目Data(3) As チェックボックス項目
      Public gudt項目Data(20) As 項目
      ''' <summary>
      ''' Indexed 1 to 24 by key number; False keeps a key inert both from the keyboard and from the
      ''' panel.
      ''' </summary>
      Public Fkey(24) As Boolean
      ''' <summary>
      ''' Set by key 3 and never cleared in this class.
      ''' </summary>
      Public mblnChk_Cancel As Boolean
      ''' <summary>
      ''' True while a fault message occupies the panel; it keeps txt_Enter from overwriting the
      ''' message with guidance.
      ''' </summary>
      Public mblnERR_On As Boolean
      Public glngIni担当者 As Long

      Public WithEvents CntHP As New cntHeadPanel.cntHeadPanel
      Public WithEvents CntFP As New cntFkeyPanel.cntFkeyPanel
      Public chk1_1, chk1_2 As CheckBox
      Public rbn1_1, rbn1_2, rbn1_3, rbn1_4 As RadioButton
      Public rbn2_1, rbn2_2, rbn2_3, rbn2_4, rbn2_5 As RadioButton
      ''' <summary>
      ''' WithEvents only here so the date To box can follow this button.
      ''' </summary>
      Public WithEvents rbn2_6 As RadioButton

      'From/To 入力（項目1～15）
      Public txt店舗From, txt店舗To, txt年月From, txt年月To, txt日付From, txt日付To As New NnsTextBox.NnsTextBox
      Public txt大分類From, txt大分類To, txt分類From, txt分類To, txt部門From, txt部門To As New NnsTextBox.NnsTextBox
      Public txt仕入先From, txt仕入先To, txtメーカーFrom, txtメーカーTo, txt商品From, txt商品To As New NnsTextBox.NnsTextBox
      Public txt得意先From, txt得意先To, txt担当者From, txt担当者To, txtクラスFrom, txtクラスTo As New NnsTextBox.NnsTextBox
      Public txt委託From, txt委託To, txtレポートFrom, txtレポートTo, txtレジFrom, txtレジTo As New NnsTextBox.NnsTextBox

      ''' <summary>
      ''' Item 2 is the year-month item and item 3 the date item; both hold dates instead of digit
      ''' codes and are keyed as dates.
      ''' </summary>
      Const C_年月 As Integer = 2
      Const C_日付 As Integer = 3
      Const C_項目数 As Integer = 15

      Private ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
      ''' <summary>
      ''' Index 0 is Nothing so that an item number, also stored in each box's Tag, indexes these
      ''' arrays directly.
      ''' </summary>
      Private mtxtFrom(C_項目数), mtxtTo(C_項目数) As TextBox
      Private ReadOnly mlblName(C_項目数), mlblKara(C_項目数) As Label
      Private ReadOnly mstrInitFrom(C_項目数), mstrInitTo(C_項目数) As String
      Private ReadOnly mgbxChk(2), mgbxRbn(3) As GroupBox

      Public Sub New()
         Me.ClientSize = New Size(1040, 700)
         Me.FormBorderStyle = FormBorderStyle.FixedSingle
         Me.MaximizeBox = False
         Me.StartPosition = FormStartPosition.CenterScreen
         Me.KeyPreview = True

         CntHP.Dock = DockStyle.Top
         CntFP.Dock = DockStyle.Bottom
         Me.Controls.Add(CntHP)
         Me.Controls.Add(CntFP)

         ' The order of these boxes fixes the item numbers: store 1, year-month 2, date 3, and so
         ' on up to register 15.
         mtxtFrom = New TextBox() {Nothing, txt店舗From, txt年月From, txt日付From, txt大分類From, txt分類From, txt部門From,
            txt仕入先From, txtメーカーFrom, txt商品From, txt得意先From, txt担当者From, txtクラスFrom, txt委託From, txtレポートFrom, txtレジFrom}
         mtxtTo = New TextBox() {Nothing, txt店舗To, txt年月To, txt日付To, txt大分類To, txt分類To, txt部門To,
            txt仕入先To, txtメーカーTo, txt商品To, txt得意先To, txt担当者To, txtクラスTo, txt委託To, txtレポートTo, txtレジTo}
         For intI = 1 To C_項目数
            mlblName(intI) = New Label With {.AutoSize = True, .Visible = False}
            mlblKara(intI) = New Label With {.Text = "～", .AutoSize = True, .Visible = False}
            Me.Controls.Add(mlblName(intI))
            Me.Controls.Add(mlblKara(intI))
            For Each txt As TextBox In {mtxtFrom(intI), mtxtTo(intI)}
               txt.Tag = intI
               txt.Visible = False
               ' From boxes get even and To boxes odd tab indexes, so tabbing runs item by item,
               ' From then To; item 3 gives 6 and 7.
               txt.TabIndex = intI * 2 + If(txt Is mtxtTo(intI), 1, 0)
               AddHandler txt.Enter, AddressOf txt_Enter
               AddHandler txt.Validating, AddressOf txt_Validating
               Me.Controls.Add(txt)
            Next
         Next

         For intG = 1 To 3
            If intG <= 2 Then
               ' Two check-box groups and three radio groups are built; index 0 of both arrays
               ' stays empty.
               mgbxChk(intG) = fncGroup(Of CheckBox)()
            End If
            mgbxRbn(intG) = fncGroup(Of RadioButton)()
         Next
         ' Buttons are taken by position, which is the order fncGroup added them in.
         chk1_1 = mgbxChk(1).Controls(0) : chk1_2 = mgbxChk(1).Controls(1)
         rbn1_1 = mgbxRbn(1).Controls(0) : rbn1_2 = mgbxRbn(1).Controls(1)
         rbn1_3 = mgbxRbn(1).Controls(2) : rbn1_4 = mgbxRbn(1).Controls(3)
         rbn2_1 = mgbxRbn(2).Controls(0) : rbn2_2 = mgbxRbn(2).Controls(1) : rbn2_3 = mgbxRbn(2).Controls(2)
         rbn2_4 = mgbxRbn(2).Controls(3) : rbn2_5 = mgbxRbn(2).Controls(4) : rbn2_6 = mgbxRbn(2).Controls(5)
      End Sub

      ''' <summary>A hidden group box with six buttons of type T.</summary>
      Private Function fncGroup(Of T As {ButtonBase, New})() As GroupBox
         ' Groups tab after every text box: once the 62 earlier controls are added, the groups get
         ' 162 to 166 in creation order.
         Dim gbx As New GroupBox With {.Visible = False, .TabIndex = 100 + Me.Controls.Count}
         For intN = 1 To 6
            gbx.Controls.Add(New T With {.AutoSize = True, .Visible = False})
         Next
         Me.Controls.Add(gbx)
         Return gbx
      End Function

      Private Sub mFrmプリント範囲_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
         Dim dtmSys As Date = Date.Today
         If gobjCommDB IsNot Nothing Then
            glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者
            ' mintSYSDATE is an integer in yyyyMMdd form; a zero or malformed value fails the
            ' parse, leaving MinValue, and today's date is used instead.
            Date.TryParseExact(CStr(gobjCommDB.mintSYSDATE), "yyyyMMdd", Inv, DateTimeStyles.None, dtmSys)
            If dtmSys = Date.MinValue Then dtmSys = Date.Today
         End If

         For intG = 1 To 3
            ' The UBound checks let a host that shrinks the definition arrays leave out groups
            ' rather than fail.
            If intG <= 2 AndAlso intG <= UBound(gudtチェックボックス項目Data) Then
               subGroup_Set(mgbxChk(intG), gudtチェックボックス項目Data(intG))
            End If
            If intG <= UBound(gudtラジオボックス項目Data) Then
               subGroup_Set(mgbxRbn(intG), gudtラジオボックス項目Data(intG))
            End If
         Next

         ' At most 15 items are laid out, fewer if the host shrinks gudt項目Data.
         For intI = 1 To Math.Min(C_項目数, UBound(gudt項目Data))
            With gudt項目Data(intI)
               Dim blnUse As Boolean = (.mintFlag = 1)
               ' The date item always gets a To box when it is shown; other items need
               ' mintToTxtFlag = 1.
               Dim blnTo As Boolean = blnUse AndAlso (.mintToTxtFlag = 1 OrElse intI = C_日付)
               Dim intWidth As Integer
               Select Case intI
                  Case C_年月
                     ' Year-month and date items start at the server date, with the same value in
                     ' From and To.
                     mstrInitFrom(intI) = dtmSys.ToString("yyyy/MM", Inv)
                     mstrInitTo(intI) = mstrInitFrom(intI)
                     intWidth = 80
                     mtxtFrom(intI).MaxLength = 7
                  Case C_日付
                     mstrInitFrom(intI) = dtmSys.ToString("yyyy/MM/dd", Inv)
                     mstrInitTo(intI) = mstrInitFrom(intI)
                     intWidth = 100
                     mtxtFrom(intI).MaxLength = 10
                  Case Else
                     ' Codes are zero-padded to the item's byte width: an initial value of 12 with
                     ' width 4 becomes "0012"; with width 0 it stays "12".
                     mstrInitFrom(intI) = CStr(.mlngInitFrom).PadLeft(.mintNnsMaxByte, "0"c)
                     mstrInitTo(intI) = CStr(.mlngInitTo).PadLeft(.mintNnsMaxByte, "0"c)
                     ' Width grows 9 px per digit, with a floor of four digits: width 6 gives 74
                     ' px and width 2 gives 56 px.
                     intWidth = 20 + 9 * Math.Max(.mintNnsMaxByte, 4)
                     If .mintNnsMaxByte > 0 Then mtxtFrom(intI).MaxLength = .mintNnsMaxByte
               End Select
               ' The To box always takes the From box's length limit, including the defaults of
               ' the date items.
               mtxtTo(intI).MaxLength = mtxtFrom(intI).MaxLength

               mlblName(intI).Text = Trim(.mstrName)
               mlblName(intI).Location = New Point(.mintPosX, .mintPosY + 4)
               ' From sits 130 px right of the label, the tilde 6 px past From, and To 32 px past
               ' From; at X 10 and width 74, From spans 140 to 214, the tilde is at 220 and To at
               ' 246.
               mtxtFrom(intI).SetBounds(.mintPosX + 130, .mintPosY, intWidth, 23)
               mlblKara(intI).Location = New Point(mtxtFrom(intI).Right + 6, .mintPosY + 4)
               mtxtTo(intI).SetBounds(mtxtFrom(intI).Right + 32, .mintPosY, intWidth, 23)
               ' The initial texts kept in mstrInitFrom and mstrInitTo are what key 3 restores.
               mtxtFrom(intI).Text = mstrInitFrom(intI)
               mtxtTo(intI).Text = mstrInitTo(intI)
               mlblName(intI).Visible = blnUse
               mtxtFrom(intI).Visible = blnUse
               mlblKara(intI).Visible = blnTo
               mtxtTo(intI).Visible = blnTo
            End With
         Next
         ' Set after the groups, since subGroup_Set may have checked rbn2_6 from the definition.
         txt日付To.Enabled = rbn2_6.Checked
         mblnERR_On = False
      End Sub

      ''' <summary>Places a group and its buttons whose flag is set, checked as the definition says.</summary>
      Private Sub subGroup_Set(ByVal gbx As GroupBox, ByVal udt As チェックボックス項目)
         ' A hidden group also hides its buttons, whatever their own flags say.
         gbx.Visible = (udt.mintFlag = 1)
         gbx.Text = Trim(udt.mstrGbxNm)
         gbx.SetBounds(udt.mintLocationX, udt.mintLocationY, udt.mintSizeWidth, udt.mintSizeHeight)
         With udt
            ' Each row holds one button: visible flag, X, Y, caption, initial check; this lets one
            ' loop serve both check boxes and radio buttons through late binding.
            Dim objDef(,) As Object = {
               {.mblnchkNm1Flag, .mintchkNm1_X, .mintchkNm1_Y, .mstrchkNm1, .mblnchkNm1_Chk},
               {.mblnchkNm2Flag, .mintchkNm2_X, .mintchkNm2_Y, .mstrchkNm2, .mblnchkNm2_Chk},
               {.mblnchkNm3Flag, .mintchkNm3_X, .mintchkNm3_Y, .mstrchkNm3, .mblnchkNm3_Chk},
               {.mblnchkNm4Flag, .mintchkNm4_X, .mintchkNm4_Y, .mstrchkNm4, .mblnchkNm4_Chk},
               {.mblnchkNm5Flag, .mintchkNm5_X, .mintchkNm5_Y, .mstrchkNm5, .mblnchkNm5_Chk},
               {.mblnchkNm6Flag, .mintchkNm6_X, .mintchkNm6_Y, .mstrchkNm6, .mblnchkNm6_Chk}}
            For intN = 0 To 5
               Dim btn As Object = gbx.Controls(intN)
               btn.Visible = objDef(intN, 0)
               btn.Location = New Point(objDef(intN, 1), objDef(intN, 2))
               ' Concatenating with "" turns a missing caption into an empty text.
               btn.Text = Trim(objDef(intN, 3) & "")
               ' Only sets Checked, never clears it; on radio buttons, checking one clears the
               ' others in the same group.
               If objDef(intN, 4) Then btn.Checked = True
            Next
         End With
      End Sub

      Private Sub mFrmプリント範囲_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
         ' Focus goes first, so the host's handler runs with the entry box already active.
         subFocus_First()
         RaiseEvent Frmプリント範囲_ShownGo()
      End Sub

      ''' <summary>A box that fails its check does not hold the dialog open.</summary>
      Private Sub mFrmプリント範囲_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
         ' Closing goes ahead even while a Validating handler is cancelling.
         e.Cancel = False
      End Sub

      Private Sub rbn2_6_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbn2_6.CheckedChanged
         txt日付To.Enabled = rbn2_6.Checked       '期間指定のみ日付To入力
      End Sub

      ''' <summary>Whether a box takes entry: its item is shown, the box is enabled, and a To box is in use.</summary>
      Private Function fncInUse(ByVal intI As Integer, ByVal blnTo As Boolean) As Boolean
         ' Hidden items and items beyond the definition array never take entry.
         If intI > UBound(gudt項目Data) OrElse gudt項目Data(intI).mintFlag <> 1 Then Return False
         If blnTo Then
            ' The date To box is enabled only while rbn2_6 is checked, so otherwise it is skipped
            ' in Enter order and in every check.
            Return mtxtTo(intI).Enabled AndAlso (gudt項目Data(intI).mintToTxtFlag = 1 OrElse intI = C_日付)
         End If
         Return mtxtFrom(intI).Enabled
      End Function

      ''' <summary>The boxes that take entry, in item order From, To.</summary>
      Private Function fncEntries() As List(Of TextBox)
         ' Boxes are listed From then To, item by item; subNext and subCheck_All both walk this
         ' order.
         Dim lst As New List(Of TextBox)
         For intI = 1 To C_項目数
            If fncInUse(intI, False) Then lst.Add(mtxtFrom(intI))
            If fncInUse(intI, True) Then lst.Add(mtxtTo(intI))
         Next
         Return lst
      End Function

      Private Sub subFocus_First()
         Dim lst As List(Of TextBox) = fncEntries()
         If lst.Count > 0 Then
            lst(0).Focus()
            lst(0).SelectAll()
         End If
      End Sub

      ''' <summary>
      ''' A box's value as a sortable key: codes padded to 20 digits, dates yyyyMMdd, year-months
      ''' yyyyMM. Nothing when it is no code or no real date.
      ''' </summary>
      Private Function fncKey(ByVal txt As TextBox) As String
         ' The item number comes from Tag, set when the boxes were built.
         Dim intI As Integer = CInt(txt.Tag)
         Dim str As String = txt.Text.Trim()
         If intI = C_年月 OrElse intI = C_日付 Then
            Dim strFmt As String = If(intI = C_年月, "yyyy/MM", "yyyy/MM/dd")
            Dim dtm As Date
            ' Both the slashed and the plain digit form are accepted; a date that does not exist
            ' fails the parse and gives Nothing.
            If Date.TryParseExact(str, {strFmt, strFmt.Replace("/", "")}, Inv, DateTimeStyles.None, dtm) = False Then Return Nothing
            Return dtm.ToString(strFmt.Replace("/", ""), Inv)
         End If
         ' An empty box, more than 18 characters or any non-digit such as a sign gives Nothing, so
         ' an empty code box fails its check.
         If str.Length = 0 OrElse str.Length > 18 Then Return Nothing
         For Each c As Char In str
            If c < "0"c OrElse c > "9"c Then Return Nothing
         Next
         ' Left-padding to 20 makes ordinal order match numeric order: "9" becomes 19 zeros then
         ' 9, which sorts before 18 zeros then 10.
         Return str.PadLeft(20, "0"c)
      End Function

      ''' <summary>Checks one box, a To box also against its From; "" when right, else the fault message. A date typed without slashes is formatted.</summary>
      Private Function fncCheck(ByVal txt As TextBox) As String
         Dim intI As Integer = CInt(txt.Tag)
         Dim strKey As String = fncKey(txt)
         If strKey Is Nothing Then
            Select Case intI
               Case C_年月 : Return "年月を正しく入力してください。（yyyy/MM）"
               Case C_日付 : Return "日付を正しく入力してください。（yyyy/MM/dd）"
               Case Else : Return "数字を入力してください。"
            End Select
         End If
         If intI = C_年月 OrElse intI = C_日付 Then
            ' The key is rewritten with slashes, so a date entered as plain digits is shown in
            ' slashed form after its check.
            txt.Text = strKey.Substring(0, 4) & "/" & strKey.Substring(4, 2) & If(strKey.Length = 8, "/" & strKey.Substring(6), "")
         End If
         ' The range is checked only from the To box, and only when both boxes take entry; an
         ' invalid From is reported by its own check, so the comparison is skipped.
         If txt Is mtxtTo(intI) AndAlso fncInUse(intI, False) AndAlso fncInUse(intI, True) Then
            Dim strFrom As String = fncKey(mtxtFrom(intI))
            Dim strTo As String = fncKey(mtxtTo(intI))
            If strFrom IsNot Nothing AndAlso strTo IsNot Nothing AndAlso String.CompareOrdinal(strFrom, strTo) > 0 Then
               Return "範囲の指定が正しくありません。（From ≦ To）"
            End If
         End If
         Return ""
      End Function

      ''' <summary>Checks one box, shows a fault in the panel and sets mblnERR_On; True when right.</summary>
      Private Function fncCheck_Show(ByVal txt As TextBox) As Boolean
         Dim strMsg As String = fncCheck(txt)
         ' Cleared on a right entry as well, so the next txt_Enter shows guidance again.
         mblnERR_On = (strMsg <> "")
         If mblnERR_On Then
            CntFP.mcntFPstrMsg = strMsg
            CntFP.cntsubFP_Disp(5)
         End If
         Return Not mblnERR_On
      End Function

      ''' <summary>Checks every box in entry order; the first fault takes the focus.</summary>
      Private Sub subCheck_All()
         ' Only the first fault is reported; boxes after it are not checked.
         For Each txt As TextBox In fncEntries()
            Dim strMsg As String = fncCheck(txt)
            If strMsg <> "" Then
               txt.Focus()
               txt.SelectAll()
               mblnERR_On = True          'Focus の Validating が消さないよう後で立てる
               CntFP.mcntFPstrMsg = strMsg
               CntFP.cntsubFP_Disp(5)
               Exit Sub
            End If
         Next
         ' Reached only when every box passed.
         mblnERR_On = False
      End Sub

      Private Sub txt_Enter(ByVal sender As Object, ByVal e As EventArgs)
         If mblnERR_On Then Exit Sub
         ' While no fault is shown, entering a box shows its item's first memo as guidance.
         CntFP.mcntFPstrMsg = Trim(gudt項目Data(CInt(sender.Tag)).mstrMemo1 & "")
         CntFP.cntsubFP_Disp(5)
      End Sub

      Private Sub txt_Validating(ByVal sender As Object, ByVal e As CancelEventArgs)
         Dim txt As TextBox = CType(sender, TextBox)
         ' Boxes that take no entry are never checked, so a hidden or disabled box cannot hold the
         ' focus.
         If fncInUse(CInt(txt.Tag), txt Is mtxtTo(CInt(txt.Tag))) = False Then Exit Sub
         ' Cancelling keeps the focus in the faulty box until it is corrected.
         If fncCheck_Show(txt) = False Then e.Cancel = True
      End Sub

      Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
         MyBase.OnKeyDown(e)
         ' KeyPreview lets the form see keys before the box; F1 to F12 are keys 1 to 12 and Shift
         ' adds 12, so Shift+F3 is key 15.
         If e.KeyCode >= Keys.F1 AndAlso e.KeyCode <= Keys.F12 Then
            e.Handled = True
            subFkey(e.KeyCode - Keys.F1 + 1 + If(e.Shift, 12, 0))
         ElseIf e.KeyCode = Keys.Enter AndAlso TypeOf Me.ActiveControl Is TextBox Then
            e.Handled = True
            ' Suppressing the key stops the box from handling Enter itself.
            e.SuppressKeyPress = True
            subNext(CType(Me.ActiveControl, TextBox))
         End If
      End Sub

      ''' <summary>Enter: a right entry moves on to the next box that takes entry.</summary>
      Private Sub subNext(ByVal txt As TextBox)
         Dim lst As List(Of TextBox) = fncEntries()
         Dim intIdx As Integer = lst.IndexOf(txt)
         ' A box outside the entry list, or one that fails its check, keeps the focus.
         If intIdx < 0 OrElse fncCheck_Show(txt) = False Then Exit Sub
         ' Past the last box the focus wraps to the first: with four boxes, index 3 moves on to
         ' index 0.
         Dim txtNext As TextBox = lst((intIdx + 1) Mod lst.Count)
         txtNext.Focus()
         txtNext.SelectAll()
      End Sub

      Private Sub CntFP_FkeyClick(ByVal intKey As Integer) Handles CntFP.FkeyClick
         subFkey(intKey)
      End Sub

      ''' <summary>Key 3 cancels the entry, 13 changes the staff code; every other enabled key goes to the host.</summary>
      Private Sub subFkey(ByVal intKey As Integer)
         ' Out-of-range keys and keys not enabled in Fkey do nothing, so the panel and the
         ' keyboard obey the same switch.
         If intKey < 1 OrElse intKey > 24 OrElse Fkey(intKey) = False Then Exit Sub
         Select Case intKey
            Case 3      '中止
               ' Every item, shown or not, goes back to the text it got in Load.
               For intI = 1 To C_項目数
                  mtxtFrom(intI).Text = mstrInitFrom(intI)
                  mtxtTo(intI).Text = mstrInitTo(intI)
               Next
               mblnERR_On = False
               mblnChk_Cancel = True
               CntFP.mcntFPstrMsg = ""
               CntFP.cntsubFP_Disp(5)
               subFocus_First()
            Case 13     '担当者
               Using frm As New cls共通.mFrmPassWord
                  frm.mlng担当者 = glngIni担当者
                  If frm.ShowDialog(Me) = DialogResult.OK Then
                     glngIni担当者 = frm.mlng担当者
                     ' Header slot 8 shows the chosen staff code as five digits: 12 becomes
                     ' "00012".
                     CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
                     CntHP.mcntHP_Disp()
                  End If
               End Using
            Case Else
               ' Key 1 goes to the host unchecked; every other key checks all boxes first, so
               ' mblnERR_On is set before the host hears of it.
               If intKey <> 1 Then subCheck_All()
               RaiseEvent Frmプリント範囲_Out(intKey)
         End Select
      End Sub

      ''' <summary>The panel's buttons follow Fkey.</summary>
      Public Sub subFkey_Function()
         ' The host calls this after setting Fkey; index 0 is not copied.
         For intI = 1 To 24
            CntFP.mcntFPintF_FUNC(intI) = Fkey(intI)
         Next
         CntFP.cntsubFP_Disp(1)
      End Sub

   End Class

End Namespace
