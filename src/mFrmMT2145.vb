' Builds a sales report of products by selling unit price. It loads a comma-record screen
' definition from an XML file, creating a default one when the file is missing, and hands it to
' the shared print-range form. It then answers that form's function-key events. For display,
' immediate print, PDF or CSV, the chosen period and grouping become parameters on gFrm集計明細. Its
' output rows are summed into gdtbMain, keyed by store, group code, product and unit price: once
' under the row's own store, once under store 99999 for the all-store total, or both. The rows are
' then filtered, sorted, and passed to mFrmRptPrint or written as CSV; much of the state is shared
' through globals, so subMainDataTable_Set must run after gintRbnFlag1 is set and before any rows
' are added.
Imports System.IO
Imports System.Xml.Serialization

Public Class mFrmMT2145

   ''' <summary>
   ''' True only when Load opened the connection itself; FormClosed closes mcnnMate only in that
   ''' case, so a connection that was already open is left as it was.
   ''' </summary>
   Private mblnDBOpen As Boolean                                'DBクローズ条件
   ''' <summary>
   ''' Relative to the startup path: subXml_画面定義_Read prefixes gstrAPL_PATH to it, and the Shown
   ''' handler passes this same relative name to the print-range form.
   ''' </summary>
   Dim mstr画面定義_File As String = "\INI\MT2145_商品売上売単価.xml"         'データファイル名称
   ''' <summary>
   ''' Full path built from gstrAPL_PATH and mstr画面定義_File; both the read in subXml_画面定義_Read and
   ''' the write in subXML_NoFile use it.
   ''' </summary>
   Dim mstrXml画面定義_File As String                           'データファイル名称

   ''' <summary>
   ''' The StreamReader in subXml_画面定義_Read and the StreamWriter in subXML_NoFile both use this
   ''' encoding, so what the form writes is read back with the same encoding.
   ''' </summary>
   Dim Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
   ''' <summary>
   ''' Holds the comma records read from or written to the XML; subXml_to_項目Data splits each one
   ''' into the global definition arrays.
   ''' </summary>
   Public mXml画面定義 As XmlData = New XmlData                 'XML画面設定
   ''' <summary>
   ''' Built for XmlData, so the XML element names follow that structure's public field names; a
   ''' renamed field no longer matches its element in an existing file and is left Nothing when
   ''' read.
   ''' </summary>
   Dim serializer As New XmlSerializer(GetType(XmlData))       'Xmlシリアライザの作成

   ''' <summary>
   ''' Rows counted for the current run. subプリント実行処理 resets it and sub印刷対象ﾃﾞｰﾀ抽出 finally sets it to
   ''' the number of kept rows, which is the value the button handlers test before printing or
   ''' writing.
   ''' </summary>
   Private mdecRec_Cnt As Decimal = Nothing                     'プリント対象件数
   Private mdecRec_Cnt_M As Decimal = Nothing                   'プリント対象件数
   Private mdecRec_Cnt_T As Decimal = Nothing                   'プリント対象件数

   Dim mTxtBox As NnsTextBox.NnsTextBox                         'テキストボックスコントロール
   Dim mintTag As Integer                                       'テキストボックスの内容設定
   ''' <summary>
   ''' Raw command line, read in Load before subXml_画面定義_Read so that subXml_to_項目Data can split it
   ''' into gudtCommandData.
   ''' </summary>
   Dim mstrCommand As String                                    'コマンドライン入力項目

   'ボタン
   Const C_F終了 As Integer = 1
   ''' <summary>
   ''' These codes are both indices into the function-key arrays (Fkey, mcntFPintF_FUNC) and the
   ''' values the print-range form passes as e to gFrmプリント範囲_Out.
   ''' </summary>
   Const C_F中止 As Integer = 3
   Const C_F印刷 As Integer = 5
   Const C_F即印刷 As Integer = 6
   Const C_FＰＤＦ As Integer = 7
   Const C_FＣＳＶ As Integer = 8
   Const C_F実行 As Integer = 12
   Const C_F担当 As Integer = 13
   Const C_F設定 As Integer = 17

   'XMLLno
   Const C_店舗 As Integer = 1
   ''' <summary>
   ''' Indices into gudt項目Data, one per record converted in subXml_to_項目Data; some double as gPara基本
   ''' slots in sub集計明細_共通項目作成, but several gPara基本 slots there use other numbers.
   ''' </summary>
   Const C_年月 As Integer = 2
   Const C_日付 As Integer = 3
   Const C_大分 As Integer = 4
   Const C_分類 As Integer = 5
   Const C_部門 As Integer = 6
   Const C_仕入先 As Integer = 7
   Const C_メーカー As Integer = 8
   Const C_商品 As Integer = 9
   Const C_得意先 As Integer = 10
   Const C_担当者 As Integer = 11
   Const C_担当者変更 As Integer = 91
   Const C_クラス As Integer = 12
   Const C_委託 As Integer = 13
   Const C_レポート As Integer = 14
   Const C_レジ As Integer = 15

   'チェックボックス
   Const C_チェック1 As Integer = 1
   Const C_チェック2 As Integer = 2

   'ラジオボタン
   Const C_ラジオ1 As Integer = 1
   Const C_ラジオ2 As Integer = 2
   Const C_ラジオ3 As Integer = 3

   'ヘッダー
   Const C_ヘッダー1 As Integer = 1
   Const C_ヘッダー2 As Integer = 2
   Const C_ヘッダー3 As Integer = 3
   Const C_ヘッダー4 As Integer = 4

   'バラ
   Const C_基本 As Integer = 0
   ''' <summary>
   ''' Values for gFrm集計明細.gintBaraType; sub集計明細_共通項目作成 always passes C_基本.
   ''' </summary>
   Const C_バラ As Integer = 1

   ''' <summary>
   ''' Each field holds one comma-separated record. XmlSerializer writes each as an element named
   ''' after the field, and subXML_NoFile shows the default content of each.
   ''' </summary>
   Public Structure XmlData
      Public Xml名称 As String
      Public Xmlタイトル As String
      Public Xml店舗 As String
      Public Xml年月 As String
      Public Xml日付 As String
      Public Xml大分類 As String
      Public Xml分類 As String
      Public Xml部門 As String
      Public Xml仕入先 As String
      Public Xmlメーカー As String
      Public Xml商品 As String
      Public Xml得意先 As String
      Public Xml担当者 As String
      Public Xmlクラス As String
      Public Xml委託 As String
      Public Xmlレポート As String
      Public Xmlレジ As String
      Public Xmlチェック1 As String
      Public Xmlチェック2 As String
      Public Xmlラジオ1 As String
      Public Xmlラジオ2 As String
      Public Xmlラジオ3 As String
      Public Xml帳票ヘッダーA As String
      Public Xml帳票ヘッダーB As String
      Public Xml帳票ヘッダーC As String
      Public Xml帳票ヘッダーD As String
      Public Xmlプリンター As String
   End Structure

   ''' <summary>
   ''' Windows Forms needs a single-threaded apartment for common dialogs and OLE features; Main
   ''' runs the message loop on this form until it closes.
   ''' </summary>
   <STAThread()> _
   Shared Sub Main()
      System.Windows.Forms.Application.Run(New mFrmMT2145)
   End Sub

   ''' <summary>
   ''' Copies the operator number back into the shared settings, padded to five digits (7 becomes
   ''' "00007"), along with the level and the last CSV folder, before psb共通終了 runs. It then closes
   ''' the connection only if this form opened it and releases the global helper objects.
   ''' </summary>
   Private Sub mFrmMT2145_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

      gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
      gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
      gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast

      gobjCommDB.psb共通終了()

      If mblnDBOpen = True Then
         gobjCommDB.mcnnMate.Close()
      End If
      gobjCommDB = Nothing

      gobjTenpo = Nothing
      gobjDbnri = Nothing
      gobjBunri = Nothing
      gobjBumon = Nothing
      gobjTanto = Nothing
      gobjSiire = Nothing
      gobjMaker = Nothing
      gobjRegmf = Nothing
      gobjSystm = Nothing
      gobjClass = Nothing
      gFrmMs_Get = Nothing
      gFrm集計明細 = Nothing
      gFrmプリント範囲 = Nothing
      gobjSNAME = Nothing

   End Sub

   ''' <summary>
   ''' Order matters here. Common startup and the connection come first, because every helper object
   ''' then gets that same connection and owner. The その他名 lookups need gobjSNAME connected, and the
   ''' system-master read needs gobjSystm. If pfc共通開始 or pfcDBOpen fails, a message is shown and End
   ''' stops the process at once.
   ''' </summary>
   Private Sub mFrmMT2145_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

      gstrAPL_PATH = Application.StartupPath
      gobjCommDB.mstrPATH = gstrAPL_PATH

      If gobjCommDB.pfc共通開始() = False Then
         MsgBox("プログラム開始できませんでした。強制終了いたします。")
         End
      End If

      ' An already open connection is reused and mblnDBOpen stays False, so FormClosed won't close
      ' it; otherwise this form opens the connection and becomes responsible for closing it.
      If mcnnMate.State = ConnectionState.Closed Then
         If gobjCommDB.pfcDBOpen() = False Then                 'データベース接続オープン
            MsgBox("データベースに接続できませんでした。強制終了いたします。")
            End
         Else
            mcnnMate = gobjCommDB.mcnnMate
            mblnDBOpen = True
         End If
      Else
         gobjCommDB.mcnnMate = mcnnMate
         mblnDBOpen = False
      End If

      '各クラスにDBオープン
      gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
      ' All helpers share one connection object, so closing it in FormClosed ends database access
      ' for all of them.
      gobjDbnri.mcnnMate = gobjCommDB.mcnnMate
      gobjBunri.mcnnMate = gobjCommDB.mcnnMate
      gobjBumon.mcnnMate = gobjCommDB.mcnnMate
      gobjTanto.mcnnMate = gobjCommDB.mcnnMate
      gobjSiire.mcnnMate = gobjCommDB.mcnnMate
      gobjMaker.mcnnMate = gobjCommDB.mcnnMate
      gobjSyohn.mcnnMate = gobjCommDB.mcnnMate
      gobjKmf.mcnnMate = gobjCommDB.mcnnMate
      gobjClass.mcnnMate = gobjCommDB.mcnnMate
      gobjSNAME.mcnnMate = gobjCommDB.mcnnMate

      gobjRegmf.mcnnMate = gobjCommDB.mcnnMate
      gobjSystm.mcnnMate = gobjCommDB.mcnnMate
      gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate
      gFrm集計明細.gcnnMate = gobjCommDB.mcnnMate
      gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate

      '各クラスに共通クラスのオーナー設定
      gobjTenpo.mobjcommDB = gobjCommDB
      gobjDbnri.mobjcommDB = gobjCommDB
      gobjBunri.mobjcommDB = gobjCommDB
      gobjBumon.mobjcommDB = gobjCommDB
      gobjTanto.mobjcommDB = gobjCommDB
      gobjSiire.mobjcommDB = gobjCommDB
      gobjMaker.mobjcommDB = gobjCommDB
      gobjRegmf.mobjcommDB = gobjCommDB
      gobjSystm.mobjcommDB = gobjCommDB
      gobjSyohn.mobjcommDB = gobjCommDB
      gobjKmf.mobjcommDB = gobjCommDB
      gobjClass.mobjcommDB = gobjCommDB
      gobjSNAME.mobjcommDB = gobjCommDB

      gFrmプリント範囲.gobjCommDB = gobjCommDB

      '------------------------------------------------------------------------------
      'ローカル変数定義
      '------------------------------------------------------------------------------
      gobjCommDB.pfcGetSysdate()        'システムサーバー時間取得
      gintSTART_Date = gobjCommDB.mintSYSDATE        '処理日付セット
      gintSTART_Time = gobjCommDB.mintSYSDATE_Time        '処理時間セット
      ' Every shared setting is copied into a global here; FormClosed writes back only 担当者,
      ' 担当Level and CSV_WRITE_PATHLast.
      gintIni会社 = gobjCommDB.Xml初期設定.Xml会社
      gintIni店舗 = gobjCommDB.Xml初期設定.Xml店舗
      gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
      gintIni端末 = gobjCommDB.Xml初期設定.Xml端末
      gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
      glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者
      gintIni複数起動 = gobjCommDB.Xml初期設定.Xml複数起動
      gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
      gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
      gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
      gintIniCSV_READ_Last = gobjCommDB.Xml初期設定.XmlCSV_READ_Last
      gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
      gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
      gintIniCSV_WRITE_Last = gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last
      gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
      gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
      gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
      gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG
      gintIni端末Level = gobjCommDB.Xml初期設定.Xml端末Level
      gintIni担当Level = gobjCommDB.Xml初期設定.Xml担当Level
      gintIniメンテMode = gobjCommDB.Xml初期設定.XmlメンテMode
      gblnIni実行chk = gobjCommDB.Xml初期設定.Xml実行チェック
      gintIniSuperPassWord = gobjCommDB.Xml初期設定.XmlSuperPassWord
      gintIniPrintNo = gobjCommDB.Xml初期設定.XmlPrintNo
      gintIni検索 = gobjCommDB.Xml初期設定.Xml検索
      gintIni処理店舗 = gobjCommDB.Xml初期設定.Xml処理店舗
      gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
      gintIni週開始曜日 = gobjCommDB.Xml初期設定.Xml週開始曜日
      gintini下代表示 = gobjCommDB.Xml初期設定.Xml下代表示
      gintIniTotalPage = gobjCommDB.Xml初期設定.XmlTotalPage


      ' Each of the four lookups below uses company gintIni会社, main code 999 and its own sub code,
      ' and reads mdecVALUE1 as an integer. The preset 0 remains whenever fncその他名_get returns
      ' False.
      gintSyohnTenpoLock = 0           '商品マスターを店舗ロック
      With gobjSNAME
         .mudtSNAME(0).mintKAISYA = gintIni会社
         .mudtSNAME(0).mintMAIN = 999
         .mudtSNAME(0).mlngSUB = 40
         If .fncその他名_get() = True Then
            gintSyohnTenpoLock = Convert.ToInt32(.mudtSNAME(0).mdecVALUE1)
         End If
      End With
      ' gobjSyohn receives the Integer value, so later changes to the global are not seen by it.
      gobjSyohn.mintSyohnTenpoLock = gintSyohnTenpoLock

      ' With gintSENMON = 1 the CSV gains seven brand, color and size columns. A nonzero
      ' gintColor_Select or gintSize_Select blanks the color or size code in those columns.
      gintSENMON = 0                  '専門店区分
      gintColor_Select = 0            'カラー商品の集計をする=1 =0:しない
      gintSize_Select = 0             'テキストサイズの集計をする=1 =0:しない
      With gobjSNAME
         .mudtSNAME(0).mintKAISYA = gintIni会社
         .mudtSNAME(0).mintMAIN = 999
         .mudtSNAME(0).mlngSUB = 49
         If .fncその他名_get() = True Then
            gintColor_Select = Convert.ToInt32(.mudtSNAME(0).mdecVALUE1)
         End If
      End With
      With gobjSNAME
         .mudtSNAME(0).mintKAISYA = gintIni会社
         .mudtSNAME(0).mintMAIN = 999
         .mudtSNAME(0).mlngSUB = 50
         If .fncその他名_get() = True Then
            gintSize_Select = Convert.ToInt32(.mudtSNAME(0).mdecVALUE1)
         End If
      End With
      With gobjSNAME
         .mudtSNAME(0).mintKAISYA = gintIni会社
         .mudtSNAME(0).mintMAIN = 999
         .mudtSNAME(0).mlngSUB = 52
         If .fncその他名_get() = True Then
            gintSENMON = Convert.ToInt32(.mudtSNAME(0).mdecVALUE1)
         End If
      End With

      'ローカル変数定義（Function Comand）
      mstrCommand = Microsoft.VisualBasic.Command()      'Form1からのコマンド取得

      ' Must follow the read of mstrCommand, because the conversion this ends with splits that
      ' string into gudtCommandData.
      subXml_画面定義_Read()         '画面表示用XMLの読込み

      ' Clearing first and setting only the company key makes the lookup by company. 期首 and 締日 are
      ' later handed to gobj日付管理 before the period ranges are computed.
      gobjSystm.subシステム_Clear_All()      'インスタンスクリア
      gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社        '会社
      gobjSystm.fncシステム_get()         'システムマスター
      gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME
      gint締日 = gobjSystm.mudtSYSTM(0).mintSIME

      ' Builds gdtbMain for gintRbnFlag1 as it stands now; gFrmプリント範囲_Out rebuilds it on every
      ' button press after reading the radio buttons.
      subMainDataTable_Set()           '集計表の定義
   End Sub

   ''' <summary>
   ''' Raised by the print-range form after it is shown. For a single-store setup (anything but
   ''' 99999), the store To field is skipped on input and focus starts on the year-month From text.
   ''' </summary>
   Private Sub gFrmプリント範囲_ShownGo()
      If gintIni処理店舗 <> 99999 Then           '全店以外
         gFrmプリント範囲.gudt項目Data(C_店舗).mintToTxtFlag = 0         'テキストTO入力スキップ
         gFrmプリント範囲.txt年月From.SelectAll()
      End If
   End Sub


   ''' <summary>
   ''' Runs once the form is shown. It wires the range form's events to this class, hands over the
   ''' definition arrays, fills the header and function-key bar, and applies the default checks and
   ''' the command line. It then shows the range form modally. When that dialog closes this form
   ''' closes too, which ends Application.Run in Main.
   ''' </summary>
   Private Sub FrmMT2145_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

      '▼▼▼▼▼▼▼▼▼▼▼▼▼▼▼▼▼▼▼▼▼▼▼▼▼▼▼▼▼▼▼▼▼▼▼▼▼▼▼▼▼▼▼▼▼▼▼
      'Form_プリント範囲のイベント定義
      '▲▲▲▲▲▲▲▲▲▲▲▲▲▲▲▲▲▲▲▲▲▲▲▲▲▲▲▲▲▲▲▲▲▲▲▲▲▲▲▲▲▲▲▲▲▲▲
      AddHandler gFrmプリント範囲.Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out
      AddHandler gFrmプリント範囲.Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo

      gFrmプリント範囲.mstr画面定義_File = mstr画面定義_File
      gFrmプリント範囲.gudtCommandData = gudtCommandData
      gFrmプリント範囲.gudtチェックボックス項目Data = gudtチェックボックス項目Data
      gFrmプリント範囲.gudtラジオボックス項目Data = gudtラジオボックス項目Data
      gFrmプリント範囲.gudt項目Data = gudt項目Data

      ' gHeaderTitle is the title record's Memo1 with trailing spaces trimmed. With the default
      ' record the form title drops both half- and full-width spaces, giving gstrPGMID followed by
      ' "商品単価別売上表".
      gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd()         'ヘッダータイトル
      gFrmプリント範囲.Text = gstrPGMID & Replace(Replace(gHeaderTitle, "　", ""), " ", "")         'フォームタイトル
      With gFrmプリント範囲.CntHP
         .mcntHP_Init()
         .mcntHP_NAME(0) = gHeaderTitle
         .mcntHP_NAME(1) = gstrName
         .mcntHP_NAME(2) = gstrVER

         .mcntHP_NAME(3) = "店舗番号:"
         ' "####0" prints without padding, so store 3 shows as "3".
         .mcntHP_NAME(4) = Format(gintIni店舗, "####0")
         .mcntHP_NAME(5) = "端末番号:"
         .mcntHP_NAME(6) = Format(gintIni端末, "####0")
         .mcntHP_NAME(7) = "担当者:"
         .mcntHP_NAME(8) = Format(glngIni担当者, "####0")
         If Len(mXml画面定義.Xmlプリンター.Trim()) > 0 Then
            ' Slot 11 shows the printer name when the XML gives one.
            .mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
         End If

         .mcntHP_Disp()      'ヘッダー部画面表示
      End With

      'Fun部表示
      With gFrmプリント範囲.CntFP
         .mcntFP_Init()
         ' Index 0 is enabled together with the keys; keys 3, 13 and 17 start disabled here.
         .mcntFPintF_FUNC(0) = True
         .mcntFPintF_FUNC(C_F終了) = True
         .mcntFPstrL_NAME(C_F終了) = "F1"
         .mcntFPstrB_NAME(C_F終了) = "終了"
         .mcntFPcolBColor(C_F終了) = Color.LightCoral
         .mcntFPcolFColor(C_F終了) = Color.Black

         .mcntFPintF_FUNC(C_F中止) = False
         .mcntFPstrL_NAME(C_F中止) = "F3"
         .mcntFPstrB_NAME(C_F中止) = "中止"
         .mcntFPcolBColor(C_F中止) = Color.LightPink
         .mcntFPcolFColor(C_F中止) = Color.Red

         .mcntFPintF_FUNC(C_F印刷) = True
         .mcntFPstrL_NAME(C_F印刷) = "F5"
         .mcntFPstrB_NAME(C_F印刷) = "表示"
         .mcntFPcolBColor(C_F印刷) = gcolB表示
         .mcntFPcolFColor(C_F印刷) = gcolF表示

         .mcntFPintF_FUNC(C_F即印刷) = True
         .mcntFPstrL_NAME(C_F即印刷) = "F6"
         .mcntFPstrB_NAME(C_F即印刷) = "即印字"
         .mcntFPcolBColor(C_F即印刷) = gcolB即印字
         .mcntFPcolFColor(C_F即印刷) = gcolF即印字

         .mcntFPintF_FUNC(C_FＰＤＦ) = True
         .mcntFPstrL_NAME(C_FＰＤＦ) = "F7"
         .mcntFPstrB_NAME(C_FＰＤＦ) = "ＰＤＦ"
         .mcntFPcolBColor(C_FＰＤＦ) = gcolBＰＤＦ
         .mcntFPcolFColor(C_FＰＤＦ) = gcolFＰＤＦ

         .mcntFPintF_FUNC(C_FＣＳＶ) = True
         .mcntFPstrL_NAME(C_FＣＳＶ) = "F8"
         .mcntFPstrB_NAME(C_FＣＳＶ) = "ＣＳＶ"
         .mcntFPcolBColor(C_FＣＳＶ) = gcolBＣＳＶ
         .mcntFPcolFColor(C_FＣＳＶ) = gcolFＣＳＶ

         .mcntFPintF_FUNC(C_F担当) = False
         .mcntFPstrL_NAME(C_F担当) = "F1 "
         .mcntFPstrB_NAME(C_F担当) = "担当者"
         .mcntFPcolBColor(C_F担当) = Color.LightGray
         .mcntFPcolFColor(C_F担当) = Color.Black

         .mcntFPintF_FUNC(C_F設定) = False
         .mcntFPstrL_NAME(C_F設定) = "F5 "
         .mcntFPstrB_NAME(C_F設定) = "設定"
         .mcntFPcolBColor(C_F設定) = Color.LightGray
         .mcntFPcolFColor(C_F設定) = Color.Black

         ' Copies the enabled flags for all 24 keys into the form's Fkey array before the bar is
         ' drawn.
         For intCnt = 1 To 24
            gFrmプリント範囲.Fkey(intCnt) = .mcntFPintF_FUNC(intCnt)
         Next

         .cntsubFP_Disp(1)

      End With

      gFrmプリント範囲.mblnChk_Cancel = False

      ' Redraws the operator number padded to five digits (7 becomes "00007"), replacing the
      ' unpadded value set above.
      gFrmプリント範囲.CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
      gFrmプリント範囲.CntHP.mcntHP_Disp()      'ヘッダー部ユーザー名表示

      ' All eight used keys are set True in Fkey, whatever the flags above said, and
      ' subFkey_Function then applies Fkey to the buttons.
      gFrmプリント範囲.Fkey(C_F終了) = True
      gFrmプリント範囲.Fkey(C_F中止) = True
      gFrmプリント範囲.Fkey(C_F印刷) = True
      gFrmプリント範囲.Fkey(C_F即印刷) = True
      gFrmプリント範囲.Fkey(C_FＰＤＦ) = True
      gFrmプリント範囲.Fkey(C_FＣＳＶ) = True
      gFrmプリント範囲.Fkey(C_F担当) = True
      gFrmプリント範囲.Fkey(C_F設定) = True

      gFrmプリント範囲.subFkey_Function()      'FUNCボタンコントロール

      ' All-store mode (99999) checks both the per-store and the store-total option; a single
      ' store gets per-store only. fnc実行条件チェック rejects a run with neither box checked.
      If gintIni処理店舗 = 99999 Then           '全店
         gFrmプリント範囲.gudtチェックボックス項目Data(C_チェック1).mblnchkNm1_Chk = True         '個別店舗
         gFrmプリント範囲.gudtチェックボックス項目Data(C_チェック1).mblnchkNm2_Chk = True         '店舗合計
      Else
         gFrmプリント範囲.gudtチェックボックス項目Data(C_チェック1).mblnchkNm1_Chk = True         '個別店舗
         gFrmプリント範囲.gudtチェックボックス項目Data(C_チェック1).mblnchkNm2_Chk = False         '店舗合計
      End If

      ' Default grouping and range choices; subCommand_処理 may then set the period option from the
      ' command line.
      gFrmプリント範囲.gudtラジオボックス項目Data(C_ラジオ1).mblnchkNm2_Chk = True            '部門別
      gFrmプリント範囲.gudtラジオボックス項目Data(C_ラジオ3).mblnchkNm1_Chk = True            '本年度

      ' Runs after the defaults, so a period chosen on the command line lands on top of them
      ' before the dialog opens.
      Call subCommand_処理()           'コマンドライン入力処理

      ' Blocks until the range form closes; all work happens meanwhile in its event handlers.
      gFrmプリント範囲.ShowDialog()
      Me.Enabled = True        'Mono closes no disabled form
      Me.Close()

   End Sub

   ''' <summary>
   ''' Maps the first command-line field to a period option. "1" to "5" select 日次, 週, 月次, ４半期 or 年次.
   ''' An empty field, non-numeric text, 0, 6 or any other number selects 期間指定. For example, "3"
   ''' selects 月次 and "-2" selects 期間指定. "2.6" passes IsNumeric, and CInt rounds it to 3, so it also
   ''' selects 月次.
   ''' </summary>
   Private Sub subCommand_処理()
      ' The command line affects the period radio group only when the group is in use.
      With gFrmプリント範囲

         ' mintFlag comes from field 1 of the ラジオ2 record, which the default XML sets to 1.
         If .gudtラジオボックス項目Data(C_ラジオ2).mintFlag = 1 Then
            If gudtCommandData(1).mstrConnand = "" Then
               '空白時
               .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm6_Chk = True            '期間指定
            Else
               If IsNumeric(gudtCommandData(1).mstrConnand) = False Then
                  '数値以外
                  .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm6_Chk = True            '期間指定
               Else
                  If CInt(gudtCommandData(1).mstrConnand) = 0 Then
                     'ゼロ時
                     .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm6_Chk = True            '期間指定
                  Else
                     Select Case CInt(gudtCommandData(1).mstrConnand)
                        Case 1
                           .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm1_Chk = True         '日次
                        Case 2
                           .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm2_Chk = True         '週
                        Case 3
                           .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm3_Chk = True         '月次
                        Case 4
                           .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm4_Chk = True         '４半期
                        Case 5
                           .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm5_Chk = True         '年次
                        Case 6
                           .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm6_Chk = True         '期間指定
                        Case Else
                           .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm6_Chk = True         '期間指定
                     End Select
                  End If
               End If
            End If
         End If
      End With

   End Sub

   ''' <summary>
   ''' When the file exists, deserialization and conversion both run inside the Try. A malformed
   ''' file, or a record with too few fields, then shows message 90 and closes the form. When the
   ''' file is missing, defaults are written first and converted outside any Try.
   ''' </summary>
   Private Sub subXml_画面定義_Read()
      ' A startup path of C:\App gives C:\App\INI\MT2145_商品売上売単価.xml; the INI folder must already
      ' exist for subXML_NoFile to write there.
      mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File      '画面表示用XMLパス登録

      If File.Exists(mstrXml画面定義_File) = True Then
         Dim sr As New StreamReader(mstrXml画面定義_File, Shift_JIS)
         Try
            mXml画面定義 = CType(serializer.Deserialize(sr), XmlData)
            ' Closed before conversion so the file is released even if conversion then fails; the
            ' catch closes it a second time, which StreamReader allows.
            sr.Close()
            Call subXml_to_項目Data()
         Catch ex As System.Exception
            With gobjCommDB
               If .FncGET_MSG(90, 90) Then
                  MsgBox(.mstrMsg_1)
               End If
            End With

            sr.Close()
            Me.Close()
            Exit Sub
         End Try
      Else
         Call subXML_NoFile()      'XMLファイル無し時の処理
         Call subXml_to_項目Data()


      End If

   End Sub

   ''' <summary>
   ''' Fills every XmlData field with a default record and saves it, so later runs read the file
   ''' instead. Item records follow the column order in the Xml名称 header. Field 0 is not read; then
   ''' come Name, Flag, Key, PosX, PosY, Index, TabStop, Home, Order, NoteFlag, NoteContents,
   ''' ToTxtFlag, InitFrom, InitTo, NnsMaxByte, CopyFlag, Memo1 and Memo2. For example, the store
   ''' record has Flag 1, InitTo 99999 and a maximum of 5 bytes.
   ''' </summary>
   Private Sub subXML_NoFile()
      '----再作成時クリック----
      mXml画面定義.Xml名称 = "Dummy,Name           ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"

      '見出し
      mXml画面定義.Xmlタイトル = "Dummy,           ,0000,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,商 品 単 価 別 売 上 表                                 ,                  ,"

      '店舗
      mXml画面定義.Xml店舗 = "Dummy,店舗コード*:   ,0001,003,0220,0124,0001,0001,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"

      '年月
      mXml画面定義.Xml年月 = "Dummy,基準年月*:     ,0001,000,0220,0176,0002,0001,0900,00000,0002,年月                  ,000000001,0000000000000,0000000999999,0000000008,00000000,年月を設定してください。                                   ,                  ,"

      '日付
      mXml画面定義.Xml日付 = "Dummy,基準日付*:     ,0001,001,0220,0202,0003,0001,0900,00000,0002,日付                  ,000000000,0000000000000,0000099999999,0000000007,00000000,日付を設定してください。                                   ,                  ,"

      '大分類
      mXml画面定義.Xml大分類 = "Dummy,大分類*:     ,0000,004,0220,0232,0000,0001,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"

      '分類
      mXml画面定義.Xml分類 = "Dummy,分類*:         ,0001,005,0220,0232,0004,0001,0006,00000,0000,分類                  ,000000001,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"

      '部門
      mXml画面定義.Xml部門 = "Dummy,部門*:         ,0001,006,0220,0282,0005,0001,0005,00001,0000,部門                  ,000000001,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                     ,                  ,"

      '仕入先
      mXml画面定義.Xml仕入先 = "Dummy,仕入先*:     ,0000,007,0220,0438,0000,0001,0008,00001,0000,仕入先                ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９               ,                  ,"

      'メーカー
      mXml画面定義.Xmlメーカー = "Dummy,メーカー*: ,0001,008,0220,0382,0006,0001,0009,00001,0000,メーカー              ,000000001,0000000000000,0000999999999,0000000009,00000001,メーカーを設定してください。　０－９９９９９９９９９       ,                  ,"

      '商品
      mXml画面定義.Xml商品 = "Dummy,商品*:         ,0001,010,0220,0332,0007,0001,0101,00001,0000,商品　　              ,000000001,0000000000000,9999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"

      '得意先
      mXml画面定義.Xml得意先 = "Dummy,得意先*:     ,0000,012,0220,0554,0000,0001,0022,00001,0000,得意先　              ,000000001,0000000000000,9999999999999,0000000013,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"

      '担当者
      mXml画面定義.Xml担当者 = "Dummy,担当者*:   　,0000,011,0220,0234,0000,0001,0014,00001,0000,担当者　　            ,000000001,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"

      'クラス
      mXml画面定義.Xmlクラス = "Dummy,クラス*:   　,0001,009,0220,0432,0008,0001,0023,00001,0000,クラス　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"

      '委託
      mXml画面定義.Xml委託 = "Dummy,委託   :     　,0000,019,0220,0554,0000,0001,0999,00001,0000,委託　　　            ,000000001,0000000000000,0000000000009,0000000001,00000001,委託を設定してください。　０－９  　　               　　　,                  ,"

      'レポート
      mXml画面定義.Xmlレポート = "Dummy,レポート : ,0001,015,0220,0482,0009,0001,0999,00001,0000,レポート　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レポート番号を設定してください。　０－９９９９  　　       ,                  ,"

      'レジ
      mXml画面定義.Xmlレジ = "Dummy,レジ番号 :     ,0000,020,0220,0480,0000,0001,0999,00001,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"

      '基本／バラ
      mXml画面定義.Xmlチェック1 = "Use     ,1,プリント店舗,220,520,590,062,1,152,024,個別店舗  ,1,388,024,店舗合計  ,0,588,024,NotUse    ,0,788,024,NotUse    ,0,588,024,NotUse    ,0,588,024,box6    ,,,"

      'チェックボタン2
      mXml画面定義.Xmlチェック2 = "使用禁止,0,プリント店舗,222,400,590,062,1,152,024,個別店舗  ,1,388,024,店舗合計  ,0,588,024,NotUse    ,0,788,024,NotUse    ,0,588,024,NotUse    ,0,588,024,box6    ,,,"

      'ラジオ1
      mXml画面定義.Xmlラジオ1 = "　Use     ,1,集計単位　　,820,114,190,200,1,040,030,分類別    ,1,040,070,部門別    ,1,040,110,メーカー別,1,040,150,クラス別  ,0,588,024,NotUse    ,0,588,024,NotUse  ,,,"

      'ラジオ2
      mXml画面定義.Xmlラジオ2 = "　Use     ,1,期間指定    ,020,114,190,300,1,040,040,日 次     ,1,040,080,週        ,1,040,120,月　次    ,1,040,160,４半期    ,1,040,200,年　次    ,1,040,240,期間指定,,,"

      'ラジオ3
      mXml画面定義.Xmlラジオ3 = "　使用禁止,0,集計範囲    ,820,340,190,200,1,040,030,本年度　  ,1,040,070,前１２ヶ月,1,040,110,前１２週  ,1,040,150,前１２日　,0,040,190,NotUse    ,0,040,240,NotUse  ,,,"

      '帳票ヘッダーA
      mXml画面定義.Xml帳票ヘッダーA = "Dummy,商品,商品名称,売単価,売上数量,原価合計,売価合計,粗利額,＠粗利額,粗利率,,,,,,,,,,,,,,,,,,,,,,"
      '帳票ヘッダーB
      mXml画面定義.Xml帳票ヘッダーB = "NotUse,商品　　　,        ,数量 　　 ,　　　　　,　　　　　,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,            ,,,,,,,,,,,,,,,,"
      '帳票ヘッダーC
      mXml画面定義.Xml帳票ヘッダーC = "NotUse,商品名称  ,        ,金額 　　 ,　　　　　,　　　　　,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,            ,,,,,,,,,,,,,,,,"
      '帳票ヘッダーD
      mXml画面定義.Xml帳票ヘッダーD = "NotUse,      　　,        ,構成比　　,　　　　　,　　　　　,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,            ,,,,,,,,,,,,,,,,"

      'プリンター
      mXml画面定義.Xmlプリンター = ""

      ' Append False creates or replaces the file in Shift_JIS. A missing INI folder makes this
      ' throw, and the exception leaves Load.
      Dim sw As New StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
      serializer.Serialize(sw, mXml画面定義)
      sw.Close()

   End Sub

   ''' <summary>
   ''' Splits each record on commas and stores it in the global arrays the print-range form reads.
   ''' Item records go into gudt項目Data, with the title at index 0 and each item at its C_ index.
   ''' Check and radio groups go into their own arrays, and the four report header rows into
   ''' gudt帳票ヘッダー項目Data. Split keeps padding, so captions such as "個別店舗  " arrive untrimmed.
   ''' </summary>
   Private Sub subXml_to_項目Data()

      Dim strData() As String = Nothing

      gudt項目Data(0).mintHome = C_レポート

      'ヘッダー
      strData = Split(mXml画面定義.Xmlタイトル, ",")
      sub各項目定義変換処理(strData, 0)

      '店舗
      strData = Split(mXml画面定義.Xml店舗, ",")
      sub各項目定義変換処理(strData, C_店舗)

      '年月
      strData = Split(mXml画面定義.Xml年月, ",")
      sub各項目定義変換処理(strData, C_年月)

      '日付
      strData = Split(mXml画面定義.Xml日付, ",")
      sub各項目定義変換処理(strData, C_日付)

      '大分類
      strData = Split(mXml画面定義.Xml大分類, ",")
      sub各項目定義変換処理(strData, C_大分)

      '分類
      strData = Split(mXml画面定義.Xml分類, ",")
      sub各項目定義変換処理(strData, C_分類)

      '部門
      strData = Split(mXml画面定義.Xml部門, ",")
      sub各項目定義変換処理(strData, C_部門)

      '仕入先
      strData = Split(mXml画面定義.Xml仕入先, ",")
      sub各項目定義変換処理(strData, C_仕入先)

      'メーカー
      strData = Split(mXml画面定義.Xmlメーカー, ",")
      sub各項目定義変換処理(strData, C_メーカー)

      '商品
      strData = Split(mXml画面定義.Xml商品, ",")
      sub各項目定義変換処理(strData, C_商品)

      '得意先
      strData = Split(mXml画面定義.Xml得意先, ",")
      sub各項目定義変換処理(strData, C_得意先)

      '担当者
      strData = Split(mXml画面定義.Xml担当者, ",")
      sub各項目定義変換処理(strData, C_担当者)

      'クラス
      strData = Split(mXml画面定義.Xmlクラス, ",")
      sub各項目定義変換処理(strData, C_クラス)

      '委託
      strData = Split(mXml画面定義.Xml委託, ",")
      sub各項目定義変換処理(strData, C_委託)

      'レポート
      strData = Split(mXml画面定義.Xmlレポート, ",")
      sub各項目定義変換処理(strData, C_レポート)

      'レジ
      strData = Split(mXml画面定義.Xmlレジ, ",")
      sub各項目定義変換処理(strData, C_レジ)

      'チェックボックス1
      strData = Split(mXml画面定義.Xmlチェック1, ",")
      subチェックボックス定義変換処理(strData, C_チェック1)

      'チェックボックス2
      strData = Split(mXml画面定義.Xmlチェック2, ",")
      subチェックボックス定義変換処理(strData, C_チェック2)

      ' ラジオボックス1
      strData = Split(mXml画面定義.Xmlラジオ1, ",")
      subラジオボックス定義変換処理(strData, C_ラジオ1)

      ' ラジオボックス2
      strData = Split(mXml画面定義.Xmlラジオ2, ",")
      subラジオボックス定義変換処理(strData, C_ラジオ2)

      ' ラジオボックス3
      strData = Split(mXml画面定義.Xmlラジオ3, ",")
      subラジオボックス定義変換処理(strData, C_ラジオ3)

      'ヘッダー
      '帳票ヘッダーA
      strData = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
      sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー1)

      '帳票ヘッダーB
      strData = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
      sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー2)

      'ヘッダーC
      strData = Split(mXml画面定義.Xml帳票ヘッダーC, ",")
      sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー3)

      'ヘッダーD
      strData = Split(mXml画面定義.Xml帳票ヘッダーD, ",")
      sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー4)

      ' Empty by default; the Shown handler shows the printer in the header only when this value
      ' is not blank.
      gstrPrinterNm = mXml画面定義.Xmlプリンター

      '------------------------------------------------------------------------------
      'コマンドライン入力
      '------------------------------------------------------------------------------
      strData = Split(mstrCommand, ",")
      ' Split on an empty command line yields one empty element, so gudtCommandData(1) becomes ""
      ' and subCommand_処理 falls back to 期間指定.
      Call subＣｏｍｍａｎｄ項目定義変換処理(strData)      'Commandデータ定義

   End Sub

   ''' <summary>
   ''' Copies at most the first five comma fields into gudtCommandData(1) to (5). Extra fields are
   ''' ignored, and slots past the last field given keep their earlier content.
   ''' </summary>
   Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)
      'コマンドライン設定
      For intCnt = 0 To strData.GetUpperBound(0)
         Select Case intCnt
            Case 0
               gudtCommandData(1).mstrConnand = strData(0)
            Case 1
               gudtCommandData(2).mstrConnand = strData(1)
            Case 2
               gudtCommandData(3).mstrConnand = strData(2)
            Case 3
               gudtCommandData(4).mstrConnand = strData(3)
            Case 4
               gudtCommandData(5).mstrConnand = strData(4)
         End Select
      Next

   End Sub

   ''' <summary>
   ''' Reads fields 1 to 30 of a header record and skips field 0 ("Dummy" or "NotUse"). A record
   ''' needs at least 31 fields, or the indexing throws IndexOutOfRangeException. In the default
   ''' header A, names 商品 to 粗利率 fill columns 1 to 9 and the rest are blank.
   ''' </summary>
   Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

      With gudt帳票ヘッダー項目Data(intI)
         .mstrHeaderNm1 = strData(1)
         .mstrHeaderNm2 = strData(2)
         .mstrHeaderNm3 = strData(3)
         .mstrHeaderNm4 = strData(4)
         .mstrHeaderNm5 = strData(5)
         .mstrHeaderNm6 = strData(6)
         .mstrHeaderNm7 = strData(7)
         .mstrHeaderNm8 = strData(8)
         .mstrHeaderNm9 = strData(9)
         .mstrHeaderNm10 = strData(10)
         .mstrHeaderNm11 = strData(11)
         .mstrHeaderNm12 = strData(12)
         .mstrHeaderNm13 = strData(13)
         .mstrHeaderNm14 = strData(14)
         .mstrHeaderNm15 = strData(15)
         .mstrHeaderNm16 = strData(16)
         .mstrHeaderNm17 = strData(17)
         .mstrHeaderNm18 = strData(18)
         .mstrHeaderNm19 = strData(19)
         .mstrHeaderNm20 = strData(20)
         .mstrHeaderNm21 = strData(21)
         .mstrHeaderNm22 = strData(22)
         .mstrHeaderNm23 = strData(23)
         .mstrHeaderNm24 = strData(24)
         .mstrHeaderNm25 = strData(25)
         .mstrHeaderNm26 = strData(26)
         .mstrHeaderNm27 = strData(27)
         .mstrHeaderNm28 = strData(28)
         .mstrHeaderNm29 = strData(29)
         .mstrHeaderNm30 = strData(30)
      End With
   End Sub

   ''' <summary>
   ''' Check and radio records share one layout. Field 0 is a label that is not read, field 1 the
   ''' group flag, field 2 the group caption, and fields 3 to 6 the X, Y, width and height. Then
   ''' come six groups of four fields at 7 to 30: enabled flag, X, Y and caption. In the default
   ''' Xmlチェック1, box 1 個別店舗 is enabled at (152,24), box 2 店舗合計 at (388,24), and boxes 3 to 6 are
   ''' disabled.
   ''' </summary>
   Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

      With gudtチェックボックス項目Data(intI)
         .mintFlag = strData(1)
         .mstrGbxNm = strData(2)
         .mintLocationX = strData(3)
         .mintLocationY = strData(4)
         .mintSizeWidth = strData(5)
         .mintSizeHeight = strData(6)
         .mblnchkNm1Flag = strData(7)
         .mintchkNm1_X = strData(8)
         .mintchkNm1_Y = strData(9)
         .mstrchkNm1 = strData(10)
         .mblnchkNm2Flag = strData(11)
         .mintchkNm2_X = strData(12)
         .mintchkNm2_Y = strData(13)
         .mstrchkNm2 = strData(14)
         .mblnchkNm3Flag = strData(15)
         .mintchkNm3_X = strData(16)
         .mintchkNm3_Y = strData(17)
         .mstrchkNm3 = strData(18)
         .mblnchkNm4Flag = strData(19)
         .mintchkNm4_X = strData(20)
         .mintchkNm4_Y = strData(21)
         .mstrchkNm4 = strData(22)
         .mblnchkNm5Flag = strData(23)
         .mintchkNm5_X = strData(24)
         .mintchkNm5_Y = strData(25)
         .mstrchkNm5 = strData(26)
         .mblnchkNm6Flag = strData(27)
         .mintchkNm6_X = strData(28)
         .mintchkNm6_Y = strData(29)
         .mstrchkNm6 = strData(30)
      End With

   End Sub

   ''' <summary>
   ''' Same layout as the check-box records. In the default Xmlラジオ2 all six options from 日次 to 期間指定
   ''' are enabled, and Xmlラジオ3 has group flag 0.
   ''' </summary>
   Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

      With gudtラジオボックス項目Data(intI)
         .mintFlag = strData(1)
         .mstrGbxNm = strData(2)
         .mintLocationX = strData(3)
         .mintLocationY = strData(4)
         .mintSizeWidth = strData(5)
         .mintSizeHeight = strData(6)
         .mblnchkNm1Flag = strData(7)
         .mintchkNm1_X = strData(8)
         .mintchkNm1_Y = strData(9)
         .mstrchkNm1 = strData(10)
         .mblnchkNm2Flag = strData(11)
         .mintchkNm2_X = strData(12)
         .mintchkNm2_Y = strData(13)
         .mstrchkNm2 = strData(14)
         .mblnchkNm3Flag = strData(15)
         .mintchkNm3_X = strData(16)
         .mintchkNm3_Y = strData(17)
         .mstrchkNm3 = strData(18)
         .mblnchkNm4Flag = strData(19)
         .mintchkNm4_X = strData(20)
         .mintchkNm4_Y = strData(21)
         .mstrchkNm4 = strData(22)
         .mblnchkNm5Flag = strData(23)
         .mintchkNm5_X = strData(24)
         .mintchkNm5_Y = strData(25)
         .mstrchkNm5 = strData(26)
         .mblnchkNm6Flag = strData(27)
         .mintchkNm6_X = strData(28)
         .mintchkNm6_Y = strData(29)
         .mstrchkNm6 = strData(30)
      End With

   End Sub

   'カンマで分割済みの文字列を項目定義に変換する
   Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)
      '------------------------------------------------------------------------------
      '項目定義設定
      '------------------------------------------------------------------------------
      With gudt項目Data(intI)
         ' For example, the default 部門 record gives Flag 1, InitFrom 0, InitTo 9999, NnsMaxByte 4,
         ' and a Memo1 that keeps its trailing padding.
         .mstrName = strData(1)
         .mintFlag = strData(2)
         .mintKey = strData(3)
         .mintPosX = strData(4)
         .mintPosY = strData(5)
         .mintIndex = strData(6)
         .mintTabStop = strData(7)
         .mintHome = strData(8)
         .mintOrder = strData(9)
         ' The order matches the column names in Xml名称.
         .mintNoteFlag = strData(10)
         .mstrNoteContents = strData(11)
         .mintToTxtFlag = strData(12)
         .mlngInitFrom = strData(13)
         .mlngInitTo = strData(14)
         .mintNnsMaxByte = strData(15)
         .mintCopyFlag = strData(16)
         .mstrMemo1 = strData(17)
         .mstrMemo2 = strData(18)
      End With

   End Sub

   ''' <summary>
   ''' Quarter run. The common parameters are set first, because that call starts with subPara_new.
   ''' Then the quarter start and end from gobj日付管理 go into gPara基本(1), and gFrm集計明細 is shown. After
   ''' it returns, gudtOutTable_1 holds the rows that are summed into gdtbMain. The week, month,
   ''' year, day and range routines differ only in which dates go into gPara基本(1).
   ''' </summary>
   Public Sub sub4半期ﾃﾞｰﾀ取得()         '4半期データ取得

      With gFrmプリント範囲
         Call sub集計明細_共通項目作成()      '共通項目定義

         ' Progress step 2 of 4 while extracting and 3 once summed; subプリント実行処理 sets the maximum
         ' to 4.
         .CntFP.mcntFPintPbar(1) = 2
         .CntFP.cntsubFP_Disp(6)

         With gFrm集計明細
            .gPara基本(1).lngFrom = gobj日付管理.mintStart４半日付
            .gPara基本(1).lngTo = gobj日付管理.mintEnd４半日付
            .ShowDialog()

            ' This running total is overwritten by sub印刷対象ﾃﾞｰﾀ抽出 before any caller tests it.
            mdecRec_Cnt = mdecRec_Cnt + .gudtOutTable_1.Rows.Count

         End With

         Call subdtbData_To_dtbMain_Syori()      'Data処理（KEY別合計

         .CntFP.mcntFPintPbar(1) = 3
         .CntFP.cntsubFP_Disp(6)

      End With

   End Sub

   ''' <summary>
   ''' Asks for a save location through pfcCSV_Write_Main. On status 0 it writes the heading, the
   ''' title and the row lines, each step only if the one before succeeded. Status 1 shows message
   ''' 21, status 2 message 22, and any other status message 20.
   ''' </summary>
   Private Sub subＣＳＶ書出処理()         'CSV書き出し

      Dim strPath As String            'CSVファイル名
      Dim intRet As Integer            '処理状況

      With gobjCommDB
         If .FncGET_MSG(26, 26) Then
            gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
         End If
      End With
      gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

      '保存ダイアログパラメータ設定
      gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"
      ' With CSV_WRITE_Last = 1 the dialog opens in the folder last written to. That folder
      ' changes only after a fully successful write, and FormClosed saves it to the settings.
      If gintIniCSV_WRITE_Last = 1 Then
         gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
      Else
         gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
      End If
      gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"
      gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
      gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"

      'ダイアログ作成
      gobjCommDB.pfcCSV_Write_Main()
      strPath = gobjCommDB.mstrCSV_Write_File_Name      'ファイル名
      intRet = gobjCommDB.mintCSV_Write_Status      '処理状況 = 0:(OK)

      '処理状況によりメッセージ変更
      If intRet = 0 Then               'OK

         If fncCSV_Write_Head() Then         '見出し部書き込み

            If fncCSV_Write_Item() Then         '明細部書込
               With gobjCommDB
                  If .FncGET_MSG(27, 27) Then
                     gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                  End If
               End With
               gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

               'CSV書き出し先PATH保存
               gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
            End If
         End If

      ElseIf intRet = 1 Then           'Cancel
         With gobjCommDB
            If .FncGET_MSG(21, 21) Then
               gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
         End With

      ElseIf intRet = 2 Then           'Exit
         With gobjCommDB
            If .FncGET_MSG(22, 22) Then
               gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
         End With

      Else
         With gobjCommDB
            If .FncGET_MSG(20, 20) Then
               gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
         End With

      End If

   End Sub

   ''' <summary>
   ''' Builds a first line from the title, the period kind for gintRbnFlag2 and the program id,
   ''' ending in CRLF. For example, period 3 gives "商品単価別売上表(月次)(" followed by gstrPGMID and ")".
   ''' Any other value leaves the line empty. Returns True only when both this heading and the title
   ''' line were written.
   ''' </summary>
   Private Function fncCSV_Write_Head() As Boolean

      Dim blnRtn As Boolean
      'CSVタイトル作成
      Dim wrt見出し As String = ""
      'CSVデータ作成

      Select Case gintRbnFlag2         '期間区分
         Case 1
            wrt見出し = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(日次)" & "(" & gstrPGMID & ")" & vbCrLf
         Case 2
            wrt見出し = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(週)" & "(" & gstrPGMID & ")" & vbCrLf
         Case 3
            wrt見出し = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(月次)" & "(" & gstrPGMID & ")" & vbCrLf
         Case 4
            wrt見出し = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(4半期)" & "(" & gstrPGMID & ")" & vbCrLf
         Case 5
            wrt見出し = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(年次)" & "(" & gstrPGMID & ")" & vbCrLf
         Case 6
            wrt見出し = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(期間)" & "(" & gstrPGMID & ")" & vbCrLf
      End Select

      If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, wrt見出し) Then
         If fncCSV_Write_Title() Then
            blnRtn = True
         Else
            blnRtn = False
         End If
      Else
         With gobjCommDB
            If .FncGET_MSG(20, 20) Then
               MsgBox(.mstrMsg_1)
            End If
         End With
         blnRtn = False
      End If

      Return blnRtn

   End Function


   ''' <summary>
   ''' Column order must match fncCSV_Write_Item: store, store name, product, product name, and the
   ''' seven fncCSV_HINCOSI_GET columns when gintSENMON = 1. Then come unit price, quantity, cost,
   ''' sales, gross profit, profit per unit and margin.
   ''' </summary>
   Private Function fncCSV_Write_Title() As Boolean

      Dim blnRtn As Boolean

      'CSVタイトル作成
      Dim wrtタイトル As String = "店舗,店舗名称,商品,商品名称,"
      If gintSENMON = 1 Then
         wrtタイトル = wrtタイトル & "ブランド,ブランド名称,品番,カラー,カラー名称,サイズ,サイズ名称,"
      End If

      wrtタイトル = wrtタイトル & "売単価,売上数量,原価合計,売価合計,"
      wrtタイトル = wrtタイトル & "粗利額,＠粗利額,粗利率"

      If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wrtタイトル) Then
         blnRtn = True
      Else
         With gobjCommDB
            If .FncGET_MSG(20, 20) Then
               MsgBox(.mstrMsg_1)
            End If
         End With
         blnRtn = False
      End If

      Return blnRtn

   End Function

   ''' <summary>
   ''' Writes one line per gdtbMain row in its current sorted order, moving the progress bar for
   ''' each row. Stops at the first failed write, shows message 20 and returns False. Otherwise it
   ''' returns True, including when the table is empty.
   ''' </summary>
   Private Function fncCSV_Write_Item() As Boolean
      Dim strData As String
      Dim intColumns As Integer
      Dim intRows As Integer

      intColumns = gdtbMain.Columns.Count        'テーブルの列数
      intRows = 0

      '○プログレスバー初期化
      gFrmプリント範囲.CntFP.mcntFPintPbar(0) = gdtbMain.Rows.Count
      ' The bar's maximum is the row count and its value the rows written so far, so 200 rows step
      ' it from 1 to 200.
      gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intRows

      Dim blnRtn As Boolean = True

      For Each dbRow As DataRow In gdtbMain.Rows

         intRows = intRows + 1         '件数カウント ○プログレスバーカウントアップ
         gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intRows
         gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

         '店舗
         strData = ""
         ' Store 99999 is the all-store total row made by subRowData_Syori; it gets an empty code
         ' and the label 店舗合計 in place of a store name.
         If CInt(dbRow("TENPO")) = 99999 Then           '全店
            strData = strData & ","
            strData = strData & "店舗合計" & ","
         Else
            strData = strData & dbRow("TENPO").ToString & ","                        '店舗ｺｰﾄﾞ
            strData = strData & gFnc店舗名称取得(CInt(dbRow("TENPO"))) & ","       '店舗名称
         End If

         '商品
         strData = strData & dbRow("SYOHN").ToString & ","      '商品
         ' The name lookup still receives 99999 for the total row; fncCSV_HINCOSI_GET maps that to
         ' store 0 for its own lookup.
         strData = strData & gFnc商品名称取得(CInt(dbRow("TENPO")), CLng(dbRow("SYOHN"))) & ","       '商品名称

         If gintSENMON = 1 Then
            ' No separator is added here because each field fncCSV_HINCOSI_GET returns already
            ' ends with a comma.
            strData = strData & fncCSV_HINCOSI_GET(CInt(dbRow("TENPO")), CLng(dbRow("SYOHN")))      '品種情報作成
         End If

         '売単価
         strData = strData & dbRow("URKIN").ToString & ","      '売単価
         '売上数量
         strData = strData & dbRow("KOSU").ToString & ","      '売上数量
         '原価合計
         strData = strData & dbRow("DKEI").ToString & ","      '原価合計
         '売価合計
         strData = strData & dbRow("URKEI").ToString & ","      '売価合計
         '粗利額
         strData = strData & dbRow("ARA_KIN").ToString & ","      '粗利額

         '単位粗利額
         If CDec(dbRow("KOSU")) = 0 Or CDec(dbRow("ARA_KIN")) = 0 Then
            ' Profit per unit is gross profit divided by quantity, rounded by Convert.ToInt32,
            ' which rounds halves to even: 250 / 4 = 62.5 gives 62, and 270 / 4 = 67.5 gives 68. A
            ' zero quantity or zero profit writes 0, which also avoids dividing by zero.
            strData = strData & "0,"
         Else
            strData = strData & Convert.ToInt32(CDec(dbRow("ARA_KIN")) / CDec(dbRow("KOSU"))).ToString & ","      '＠粗利額
         End If

         '粗利率
         If CDec(dbRow("URKEI")) = 0 Or CDec(dbRow("ARA_KIN")) = 0 Then
            ' Margin is gross profit as a percentage of sales with two decimals, so 300 over 1200
            ' gives "25.00". Zero sales or zero profit writes "0.00".
            strData = strData & Format(0, "###0.00") & ","
         Else
            strData = strData & Format((CDec(dbRow("ARA_KIN")) / CDec(dbRow("URKEI"))) * 100, "###0.00") & ","      '粗利率
         End If

         If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData) Then

         Else
            With gobjCommDB
               If .FncGET_MSG(20, 20) Then
                  MsgBox(.mstrMsg_1)
               End If
            End With
            Return False
         End If

      Next

      Return blnRtn

   End Function

   ''' <summary>
   ''' Returns exactly seven comma-terminated fields: maker code, maker name, part number, color
   ''' code, color name, size code and size name. A failed product lookup returns seven empty fields
   ''' so the columns stay aligned. Color and size names get a leading space. The all-store code
   ''' 99999 is looked up as store 0.
   ''' </summary>
   Private Function fncCSV_HINCOSI_GET(ByVal intTenpo As Integer, ByVal lngJAN As Long) As String

      Dim strData As String = ""

      If intTenpo = 99999 Then           '全店
         intTenpo = 0
      End If

      With gobjSyohn
         .sub商品_Clear_All()

         .mudtSYOHN(0).mintKAISYA = gintIni会社
         .mudtSYOHN(0).mintTENPO = intTenpo
         .mudtSYOHN(0).mlngCD = lngJAN

         If .fnc商品_get() = True Then
            strData = strData & Format(.mudtSYOHN(0).mintMAKER, "#0") & ","      'メーカーコード
            strData = strData & FncMAKER_GET() & ","      'メーカー
            strData = strData & FncHINBAN_GET() & ","      '品番
            ' A nonzero gintColor_Select blanks the color code, but the color name is still
            ' written; sizes follow the same rule with gintSize_Select.
            If gintColor_Select = 0 Then
               strData = strData & Format(.mudtSYOHN(0).mintCOLONO, "#0") & ","       'カラーコード
            Else
               strData = strData & ","       'カラーコード
            End If
            strData = strData & " " & FncCOLOR_GET() & ","      'カラー名
            If gintSize_Select = 0 Then
               strData = strData & Format(.mudtSYOHN(0).mintSIZENO, "#0") & ","       'サイズコード
            Else
               strData = strData & ","       'サイズコード
            End If
            strData = strData & " " & FncSIZE_GET() & ","      'サイズ名
         Else
            strData = strData & ",,,,,,,"
         End If


      End With

      Return strData

   End Function

   ''' <summary>
   ''' Reset drops all columns, constraints and the primary key, so the table can be rebuilt for
   ''' another grouping. The four key columns are TENPO, a group column (BUMON for units 1 and 2,
   ''' MAKER for 3, CLASS for 4), SYOHN and URKIN. Unit 1 also gets a non-key BUNRI column that is
   ''' used for sorting. When gintRbnFlag1 is not 1 to 4, no key columns or primary key are created,
   ''' and Rows.Find in subRowData_Syori needs that key.
   ''' </summary>
   Private Sub subMainDataTable_Set()

      gdtbMain.Reset()
      gdtbMain.Clear()         '[MainTable]クリア

      ' KeyColumns(3) declares four elements, 0 to 3, matching the four-part Key array in
      ' subRowData_Syori.
      Dim KeyColumns(3) As DataColumn

      Select Case gintRbnFlag1         '集計単位
         Case 1
            KeyColumns(0) = gdtbMain.Columns.Add("TENPO", GetType(Integer))               '店舗コード
            KeyColumns(1) = gdtbMain.Columns.Add("BUMON", GetType(Integer))               '部門コード
            KeyColumns(2) = gdtbMain.Columns.Add("SYOHN", GetType(Long))               '商品
            KeyColumns(3) = gdtbMain.Columns.Add("URKIN", GetType(Decimal))               '売単価

            '既定値
            gdtbMain.Columns("TENPO").DefaultValue = 0         '店舗コード
            gdtbMain.Columns("BUMON").DefaultValue = 0            '部門コード
            gdtbMain.Columns("SYOHN").DefaultValue = 0            '商品
            gdtbMain.Columns("URKIN").DefaultValue = 0               '売単価

            ' The primary key makes each store, group, product and price combination unique, which
            ' is what lets subRowData_Syori find an existing row and add to it.
            gdtbMain.PrimaryKey = KeyColumns

            gdtbMain.Columns.Add("BUNRI", GetType(Integer))               '分類コード
            '既定値
            gdtbMain.Columns("BUNRI").DefaultValue = 0            '分類コード

         Case 2
            KeyColumns(0) = gdtbMain.Columns.Add("TENPO", GetType(Integer))               '店舗コード
            KeyColumns(1) = gdtbMain.Columns.Add("BUMON", GetType(Integer))               '部門コード
            KeyColumns(2) = gdtbMain.Columns.Add("SYOHN", GetType(Long))               '商品
            KeyColumns(3) = gdtbMain.Columns.Add("URKIN", GetType(Decimal))               '売単価

            '既定値
            gdtbMain.Columns("TENPO").DefaultValue = 0         '店舗コード
            gdtbMain.Columns("BUMON").DefaultValue = 0            '部門コード
            gdtbMain.Columns("SYOHN").DefaultValue = 0            '商品
            gdtbMain.Columns("URKIN").DefaultValue = 0               '売単価

            gdtbMain.PrimaryKey = KeyColumns

         Case 3
            KeyColumns(0) = gdtbMain.Columns.Add("TENPO", GetType(Integer))               '店舗コード
            KeyColumns(1) = gdtbMain.Columns.Add("MAKER", GetType(Integer))               'メーカー
            KeyColumns(2) = gdtbMain.Columns.Add("SYOHN", GetType(Long))               '商品
            KeyColumns(3) = gdtbMain.Columns.Add("URKIN", GetType(Decimal))               '売単価

            '既定値
            gdtbMain.Columns("TENPO").DefaultValue = 0         '店舗コード
            gdtbMain.Columns("MAKER").DefaultValue = 0            'メーカー
            gdtbMain.Columns("SYOHN").DefaultValue = 0            '商品
            gdtbMain.Columns("URKIN").DefaultValue = 0               '売単価

            gdtbMain.PrimaryKey = KeyColumns
         Case 4
            KeyColumns(0) = gdtbMain.Columns.Add("TENPO", GetType(Integer))               '店舗コード
            KeyColumns(1) = gdtbMain.Columns.Add("CLASS", GetType(Integer))               'クラス
            KeyColumns(2) = gdtbMain.Columns.Add("SYOHN", GetType(Long))               '商品
            KeyColumns(3) = gdtbMain.Columns.Add("URKIN", GetType(Decimal))               '売単価

            '既定値
            gdtbMain.Columns("TENPO").DefaultValue = 0         '店舗コード
            gdtbMain.Columns("CLASS").DefaultValue = 0            'クラス
            gdtbMain.Columns("SYOHN").DefaultValue = 0            '商品
            gdtbMain.Columns("URKIN").DefaultValue = 0               '売単価

            gdtbMain.PrimaryKey = KeyColumns
      End Select

      ' Amount columns default to 0, so new rows start from zero before subMain_Update adds to
      ' them.
      gdtbMain.Columns.Add("KOSU", GetType(Decimal))               '売上数量
      '既定値
      gdtbMain.Columns("KOSU").DefaultValue = 0            '売上数量
      gdtbMain.Columns.Add("DKEI", GetType(Decimal))               '原価合計
      '既定値
      gdtbMain.Columns("DKEI").DefaultValue = 0            '原価合計

      gdtbMain.Columns.Add("URKEI", GetType(Decimal))               '売価合計
      '既定値
      gdtbMain.Columns("URKEI").DefaultValue = 0            '売価合計

      gdtbMain.Columns.Add("ARA_KIN", GetType(Decimal))               '粗利額
      '既定値
      gdtbMain.Columns("ARA_KIN").DefaultValue = 0            '粗利額

   End Sub

   ''' <summary>
   ''' Passes each row of gFrm集計明細's output table, in order, to subRowData_Syori.
   ''' </summary>
   Private Sub subdtbData_To_dtbMain_Syori()

      Dim dROW As DataRow                      'データテーブルの行変数

      With gFrm集計明細

         '---------------------
         'データテーブルをloopしてGメモリーを作成する
         '---------------------
         For intCnt = 0 To .gudtOutTable_1.Rows.Count - 1
            dROW = .gudtOutTable_1.Rows(intCnt)
            subRowData_Syori(dROW)      'ROW毎の処理

         Next

      End With

   End Sub

   ''' <summary>
   ''' Copies one output row's group code and totals into the shared gItemData, choosing the group
   ''' code by the current unit. It then adds them to gdtbMain up to twice: under the row's store
   ''' when gblnItemTenpo is set, and under 99999 when gblnAllTenpo is set. For example, rows (store
   ''' 3, dept 12, product P, price 100, quantity 2) and (3, 12, P, 100, quantity 1) sum to quantity
   ''' 3. Price 98 would start its own row.
   ''' </summary>
   Private Sub subRowData_Syori(ByVal dROW As DataRow)
      Dim dbMainRow As DataRow
      Dim Key(3) As Object

      ' The G columns are the grouping columns requested in sub集計明細_共通項目作成; each value is
      ' converted to the gItemData field type on assignment.
      gItemData.intTENPO = dROW("GTENPO")         '店舗

      Select Case gintRbnFlag1         '集計単位
         Case 1
            gItemData.intBumon = dROW("GBUMON")           'GROUP部門
            gItemData.lngSyohn = dROW("GSYOHN")           '商品
         Case 2
            gItemData.intBumon = dROW("GBUMON")           'GROUP部門
            gItemData.lngSyohn = dROW("GSYOHN")           '商品
         Case 3
            gItemData.intMaker = dROW("GMAKER")           'メーカー
            gItemData.lngSyohn = dROW("GSYOHN")           '商品
         Case 4
            gItemData.intClass = dROW("GCLASS")           'クラス
            gItemData.lngSyohn = dROW("GSYOHN")           '商品
      End Select

      gItemData.decUrkin = dROW("GURKIN")         '売単価

      gItemData.decKosu = dROW("URIALL_KOSU")         '数量
      gItemData.decDkei = dROW("URIALL_DKEI")         '原価
      gItemData.decUrkei = dROW("URIALL_URKEI")         '売価
      gItemData.decSori = dROW("URIALL_SORI")         '粗利額

      If gblnItemTenpo = True Then         '個別店舗集計するとき

         Key(0) = gItemData.intTENPO               '店舗

         Select Case gintRbnFlag1         '集計単位
            Case 1
               Key(1) = gItemData.intBumon               '部門コード
               Key(2) = gItemData.lngSyohn               '商品
            Case 2
               Key(1) = gItemData.intBumon               '部門コード
               Key(2) = gItemData.lngSyohn               '商品
            Case 3
               Key(1) = gItemData.intMaker               'メーカー
               Key(2) = gItemData.lngSyohn               '商品
            Case 4
               Key(1) = gItemData.intClass               'クラス
               Key(2) = gItemData.lngSyohn               '商品
         End Select

         ' Price is part of the key, so each distinct selling price of a product becomes its own
         ' report line.
         Key(3) = gItemData.decUrkin               '売単価

         'DataTable検索用キー配列（数値）
         dbMainRow = gdtbMain.Rows.Find(Key)         '該当データ検索

         ' Find returns Nothing for a new combination, which inserts a row; otherwise the found
         ' row is added to in place.
         If dbMainRow Is Nothing Then         'MAINTABLE 店舗別
            Call subMain_Insert()
         Else
            Call subMain_Update(dbMainRow)               'データの更新(集計)
         End If

      End If

      If gblnAllTenpo = True Then         '全店集計するとき
         ' Overwrites the store in the shared gItemData, so this must follow the per-store pass.
         ' subMain_Insert reads intTENPO from gItemData and so writes 99999 into the total row.
         gItemData.intTENPO = 99999         '店舗（全店）

         Key(0) = gItemData.intTENPO               '店舗

         Select Case gintRbnFlag1         '集計単位
            Case 1
               Key(1) = gItemData.intBumon               '部門コード
               Key(2) = gItemData.lngSyohn               '商品
            Case 2
               Key(1) = gItemData.intBumon               '部門コード
               Key(2) = gItemData.lngSyohn               '商品
            Case 3
               Key(1) = gItemData.intMaker               'メーカー
               Key(2) = gItemData.lngSyohn               '商品
            Case 4
               Key(1) = gItemData.intClass               'クラス
               Key(2) = gItemData.lngSyohn               '商品
         End Select

         Key(3) = gItemData.decUrkin               '売単価

         'DataTable検索用キー配列（数値）
         dbMainRow = gdtbMain.Rows.Find(Key)         '該当データ検索

         If dbMainRow Is Nothing Then         'gdtbMain テーブル
            Call subMain_Insert()
         Else
            Call subMain_Update(dbMainRow)         'データの更新(集計)
         End If

      End If

   End Sub

   ''' <summary>
   ''' Looks up the department gItemData.intBumon for every inserted row. The department's mintGRUP
   ''' is stored in BUNRI for unit 1, which lets subプリント実行処理 sort by it. The new row starts at zero
   ''' and is filled by subMain_Update while still detached. Only then is it added to the table.
   ''' </summary>
   Private Sub subMain_Insert()
      Dim dROW As DataRow

      With gobjBumon
         .sub部門_Clear_All()
         gobjBunri.sub分類_Clear_All()
         .mudtBUMON(0).mintKAISYA = gintIni会社
         .mudtBUMON(0).mintCD = gItemData.intBumon
         If .fnc部門_get() = True Then
            gobjBunri.sub分類_Clear_All()
            gobjBunri.mudtBUNRI(0).mintKAISYA = gintIni会社
            gobjBunri.mudtBUNRI(0).mintCD = .mudtBUMON(0).mintGRUP
            gobjBunri.fnc分類_get()
         Else
            gobjBunri.mudtBUNRI(0).mintGRUP = 0
         End If
      End With

      dROW = gdtbMain.NewRow
      dROW("TENPO") = gItemData.intTENPO               '店舗

      Select Case gintRbnFlag1         '集計単位
         Case 1
            dROW("BUMON") = gItemData.intBumon               '部門コード
            dROW("SYOHN") = gItemData.lngSyohn               '商品
            dROW("BUNRI") = gobjBumon.mudtBUMON(0).mintGRUP               '分類
         Case 2
            dROW("BUMON") = gItemData.intBumon               '部門コード
            dROW("SYOHN") = gItemData.lngSyohn               '商品
         Case 3
            dROW("MAKER") = gItemData.intMaker               'メーカー
            dROW("SYOHN") = gItemData.lngSyohn               '商品
         Case 4
            dROW("CLASS") = gItemData.intClass               'クラス
            dROW("SYOHN") = gItemData.lngSyohn               '商品
      End Select

      dROW("URKIN") = gItemData.decUrkin               '売単価
      dROW("KOSU") = 0               '集計数量
      dROW("DKEI") = 0               '仕入額
      dROW("URKEI") = 0               '売上金額
      dROW("ARA_KIN") = 0               '粗利額

      Call subMain_Update(dROW)      'データの更新(集計)

      gdtbMain.Rows.Add(dROW)         '５：集計データを書き込む。

   End Sub

   ''' <summary>
   ''' Adds the current gItemData amounts to the given row. It serves both found rows and new zeroed
   ''' rows, so each output row is counted exactly once per pass.
   ''' </summary>
   Private Sub subMain_Update(ByVal rowFind As DataRow)

      rowFind("KOSU") = CDec(rowFind("KOSU")) + gItemData.decKosu               '売上数量
      rowFind("DKEI") = CDec(rowFind("DKEI")) + gItemData.decDkei               '仕入金額
      rowFind("URKEI") = CDec(rowFind("URKEI")) + gItemData.decUrkei               '売上金額
      rowFind("ARA_KIN") = CDec(rowFind("ARA_KIN")) + gItemData.decSori               '粗利額

   End Sub

   ''' <summary>
   ''' Handles every function key of the range form, with e as one of the C_F codes. Each press
   ''' reads the grouping and period radios into gintRbnFlag1/2 and rebuilds gdtbMain before acting.
   ''' Display, immediate print, PDF and CSV each validate first and run subプリント実行処理, then continue
   ''' only if rows were kept.
   ''' </summary>
   Private Sub gFrmプリント範囲_Out(ByVal e As Integer)

      ' Created once per event and disposed after at most one ShowDialog; gintPrintType is set
      ' just before each show.
      Dim Frm帳票ヘッダー As New mFrmRptPrint          'ヘッダー印刷定義フォーム

      Dim intRet As Integer
      Dim form設定 As FrmMT2145_設定

      With gFrmプリント範囲
         .CntFP.mcntFPintPbar(1) = 0
         .CntFP.cntsubFP_Disp(6)      'ProgressBar表示

         .CntFP.mcntFPstrMsg = ""            'Msg初期化
         .CntFP.cntsubFP_Disp(5)      'Msg表示

         '選択条件は残すこと

         gintRbnFlag1 = 0
         gintRbnFlag2 = 0
         ' Only the first checked button counts; with none checked the flag stays 0 and no Select
         ' case in the later routines applies.
         If gFrmプリント範囲.rbn1_1.Checked = True Then
            gintRbnFlag1 = 1
         ElseIf gFrmプリント範囲.rbn1_2.Checked = True Then
            gintRbnFlag1 = 2
         ElseIf gFrmプリント範囲.rbn1_3.Checked = True Then
            gintRbnFlag1 = 3
         ElseIf gFrmプリント範囲.rbn1_4.Checked = True Then
            gintRbnFlag1 = 4
         End If

         If gFrmプリント範囲.rbn2_1.Checked = True Then
            gintRbnFlag2 = 1
         ElseIf gFrmプリント範囲.rbn2_2.Checked = True Then
            gintRbnFlag2 = 2
         ElseIf gFrmプリント範囲.rbn2_3.Checked = True Then
            gintRbnFlag2 = 3
         ElseIf gFrmプリント範囲.rbn2_4.Checked = True Then
            gintRbnFlag2 = 4
         ElseIf gFrmプリント範囲.rbn2_5.Checked = True Then
            gintRbnFlag2 = 5
         ElseIf gFrmプリント範囲.rbn2_6.Checked = True Then
            gintRbnFlag2 = 6
         End If

         Call subMainDataTable_Set()

         Select Case e
            Case C_F設定      '設定
               form設定 = New FrmMT2145_設定
               form設定.ShowDialog()
               form設定.Dispose()
               form設定 = Nothing
               .CntFP.cntsubFP_Disp(1)      'FUNCボタン表示

            Case C_F終了      '終了
               ' Copies the operator from the range form so FormClosed saves it; closing this form
               ' ends the application.
               glngIni担当者 = .glngIni担当者
               .Close()
               Me.Close()

            Case C_F印刷      '印刷

               If fnc実行条件チェック() = True Then

                  Call subプリント実行処理()               'プリント処理

                  ' mdecRec_Cnt is the count of kept rows; at zero, subプリント実行処理 has already shown
                  ' message 15, and nothing more happens here.
                  If mdecRec_Cnt > 0 Then         'if
                     gintPrintType = 1            '帳票ヘッダー印刷定義    1:印字 2:即印字 3:PDF 4:CSV
                     Frm帳票ヘッダー.ShowDialog()      '帳票ヘッダー印刷定義フォーム表示
                     Frm帳票ヘッダー.Dispose()
                     Frm帳票ヘッダー = Nothing      '帳票ヘッダー印刷定義フォームクリア

                  End If
               End If

            Case C_F即印刷      '即印字
               If fnc実行条件チェック() = True Then

                  Call subプリント実行処理()         'プリント処理

                  If mdecRec_Cnt > 0 Then
                     With gobjCommDB
                        If .FncGET_MSG(24, 24) Then
                           gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                        End If
                     End With
                     gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                     ' Refresh repaints the message bar at once, before the modal form takes over.
                     gFrmプリント範囲.CntFP.Refresh()


                     gintPrintType = 2            '帳票ヘッダー印刷定義    1:印字 2:即印字 3:PDF 4:CSV
                     Frm帳票ヘッダー.ShowDialog()            '帳票ヘッダー印刷定義フォーム表示
                     Frm帳票ヘッダー.Dispose()
                     Frm帳票ヘッダー = Nothing            '帳票ヘッダー印刷定義フォームクリア

                     With gobjCommDB
                        If .FncGET_MSG(25, 25) Then
                           gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                        End If
                     End With
                     gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                     gFrmプリント範囲.CntFP.Refresh()
                  End If
               End If

            Case C_FＰＤＦ   'ＰＤＦ

               If fnc実行条件チェック() = True Then

                  Call subプリント実行処理()         'プリント処理

                  If mdecRec_Cnt > 0 Then         'if
                     With gobjCommDB
                        If .FncGET_MSG(28, 28) Then
                           gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                        End If
                     End With
                     gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

                     ' The header form is shown only when the save dialog returned 0; on cancel or
                     ' exit the message set by subPDFFile_Out stays.
                     intRet = subPDFFile_Out()
                     If intRet = 0 Then            'OK
                        gintPrintType = 3         '帳票ヘッダー印刷定義    1:印字 2:即印字 3:PDF 4:CSV
                        Frm帳票ヘッダー.ShowDialog()      '帳票ヘッダー印刷定義フォーム表示
                        Frm帳票ヘッダー.Dispose()
                        Frm帳票ヘッダー = Nothing      '帳票ヘッダー印刷定義フォームクリア
                     End If
                  Else
                     .CntFP.mcntFPstrMsg = ""            'Msg初期化
                     .CntFP.cntsubFP_Disp(5)      'Msg表示
                  End If
               End If

            Case C_FＣＳＶ      'ＣＳＶ
               If fnc実行条件チェック() = True Then

                  Call subプリント実行処理()         'プリント処理

                  If mdecRec_Cnt > 0 Then         'if

                     Call subＣＳＶ書出処理()

                  Else
                     .CntFP.mcntFPstrMsg = ""            'Msg初期化
                     .CntFP.cntsubFP_Disp(5)      'Msg表示
                  End If
               End If
         End Select
      End With
      e = 0

   End Sub


   ''' <summary>
   ''' Returns False with message 17 when the range form reports an input error or when neither
   ''' store box is checked. With neither box checked, subRowData_Syori would add no rows.
   ''' </summary>
   Private Function fnc実行条件チェック() As Boolean
      ' 作 成 日 : 2008/05/03
      ' 処理| 機能:実行条件のチェック
      ' 返り値:True = OK   False = Error
      '
      Dim blnRtn As Boolean

      blnRtn = True

      With gFrmプリント範囲
         If .mblnERR_On = True Then
            With gobjCommDB
               If .FncGET_MSG(17, 17) Then
                  gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
               End If
            End With
            .CntFP.cntsubFP_Disp(5)      'Msg表示

            blnRtn = False
            Return blnRtn      'return 0:failure - not qualified
         End If


         If .chk1_1.Checked = False And .chk1_2.Checked = False Then
            With gobjCommDB
               If .FncGET_MSG(17, 17) Then
                  gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
               End If
            End With
            .CntFP.cntsubFP_Disp(5)      'Msg表示

            blnRtn = False
            Return blnRtn      'return 0:failure - not qualified
         End If
      End With

      Return blnRtn

   End Function

   ''' <summary>
   ''' Same sequence as the quarter run, using the year range from gobj日付管理.
   ''' </summary>
   Public Sub sub年次ﾃﾞｰﾀ取得()         '年次データ取得

      With gFrmプリント範囲
         Call sub集計明細_共通項目作成()      '共通項目定義

         .CntFP.mcntFPintPbar(1) = 2
         .CntFP.cntsubFP_Disp(6)

         With gFrm集計明細
            .gPara基本(1).lngFrom = gobj日付管理.mintStart年日付
            .gPara基本(1).lngTo = gobj日付管理.mintEnd年日付

            .ShowDialog()

            mdecRec_Cnt = mdecRec_Cnt + .gudtOutTable_1.Rows.Count

         End With

         Call subdtbData_To_dtbMain_Syori()      'Data処理（KEY別合計

         .CntFP.mcntFPintPbar(1) = 3
         .CntFP.cntsubFP_Disp(6)

      End With

   End Sub

   ''' <summary>
   ''' Both ends take the From date text with slashes removed, so a day run covers one day. The
   ''' string is converted on assignment to the numeric parameter.
   ''' </summary>
   Public Sub sub日次ﾃﾞｰﾀ取得()         '日次データ取得

      With gFrmプリント範囲
         Call sub集計明細_共通項目作成()      '共通項目定義

         .CntFP.mcntFPintPbar(1) = 2
         .CntFP.cntsubFP_Disp(6)

         With gFrm集計明細
            .gPara基本(1).lngFrom = Replace(gFrmプリント範囲.txt日付From.Text, "/", "")
            .gPara基本(1).lngTo = Replace(gFrmプリント範囲.txt日付From.Text, "/", "")
            .ShowDialog()

            mdecRec_Cnt = mdecRec_Cnt + .gudtOutTable_1.Rows.Count
         End With

         Call subdtbData_To_dtbMain_Syori()      'Data処理（KEY別合計

         .CntFP.mcntFPintPbar(1) = 3
         .CntFP.cntsubFP_Disp(6)

      End With

   End Sub

   ''' <summary>
   ''' Resets gFrm集計明細's parameters and fills in what every period run shares. It groups by store
   ''' (slot 3, level 0), the unit's slot (level 1), slot 10 (level 2) and slot 21 (level 3). It
   ''' fetches unit price plus the date, quantity, tax and profit details. Enabled items narrower
   ''' than their full span add a Where range. The date Where flag is always on, and the caller sets
   ''' the dates afterwards. By default 店舗, 分類, 部門, メーカー, 商品, クラス and レポート are enabled.
   ''' </summary>
   Private Sub sub集計明細_共通項目作成()

      With gFrm集計明細
         Call .subPara_new()
         .gintDataTableNo = 1         'データテーブルの数
         .gintBaraType = C_基本         '0:基本 1:バラ
         .gblnFrmDisp = True         '最小表示iff(,,) FalseでFormは非表示

         .gintTanaDate = 0      '実在棚（固定）

         .WindowState = FormWindowState.Minimized

         '----------------------------
         '基本条件
         '----------------------------
         .gPara基本(3).intGroup = 0            '店舗

         ' Units 1 and 2 both group on slot C_部門 (6), unit 3 on C_メーカー (8) and unit 4 on slot 9;
         ' subRowData_Syori reads GBUMON, GMAKER or GCLASS to match.
         Select Case gintRbnFlag1            ''集計単位
            Case 1
               .gPara基本(C_部門).intGroup = 1         '集計単位     １
               .gPara基本(10).intGroup = 2
            Case 2
               .gPara基本(C_部門).intGroup = 1
               .gPara基本(10).intGroup = 2

            Case 3
               .gPara基本(C_メーカー).intGroup = 1         '集計単位     ３
               .gPara基本(10).intGroup = 2

            Case 4
               .gPara基本(9).intGroup = 1         '集計単位     ４
               .gPara基本(10).intGroup = 2

         End Select

         .gPara基本(21).intGroup = 3

         .gPara取得(51).blnGetFlag = True         '単価

         .gPara明細(1).blnGetFlag = True         '日付
         .gPara明細(2).blnGetFlag = True         '売上数量
         .gPara明細(4).blnGetFlag = True         '売上前消費税額
         .gPara明細(7).blnGetFlag = True         '粗利額

         ' An Oracle-style optimizer hint naming table urtzm and index urtzm_idx_1, passed along
         ' with the query parameters.
         .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_1) */ "

         'Where条件
         '----------------------------
         '店舗
         If gudt項目Data(C_店舗).mintFlag = 1 Then
            ' In all-store mode the typed range is used, unless it is the full 0 to 99999, in
            ' which case no store filter is sent. A single-store setup always filters to its own
            ' store, e.g. 3 to 3, whatever was typed.
            If gintIni処理店舗 = 99999 Then           '全店
               If CLng(gFrmプリント範囲.txt店舗From.Text) = 0 And CLng(gFrmプリント範囲.txt店舗To.Text) >= 99999 Then
                  .gPara基本(3).blnWhereFlag = False
               Else
                  .gPara基本(3).blnWhereFlag = True
                  .gPara基本(3).lngFrom = CLng(gFrmプリント範囲.txt店舗From.Text)
                  .gPara基本(3).lngTo = CLng(gFrmプリント範囲.txt店舗To.Text)
               End If
            Else
               .gPara基本(3).blnWhereFlag = True
               .gPara基本(3).lngFrom = gintIni処理店舗
               .gPara基本(3).lngTo = gintIni処理店舗
            End If
         End If

         .gPara基本(1).blnWhereFlag = True         '日付（固定項目)

         '大分類
         If gudt項目Data(C_大分).mintFlag = 1 Then
            ' The same full-range test applies to each filter below: From 0 with To at or above
            ' the item's maximum sends no condition. For 部門, 0–9999 is unfiltered, while 10–20 and
            ' 0–50 are sent as given.
            If CLng(gFrmプリント範囲.txt大分類From.Text) = 0 And CLng(gFrmプリント範囲.txt大分類To.Text) >= 9999 Then
            Else
               .gPara基本(C_大分).blnWhereFlag = True
               .gPara基本(C_大分).lngFrom = CLng(gFrmプリント範囲.txt大分類From.Text)
               .gPara基本(C_大分).lngTo = CLng(gFrmプリント範囲.txt大分類To.Text)
            End If
         End If

         '分類
         If gudt項目Data(C_分類).mintFlag = 1 Then
            If CLng(gFrmプリント範囲.txt分類From.Text) = 0 And CLng(gFrmプリント範囲.txt分類To.Text) >= 9999 Then
            Else
               .gPara基本(C_分類).blnWhereFlag = True
               .gPara基本(C_分類).lngFrom = CLng(gFrmプリント範囲.txt分類From.Text)
               .gPara基本(C_分類).lngTo = CLng(gFrmプリント範囲.txt分類To.Text)
            End If
         End If

         '部門
         If gudt項目Data(C_部門).mintFlag = 1 Then
            If CLng(gFrmプリント範囲.txt部門From.Text) = 0 And CLng(gFrmプリント範囲.txt部門To.Text) >= 9999 Then
            Else
               .gPara基本(C_部門).blnWhereFlag = True
               .gPara基本(C_部門).lngFrom = CLng(gFrmプリント範囲.txt部門From.Text)
               .gPara基本(C_部門).lngTo = CLng(gFrmプリント範囲.txt部門To.Text)
            End If
         End If

         '仕入先
         If gudt項目Data(C_仕入先).mintFlag = 1 Then
            If CLng(gFrmプリント範囲.txt仕入先From.Text) = 0 And CLng(gFrmプリント範囲.txt仕入先To.Text) >= 999999 Then
            Else
               .gPara基本(C_仕入先).blnWhereFlag = True
               .gPara基本(C_仕入先).lngFrom = CLng(gFrmプリント範囲.txt仕入先From.Text)
               .gPara基本(C_仕入先).lngTo = CLng(gFrmプリント範囲.txt仕入先To.Text)
            End If
         End If

         'メーカー
         If gudt項目Data(C_メーカー).mintFlag = 1 Then
            If CLng(gFrmプリント範囲.txtメーカーFrom.Text) = 0 And CLng(gFrmプリント範囲.txtメーカーTo.Text) >= 999999999 Then
            Else
               .gPara基本(C_メーカー).blnWhereFlag = True
               .gPara基本(C_メーカー).lngFrom = CLng(gFrmプリント範囲.txtメーカーFrom.Text)
               .gPara基本(C_メーカー).lngTo = CLng(gFrmプリント範囲.txtメーカーTo.Text)
            End If
         End If

         'クラス
         If gudt項目Data(C_クラス).mintFlag = 1 Then
            If CLng(gFrmプリント範囲.txtクラスFrom.Text) = 0 And CLng(gFrmプリント範囲.txtクラスTo.Text) >= 9999 Then
            Else
               ' The gPara基本 slots do not follow the C_ constants. クラス goes to 9, 商品 to 10,
               ' 得意先 to 12, レポート to 15 and レジ to 20.
               .gPara基本(9).blnWhereFlag = True
               .gPara基本(9).lngFrom = CLng(gFrmプリント範囲.txtクラスFrom.Text)
               .gPara基本(9).lngTo = CLng(gFrmプリント範囲.txtクラスTo.Text)
            End If
         End If

         '商品
         If gudt項目Data(C_商品).mintFlag = 1 Then
            ' 商品 and 得意先 codes reach 13 digits, which is why CLng and Long limits are used for
            ' them.
            If CLng(gFrmプリント範囲.txt商品From.Text) = 0 And CLng(gFrmプリント範囲.txt商品To.Text) >= 9999999999999 Then
            Else
               .gPara基本(10).blnWhereFlag = True
               .gPara基本(10).lngFrom = CLng(gFrmプリント範囲.txt商品From.Text)
               .gPara基本(10).lngTo = CLng(gFrmプリント範囲.txt商品To.Text)
            End If
         End If

         '担当者
         If gudt項目Data(C_担当者).mintFlag = 1 Then
            If CLng(gFrmプリント範囲.txt担当者From.Text) = 0 And CLng(gFrmプリント範囲.txt担当者To.Text) >= 99999 Then
            Else
               .gPara基本(C_担当者).blnWhereFlag = True
               .gPara基本(C_担当者).lngFrom = CLng(gFrmプリント範囲.txt担当者From.Text)
               .gPara基本(C_担当者).lngTo = CLng(gFrmプリント範囲.txt担当者To.Text)
            End If
         End If

         '得意先
         If gudt項目Data(C_得意先).mintFlag = 1 Then
            If CLng(gFrmプリント範囲.txt得意先From.Text) = 0 And CLng(gFrmプリント範囲.txt得意先To.Text) >= 9999999999999 Then
            Else
               .gPara基本(12).blnWhereFlag = True
               .gPara基本(12).lngFrom = CLng(gFrmプリント範囲.txt得意先From.Text)
               .gPara基本(12).lngTo = CLng(gFrmプリント範囲.txt得意先To.Text)
            End If
         End If

         '委託
         If gudt項目Data(C_委託).mintFlag = 1 Then
            If CLng(gFrmプリント範囲.txt委託From.Text) = 0 And CLng(gFrmプリント範囲.txt委託To.Text) >= 9 Then
            Else
               ' 委託 uses slot 19.
               .gPara基本(19).blnWhereFlag = True
               .gPara基本(19).lngFrom = CLng(gFrmプリント範囲.txt委託From.Text)
               .gPara基本(19).lngTo = CLng(gFrmプリント範囲.txt委託To.Text)
            End If
         End If

         ' レポート
         If gudt項目Data(C_レポート).mintFlag = 1 Then
            If CLng(gFrmプリント範囲.txtレポートFrom.Text) = 0 And CLng(gFrmプリント範囲.txtレポートTo.Text) >= 9999 Then
            Else
               .gPara基本(15).blnWhereFlag = True
               .gPara基本(15).lngFrom = CLng(gFrmプリント範囲.txtレポートFrom.Text)
               .gPara基本(15).lngTo = CLng(gFrmプリント範囲.txtレポートTo.Text)
            End If
         End If

         'レジ
         If gudt項目Data(C_レジ).mintFlag = 1 Then
            If CLng(gFrmプリント範囲.txtレジFrom.Text) = 0 And CLng(gFrmプリント範囲.txtレジTo.Text) >= 9999 Then
            Else
               .gPara基本(20).blnWhereFlag = True
               .gPara基本(20).lngFrom = CLng(gFrmプリント範囲.txtレジFrom.Text)
               .gPara基本(20).lngTo = CLng(gFrmプリント範囲.txtレジTo.Text)
            End If
         End If
      End With
   End Sub


   ''' <summary>
   ''' Same sequence as the quarter run, with the month range from gobj日付管理.
   ''' </summary>
   Public Sub sub月次ﾃﾞｰﾀ取得()         '月次データ取得

      With gFrmプリント範囲
         Call sub集計明細_共通項目作成()      '共通項目定義

         .CntFP.mcntFPintPbar(1) = 2
         .CntFP.cntsubFP_Disp(6)

         With gFrm集計明細
            .gPara基本(1).lngFrom = gobj日付管理.mintStart月日付
            .gPara基本(1).lngTo = gobj日付管理.mintEnd月日付
            .ShowDialog()

            mdecRec_Cnt = mdecRec_Cnt + .gudtOutTable_1.Rows.Count

         End With

         Call subdtbData_To_dtbMain_Syori()      'Data処理（KEY別合計

         .CntFP.mcntFPintPbar(1) = 3
         .CntFP.cntsubFP_Disp(6)

      End With

   End Sub


   ''' <summary>
   ''' Range run: From and To come from the two date fields with slashes removed, so both must
   ''' convert to numbers.
   ''' </summary>
   Public Sub sub期間ﾃﾞｰﾀ取得()         '期間データ取得

      With gFrmプリント範囲
         Call sub集計明細_共通項目作成()      '共通項目定義

         .CntFP.mcntFPintPbar(1) = 2
         .CntFP.cntsubFP_Disp(6)

         With gFrm集計明細
            .gPara基本(1).lngFrom = Replace(gFrmプリント範囲.txt日付From.Text, "/", "")
            .gPara基本(1).lngTo = Replace(gFrmプリント範囲.txt日付To.Text, "/", "")
            .ShowDialog()

            mdecRec_Cnt = mdecRec_Cnt + .gudtOutTable_1.Rows.Count

         End With

         Call subdtbData_To_dtbMain_Syori()      'Data処理（KEY別合計

         .CntFP.mcntFPintPbar(1) = 3
         .CntFP.cntsubFP_Disp(6)

      End With

   End Sub

   ''' <summary>
   ''' Same sequence as the quarter run, with the week range; subプリント実行処理 gave gobj日付管理 the week
   ''' start day beforehand.
   ''' </summary>
   Public Sub sub週ﾃﾞｰﾀ取得()         '週次データ取得

      With gFrmプリント範囲
         Call sub集計明細_共通項目作成()      '共通項目定義

         .CntFP.mcntFPintPbar(1) = 2
         .CntFP.cntsubFP_Disp(6)

         With gFrm集計明細
            .gPara基本(1).lngFrom = gobj日付管理.mintStart週日付
            .gPara基本(1).lngTo = gobj日付管理.mintEnd週日付

            .ShowDialog()

            mdecRec_Cnt = mdecRec_Cnt + .gudtOutTable_1.Rows.Count

         End With

         Call subdtbData_To_dtbMain_Syori()      'Data処理（KEY別合計

         .CntFP.mcntFPintPbar(1) = 3
         .CntFP.cntsubFP_Disp(6)

      End With

   End Sub

   ''' <summary>
   ''' Uses the same save dialog as the CSV path, with a PDF title, the folder gstrIniPDF_PATH and a
   ''' .PDF name. Returns the dialog status (0 OK, 1 cancel, 2 exit, other) after putting message
   ''' 29, 21, 23 or 20 on the bar. No file is written here; on status 0 the caller shows
   ''' mFrmRptPrint with gintPrintType 3.
   ''' </summary>
   Private Function subPDFFile_Out() As Integer         'PDFファイル作成

      Dim strPath As String            'PDFファイル名
      Dim intRet As Integer            '処理状況

      'ファイル作成ダイアログパラメータ設定
      gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"
      gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH
      gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"
      gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
      gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"

      'ダイアログ作成
      gobjCommDB.pfcCSV_Write_Main()
      strPath = gobjCommDB.mstrCSV_Write_File_Name      'ファイル名
      intRet = gobjCommDB.mintCSV_Write_Status      '処理状況 = 0:(OK)

      With gobjCommDB
         '処理状況によりメッセージ変更
         If intRet = 0 Then               'OK

            '-----------------------------------------------
            'ＰＤＦファイル作成処理
            '
            '-----------------------------------------------
            If .FncGET_MSG(29, 29) Then
               gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If

         ElseIf intRet = 1 Then           'Cancel
            If .FncGET_MSG(21, 21) Then
               gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If

         ElseIf intRet = 2 Then           'Exit
            If .FncGET_MSG(23, 23) Then
               gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If

         Else
            If .FncGET_MSG(20, 20) Then
               gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
         End If
      End With

      gFrmプリント範囲.CntFP.cntsubFP_Disp(5)      'Msg表示

      Return intRet

   End Function

   ''' <summary>
   ''' Builds the report data for the current selection. It reads the two store boxes, clears
   ''' gdtbMain and primes gobj日付管理 with the week start, 期首, 締日 and the From date. Then it runs the
   ''' period routine for gintRbnFlag2, drops rows with product 0, and replaces gdtbMain with a
   ''' sorted copy. The sort is by store, then by the unit's group column, then product, with higher
   ''' prices first, so store 99999 comes after the real stores.
   ''' </summary>
   Private Sub subプリント実行処理()
      ' 作 成 日 : 20081106
      ' 処理｜機能: 印刷処理を実行する
      '
      Dim STRsort As String = ""         'KEYの並び順

      Select Case gintRbnFlag1         '集計単位
         Case 1
            STRsort = "TENPO , BUNRI , SYOHN , URKIN DESC"
         Case 2
            STRsort = "TENPO , BUMON , SYOHN , URKIN DESC"
         Case 3
            STRsort = "TENPO , MAKER , SYOHN , URKIN DESC"
         Case 4
            STRsort = "TENPO , CLASS , SYOHN , URKIN DESC"
      End Select

      With gFrmプリント範囲

         .CntFP.mcntFPintPbar(0) = 4         '一行目プログレス
         .CntFP.mcntFPintPbar(1) = 1         'データテーブル1ルーピング
         .CntFP.cntsubFP_Disp(6)            'ProgressBar表示

         With gobjCommDB
            If .FncGET_MSG(37, 37) Then
               gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
         End With
         .CntFP.cntsubFP_Disp(5)      'Msg表示

         ' Read once here and used by subRowData_Syori for every row.
         gblnItemTenpo = .chk1_1.Checked            '個別店舗集計するとき
         gblnAllTenpo = .chk1_2.Checked            '全店集計するとき

         '集計テーブルの作成
         gdtbMain.Clear()         '[gdtbMain]クリア

         gobj日付管理.mint週開始 = gintIni週開始曜日
         gobj日付管理.mint期首 = gint期首
         gobj日付管理.mint締日 = gint締日

         ' Start and end are both the From date; the week, month, quarter and year bounds used by
         ' the period routines are read from gobj日付管理 after these two calls.
         gobj日付管理.mintStartDate = Replace(.txt日付From.Text, "/", "")
         gobj日付管理.mintEndDate = Replace(.txt日付From.Text, "/", "")
         gobj日付管理.Fnc日付範囲取得()
         gobj日付管理.Fnc年月範囲取得()

         ' Assigning Nothing gives a Decimal the value 0.
         mdecRec_Cnt = Nothing               '件数

         Select Case gintRbnFlag2         '期間区分
            Case 1
               Call sub日次ﾃﾞｰﾀ取得()      '日次データの取得
            Case 2
               Call sub週ﾃﾞｰﾀ取得()      '週次データの取得
            Case 3
               Call sub月次ﾃﾞｰﾀ取得()      '月次データの取得
            Case 4
               Call sub4半期ﾃﾞｰﾀ取得()      '4半期データの取得
            Case 5
               Call sub年次ﾃﾞｰﾀ取得()      '年次データの取得
            Case 6
               Call sub期間ﾃﾞｰﾀ取得()      '期間データの取得
         End Select

         .CntFP.mcntFPintPbar(1) = 4         'データテーブルカウント
         .CntFP.cntsubFP_Disp(6)            'ProgressBar表示

         ' Runs before sorting so only kept rows are sorted; it also sets mdecRec_Cnt to their
         ' count.
         Call sub印刷対象ﾃﾞｰﾀ抽出()         '印刷対象データを抽出（ゼロ以外のみ)

         ' The view's Sort orders the rows, and ImportRow copies each one into a Clone that has
         ' the same columns and key but no rows; gdtbMain then refers to that copy.
         Dim dtvmain As DataView = gdtbMain.DefaultView
         Dim dtbSort As DataTable = gdtbMain.Clone
         dtvmain.Sort = STRsort

         Dim dtrvFOR As DataRowView  'DataView 取得用
         'gdtbMainをキー順にソートする
         For Each dtrvFOR In dtvmain
            dtbSort.ImportRow(dtrvFOR.Row)
         Next

         gdtbMain.Clear()         '[gdtbMain]クリア
         gdtbMain = dtbSort

         .CntFP.mcntFPstrMsg = ""            'Msg初期化
         .CntFP.cntsubFP_Disp(5)            'Msg表示

         ' With zero kept rows, message 15 is shown, focus returns to the first enabled input, and
         ' the progress bar resets; the callers test mdecRec_Cnt themselves and stop.
         If mdecRec_Cnt = 0 Then
            With gobjCommDB
               If .FncGET_MSG(15, 15) Then
                  MsgBox(.mstrMsg_1)
               End If
            End With
            If .txt店舗From.Enabled = True Then
               .txt店舗From.Focus()
            Else
               .txt日付From.Focus()
            End If

            .CntFP.mcntFPintPbar(1) = 0         'データテーブルカウント
            .CntFP.cntsubFP_Disp(6)            'ProgressBar表示

         End If

      End With

   End Sub

   ''' <summary>
   ''' Keeps only rows whose SYOHN is greater than 0, copying them into an empty clone that replaces
   ''' gdtbMain. mdecRec_Cnt becomes the number kept, so 5 rows with one product 0 leave 4.
   ''' </summary>
   Private Sub sub印刷対象ﾃﾞｰﾀ抽出()

      Dim dtbSort As DataTable = gdtbMain.Clone

      For intCnt = 0 To gdtbMain.Rows.Count - 1    'データテーブルカウント
         If gdtbMain.Rows.Count - 1 < intCnt Then Exit For

         Dim dbrTENPO As DataRow = gdtbMain.Rows(intCnt)

         If CLng(dbrTENPO("SYOHN")) > 0 Then
            dtbSort.ImportRow(dbrTENPO)
         End If

      Next

      gdtbMain.Clear()         '[gdtbMain]クリア
      gdtbMain = dtbSort
      mdecRec_Cnt = gdtbMain.Rows.Count

   End Sub

End Class
