''' <summary>
''' Turns the rows of gdtbMain into a grouped report, one detail line per row, with footer subtotals
''' per TENPO value and per breakdown key, plus a percentage computed in each footer. DataInitialize
''' runs first: it fills the heading from the print-range form and the radio data, sets visibility
''' from global flags, registers the unbound fields and resets the counters. FetchData then walks
''' gdtbMain with the mintI cursor, fills the fields of one row and formats its amounts through
''' subﾃﾞｰﾀ設定. Detail_Format adds a three-level bookmark and alternates row shading, and each group
''' footer's Format works out its own percentage and restarts the shading count. gdtbMain must be
''' filled before the instance is created, and the other globals it reads must be set before the
''' report runs.
''' </summary>
Public Class RptMT2145_Out
    Inherits DataDynamics.ActiveReports.ActiveReport


    ''' <summary>
    ''' Row cursor into gdtbMain. FetchData reads Rows(mintI), then advances it, and reports end of
    ''' data once it passes mintDitailMax - 1. Nothing in this class resets it, so it counts across
    ''' the life of the instance.
    ''' </summary>
    Private mintI As Integer = 0
    ''' <summary>
    ''' Parity counter for detail shading: an even value gives WhiteSmoke and an odd value gives
    ''' White. DataInitialize and both group footers set it to 0, so this initial 1 is replaced
    ''' before any detail formats.
    ''' </summary>
    Dim mintShadeCnt As Integer = 1

    Dim mintGyo As Integer                  '行
    Dim mintDataMax As Integer              'ヘッダー項目Ｍａｘ値
    ''' <summary>
    ''' Read from gdtbMain.Rows.Count when the instance is created, because field initializers run
    ''' before the constructor body. The table must therefore be filled before New, and rows added
    ''' afterwards are not fetched. The same count also goes to progress slot 0 in DataInitialize.
    ''' </summary>
    Dim mintDitailMax As Integer = gdtbMain.Rows.Count     '取得レコード数用
    Dim mintMaxPage As Integer              '最大ページ数
    Dim mintPage As Integer                 'ヘッダーフッターのページ数
    Dim mbln1LinePrint As Boolean           '1行目処理用フラグ
    ''' <summary>
    ''' The row FetchData fetched last. subﾃﾞｰﾀ設定 reads its columns, so that method only works after
    ''' FetchData has assigned it.
    ''' </summary>
    Dim mRow_Main As DataRow                                    'メイン用

    ''' <summary>
    ''' Each section field is WithEvents, so the Handles clauses below follow whatever object the
    ''' field holds. The fields are cleared here, and InitializeReport then assigns every section
    ''' and control from the loaded layout. Only after that are handlers such as Detail.Format
    ''' attached to the sections that actually print.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        Me.ReportHeader = Nothing
        Me.PageHeader = Nothing
        Me.GrpHead = Nothing

        Me.GrpHTENPO = Nothing

        Me.GrpHBUMON = Nothing
        Me.GroupHeader1 = Nothing
        Me.Detail = Nothing


        Me.GroupFooter2 = Nothing

        Me.GrpFBUMON = Nothing
        Me.GrpFTENPO = Nothing

        Me.GroupFooter1 = Nothing

        Me.PageFooter = Nothing

        Me.ReportFooter = Nothing


        'レイアウトのロード（コンストラクタから呼び出し）
        InitializeReport()

    End Sub

#Region " Windows フォーム デザイナで生成されたコード "

    '注意: 以下のプロシージャは ActiveReports デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    Private WithEvents ReportHeader As DataDynamics.ActiveReports.ReportHeader
    Public WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader
    Private WithEvents GrpHead As DataDynamics.ActiveReports.GroupHeader
    Private WithEvents GrpHTENPO As DataDynamics.ActiveReports.GroupHeader
    Private WithEvents GrpHBUMON As DataDynamics.ActiveReports.GroupHeader
    Private WithEvents GroupHeader1 As DataDynamics.ActiveReports.GroupHeader
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail
    Private WithEvents GroupFooter2 As DataDynamics.ActiveReports.GroupFooter
    Private WithEvents GrpFBUMON As DataDynamics.ActiveReports.GroupFooter
    Private WithEvents GrpFTENPO As DataDynamics.ActiveReports.GroupFooter
    Private WithEvents GroupFooter1 As DataDynamics.ActiveReports.GroupFooter
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter
    Private WithEvents ReportFooter As DataDynamics.ActiveReports.ReportFooter
    ''' <summary>
    ''' The lblH labels are bound by their position in GrpHead.Controls, not by this declaration
    ''' order. subヘッダー項目設定処理 fills all thirty of them, and DataInitialize hides lblH5 when
    ''' gintini下代表示 is 0.
    ''' </summary>
    Private lblH5 As DataDynamics.ActiveReports.Label
    Private lblH26 As DataDynamics.ActiveReports.Label
    Private lblH25 As DataDynamics.ActiveReports.Label
    Private lblH24 As DataDynamics.ActiveReports.Label
    Private lblH23 As DataDynamics.ActiveReports.Label
    Private lblH22 As DataDynamics.ActiveReports.Label
    Private lblH21 As DataDynamics.ActiveReports.Label
    Private lblH1 As DataDynamics.ActiveReports.Label
    Private lblH2 As DataDynamics.ActiveReports.Label
    Private lblH3 As DataDynamics.ActiveReports.Label
    Private lblH14 As DataDynamics.ActiveReports.Label
    Private lblH13 As DataDynamics.ActiveReports.Label
    Private lblH12 As DataDynamics.ActiveReports.Label
    Private lblH11 As DataDynamics.ActiveReports.Label
    Private lblH10 As DataDynamics.ActiveReports.Label
    Private lblH9 As DataDynamics.ActiveReports.Label
    Private lblH8 As DataDynamics.ActiveReports.Label
    Private lblH7 As DataDynamics.ActiveReports.Label
    Private lblH6 As DataDynamics.ActiveReports.Label
    Private lblH4 As DataDynamics.ActiveReports.Label
    Private lblH15 As DataDynamics.ActiveReports.Label
    Private lblH16 As DataDynamics.ActiveReports.Label
    Private lblH17 As DataDynamics.ActiveReports.Label
    Private lblH18 As DataDynamics.ActiveReports.Label
    Private lblH20 As DataDynamics.ActiveReports.Label
    Private lblH19 As DataDynamics.ActiveReports.Label
    Private txtHead As DataDynamics.ActiveReports.TextBox
    Private lblDATE As DataDynamics.ActiveReports.Label
    Private Label1 As DataDynamics.ActiveReports.Label
    Private Label3 As DataDynamics.ActiveReports.Label
    Private Label4 As DataDynamics.ActiveReports.Label
    Private txtPGMID As DataDynamics.ActiveReports.TextBox
    Private txtVer As DataDynamics.ActiveReports.TextBox
    Private txtSEQ As DataDynamics.ActiveReports.TextBox
    ''' <summary>
    ''' When gintIniTotalPage is 1, DataInitialize hides txtPage and Label5, moves Label6 and sets
    ''' txtTotalPage's SummaryRunning to All.
    ''' </summary>
    Private txtPage As DataDynamics.ActiveReports.TextBox
    Private txtTotalPage As DataDynamics.ActiveReports.TextBox
    Private Label5 As DataDynamics.ActiveReports.Label
    Private Label6 As DataDynamics.ActiveReports.Label
    Private Line1 As DataDynamics.ActiveReports.Line
    Private Label19 As DataDynamics.ActiveReports.Label
    Private lblH_TENPO_CD As DataDynamics.ActiveReports.Label
    Private lblH_TENPO_NM As DataDynamics.ActiveReports.Label
    Private lblH27 As DataDynamics.ActiveReports.Label
    Private lblH28 As DataDynamics.ActiveReports.Label
    Private lblH29 As DataDynamics.ActiveReports.Label
    Private lblH30 As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' Ten label sets, each made of a name label plus From, Kara and To labels. The second loop of
    ''' sub検索条件設定処理 fills and shows one set for each flagged condition, chosen by the condition's
    ''' mintIndex.
    ''' </summary>
    Private lbl1 As DataDynamics.ActiveReports.Label
    Private lbl2 As DataDynamics.ActiveReports.Label
    Private lbl3 As DataDynamics.ActiveReports.Label
    Private lbl4 As DataDynamics.ActiveReports.Label
    Private lbl5 As DataDynamics.ActiveReports.Label
    Private lbl6 As DataDynamics.ActiveReports.Label
    Private lbl1Kara As DataDynamics.ActiveReports.Label
    Private lbl2Kara As DataDynamics.ActiveReports.Label
    Private lbl4Kara As DataDynamics.ActiveReports.Label
    Private lbl3Kara As DataDynamics.ActiveReports.Label
    Private lbl1From As DataDynamics.ActiveReports.Label
    Private lbl1To As DataDynamics.ActiveReports.Label
    Private lbl2From As DataDynamics.ActiveReports.Label
    Private lbl2To As DataDynamics.ActiveReports.Label
    Private lbl3From As DataDynamics.ActiveReports.Label
    Private lbl4From As DataDynamics.ActiveReports.Label
    Private lbl3To As DataDynamics.ActiveReports.Label
    Private lbl4To As DataDynamics.ActiveReports.Label
    Private lbl5Kara As DataDynamics.ActiveReports.Label
    Private lbl6Kara As DataDynamics.ActiveReports.Label
    Private lbl5From As DataDynamics.ActiveReports.Label
    Private lbl6From As DataDynamics.ActiveReports.Label
    Private lbl5To As DataDynamics.ActiveReports.Label
    Private lbl6To As DataDynamics.ActiveReports.Label
    Private lbl7 As DataDynamics.ActiveReports.Label
    Private lbl8 As DataDynamics.ActiveReports.Label
    Private lbl7Kara As DataDynamics.ActiveReports.Label
    Private lbl8Kara As DataDynamics.ActiveReports.Label
    Private lbl7From As DataDynamics.ActiveReports.Label
    Private lbl8From As DataDynamics.ActiveReports.Label
    Private lbl7To As DataDynamics.ActiveReports.Label
    Private lbl8To As DataDynamics.ActiveReports.Label
    Private lbl9 As DataDynamics.ActiveReports.Label
    Private lbl10 As DataDynamics.ActiveReports.Label
    Private lbl9Kara As DataDynamics.ActiveReports.Label
    Private lbl9From As DataDynamics.ActiveReports.Label
    Private lbl10From As DataDynamics.ActiveReports.Label
    Private lbl9To As DataDynamics.ActiveReports.Label
    Private lbl10To As DataDynamics.ActiveReports.Label
    Private lbl10Kara As DataDynamics.ActiveReports.Label
    Private LineHead As DataDynamics.ActiveReports.Line
    ''' <summary>
    ''' lbl11 and lbl12 show the two radio selections chosen through gintRbnFlag1 and gintRbnFlag2,
    ''' filled in the last loop of sub検索条件設定処理.
    ''' </summary>
    Private lbl12 As DataDynamics.ActiveReports.Label
    Private lbl11 As DataDynamics.ActiveReports.Label
    Private Line11 As DataDynamics.ActiveReports.Line
    Private Line10 As DataDynamics.ActiveReports.Line
    ''' <summary>
    ''' Detail controls, bound by position 0 to 14 in Detail.Controls. DataInitialize makes
    ''' txtHINCOSI visible only in the gintSENMON = 1 mode, which is also the only mode in which
    ''' FetchData puts a lookup result into the HINCOSI field.
    ''' </summary>
    Private txtSYOHN_CD As DataDynamics.ActiveReports.TextBox
    Private txtSYOHN_NM As DataDynamics.ActiveReports.TextBox
    Private txtBUNRI_KEY As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_KEY As DataDynamics.ActiveReports.TextBox
    Private txtARARI As DataDynamics.ActiveReports.TextBox
    Private txtARA_KIN_SUB As DataDynamics.ActiveReports.TextBox
    Private txtARA_KIN As DataDynamics.ActiveReports.TextBox
    Private txtURKEI As DataDynamics.ActiveReports.TextBox
    Private txtDKEI As DataDynamics.ActiveReports.TextBox
    Private txtKOSU As DataDynamics.ActiveReports.TextBox
    Private txtURKIN As DataDynamics.ActiveReports.TextBox
    Private txtBUMON_KEY As DataDynamics.ActiveReports.TextBox
    Private txtCLASS_KEY As DataDynamics.ActiveReports.TextBox
    Private txtMAKER_KEY As DataDynamics.ActiveReports.TextBox
    Private txtHINCOSI As DataDynamics.ActiveReports.TextBox
    ''' <summary>
    ''' GrpFBUMON footer controls. sub部門計ﾃﾞｰﾀ設定 reads txtBUMON_URKEI and txtBUMON_ARA_KIN as text
    ''' and writes the percentage into txtBUMON_ARARI.
    ''' </summary>
    Private txtBUMON_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtBUMON_URKIN As DataDynamics.ActiveReports.TextBox
    Private txtBUMON_DKEI As DataDynamics.ActiveReports.TextBox
    Private txtBUMON_URKEI As DataDynamics.ActiveReports.TextBox
    Private txtBUMON_ARA_KIN As DataDynamics.ActiveReports.TextBox
    Private txtBUMON_ARA_KIN_SUB As DataDynamics.ActiveReports.TextBox
    Private txtBUMON_ARARI As DataDynamics.ActiveReports.TextBox
    Private txtBUMON_CD As DataDynamics.ActiveReports.TextBox
    Private txtBUMON_NM As DataDynamics.ActiveReports.TextBox
    ''' <summary>
    ''' Unlike the other footer boxes, FetchData sets this one's Text directly from gintRbnFlag1, so
    ''' it shows the label chosen for the last row fetched.
    ''' </summary>
    Private txtSUB_NM As DataDynamics.ActiveReports.TextBox
    Private Line6 As DataDynamics.ActiveReports.Line
    ''' <summary>
    ''' GrpFTENPO footer controls. sub店舗計ﾃﾞｰﾀ設定 derives txtTENPO_ARARI from the text of
    ''' txtTENPO_ARA_KIN and txtTENPO_URKEI.
    ''' </summary>
    Private txtTENPO_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_URKIN As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_DKEI As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_URKEI As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_ARA_KIN As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_ARA_KIN_SUB As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_ARARI As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_CD As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_NM As DataDynamics.ActiveReports.TextBox
    Private TextBox1 As DataDynamics.ActiveReports.TextBox
    Private Line2 As DataDynamics.ActiveReports.Line
    ''' <summary>
    ''' ReportFooter controls. DataInitialize sets ReportFooter.Visible to False, and no code in
    ''' this class writes to these boxes.
    ''' </summary>
    Private txtTOTAL_URIAGE_YOSAN As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_ARARI_YOSAN As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_ARARI_ARA As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_ARARI_ARAKIN As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_ARARI_ZENNEN As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_KINGAKU_P_TANKA As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_KINGAKU_K_TANKA As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_KINGAKU_NEBIK As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_KINGAKU_ZENNEN As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_KINGAKU_KINGAKU As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_KYAKU_ZENNEN As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_KYAKU_KYAKU As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_KOSU_K_POINT As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_KOSU_ZENNEN As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_KOSU_KOSU As DataDynamics.ActiveReports.TextBox
    Private Label7 As DataDynamics.ActiveReports.Label
    Private Line4 As DataDynamics.ActiveReports.Line
    'メモ:  以下に変更を加える際には ActiveReports デザイナを
    '       使用する必要があります。コード エディタを使って変更
    '       しないでください。

    Public Sub InitializeReport()
        ' Loads the layout from the embedded resource with this exact name, so renaming the .rpx
        ' file or the root namespace makes the load fail. Every assignment below depends on what
        ' this call loaded.
        Me.LoadLayout(Me.GetType, "MT2145.RptMT2145_Out.rpx")
        ' Sections are looked up by the names they carry in the layout, so renaming a section in
        ' the designer breaks the lookup here and unhooks its Handles clause.
        Me.ReportHeader = CType(Me.Sections.Item("ReportHeader"), DataDynamics.ActiveReports.ReportHeader)
        Me.PageHeader = CType(Me.Sections.Item("PageHeader"), DataDynamics.ActiveReports.PageHeader)
        Me.GrpHead = CType(Me.Sections.Item("GrpHead"), DataDynamics.ActiveReports.GroupHeader)
        Me.GrpHTENPO = CType(Me.Sections.Item("GrpHTENPO"), DataDynamics.ActiveReports.GroupHeader)
        Me.GrpHBUMON = CType(Me.Sections.Item("GrpHBUMON"), DataDynamics.ActiveReports.GroupHeader)
        Me.GroupHeader1 = CType(Me.Sections.Item("GroupHeader1"), DataDynamics.ActiveReports.GroupHeader)
        Me.Detail = CType(Me.Sections.Item("Detail"), DataDynamics.ActiveReports.Detail)
        Me.GroupFooter2 = CType(Me.Sections.Item("GroupFooter2"), DataDynamics.ActiveReports.GroupFooter)
        Me.GrpFBUMON = CType(Me.Sections.Item("GrpFBUMON"), DataDynamics.ActiveReports.GroupFooter)
        Me.GrpFTENPO = CType(Me.Sections.Item("GrpFTENPO"), DataDynamics.ActiveReports.GroupFooter)
        Me.GroupFooter1 = CType(Me.Sections.Item("GroupFooter1"), DataDynamics.ActiveReports.GroupFooter)
        Me.PageFooter = CType(Me.Sections.Item("PageFooter"), DataDynamics.ActiveReports.PageFooter)
        Me.ReportFooter = CType(Me.Sections.Item("ReportFooter"), DataDynamics.ActiveReports.ReportFooter)
        ' Controls are taken by index, not by name. Reordering, adding or removing controls in
        ' GrpHead shifts every later index, which either makes CType throw because the type
        ' differs or silently binds a field to another control of the same type.
        Me.lblH5 = CType(Me.GrpHead.Controls(0), DataDynamics.ActiveReports.Label)
        Me.lblH26 = CType(Me.GrpHead.Controls(1), DataDynamics.ActiveReports.Label)
        Me.lblH25 = CType(Me.GrpHead.Controls(2), DataDynamics.ActiveReports.Label)
        Me.lblH24 = CType(Me.GrpHead.Controls(3), DataDynamics.ActiveReports.Label)
        Me.lblH23 = CType(Me.GrpHead.Controls(4), DataDynamics.ActiveReports.Label)
        Me.lblH22 = CType(Me.GrpHead.Controls(5), DataDynamics.ActiveReports.Label)
        Me.lblH21 = CType(Me.GrpHead.Controls(6), DataDynamics.ActiveReports.Label)
        Me.lblH1 = CType(Me.GrpHead.Controls(7), DataDynamics.ActiveReports.Label)
        Me.lblH2 = CType(Me.GrpHead.Controls(8), DataDynamics.ActiveReports.Label)
        Me.lblH3 = CType(Me.GrpHead.Controls(9), DataDynamics.ActiveReports.Label)
        Me.lblH14 = CType(Me.GrpHead.Controls(10), DataDynamics.ActiveReports.Label)
        Me.lblH13 = CType(Me.GrpHead.Controls(11), DataDynamics.ActiveReports.Label)
        Me.lblH12 = CType(Me.GrpHead.Controls(12), DataDynamics.ActiveReports.Label)
        Me.lblH11 = CType(Me.GrpHead.Controls(13), DataDynamics.ActiveReports.Label)
        Me.lblH10 = CType(Me.GrpHead.Controls(14), DataDynamics.ActiveReports.Label)
        Me.lblH9 = CType(Me.GrpHead.Controls(15), DataDynamics.ActiveReports.Label)
        Me.lblH8 = CType(Me.GrpHead.Controls(16), DataDynamics.ActiveReports.Label)
        Me.lblH7 = CType(Me.GrpHead.Controls(17), DataDynamics.ActiveReports.Label)
        Me.lblH6 = CType(Me.GrpHead.Controls(18), DataDynamics.ActiveReports.Label)
        Me.lblH4 = CType(Me.GrpHead.Controls(19), DataDynamics.ActiveReports.Label)
        Me.lblH15 = CType(Me.GrpHead.Controls(20), DataDynamics.ActiveReports.Label)
        Me.lblH16 = CType(Me.GrpHead.Controls(21), DataDynamics.ActiveReports.Label)
        Me.lblH17 = CType(Me.GrpHead.Controls(22), DataDynamics.ActiveReports.Label)
        Me.lblH18 = CType(Me.GrpHead.Controls(23), DataDynamics.ActiveReports.Label)
        Me.lblH20 = CType(Me.GrpHead.Controls(24), DataDynamics.ActiveReports.Label)
        Me.lblH19 = CType(Me.GrpHead.Controls(25), DataDynamics.ActiveReports.Label)
        Me.txtHead = CType(Me.GrpHead.Controls(26), DataDynamics.ActiveReports.TextBox)
        Me.lblDATE = CType(Me.GrpHead.Controls(27), DataDynamics.ActiveReports.Label)
        Me.Label1 = CType(Me.GrpHead.Controls(28), DataDynamics.ActiveReports.Label)
        Me.Label3 = CType(Me.GrpHead.Controls(29), DataDynamics.ActiveReports.Label)
        Me.Label4 = CType(Me.GrpHead.Controls(30), DataDynamics.ActiveReports.Label)
        Me.txtPGMID = CType(Me.GrpHead.Controls(31), DataDynamics.ActiveReports.TextBox)
        Me.txtVer = CType(Me.GrpHead.Controls(32), DataDynamics.ActiveReports.TextBox)
        Me.txtSEQ = CType(Me.GrpHead.Controls(33), DataDynamics.ActiveReports.TextBox)
        Me.txtPage = CType(Me.GrpHead.Controls(34), DataDynamics.ActiveReports.TextBox)
        Me.txtTotalPage = CType(Me.GrpHead.Controls(35), DataDynamics.ActiveReports.TextBox)
        Me.Label5 = CType(Me.GrpHead.Controls(36), DataDynamics.ActiveReports.Label)
        Me.Label6 = CType(Me.GrpHead.Controls(37), DataDynamics.ActiveReports.Label)
        Me.Line1 = CType(Me.GrpHead.Controls(38), DataDynamics.ActiveReports.Line)
        Me.Label19 = CType(Me.GrpHead.Controls(39), DataDynamics.ActiveReports.Label)
        Me.lblH_TENPO_CD = CType(Me.GrpHead.Controls(40), DataDynamics.ActiveReports.Label)
        Me.lblH_TENPO_NM = CType(Me.GrpHead.Controls(41), DataDynamics.ActiveReports.Label)
        Me.lblH27 = CType(Me.GrpHead.Controls(42), DataDynamics.ActiveReports.Label)
        Me.lblH28 = CType(Me.GrpHead.Controls(43), DataDynamics.ActiveReports.Label)
        Me.lblH29 = CType(Me.GrpHead.Controls(44), DataDynamics.ActiveReports.Label)
        Me.lblH30 = CType(Me.GrpHead.Controls(45), DataDynamics.ActiveReports.Label)
        Me.lbl1 = CType(Me.GrpHead.Controls(46), DataDynamics.ActiveReports.Label)
        Me.lbl2 = CType(Me.GrpHead.Controls(47), DataDynamics.ActiveReports.Label)
        Me.lbl3 = CType(Me.GrpHead.Controls(48), DataDynamics.ActiveReports.Label)
        Me.lbl4 = CType(Me.GrpHead.Controls(49), DataDynamics.ActiveReports.Label)
        Me.lbl5 = CType(Me.GrpHead.Controls(50), DataDynamics.ActiveReports.Label)
        Me.lbl6 = CType(Me.GrpHead.Controls(51), DataDynamics.ActiveReports.Label)
        Me.lbl1Kara = CType(Me.GrpHead.Controls(52), DataDynamics.ActiveReports.Label)
        Me.lbl2Kara = CType(Me.GrpHead.Controls(53), DataDynamics.ActiveReports.Label)
        Me.lbl4Kara = CType(Me.GrpHead.Controls(54), DataDynamics.ActiveReports.Label)
        Me.lbl3Kara = CType(Me.GrpHead.Controls(55), DataDynamics.ActiveReports.Label)
        Me.lbl1From = CType(Me.GrpHead.Controls(56), DataDynamics.ActiveReports.Label)
        Me.lbl1To = CType(Me.GrpHead.Controls(57), DataDynamics.ActiveReports.Label)
        Me.lbl2From = CType(Me.GrpHead.Controls(58), DataDynamics.ActiveReports.Label)
        Me.lbl2To = CType(Me.GrpHead.Controls(59), DataDynamics.ActiveReports.Label)
        Me.lbl3From = CType(Me.GrpHead.Controls(60), DataDynamics.ActiveReports.Label)
        Me.lbl4From = CType(Me.GrpHead.Controls(61), DataDynamics.ActiveReports.Label)
        Me.lbl3To = CType(Me.GrpHead.Controls(62), DataDynamics.ActiveReports.Label)
        Me.lbl4To = CType(Me.GrpHead.Controls(63), DataDynamics.ActiveReports.Label)
        Me.lbl5Kara = CType(Me.GrpHead.Controls(64), DataDynamics.ActiveReports.Label)
        Me.lbl6Kara = CType(Me.GrpHead.Controls(65), DataDynamics.ActiveReports.Label)
        Me.lbl5From = CType(Me.GrpHead.Controls(66), DataDynamics.ActiveReports.Label)
        Me.lbl6From = CType(Me.GrpHead.Controls(67), DataDynamics.ActiveReports.Label)
        Me.lbl5To = CType(Me.GrpHead.Controls(68), DataDynamics.ActiveReports.Label)
        Me.lbl6To = CType(Me.GrpHead.Controls(69), DataDynamics.ActiveReports.Label)
        Me.lbl7 = CType(Me.GrpHead.Controls(70), DataDynamics.ActiveReports.Label)
        Me.lbl8 = CType(Me.GrpHead.Controls(71), DataDynamics.ActiveReports.Label)
        Me.lbl7Kara = CType(Me.GrpHead.Controls(72), DataDynamics.ActiveReports.Label)
        Me.lbl8Kara = CType(Me.GrpHead.Controls(73), DataDynamics.ActiveReports.Label)
        Me.lbl7From = CType(Me.GrpHead.Controls(74), DataDynamics.ActiveReports.Label)
        Me.lbl8From = CType(Me.GrpHead.Controls(75), DataDynamics.ActiveReports.Label)
        Me.lbl7To = CType(Me.GrpHead.Controls(76), DataDynamics.ActiveReports.Label)
        Me.lbl8To = CType(Me.GrpHead.Controls(77), DataDynamics.ActiveReports.Label)
        Me.lbl9 = CType(Me.GrpHead.Controls(78), DataDynamics.ActiveReports.Label)
        Me.lbl10 = CType(Me.GrpHead.Controls(79), DataDynamics.ActiveReports.Label)
        Me.lbl9Kara = CType(Me.GrpHead.Controls(80), DataDynamics.ActiveReports.Label)
        Me.lbl9From = CType(Me.GrpHead.Controls(81), DataDynamics.ActiveReports.Label)
        Me.lbl10From = CType(Me.GrpHead.Controls(82), DataDynamics.ActiveReports.Label)
        Me.lbl9To = CType(Me.GrpHead.Controls(83), DataDynamics.ActiveReports.Label)
        Me.lbl10To = CType(Me.GrpHead.Controls(84), DataDynamics.ActiveReports.Label)
        Me.lbl10Kara = CType(Me.GrpHead.Controls(85), DataDynamics.ActiveReports.Label)
        Me.LineHead = CType(Me.GrpHead.Controls(86), DataDynamics.ActiveReports.Line)
        Me.lbl12 = CType(Me.GrpHead.Controls(87), DataDynamics.ActiveReports.Label)
        Me.lbl11 = CType(Me.GrpHead.Controls(88), DataDynamics.ActiveReports.Label)
        Me.Line11 = CType(Me.GrpHead.Controls(89), DataDynamics.ActiveReports.Line)
        Me.Line10 = CType(Me.GrpHead.Controls(90), DataDynamics.ActiveReports.Line)
        ' The Detail section must hold these 15 controls in exactly this order, indexes 0 to 14.
        Me.txtSYOHN_CD = CType(Me.Detail.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.txtSYOHN_NM = CType(Me.Detail.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.txtBUNRI_KEY = CType(Me.Detail.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_KEY = CType(Me.Detail.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.txtARARI = CType(Me.Detail.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.txtARA_KIN_SUB = CType(Me.Detail.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtARA_KIN = CType(Me.Detail.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.txtURKEI = CType(Me.Detail.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.txtDKEI = CType(Me.Detail.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.txtKOSU = CType(Me.Detail.Controls(9), DataDynamics.ActiveReports.TextBox)
        Me.txtURKIN = CType(Me.Detail.Controls(10), DataDynamics.ActiveReports.TextBox)
        Me.txtBUMON_KEY = CType(Me.Detail.Controls(11), DataDynamics.ActiveReports.TextBox)
        Me.txtCLASS_KEY = CType(Me.Detail.Controls(12), DataDynamics.ActiveReports.TextBox)
        Me.txtMAKER_KEY = CType(Me.Detail.Controls(13), DataDynamics.ActiveReports.TextBox)
        Me.txtHINCOSI = CType(Me.Detail.Controls(14), DataDynamics.ActiveReports.TextBox)
        ' The GrpFBUMON section must hold these 11 controls in this order, ten text boxes and then
        ' Line6 at index 10.
        Me.txtBUMON_KOSU = CType(Me.GrpFBUMON.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.txtBUMON_URKIN = CType(Me.GrpFBUMON.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.txtBUMON_DKEI = CType(Me.GrpFBUMON.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.txtBUMON_URKEI = CType(Me.GrpFBUMON.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.txtBUMON_ARA_KIN = CType(Me.GrpFBUMON.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.txtBUMON_ARA_KIN_SUB = CType(Me.GrpFBUMON.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtBUMON_ARARI = CType(Me.GrpFBUMON.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.txtBUMON_CD = CType(Me.GrpFBUMON.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.txtBUMON_NM = CType(Me.GrpFBUMON.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.txtSUB_NM = CType(Me.GrpFBUMON.Controls(9), DataDynamics.ActiveReports.TextBox)
        Me.Line6 = CType(Me.GrpFBUMON.Controls(10), DataDynamics.ActiveReports.Line)
        ' The GrpFTENPO section uses the same eleven-slot order as GrpFBUMON: seven amount boxes,
        ' then code, name, TextBox1 and Line2.
        Me.txtTENPO_KOSU = CType(Me.GrpFTENPO.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_URKIN = CType(Me.GrpFTENPO.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_DKEI = CType(Me.GrpFTENPO.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_URKEI = CType(Me.GrpFTENPO.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_ARA_KIN = CType(Me.GrpFTENPO.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_ARA_KIN_SUB = CType(Me.GrpFTENPO.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_ARARI = CType(Me.GrpFTENPO.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_CD = CType(Me.GrpFTENPO.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_NM = CType(Me.GrpFTENPO.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.TextBox1 = CType(Me.GrpFTENPO.Controls(9), DataDynamics.ActiveReports.TextBox)
        Me.Line2 = CType(Me.GrpFTENPO.Controls(10), DataDynamics.ActiveReports.Line)
        ' ReportFooter must hold 15 text boxes, then Label7 at index 15 and Line4 at index 16.
        Me.txtTOTAL_URIAGE_YOSAN = CType(Me.ReportFooter.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_ARARI_YOSAN = CType(Me.ReportFooter.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_ARARI_ARA = CType(Me.ReportFooter.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_ARARI_ARAKIN = CType(Me.ReportFooter.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_ARARI_ZENNEN = CType(Me.ReportFooter.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_KINGAKU_P_TANKA = CType(Me.ReportFooter.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_KINGAKU_K_TANKA = CType(Me.ReportFooter.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_KINGAKU_NEBIK = CType(Me.ReportFooter.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_KINGAKU_ZENNEN = CType(Me.ReportFooter.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_KINGAKU_KINGAKU = CType(Me.ReportFooter.Controls(9), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_KYAKU_ZENNEN = CType(Me.ReportFooter.Controls(10), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_KYAKU_KYAKU = CType(Me.ReportFooter.Controls(11), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_KOSU_K_POINT = CType(Me.ReportFooter.Controls(12), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_KOSU_ZENNEN = CType(Me.ReportFooter.Controls(13), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_KOSU_KOSU = CType(Me.ReportFooter.Controls(14), DataDynamics.ActiveReports.TextBox)
        Me.Label7 = CType(Me.ReportFooter.Controls(15), DataDynamics.ActiveReports.Label)
        Me.Line4 = CType(Me.ReportFooter.Controls(16), DataDynamics.ActiveReports.Line)
    End Sub

#End Region

    ''' <summary>
    ''' Runs once before the first FetchData. It fixes visibility and heading texts from globals,
    ''' registers the unbound field names that FetchData and Detail_Format later index, and resets
    ''' the counters. A Fields name used later but missing from the list below fails at lookup.
    ''' </summary>
    Private Sub RptMT2145_Out_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DataInitialize

        ' In the gintIniTotalPage = 1 mode, the page number box and its label are hidden and
        ' Label6 is moved to the left position 9.66, leaving only the total-page box with a
        ' running summary over the whole report.
        If gintIniTotalPage = 1 Then
            Me.Label6.Left = 9.66F
            Me.txtTotalPage.SummaryRunning = DataDynamics.ActiveReports.SummaryRunning.All
            Me.txtPage.Visible = False
            Me.Label5.Visible = False
        End If

        ' The HINCOSI column is shown only in this mode. FetchData follows the same flag, calling
        ' FncHINCOSI_GET or writing an empty string.
        If gintSENMON = 1 Then
            Me.txtHINCOSI.Visible = True
        End If

        ' Both setup calls only write label texts and visibility in GrpHead, so their order does
        ' not matter. They read gFrmプリント範囲, gudt帳票ヘッダー項目Data and gudtラジオボックス項目Data, which must
        ' already be filled.
        sub検索条件設定処理()

        subヘッダー項目設定処理()


        ' The two group footers print their subtotals, and the report-level total section is
        ' switched off for this output.
        Me.GrpFBUMON.Visible = True          '部門計　要素
        Me.GrpFTENPO.Visible = True         '店舗計　要素
        Me.ReportFooter.Visible = False     '総合計

        '（下代表示が選択されているか確認）
        If gintini下代表示 = 0 Then
            ' When gintini下代表示 is 0, the DKEI column disappears from every level at once: the
            ' heading label, the detail box and both footer boxes. The DKEI field is still filled
            ' per row.
            Me.lblH5.Visible = False
            Me.txtDKEI.Visible = False
            Me.txtBUMON_DKEI.Visible = False
            Me.txtTENPO_DKEI.Visible = False

        End If


        ' Header fields. PGMID, VER, SEQ and DATE receive their values at the end of this method,
        ' and TITLE is set in FetchData.
        Fields.Add("PGMID")
        Fields.Add("VER")
        Fields.Add("SEQ")
        Fields.Add("DATE")
        Fields.Add("TITLE")

        ' H_TENPO_CD and H_TENPO_NM feed the heading and TENPO_CD and TENPO_NM feed the footer.
        ' FetchData gives both pairs the same values.
        Fields.Add("H_TENPO_CD")
        Fields.Add("H_TENPO_NM")

        ' Keys and per-row amounts. FetchData sets BUMON_KEY and TENPO_KEY, and subﾃﾞｰﾀ設定 fills
        ' the formatted amounts from URKIN to ARARI. MAKER_KEY, CLASS_KEY and BUNRI_KEY are
        ' registered here but are not given values in this class.
        Fields.Add("MAKER_KEY")
        Fields.Add("CLASS_KEY")
        Fields.Add("BUMON_KEY")
        Fields.Add("BUNRI_KEY")
        Fields.Add("TENPO_KEY")
        Fields.Add("URKIN")
        Fields.Add("KOSU")
        Fields.Add("DKEI")
        Fields.Add("URKEI")
        Fields.Add("ARA_KIN")
        Fields.Add("ARA_KIN_SUB")
        Fields.Add("ARARI")

        ' Code and name fields written per row in FetchData. HINCOSI holds an empty string outside
        ' the gintSENMON = 1 mode.
        Fields.Add("SYOHN_CD")
        Fields.Add("SYOHN_NM")
        Fields.Add("BUMON_CD")
        Fields.Add("BUMON_NM")
        Fields.Add("TENPO_CD")
        Fields.Add("TENPO_NM")
        Fields.Add("HINCOSI")
        ' Starting at 0 makes the first detail line even, so it is shaded WhiteSmoke.
        mintShadeCnt = 0


        'タイトル変数を初期化
        mintPage = 0                '行数を初期化
        ' Paging and line counters start from zero and the first-line flag from True each time the
        ' report data is initialized.
        mintGyo = 0
        mbln1LinePrint = True      '1行目印刷フラグ

        'プログラムID,参照資料のセット
        Fields("PGMID").Value = gstrPGMID
        ' Set once here rather than per row, so every record carries the same program ID, version,
        ' sequence and print time.
        Fields("VER").Value = gstrVER
        ' mintPrintSEQ_999 is printed with no leading zeros. The trailing 0 in the pattern ensures
        ' a value of zero still prints as "0".
        Fields("SEQ").Value = Format(gobjCommDB.mintPrintSEQ_999, "#######0")
        ' Now is read once, so every page shows the same print time. The characters of the pattern
        ' that are not date or time codes are copied into the text as they are.
        Fields("DATE").Value = Format(Now(), "印字日時 : yyyy年MM月dd日 HH:mm:ss")

        ' Progress slot 0 gets the total row count, and FetchData writes the number of rows
        ' fetched into slot 1 after each row.
        gcntFP.mcntFPintPbar(0) = mintDitailMax

    End Sub

    ''' <summary>
    ''' Called once per record. It supplies the next gdtbMain row through the unbound Fields, and
    ''' answers EOF = True once the rows run out. Each call reads the globals gintRbnFlag1 and
    ''' gintRbnFlag2 again, so they must not change while the report runs.
    ''' </summary>
    Private Sub RptMT2145_Out_FetchData(ByVal sender As System.Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles MyBase.FetchData

        ' With three rows, mintI takes the values 0, 1 and 2 for the records and the fourth call
        ' sees 3 > 2 and stops. An empty table stops on the first call, so no detail or footer
        ' data prints.
        If mintI > mintDitailMax - 1 Then
            eArgs.EOF = True
            Exit Sub
        End If

        'レコードセット位置の設定
        mRow_Main = gdtbMain.Rows(mintI)

        ' The title suffix follows gintRbnFlag2 from 1 to 6. Any other value leaves TITLE
        ' unassigned, and the title is reassigned on every row even though it does not change.
        Select Case gintRbnFlag2
            Case 1
                Fields("TITLE").Value = gHeaderTitle + "（日次）"
            Case 2
                Fields("TITLE").Value = gHeaderTitle + "（週）"
            Case 3
                Fields("TITLE").Value = gHeaderTitle + "（月次）"
            Case 4
                Fields("TITLE").Value = gHeaderTitle + "（4半期）"
            Case 5
                Fields("TITLE").Value = gHeaderTitle + "（年次）"
            Case 6
                Fields("TITLE").Value = gHeaderTitle + "（期間）"
        End Select

        ' BUMON_KEY takes the column named by gintRbnFlag1: 1 BUNRI, 2 BUMON, 3 MAKER and 4 CLASS.
        ' Any other value leaves BUMON_KEY and txtSUB_NM unchanged from the previous row.
        Select Case gintRbnFlag1
            Case 1      '分類
                Fields("BUMON_KEY").Value = Format(mRow_Main("BUNRI"), "###0")
                Me.txtSUB_NM.Text = "[分類計]"
            Case 2      '部門
                Fields("BUMON_KEY").Value = Format(mRow_Main("BUMON"), "###0")
                Me.txtSUB_NM.Text = "[部門計]"
            Case 3      'メーカー
                Fields("BUMON_KEY").Value = Format(mRow_Main("MAKER"), "########0")
                Me.txtSUB_NM.Text = "[メーカー計]"
            Case 4      'クラス
                Fields("BUMON_KEY").Value = Format(mRow_Main("CLASS"), "###0")
                Me.txtSUB_NM.Text = "[クラス計]"

        End Select

        ' The store key is formatted without leading zeros. The same TENPO column drives the name
        ' lookups below.
        Fields("TENPO_KEY").Value = Format(mRow_Main("TENPO"), "####0")

        '店舗名
        If CInt(mRow_Main("TENPO")) = 99999 Then
            ' A TENPO value of 99999 marks a combined row. Its code is left blank, and the fixed
            ' text 店舗合計 replaces a looked-up name in both the heading and the footer fields. A
            ' DBNull TENPO makes CInt throw here.
            Fields("H_TENPO_CD").Value = ""
            Fields("H_TENPO_NM").Value = "店舗合計"
            Fields("TENPO_CD").Value = ""
            Fields("TENPO_NM").Value = "店舗合計"
        Else
            ' For any other store, the code is formatted and gFnc店舗名称取得 is called twice, once for
            ' each name field, both with the same argument.
            Fields("H_TENPO_CD").Value = Format(mRow_Main("TENPO"), "####0")
            Fields("H_TENPO_NM").Value = gFnc店舗名称取得(CInt(mRow_Main("TENPO")))
            Fields("TENPO_CD").Value = Format(mRow_Main("TENPO"), "####0")
            Fields("TENPO_NM").Value = gFnc店舗名称取得(CInt(mRow_Main("TENPO")))
        End If

        ' BUMON_CD and BUMON_NM use the same gintRbnFlag1 mapping as BUMON_KEY, each with its own
        ' name function. The name is looked up per row, so a slow lookup multiplies by the row
        ' count.
        Select Case gintRbnFlag1
            Case 1      '分類
                Fields("BUMON_CD").Value = Format(mRow_Main("BUNRI"), "###0")
                Fields("BUMON_NM").Value = gFnc分類名称取得(CInt(mRow_Main("BUNRI")))
            Case 2      '部門
                Fields("BUMON_CD").Value = Format(mRow_Main("BUMON"), "###0")
                Fields("BUMON_NM").Value = gFnc部門名称取得(CInt(mRow_Main("BUMON")))
            Case 3      'メーカー
                Fields("BUMON_CD").Value = Format(mRow_Main("MAKER"), "###0")
                Fields("BUMON_NM").Value = gFncﾒｰｶｰ名称取得(CInt(mRow_Main("MAKER")))
            Case 4      'クラス
                Fields("BUMON_CD").Value = Format(mRow_Main("CLASS"), "###0")
                Fields("BUMON_NM").Value = gFncｸﾗｽ名称取得(CInt(mRow_Main("CLASS")))
        End Select

        ' SYOHN is read as a Long (up to 13 digits in this pattern), while the store passed with
        ' it to gFnc商品名称取得 is converted with CInt.
        Fields("SYOHN_CD").Value = Format(mRow_Main("SYOHN"), "############0")
        Fields("SYOHN_NM").Value = gFnc商品名称取得(CInt(mRow_Main("TENPO")), CLng(mRow_Main("SYOHN")))

        '専門店モードでＯＮの場合は商品を商品コードで取引先品名を取得
        If gintSENMON = 1 Then
            ' FncHINCOSI_GET is called only in the gintSENMON = 1 mode, with the same store and
            ' product arguments as the product name lookup.
            Fields("HINCOSI").Value = FncHINCOSI_GET(CInt(mRow_Main("TENPO")), CLng(mRow_Main("SYOHN")))
        Else
            Fields("HINCOSI").Value = ""
        End If

        ' Must follow the assignment of mRow_Main above, because subﾃﾞｰﾀ設定 formats the amounts of
        ' whichever row mRow_Main holds.
        subﾃﾞｰﾀ設定()


        ' The cursor moves only after every field for this row is set. The next call therefore
        ' reads the following row, or ends once this was the last one.
        mintI = mintI + 1


        ' After the increment, mintI equals the number of rows fetched so far; for example it is 1
        ' after the first row. That count goes to progress slot 1, and the display is refreshed
        ' with argument 6.
        gcntFP.mcntFPintPbar(1) = mintI
        gcntFP.cntsubFP_Disp(6)

        ' EOF = False tells ActiveReports that the Fields now hold a record to print.
        eArgs.EOF = False

    End Sub


    ''' <summary>
    ''' Runs as each detail line is laid out. It adds the detail to the bookmark tree and sets its
    ''' background by the parity of mintShadeCnt.
    ''' </summary>
    Private Sub Detail_Format(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Detail.Format


        ' Label for the bookmark's middle level, following the same gintRbnFlag1 mapping as
        ' FetchData. A value outside 1 to 4 leaves it empty, so that level shows only the code and
        ' name.
        Dim subStr As String = ""


        Select Case gintRbnFlag1
            Case 1      '分類
                subStr = "分類"
            Case 2      '部門
                subStr = "部門"
            Case 3      'メーカー
                subStr = "メーカー"
            Case 4      'クラス
                subStr = "クラス"
        End Select


        ' In ActiveReports a backslash in a bookmark starts a nested level, so the viewer shows a
        ' store, category and product tree. The category is read from its fields, since its
        ' controls sit in the group footer, which formats only after the group's details.
        Me.Detail.AddBookmark("(店舗：" & Me.txtTENPO_KEY.Text & ")" & Me.lblH_TENPO_NM.Text & "\(" & subStr & ":" & Fields("BUMON_CD").Value & ")" & Fields("BUMON_NM").Value & "\(商品：" & Me.txtSYOHN_CD.Text & ")" & Me.txtSYOHN_NM.Text)
        ' Parity gives the banding: after a reset to 0, the lines come out WhiteSmoke, White,
        ' WhiteSmoke and so on.
        If mintShadeCnt Mod 2 = 0 Then
            Me.Detail.BackColor = System.Drawing.Color.WhiteSmoke
        Else
            Me.Detail.BackColor = System.Drawing.Color.White
        End If

        ' The counter is incremented after the colour is chosen, so the next line gets the other
        ' colour. The group footers set it back to 0 so each new group starts on WhiteSmoke.
        mintShadeCnt += 1


    End Sub
    ''' <summary>
    ''' Copies all thirty heading captions from entry 1 of gudt帳票ヘッダー項目Data into lblH1 to lblH30,
    ''' pairing each mstrHeaderNmN with lblHN.
    ''' </summary>
    Private Sub subヘッダー項目設定処理()

        ' Fixed at 1, so only the first heading entry is used for every label.
        Dim intI As Integer = 1

        Me.lblH1.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm1
        Me.lblH2.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm2
        Me.lblH3.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm3
        Me.lblH4.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm4
        Me.lblH5.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm5
        Me.lblH6.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm6
        Me.lblH7.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm7
        Me.lblH8.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm8
        Me.lblH9.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm9
        Me.lblH10.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm10
        Me.lblH11.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm11
        Me.lblH12.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm12
        Me.lblH13.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm13
        Me.lblH14.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm14
        Me.lblH15.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm15
        Me.lblH16.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm16
        Me.lblH17.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm17
        Me.lblH18.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm18
        Me.lblH19.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm19
        Me.lblH20.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm20
        Me.lblH21.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm21
        Me.lblH22.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm22
        Me.lblH23.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm23
        Me.lblH24.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm24
        Me.lblH25.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm25
        Me.lblH26.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm26
        Me.lblH27.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm27
        Me.lblH28.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm28
        Me.lblH29.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm29
        Me.lblH30.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm30

    End Sub


    ''' <summary>
    ''' Builds the search-condition heading in three passes. The first pass collects the From and To
    ''' texts of every flagged condition in item order 1 to 15. The second shows them in the label
    ''' set chosen by each condition's mintIndex. The third writes the two radio selections into
    ''' lbl11 and lbl12.
    ''' </summary>
    Private Sub sub検索条件設定処理()
        Dim intJ As Integer     'カウント用
        Dim intIdx As Integer   'カウント用（Fromtoの検索用）

        'Fromtoの指定
        Dim udtFromTo(0) As FromToData
        ' udtFromTo starts with the single element 0, which stays empty. Each flagged item adds
        ' one element, so the nth flagged item lands at index n. With flags only on items 1 and 3,
        ' for example, element 1 holds the store range and element 2 the date range.
        intJ = 0
        intIdx = 0

        '引数のないもの
        For intJ = 1 To 15
            ' The With block supplies the gudt項目Data flags, while the text boxes are read through
            ' the full gFrmプリント範囲 name from the same form object.
            With gFrmプリント範囲
                Select Case intJ
                    Case 1      '店舗CD
                        '「ユーザ選択」が選択されている場合
                        If .gudt項目Data(intJ).mintFlag = 1 Then

                            'Fromtoの指定
                            intIdx = intIdx + 1
                            ' ReDim Preserve allocates a new array one element longer and copies
                            ' the old elements into it, so earlier ranges keep their indexes.
                            ReDim Preserve udtFromTo(intIdx)
                            udtFromTo(intIdx).strFrom = gFrmプリント範囲.txt店舗From.Text
                            udtFromTo(intIdx).strTo = gFrmプリント範囲.txt店舗To.Text
                        End If
                    Case 2      '年月(From To)
                        '「ユーザ選択」が選択されている場合
                        If .gudt項目Data(intJ).mintFlag = 1 Then

                            'Fromtoの指定
                            intIdx = intIdx + 1
                            ReDim Preserve udtFromTo(intIdx)
                            udtFromTo(intIdx).strFrom = gFrmプリント範囲.txt年月From.Text
                            udtFromTo(intIdx).strTo = gFrmプリント範囲.txt年月To.Text
                        End If
                    Case 3      '日付(From To)
                        '「ユーザ選択」が選択されている場合
                        If .gudt項目Data(intJ).mintFlag = 1 Then

                            'Fromtoの指定
                            intIdx = intIdx + 1
                            ReDim Preserve udtFromTo(intIdx)
                            udtFromTo(intIdx).strFrom = gFrmプリント範囲.txt日付From.Text
                            udtFromTo(intIdx).strTo = gFrmプリント範囲.txt日付To.Text
                        End If
                    Case 4      '大カテゴリー(From To)
                        '「ユーザ選択」が選択されている場合
                        If .gudt項目Data(intJ).mintFlag = 1 Then

                            'Fromtoの指定
                            intIdx = intIdx + 1
                            ReDim Preserve udtFromTo(intIdx)
                            udtFromTo(intIdx).strFrom = gFrmプリント範囲.txt大分類From.Text
                            udtFromTo(intIdx).strTo = gFrmプリント範囲.txt大分類To.Text
                        End If
                    Case 5      '分類From To
                        '「ユーザ選択」が選択されている場合
                        If .gudt項目Data(intJ).mintFlag = 1 Then

                            'Fromtoの指定
                            intIdx = intIdx + 1
                            ReDim Preserve udtFromTo(intIdx)
                            udtFromTo(intIdx).strFrom = gFrmプリント範囲.txt分類From.Text
                            udtFromTo(intIdx).strTo = gFrmプリント範囲.txt分類To.Text
                        End If
                    Case 6      '部門
                        '「ユーザ選択」が選択されている場合
                        If .gudt項目Data(intJ).mintFlag = 1 Then

                            'Fromtoの指定
                            intIdx = intIdx + 1
                            ReDim Preserve udtFromTo(intIdx)
                            udtFromTo(intIdx).strFrom = gFrmプリント範囲.txt部門From.Text
                            udtFromTo(intIdx).strTo = gFrmプリント範囲.txt部門To.Text
                        End If
                    Case 7      '仕入先
                        '「ユーザ選択」が選択されている場合
                        If .gudt項目Data(intJ).mintFlag = 1 Then

                            'Fromtoの指定
                            intIdx = intIdx + 1
                            ReDim Preserve udtFromTo(intIdx)
                            udtFromTo(intIdx).strFrom = gFrmプリント範囲.txt仕入先From.Text
                            udtFromTo(intIdx).strTo = gFrmプリント範囲.txt仕入先To.Text
                        End If
                    Case 8      'メーカー
                        '「ユーザ選択」が選択されている場合
                        If .gudt項目Data(intJ).mintFlag = 1 Then

                            'Fromtoの指定
                            intIdx = intIdx + 1
                            ReDim Preserve udtFromTo(intIdx)
                            udtFromTo(intIdx).strFrom = gFrmプリント範囲.txtメーカーFrom.Text
                            udtFromTo(intIdx).strTo = gFrmプリント範囲.txtメーカーTo.Text
                        End If
                    Case 9      '商品
                        '「ユーザ選択」が選択されている場合
                        If .gudt項目Data(intJ).mintFlag = 1 Then

                            'Fromtoの指定
                            intIdx = intIdx + 1
                            ReDim Preserve udtFromTo(intIdx)
                            udtFromTo(intIdx).strFrom = gFrmプリント範囲.txt商品From.Text
                            udtFromTo(intIdx).strTo = gFrmプリント範囲.txt商品To.Text
                        End If
                    Case 10      '得意先
                        '「ユーザ選択」が選択されている場合
                        If .gudt項目Data(intJ).mintFlag = 1 Then

                            'Fromtoの指定
                            intIdx = intIdx + 1
                            ReDim Preserve udtFromTo(intIdx)
                            udtFromTo(intIdx).strFrom = gFrmプリント範囲.txt得意先From.Text
                            udtFromTo(intIdx).strTo = gFrmプリント範囲.txt得意先To.Text
                        End If
                    Case 11      '担当者
                        '「ユーザ選択」が選択されている場合
                        If .gudt項目Data(intJ).mintFlag = 1 Then

                            'Fromtoの指定
                            intIdx = intIdx + 1
                            ReDim Preserve udtFromTo(intIdx)
                            udtFromTo(intIdx).strFrom = gFrmプリント範囲.txt担当者From.Text
                            udtFromTo(intIdx).strTo = gFrmプリント範囲.txt担当者To.Text
                        End If
                    Case 12      'クラス
                        '「ユーザ選択」が選択されている場合
                        If .gudt項目Data(intJ).mintFlag = 1 Then

                            'Fromtoの指定
                            intIdx = intIdx + 1
                            ReDim Preserve udtFromTo(intIdx)
                            udtFromTo(intIdx).strFrom = gFrmプリント範囲.txtクラスFrom.Text
                            udtFromTo(intIdx).strTo = gFrmプリント範囲.txtクラスTo.Text
                        End If
                    Case 13      '委託
                        '「ユーザ選択」が選択されている場合
                        If .gudt項目Data(intJ).mintFlag = 1 Then

                            'Fromtoの指定
                            intIdx = intIdx + 1
                            ReDim Preserve udtFromTo(intIdx)
                            udtFromTo(intIdx).strFrom = gFrmプリント範囲.txt委託From.Text
                            udtFromTo(intIdx).strTo = gFrmプリント範囲.txt委託To.Text
                        End If
                    Case 14      'レポート
                        '「ユーザ選択」が選択されている場合
                        If .gudt項目Data(intJ).mintFlag = 1 Then

                            'Fromtoの指定
                            intIdx = intIdx + 1
                            ReDim Preserve udtFromTo(intIdx)
                            udtFromTo(intIdx).strFrom = gFrmプリント範囲.txtレポートFrom.Text
                            udtFromTo(intIdx).strTo = gFrmプリント範囲.txtレポートTo.Text
                        End If
                    ' The last item follows the same pattern with the register range. After this
                    ' loop, intIdx equals the number of flagged items and udtFromTo has that many
                    ' used elements after index 0.
                    Case 15      'レジスター
                        '「ユーザ選択」が選択されている場合
                        If .gudt項目Data(intJ).mintFlag = 1 Then

                            'Fromtoの指定
                            intIdx = intIdx + 1
                            ReDim Preserve udtFromTo(intIdx)
                            udtFromTo(intIdx).strFrom = gFrmプリント範囲.txtレジFrom.Text
                            udtFromTo(intIdx).strTo = gFrmプリント範囲.txtレジTo.Text
                        End If
                End Select
            End With
        Next

        ' intK repeats intIdx's counting in the second pass, so it must increase exactly when the
        ' first pass appended an element.
        Dim intK As Integer     'カウント用


        'Fromtoの表示と印刷
        intK = 0
        For intJ = 1 To 15
            With gFrmプリント範囲

                ' This loop switches on mintIndex, which picks the header line. intK counts the
                ' flagged conditions in the first pass's order, so udtFromTo(intK) holds this
                ' condition's range. Index values with no case, such as 2 or anything above 11,
                ' print nothing.
                If .gudt項目Data(intJ).mintFlag = 1 Then intK = intK + 1
                Select Case .gudt項目Data(intJ).mintIndex
                    Case 1      '大カテゴリーFrom To
                        ' Only flagged conditions are shown. When mintToTxtFlag is 1, the Kara
                        ' label and the To value appear as well; otherwise only the name and the
                        ' From value show, as a single-value condition.
                        If .gudt項目Data(intJ).mintFlag = 1 Then
                            'ToのTextBoxの表示
                            If .gudt項目Data(intJ).mintToTxtFlag = 1 Then
                                Me.lbl1Kara.Visible = True
                                Me.lbl1To.Visible = True

                                '検索条件Toの設定
                                Me.lbl1To.Text = udtFromTo(intK).strTo

                            End If

                            Me.lbl1.Visible = True
                            Me.lbl1From.Visible = True

                            '検索条件項目名の設定
                            Me.lbl1.Text = Replace(.gudt項目Data(intJ).mstrName, "*", "")
                            '検索条件Fromの設定
                            Me.lbl1From.Text = udtFromTo(intK).strFrom

                        End If

                    ' From this case on, the label set number trails mintIndex by one: mintIndex 3
                    ' uses lbl2, 4 uses lbl3, and so on until 11 uses lbl10.
                    Case 3      '分類From To
                        If .gudt項目Data(intJ).mintFlag = 1 Then
                            'ToのTextBoxの表示
                            If .gudt項目Data(intJ).mintToTxtFlag = 1 Then
                                Me.lbl2Kara.Visible = True
                                Me.lbl2To.Visible = True

                                '検索条件Toの設定
                                Me.lbl2To.Text = udtFromTo(intK).strTo

                            Else
                                ' For this set only, choosing gintRbnFlag2 = 6 shows the To value
                                ' even when the condition has no To text box flag.
                                If gintRbnFlag2 = 6 Then
                                    Me.lbl2Kara.Visible = True
                                    Me.lbl2To.Visible = True

                                    '検索条件Toの設定
                                    Me.lbl2To.Text = udtFromTo(intK).strTo
                                End If
                            End If

                            Me.lbl2.Visible = True
                            Me.lbl2From.Visible = True

                            '検索条件項目名の設定
                            Me.lbl2.Text = Replace(.gudt項目Data(intJ).mstrName, "*", "")
                            '検索条件Fromの設定
                            Me.lbl2From.Text = udtFromTo(intK).strFrom

                        End If

                    ' The same pattern as the cases above, using lbl3 and its From, Kara and To
                    ' labels.
                    Case 4      '部門 From To
                        If .gudt項目Data(intJ).mintFlag = 1 Then
                            'ToのTextBoxの表示
                            If .gudt項目Data(intJ).mintToTxtFlag = 1 Then
                                Me.lbl3Kara.Visible = True
                                Me.lbl3To.Visible = True

                                '検索条件Toの設定
                                Me.lbl3To.Text = udtFromTo(intK).strTo

                            End If

                            Me.lbl3.Visible = True
                            Me.lbl3From.Visible = True

                            '検索条件項目名の設定
                            Me.lbl3.Text = Replace(.gudt項目Data(intJ).mstrName, "*", "")
                            '検索条件Fromの設定
                            Me.lbl3From.Text = udtFromTo(intK).strFrom

                        End If

                    Case 5      '仕入先 From To
                        If .gudt項目Data(intJ).mintFlag = 1 Then
                            'ToのTextBoxの表示
                            If .gudt項目Data(intJ).mintToTxtFlag = 1 Then
                                Me.lbl4Kara.Visible = True
                                Me.lbl4To.Visible = True

                                '検索条件Toの設定
                                Me.lbl4To.Text = udtFromTo(intK).strTo

                            End If

                            Me.lbl4.Visible = True
                            Me.lbl4From.Visible = True

                            '検索条件項目名の設定
                            Me.lbl4.Text = Replace(.gudt項目Data(intJ).mstrName, "*", "")
                            '検索条件Fromの設定
                            Me.lbl4From.Text = udtFromTo(intK).strFrom

                        End If

                    Case 6      'メーカー From To
                        If .gudt項目Data(intJ).mintFlag = 1 Then
                            'ToのTextBoxの表示
                            If .gudt項目Data(intJ).mintToTxtFlag = 1 Then
                                Me.lbl5Kara.Visible = True
                                Me.lbl5To.Visible = True

                                '検索条件Toの設定
                                Me.lbl5To.Text = udtFromTo(intK).strTo

                            End If

                            Me.lbl5.Visible = True
                            Me.lbl5From.Visible = True

                            '検索条件項目名の設定
                            Me.lbl5.Text = Replace(.gudt項目Data(intJ).mstrName, "*", "")
                            '検索条件Fromの設定
                            Me.lbl5From.Text = udtFromTo(intK).strFrom

                        End If

                    Case 7      '商品 From To
                        If .gudt項目Data(intJ).mintFlag = 1 Then
                            'ToのTextBoxの表示
                            If .gudt項目Data(intJ).mintToTxtFlag = 1 Then
                                Me.lbl6Kara.Visible = True
                                Me.lbl6To.Visible = True

                                '検索条件Toの設定
                                Me.lbl6To.Text = udtFromTo(intK).strTo

                            End If

                            Me.lbl6.Visible = True
                            Me.lbl6From.Visible = True

                            '検索条件項目名の設定
                            Me.lbl6.Text = Replace(.gudt項目Data(intJ).mstrName, "*", "")
                            '検索条件Fromの設定
                            Me.lbl6From.Text = udtFromTo(intK).strFrom

                        End If

                    Case 8      '得意先 From To
                        If .gudt項目Data(intJ).mintFlag = 1 Then
                            'ToのTextBoxの表示
                            If .gudt項目Data(intJ).mintToTxtFlag = 1 Then
                                Me.lbl7Kara.Visible = True
                                Me.lbl7To.Visible = True

                                '検索条件Toの設定
                                Me.lbl7To.Text = udtFromTo(intK).strTo

                            End If

                            Me.lbl7.Visible = True
                            Me.lbl7From.Visible = True

                            '検索条件項目名の設定
                            Me.lbl7.Text = Replace(.gudt項目Data(intJ).mstrName, "*", "")
                            '検索条件Fromの設定
                            Me.lbl7From.Text = udtFromTo(intK).strFrom

                        End If

                    Case 9      '担当者 From To
                        If .gudt項目Data(intJ).mintFlag = 1 Then
                            'ToのTextBoxの表示
                            If .gudt項目Data(intJ).mintToTxtFlag = 1 Then
                                Me.lbl8Kara.Visible = True
                                Me.lbl8To.Visible = True

                                '検索条件Toの設定
                                Me.lbl8To.Text = udtFromTo(intK).strTo

                            End If

                            Me.lbl8.Visible = True
                            Me.lbl8From.Visible = True

                            '検索条件項目名の設定
                            Me.lbl8.Text = Replace(.gudt項目Data(intJ).mstrName, "*", "")
                            '検索条件Fromの設定
                            Me.lbl8From.Text = udtFromTo(intK).strFrom

                        End If

                    Case 10      'クラス From To
                        If .gudt項目Data(intJ).mintFlag = 1 Then
                            'ToのTextBoxの表示
                            If .gudt項目Data(intJ).mintToTxtFlag = 1 Then
                                Me.lbl9Kara.Visible = True
                                Me.lbl9To.Visible = True

                                '検索条件Toの設定
                                Me.lbl9To.Text = udtFromTo(intK).strTo

                            End If

                            Me.lbl9.Visible = True
                            Me.lbl9From.Visible = True

                            '検索条件項目名の設定
                            Me.lbl9.Text = Replace(.gudt項目Data(intJ).mstrName, "*", "")
                            '検索条件Fromの設定
                            Me.lbl9From.Text = udtFromTo(intK).strFrom

                        End If

                    ' The last handled index, 11, uses lbl10. The name label always has any
                    ' asterisk removed by Replace before printing.
                    Case 11      '委託 From To
                        If .gudt項目Data(intJ).mintFlag = 1 Then
                            'ToのTextBoxの表示
                            If .gudt項目Data(intJ).mintToTxtFlag = 1 Then
                                Me.lbl10Kara.Visible = True
                                Me.lbl10To.Visible = True

                                '検索条件Toの設定
                                Me.lbl10To.Text = udtFromTo(intK).strTo

                            End If

                            Me.lbl10.Visible = True
                            Me.lbl10From.Visible = True

                            '検索条件項目名の設定
                            Me.lbl10.Text = Replace(.gudt項目Data(intJ).mstrName, "*", "")
                            '検索条件Fromの設定
                            Me.lbl10From.Text = udtFromTo(intK).strFrom

                        End If

                End Select

            End With
        Next

        Dim intH As Integer     'カウント用

        'ドロップダウン項目の印刷
        For intH = 1 To 2
            ' Entry 1 of gudtラジオボックス項目Data is paired with gintRbnFlag1 and lbl11, and entry 2 with
            ' gintRbnFlag2 and lbl12.
            Select Case intH
                Case 1
                    With gudtラジオボックス項目Data(intH)
                        'ユーザー選択が選択されている場合
                        If .mintFlag = 1 Then
                            Me.lbl11.Visible = True

                            ' The label becomes the group name, two spaces, then the caption
                            ' numbered by the flag; for example, flag 2 prints mstrGbxNm and
                            ' mstrchkNm2. A flag outside 1 to 4 makes lbl11 visible without
                            ' changing its text.
                            If gintRbnFlag1 = 1 Then
                                Me.lbl11.Text = .mstrGbxNm & Space(2) & .mstrchkNm1
                            ElseIf gintRbnFlag1 = 2 Then
                                Me.lbl11.Text = .mstrGbxNm & Space(2) & .mstrchkNm2
                            ElseIf gintRbnFlag1 = 3 Then
                                Me.lbl11.Text = .mstrGbxNm & Space(2) & .mstrchkNm3
                            ElseIf gintRbnFlag1 = 4 Then
                                Me.lbl11.Text = .mstrGbxNm & Space(2) & .mstrchkNm4

                            End If
                        End If
                    End With
                Case 2
                    With gudtラジオボックス項目Data(intH)
                        'ユーザー選択が選択されている場合
                        If .mintFlag = 1 Then
                            Me.lbl12.Visible = True

                            ' The same rule with six captions for gintRbnFlag2. A value outside 1
                            ' to 6 leaves lbl12 visible with whatever text the layout gave it.
                            If gintRbnFlag2 = 1 Then
                                Me.lbl12.Text = .mstrGbxNm & Space(2) & .mstrchkNm1
                            ElseIf gintRbnFlag2 = 2 Then
                                Me.lbl12.Text = .mstrGbxNm & Space(2) & .mstrchkNm2
                            ElseIf gintRbnFlag2 = 3 Then
                                Me.lbl12.Text = .mstrGbxNm & Space(2) & .mstrchkNm3
                            ElseIf gintRbnFlag2 = 4 Then
                                Me.lbl12.Text = .mstrGbxNm & Space(2) & .mstrchkNm4
                            ElseIf gintRbnFlag2 = 5 Then
                                Me.lbl12.Text = .mstrGbxNm & Space(2) & .mstrchkNm5
                            ElseIf gintRbnFlag2 = 6 Then
                                Me.lbl12.Text = .mstrGbxNm & Space(2) & .mstrchkNm6

                            End If
                        End If
                    End With

            End Select
        Next

    End Sub

    ''' <summary>
    ''' Runs when a store footer is laid out. It computes the store percentage from that footer's
    ''' own boxes, then sets the shading counter to 0 so the next group's first detail is
    ''' WhiteSmoke.
    ''' </summary>
    Private Sub GrpFTENPO_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrpFTENPO.Format
        sub店舗計ﾃﾞｰﾀ設定()

        mintShadeCnt = 0
    End Sub
    ''' <summary>
    ''' The same step for the breakdown footer, using the BUMON boxes and the same shading reset.
    ''' </summary>
    Private Sub GrpFBUMON_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrpFBUMON.Format
        sub部門計ﾃﾞｰﾀ設定()

        mintShadeCnt = 0

    End Sub
    ''' <summary>
    ''' Formats the current mRow_Main amounts into the Fields as text and derives two values from
    ''' them. Each column must convert with CDec, so a DBNull in KOSU, ARA_KIN or URKEI makes it
    ''' throw. Because Or evaluates both sides, even the zero check reads both columns.
    ''' </summary>
    Public Sub subﾃﾞｰﾀ設定()

        ' The pattern inserts group separators and prints no decimals, so 1234567 becomes
        ' "1,234,567", and the trailing 0 keeps a zero amount as "0".
        Fields("URKIN").Value = Format(mRow_Main("URKIN"), "####,###,##0")
        Fields("KOSU").Value = Format(mRow_Main("KOSU"), "####,###,##0")
        Fields("DKEI").Value = Format(mRow_Main("DKEI"), "####,###,##0")
        Fields("URKEI").Value = Format(mRow_Main("URKEI"), "####,###,##0")
        Fields("ARA_KIN").Value = Format(mRow_Main("ARA_KIN"), "####,###,##0")
        '粗利額（商品）=粗利額　÷　個数
        If CDec(mRow_Main("KOSU")) = 0 Or CDec(mRow_Main("ARA_KIN")) = 0 Then
            ' A zero KOSU would make the division fail, so the per-unit amount prints as 0. A zero
            ' ARA_KIN gives 0 without dividing.
            Fields("ARA_KIN_SUB").Value = Format(0, "####,###,##0")
        Else
            ' The per-unit amount is ARA_KIN divided by KOSU, rounded to a whole number by the
            ' pattern. For example, 1500 / 4 prints "375" and 1000 / 3 prints "333".
            Fields("ARA_KIN_SUB").Value = Format(CDec(mRow_Main("ARA_KIN")) / CDec(mRow_Main("KOSU")), "####,###,##0")
        End If
        ' The percentage is ARA_KIN / URKEI * 100 with two decimals. For example, 1000 / 3000
        ' gives "33.33%", and a zero in either value gives "0.00%" without dividing.
        If CDec(mRow_Main("URKEI")) = 0 Or CDec(mRow_Main("ARA_KIN")) = 0 Then
            Fields("ARARI").Value = Format(0, "###0.00") & "%"
        Else
            '粗利率（商品）=粗利額　÷　売上
            Fields("ARARI").Value = Format(CDec(mRow_Main("ARA_KIN")) / CDec(mRow_Main("URKEI")) * 100, "###0.00") & "%"
        End If

    End Sub
    '(店舗計ﾃﾞｰﾀ設定処理)
    Public Sub sub店舗計ﾃﾞｰﾀ設定()


        ' Reads the footer totals back from the text of their boxes as the section formats, so
        ' that text must convert with CDec; empty or non-numeric text throws. For example, totals
        ' of 2000 and 8000 give "25.00%".
        If CDec(txtTENPO_URKEI.Text) = 0 Or CDec(txtTENPO_ARA_KIN.Text) = 0 Then

            Me.txtTENPO_ARARI.Text = Format(0, "###0.00") & "%"

        Else

            ' Same rounding as the per-row percentage: two decimals followed by a percent sign.
            Me.txtTENPO_ARARI.Text = Format(CDec(txtTENPO_ARA_KIN.Text) / CDec(txtTENPO_URKEI.Text) * 100, "###0.00") & "%"

        End If


    End Sub

    '(部門計ﾃﾞｰﾀ設定処理)
    Public Sub sub部門計ﾃﾞｰﾀ設定()

        ' Same rule as the store footer, applied to txtBUMON_URKEI and txtBUMON_ARA_KIN. A zero in
        ' either prints "0.00%" instead of dividing.
        If CDec(txtBUMON_URKEI.Text) = 0 Or CDec(txtBUMON_ARA_KIN.Text) = 0 Then

            Me.txtBUMON_ARARI.Text = Format(0, "###0.00") & "%"

        Else

            ' For example, ARA_KIN 450 and URKEI 1800 give 450 / 1800 * 100, printed as "25.00%".
            Me.txtBUMON_ARARI.Text = Format(CDec(txtBUMON_ARA_KIN.Text) / CDec(txtBUMON_URKEI.Text) * 100, "###0.00") & "%"

        End If


    End Sub

End Class
