Imports System.IO
Imports System.Reflection
Imports System.Text

''' <summary>
''' The jobs, run as a user runs them: the program started through its own Sub Main (by Driver, in
''' a folder of its own, since the program keeps its state in shared fields and INI files), driven
''' by its own keys, its modal windows answered by the steps, on a display with a window manager.
''' </summary>
Public Class ProgramTests
   Implements IDisposable, IClassFixture(Of WindowManager)

   Private Shared ReadOnly SJIS As Encoding = Encoding.GetEncoding("Shift_JIS")
   Private ReadOnly mstrDir As String = Path.Combine(Path.GetTempPath(), "mt2145_" & Guid.NewGuid().ToString("N"))

   Public Sub New()
      Dim strBin As String = AppDomain.CurrentDomain.BaseDirectory
      Directory.CreateDirectory(Path.Combine(mstrDir, "INI"))
      For Each strFile As String In Directory.GetFiles(strBin)
         File.Copy(strFile, Path.Combine(mstrDir, Path.GetFileName(strFile)))
      Next
      File.Copy(Path.Combine(strBin, "INI", "初期設定.xml"), Path.Combine(mstrDir, "INI", "初期設定.xml"))
      TestDb.Exec("DELETE FROM URTZM WHERE KAISYA = 1 AND HIZUKE BETWEEN 20310101 AND 20311231",
         "DELETE FROM SYOHN WHERE KAISYA = 1 AND CD IN (4901234567890, 4901234567891)",
         "DELETE FROM TENPO WHERE KAISYA = 1 AND CD IN (1, 2)", "DELETE FROM BUMON WHERE KAISYA = 1 AND CD IN (10, 20)",
         "INSERT INTO TENPO (KAISYA, CD, NAME) VALUES (1, 1, '本店'), (1, 2, '駅前店')",
         "INSERT INTO BUMON (KAISYA, CD, NAME, GRUP) VALUES (1, 10, '食品', 1), (1, 20, '雑貨', 2)",
         "INSERT INTO SYOHN (KAISYA, TENPO, CD, NM, MAKER) VALUES (1, 0, 4901234567890, 'りんごジュース', 100), (1, 0, 4901234567891, 'ノート', 200)",
         "INSERT INTO URTZM (KAISYA, TENPO, HIZUKE, BUMON, MAKER, SYOHN, URKIN, KOSU, DKEI, URKEI, SORI) VALUES " &
         "(1, 1, 20310510, 10, 100, 4901234567890, 150, 2, 200, 300, 100), (1, 1, 20310520, 10, 100, 4901234567890, 150, 1, 100, 150, 50), " &
         "(1, 2, 20310515, 20, 200, 4901234567891, 300, 4, 800, 1200, 400), (1, 1, 20310601, 10, 100, 4901234567890, 150, 9, 900, 1350, 450)")
   End Sub

   Public Sub Dispose() Implements IDisposable.Dispose
      TestDb.Exec("DELETE FROM URTZM WHERE KAISYA = 1 AND HIZUKE BETWEEN 20310101 AND 20311231")
      Directory.Delete(mstrDir, True)
   End Sub

   <Fact>
   Public Sub F8_WritesTheCsvWithTheSums()
      Dim strCsv As String = Path.Combine(mstrDir, "out.csv")
      Run("", "set:txt日付From=2031/05/01", "set:txt日付To=2031/05/31", "key:F8", "save:" & strCsv, "key:F1")
      Dim strLines() As String = File.ReadAllLines(strCsv, SJIS)
      Assert.Equal("商品単価別売上表(期間)(MT2145)", strLines(0))
      Assert.StartsWith("店舗,店舗名称,商品,商品名称,", strLines(2))
      Assert.Contains("1,本店,4901234567890,りんごジュース,150.00,3.00,300.00,450.00,150.00,50,33.33,", strLines)
      Assert.Contains(",店舗合計,4901234567891,ノート,300.00,4.00,800.00,1200.00,400.00,100,33.33,", strLines)
      Assert.Equal(7, strLines.Length)
   End Sub


   <Fact>
   Public Sub F5_ShowsTheReportWithTheRows()
      Dim strSeen As String = Run("", "set:txt日付From=2031/05/01", "set:txt日付To=2031/05/31", "key:F5", "viewer", "key:F1")
      Assert.Contains("りんごジュース", strSeen)
      Assert.Contains("本店", strSeen)
      Assert.Contains("店舗合計", strSeen)
      Assert.Matches("商品: +0000000000000 +～ +9999999999999", strSeen)
      Assert.Matches("150 +3 +300 +450 +150", strSeen)
      Assert.Matches("300 +4 +800 +1,200 +400", strSeen)
   End Sub

   <Fact>
   Public Sub F5_WithAConditionNotInUse_ShowsEachRangeOnItsOwnLine()
      Run("", "key:F1")
      Dim strXml As String = Path.Combine(mstrDir, "INI", "MT2145_商品売上売単価.xml")
      File.WriteAllText(strXml, File.ReadAllText(strXml, SJIS).Replace("基準年月*:     ,0001,", "基準年月*:     ,0000,"), SJIS)
      Dim strSeen As String = Run("", "set:txt日付From=2031/05/01", "set:txt日付To=2031/05/31", "key:F5", "viewer", "key:F1")
      Assert.Matches("日付: +2031/05/01 +～ +2031/05/31", strSeen)
      Assert.Matches("商品: +0000000000000 +～ +9999999999999", strSeen)
   End Sub

   <Fact>
   Public Sub Key17_SavesThePrinter_F6PrintsToIt()
      Dim strPrint As String = Path.Combine(Path.GetTempPath(), "MT2145TEST.txt")
      File.Delete(strPrint)
      Run("", "key:F5+Shift", "printer:MT2145TEST", "set:txt日付From=2031/05/01", "set:txt日付To=2031/05/31", "key:F6", "key:F1")
      Assert.Contains("<Xmlプリンター>MT2145TEST</Xmlプリンター>", File.ReadAllText(Path.Combine(mstrDir, "INI", "MT2145_商品売上売単価.xml"), SJIS))
      Assert.Contains("ノート", File.ReadAllText(strPrint))
   End Sub

   <Fact>
   Public Sub F7_WritesAPdfHoldingTheRows()
      Dim strPdf As String = Path.Combine(mstrDir, "out")
      Run("", "set:txt日付From=2031/05/01", "set:txt日付To=2031/05/31", "key:F7", "save:" & strPdf, "key:F1")
      Using prc As Process = Process.Start(New ProcessStartInfo("pdftotext", """" & strPdf & ".PDF"" -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
         Dim strText As String = prc.StandardOutput.ReadToEnd()
         Assert.Contains("りんごジュース", strText)
         Assert.Contains("1,200", strText)
      End Using
   End Sub

   <Fact>
   Public Sub ShiftF1_ThenF1_SavesTheNewStaffCode()
      Run("", "key:F1+Shift", "staff:123", "key:F1")
      Assert.Contains("<Xml担当者>123</Xml担当者>", File.ReadAllText(Path.Combine(mstrDir, "INI", "初期設定.xml"), SJIS))
   End Sub

   <Fact>
   Public Sub F3_PutsTheEntriesBack()
      Assert.Equal("00000" & vbLf, Run("", "set:txt店舗From=00005", "key:F3", "text:txt店舗From", "key:F1"))
   End Sub

   <Fact>
   Public Sub StartArgument_PicksThePeriod()
      Dim strCsv As String = Path.Combine(mstrDir, "out.csv")
      Run("3", "set:txt日付From=2031/05/20", "key:F8", "save:" & strCsv, "key:F1")
      Dim strLines() As String = File.ReadAllLines(strCsv, SJIS)
      Assert.Equal("商品単価別売上表(月次)(MT2145)", strLines(0))
      Assert.Equal(7, strLines.Length)
   End Sub

   <Fact>
   Public Sub NoData_GivesMessage15_EmptyStore_GivesMessage17()
      Assert.Equal("該当するデータがありません。" & vbLf & "入力内容に誤りがあります。確認してください。" & vbLf,
         Run("", "set:txt日付From=2032/05/01", "set:txt日付To=2032/05/31", "key:F5", "msg", "set:txt店舗From=", "key:F5", "line", "key:F1"))
   End Sub

   ''' <summary>Runs the program with its start argument over the steps; returns what the shows saw, a line each.</summary>
   Private Function Run(ByVal strArg As String, ParamArray steps() As String) As String
      Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(mstrDir, "MT2145.Tests.exe") & """ " & strArg) With {.UseShellExecute = False}
      psi.EnvironmentVariables("MT2145_STEPS") = String.Join(vbLf, steps)
      Dim strSeen As String = Path.Combine(mstrDir, "seen.txt")
      File.Delete(strSeen)
      Using prc As Process = Process.Start(psi)
         If prc.WaitForExit(120000) = False Then prc.Kill()
      End Using
      Assert.True(File.Exists(strSeen), "the program did not end")
      Return File.ReadAllText(strSeen)
   End Function
End Class

''' <summary>
''' openbox on the test display, as a user has one: Mono's modal loops miss a Close() made from a
''' posted call or from Shown under a window manager, where they would get by without one.
''' </summary>
Public Class WindowManager
   Implements IDisposable

   Private ReadOnly mstrReady As String = Path.Combine(Path.GetTempPath(), "openbox_" & Guid.NewGuid().ToString("N"))
   Private ReadOnly mprc As Process

   Public Sub New()
      mprc = Process.Start(New ProcessStartInfo("openbox", "--startup ""touch " & mstrReady & """") With {.UseShellExecute = False})
      Do Until File.Exists(mstrReady) OrElse mprc.WaitForExit(100)
      Loop
   End Sub

   Public Sub Dispose() Implements IDisposable.Dispose
      If mprc.HasExited = False Then mprc.Kill()
      File.Delete(mstrReady)
   End Sub
End Class

''' <summary>
''' The test assembly's entry point, which ProgramTests starts in the program's folder: it hands the
''' start argument on to the program's own Sub Main and carries out the steps of MT2145_STEPS from a
''' thread of its own, one at a time, each when its window is there. It keeps no timer and posts no
''' periodic message on the program's UI thread, so a modal window that never closes hangs the run.
''' </summary>
Public Class Driver
   Private Shared steps() As String
   Private Shared ReadOnly msbSeen As New StringBuilder()
   Private Shared ReadOnly fldShown As FieldInfo = GetType(Form).GetField("shown_raised", BindingFlags.NonPublic Or BindingFlags.Instance)

   Public Shared Sub Main()
      steps = Environment.GetEnvironmentVariable("MT2145_STEPS").Split(ChrW(10))
      Dim thd As New Threading.Thread(AddressOf RunSteps) With {.IsBackground = True}
      thd.Start()
      MT2145.mFrmMT2145.Main()
      File.WriteAllText(Path.Combine(Application.StartupPath, "seen.txt"), msbSeen.ToString())
   End Sub

   ''' <summary>
   ''' Waits for each step's window to be in front, then carries the step out on the UI thread through
   ''' Invoke, once the window is still in front there; a key through BeginInvoke, since its handler
   ''' runs on until its job is done.
   ''' </summary>
   Private Shared Sub RunSteps()
      For Each strStep As String In steps
         Dim strKind As String = strStep.Split(":"c)(0)
         Dim strArg As String = strStep.Substring(Math.Min(strKind.Length + 1, strStep.Length))
         Dim blnDone As Boolean = False
         Do Until blnDone
            Threading.Thread.Sleep(100)
            Dim frm As Form = Find(fncForm(strKind))
            If frm IsNot Nothing Then
               blnDone = CBool(frm.Invoke(New Func(Of Boolean)(Function() Find(fncForm(strKind)) Is frm AndAlso DoStep(frm, strKind, strArg))))
            End If
         Loop
      Next
   End Sub

   ''' <summary>
   ''' Steps: key:F5 or key:F1+Shift, set:txt日付From=2031/05/01, check:rbn1_3, save:file, staff:123,
   ''' printer:name, and the shows: msg (a message box's text; closes it), line (the panel's
   ''' message), text:txt店舗From, viewer (the report's pages; closes it).
   ''' </summary>
   Private Shared Function DoStep(ByVal frm As Form, ByVal strKind As String, ByVal strArg As String) As Boolean
      Dim dlg As Frmプリント範囲.mFrmプリント範囲 = TryCast(frm, Frmプリント範囲.mFrmプリント範囲)
      Select Case strKind
         Case "key"
            Dim keyData As Keys = CType([Enum].Parse(GetType(Keys), strArg.Replace("+", ",")), Keys)
            Dim mi As MethodInfo = GetType(Form).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance)
            frm.BeginInvoke(New Action(Sub() mi.Invoke(frm, {New KeyEventArgs(keyData)})))
         Case "set"
            fncBox(dlg, strArg.Split("="c)(0)).Text = strArg.Split("="c)(1)
         Case "check"
            CType(GetType(Frmプリント範囲.mFrmプリント範囲).GetField(strArg).GetValue(dlg), RadioButton).Checked = True
         Case "text"
            Seen(fncBox(dlg, strArg).Text)
         Case "line"
            Seen(dlg.CntFP.mcntFPstrMsg)
         Case "save"
            fncControls(frm).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = strArg
            CType(frm.AcceptButton, Button).PerformClick()
         Case "msg"
            Seen(CStr(frm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm)))
            frm.Close()
         Case "staff"
            fncControls(frm).OfType(Of TextBox)().First().Text = strArg
            CType(frm.AcceptButton, Button).PerformClick()
         Case "printer"
            fncControls(frm).OfType(Of ComboBox)().First().Text = strArg
            CType(frm.AcceptButton, Button).PerformClick()
         Case "viewer"
            Dim vwr = fncControls(frm).OfType(Of DataDynamics.ActiveReports.Viewer.Viewer)().First()
            Seen(String.Join(vbLf, vwr.Document.Pages.SelectMany(Function(p) p)))
            frm.Close()
      End Select
      Return True
   End Function

   ''' <summary>The window a step waits for.</summary>
   Private Shared Function fncForm(ByVal strKind As String) As String
      Select Case strKind
         Case "save" : Return "DialogForm"
         Case "msg" : Return "MessageBoxForm"
         Case "staff" : Return "mFrmPassWord"
         Case "printer" : Return "FrmMT2145_設定"
         Case "viewer" : Return "mFrmRptPrint"
         Case Else : Return "mFrmプリント範囲"
      End Select
   End Function

   ''' <summary>
   ''' The window in front, the last shown one open, when it is of the type. Mono's Form sets
   ''' shown_raised once its Shown handlers have run: a window is visible, and runs what Invoke hands
   ''' it, while it still loads.
   ''' </summary>
   Private Shared Function Find(ByVal strType As String) As Form
      Dim frm As Form
      SyncLock Application.OpenForms
         frm = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible)
      End SyncLock
      If frm IsNot Nothing AndAlso CBool(fldShown.GetValue(frm)) AndAlso frm.GetType().Name = strType Then Return frm
      Return Nothing
   End Function

   Private Shared Function fncBox(ByVal dlg As Frmプリント範囲.mFrmプリント範囲, ByVal strName As String) As TextBox
      Return CType(GetType(Frmプリント範囲.mFrmプリント範囲).GetField(strName).GetValue(dlg), TextBox)
   End Function

   Private Shared Function fncControls(ByVal ctl As Control) As IEnumerable(Of Control)
      Return ctl.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(fncControls(c)))
   End Function

   Private Shared Sub Seen(ByVal strText As String)
      msbSeen.Append(strText).Append(vbLf)
   End Sub
End Class
