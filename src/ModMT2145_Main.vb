Option Explicit On

Imports System.Data.OracleClient
Imports System.Reflection

Module ModMT2145_Main

    Public gstrName As String = "APP_USER"   'ユーザＩＤ
    Public gstrVER As String = "Ver 2.30"    '履歴取得用ユーザー名、メッセージ出力用Verの変更のみでOK
    Public gstrPGMID As String = "MT2145" 'プログラムＩＤ MNデータ、DF等に書き込む場合に使用
    ''' <summary>
    ''' Only created here; nothing in this module opens or closes it.
    ''' </summary>
    Public mcnnMate As New OracleConnection     'DBのコネクション

    '環境ファイル項目 
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    Public glngIni担当者 As Long
    Public gintIni複数起動 As Integer
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String
    Public gintIni端末Level As Integer      '環境ファイルの端末Level 端末マスター参照
    Public gintIni担当Level As Integer      '環境ファイルの担当Level 端末マスター参照
    Public gintIniメンテMode As Integer     '環境ファイルのメンテモード
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer       '環境ファイルの印刷番号
    Public gintIni検索 As Integer          '環境ファイルの検索Level
    Public gintIni処理店舗 As Integer      '環境ファイルの処理Level
    Public gstrIniプリンター As String      '環境ファイルのDefaultプリンター
    Public gintIni週開始曜日 As Integer
    Public gintIniTotalPage As Integer     '環境ファイルのトータルページ表示Level
    Public gintSyohnTenpoLock As Integer
    Public gintSENMON As Integer
    Public gintColor_Select As Integer  'カラーマスター参照
    Public gintSize_Select As Integer   'サイズマスター参照
    ''' <summary>
    ''' Despite its comment, only declared here; no code in this module reads it.
    ''' </summary>
    Public gintini下代表示 As Integer    '環境ファイルの検索Level

    'レポートの格納先
    Public gstrAPL_PATH As String
    Public gintSTART_Date As Integer        '日付背景色開始日付
    Public gintSTART_Time As Integer        '締時間背景色開始日付

    Public gint期首 As Integer  '期首設定月
    Public gint締日 As Integer  '締日設定日
    Public gintPrintType As Integer  '0=All
    Public gblnItemTenpo As Boolean
    Public gblnAllTenpo As Boolean
    ''' <summary>
    ''' Holds a From/To pair of strings as entered.
    ''' </summary>
    Public Structure FromToData
        Dim strFrom As String
        Dim strTo As String
    End Structure
    ''' <summary>
    ''' Single shared UriData record; it holds one row's keys and amounts at a time.
    ''' </summary>
    Public gItemData As UriData
    Public Structure UriData
        Dim intTENPO As Integer
        Dim lngSyohn As Long
        Dim decUrkin As Decimal
        Dim intDbnri As Integer
        Dim intbunri As Integer
        Dim intBumon As Integer
        Dim intMaker As Integer
        Dim intClass As Integer
        Dim decKosu As Decimal
        Dim decDkei As Decimal
        Dim decUrkei As Decimal
        Dim decSori As Decimal
    End Structure

    Public gHeaderTitle As String
    Public gintRbnFlag As Integer
    Public gstrPrinterNm As String
    Public gHandle As IntPtr
    Public gintRbnFlag1 As Integer
    Public gintRbnFlag2 As Integer
    Public mblnFromTo As Boolean
    '----- プロジェクト内参照であい　-----
    Public gobjCommDB As New clsCommDB.mclsCommDB
    Public gobjTenpo As New clsTENPO.mclsTENPO
    Public gobjDbnri As New clsDBNRI.mclsDBNRI
    Public gobjBunri As New clsBUNRI.mclsBUNRI
    Public gobjBumon As New clsBUMON.mclsBUMON
    Public gobjRegmf As New clsREGMF.mclsREGMF
    Public gobjSystm As New clsSYSTM.mclsSYSTM
    Public gobjTanto As New clsTANTO.mclsTANTO
    Public gobjSiire As New clsSIIRE.mclsSIIRE
    Public gobjMaker As New clsMAKER.mclsMAKER
    Public gobjSyohn As New clsSYOHN.mclsSYOHN
    Public gobjKmf As New clsKMF.mclsKMF
    Public gobjClass As New clsCLASS.mclsCLASS
    Public gobjPassWord As New cls共通.mFrmPassWord
    Public gobj日付管理 As New cls共通.mCls日付管理
    Public gFrmMs_Get As New frmMASTER_GET.mfrmMASTER_GET
    Public gFrm集計明細 As New Frm集計明細.mFrm集計明細
    Public gFrmプリント範囲 As New Frmプリント範囲.mFrmプリント範囲
    Public gobjSNAME As New clsSNAME.mclsSNAME


    '----- プロジェクト内参照でない　-----
    '----- 画面　初期処理の色を設定　オレンジ=255,130,0----- 
    Public gcolF表示 As System.Drawing.Color = System.Drawing.Color.FromArgb(40, 255, 40)          '明るい緑
    Public gcolF即印字 As System.Drawing.Color = System.Drawing.Color.FromArgb(255, 130, 0)              'オレンジ
    Public gcolFＰＤＦ As System.Drawing.Color = System.Drawing.Color.FromArgb(255, 0, 130)              'ピンク
    Public gcolFＣＳＶ As System.Drawing.Color = System.Drawing.Color.FromArgb(0, 130, 255)              '水色
    Public gcolB表示 As System.Drawing.Color = System.Drawing.Color.FromArgb(190, 255, 190)          '明るい緑
    Public gcolB即印字 As System.Drawing.Color = System.Drawing.Color.FromArgb(255, 255, 190)              'オレンジ
    Public gcolBＰＤＦ As System.Drawing.Color = System.Drawing.Color.FromArgb(255, 190, 255)              'ピンク
    Public gcolBＣＳＶ As System.Drawing.Color = System.Drawing.Color.FromArgb(190, 255, 255)              '水色

    Public gdtbMain As New DataTable              'データテーブル
    Public gcntFP As New cntFkeyPanel.cntFkeyPanel
    Public gdtbTenpo As New DataTable
    Public gdtbDbnri As New DataTable
    Public gdtbBunri As New DataTable
    Public gdtbBumon As New DataTable
    Public gdtbSiire As New DataTable
    Public gdtbMaker As New DataTable
    Public gdtbTanto As New DataTable
    Public gdtbSyohn As New DataTable
    Public gdtbKmf As New DataTable
    Public gdtbClass As New DataTable
    ''' <summary>
    ''' VB array bounds are upper indices, so (20) gives 21 elements, 0 to 20; the same holds for
    ''' the arrays below.
    ''' </summary>
    Public gPara基本明細(20) As Frm集計明細.mFrm集計明細.基本項目
    Public gpara明細明細(12) As Frm集計明細.mFrm集計明細.明細項目
    Public gpara取得明細(50) As Frm集計明細.mFrm集計明細.取得項目
    Public gparaソート明細(5) As Frm集計明細.mFrm集計明細.ソート項目
    Public gudtCommandData(5) As Frmプリント範囲.mFrmプリント範囲.Command項目
    ''' <summary>
    ''' Upper bound 4, so five header records, indices 0 to 4.
    ''' </summary>
    Public gudt帳票ヘッダー項目Data As 帳票ヘッダー項目() = New 帳票ヘッダー項目(4) {}

    Public gudtチェックボックス項目Data(2) As Frmプリント範囲.mFrmプリント範囲.チェックボックス項目
    Public gudtラジオボックス項目Data(3) As Frmプリント範囲.mFrmプリント範囲.チェックボックス項目
    Public gudt項目Data(20) As Frmプリント範囲.mFrmプリント範囲.項目
    Public g日付管理 As New cls共通.mCls日付管理

    ''' <summary>
    ''' Thirty header names per record; fields left unset stay Nothing.
    ''' </summary>
    Public Structure 帳票ヘッダー項目
        Dim mstrHeaderNm1 As String           'ヘッダー名称1
        Dim mstrHeaderNm2 As String           'ヘッダー名称2 
        Dim mstrHeaderNm3 As String           'ヘッダー名称3
        Dim mstrHeaderNm4 As String           'ヘッダー名称4  
        Dim mstrHeaderNm5 As String           'ヘッダー名称5
        Dim mstrHeaderNm6 As String           'ヘッダー名称6
        Dim mstrHeaderNm7 As String           'ヘッダー名称7
        Dim mstrHeaderNm8 As String           'ヘッダー名称8
        Dim mstrHeaderNm9 As String           'ヘッダー名称9
        Dim mstrHeaderNm10 As String          'ヘッダー名称10  
        Dim mstrHeaderNm11 As String           'ヘッダー名称11
        Dim mstrHeaderNm12 As String           'ヘッダー名称12 
        Dim mstrHeaderNm13 As String           'ヘッダー名称13
        Dim mstrHeaderNm14 As String           'ヘッダー名称14  
        Dim mstrHeaderNm15 As String           'ヘッダー名称15
        Dim mstrHeaderNm16 As String           'ヘッダー名称16
        Dim mstrHeaderNm17 As String           'ヘッダー名称17
        Dim mstrHeaderNm18 As String           'ヘッダー名称18
        Dim mstrHeaderNm19 As String           'ヘッダー名称19
        Dim mstrHeaderNm20 As String          'ヘッダー名称20  
        Dim mstrHeaderNm21 As String           'ヘッダー名称21
        Dim mstrHeaderNm22 As String           'ヘッダー名称22
        Dim mstrHeaderNm23 As String           'ヘッダー名称23
        Dim mstrHeaderNm24 As String           'ヘッダー名称24
        Dim mstrHeaderNm25 As String           'ヘッダー名称25
        Dim mstrHeaderNm26 As String          'ヘッダー名称26   
        Dim mstrHeaderNm27 As String           'ヘッダー名称27
        Dim mstrHeaderNm28 As String           'ヘッダー名称28
        Dim mstrHeaderNm29 As String           'ヘッダー名称29
        Dim mstrHeaderNm30 As String          'ヘッダー名称30  
    End Structure

    ''' <summary>
    ''' Returns the store name for intCd. If fncTENPO_Check fails and message 87 can be read, the
    ''' message text is returned instead; otherwise the result is an empty string. The department,
    ''' category, maker and class helpers below use the same pattern on their own objects.
    ''' </summary>
    Public Function gFnc店舗名称取得(ByVal intCd As Integer) As String
        Dim blnRtn As Boolean
        Dim strName As String = ""

        With gobjTenpo
            .mintKAISYA = gintIni会社
            .mintCD = intCd
            blnRtn = .fncTENPO_Check()
            If blnRtn = True Then
                strName = .mstrTENPO_Name
            Else
                With gobjCommDB
                    If .FncGET_MSG(87, 87) = True Then
                        strName = .mstrMsg_1
                    End If
                End With
            End If
        End With
        Return strName
    End Function

    Public Function gFnc部門名称取得(ByVal intCd As Integer) As String
        Dim blnRtn As Boolean
        Dim strName As String = ""

        With gobjBumon
            .mintKaisya = gintIni会社
            .mintCd = intCd
            blnRtn = .fncBumon_Check()
            If blnRtn = True Then
                strName = .mstrBumon_Name
            Else
                With gobjCommDB
                    If .FncGET_MSG(87, 87) = True Then
                        strName = .mstrMsg_1
                    End If
                End With
            End If
        End With
        Return strName
    End Function

    Public Function gFnc分類名称取得(ByVal intCd As Integer) As String
        Dim blnRtn As Boolean
        Dim strName As String = ""

        With gobjBunri
            .mintKAISYA = gintIni会社
            .mintCD = intCd
            blnRtn = .fncBUNRI_Check()
            If blnRtn = True Then
                strName = .mstrBUNRI_Name
            Else
                With gobjCommDB
                    If .FncGET_MSG(87, 87) = True Then
                        strName = .mstrMsg_1
                    End If
                End With
            End If
        End With
        Return strName
    End Function

    Public Function gFncﾒｰｶｰ名称取得(ByVal intCd As Integer) As String
        Dim blnRtn As Boolean
        Dim strName As String = ""

        With gobjMaker
            .mintKaisya = gintIni会社
            .mintCd = intCd
            blnRtn = .fncMaker_Check()
            If blnRtn = True Then
                strName = .mstrMaker_Name
            Else
                With gobjCommDB
                    If .FncGET_MSG(87, 87) = True Then
                        strName = .mstrMsg_1
                    End If
                End With
            End If
        End With
        Return strName
    End Function

    Public Function gFncｸﾗｽ名称取得(ByVal intCd As Integer) As String
        Dim blnRtn As Boolean
        Dim strName As String = ""

        With gobjClass
            .mintKaisya = gintIni会社
            .mintCd = intCd
            blnRtn = .fncClass_Check()
            If blnRtn = True Then
                strName = .mstrClass_Name
            Else
                With gobjCommDB
                    If .FncGET_MSG(87, 87) = True Then
                        strName = .mstrMsg_1
                    End If
                End With
            End If
        End With
        Return strName
    End Function

    ''' <summary>
    ''' Unlike the other name helpers, this one calls sub商品_Clear_All first, so fields left by an
    ''' earlier product lookup are not reused. A store code of 99999 is sent as store 0.
    ''' </summary>
    Public Function gFnc商品名称取得(ByVal intTenpo As Integer, ByVal lngCd As Long) As String
        Dim blnRtn As Boolean
        Dim strName As String = ""

        With gobjSyohn
            .sub商品_Clear_All()
            .mudtSYOHN(0).mintKAISYA = gintIni会社
            ' 99999 maps to store 0 here and in FncHINCOSI_GET; any other value is passed through
            ' unchanged.
            If intTenpo = 99999 Then
                .mudtSYOHN(0).mintTENPO = 0
            Else
                .mudtSYOHN(0).mintTENPO = intTenpo
            End If
            .mudtSYOHN(0).mlngCD = lngCd
            blnRtn = .fnc商品_get()
            If blnRtn = True Then
                strName = .mudtSYOHN(0).mstrNM
            Else
                With gobjCommDB
                    If .FncGET_MSG(87, 87) = True Then
                        strName = .mstrMsg_1
                    End If
                End With
            End If
        End With
        Return strName
    End Function
    ''' <summary>
    ''' Loads the product into gobjSyohn slot 0 and builds one fixed-width line: part number in 15
    ''' bytes, a space, color in 10 bytes, a space, size in 10 bytes, at most 37 bytes in all. If
    ''' the product is not found, it returns an empty string, not the message-87 text.
    ''' </summary>
    Public Function FncHINCOSI_GET(ByVal intTenpo As Integer, ByVal lngJAN As Long) As String
        Dim strData As String = ""
        If intTenpo = 99999 Then
            intTenpo = 0
        End If
        With gobjSyohn
            .sub商品_Clear_All()
            .mudtSYOHN(0).mintKAISYA = gintIni会社
            .mudtSYOHN(0).mintTENPO = intTenpo
            .mudtSYOHN(0).mlngCD = lngJAN
            If .fnc商品_get = True Then
                ' Padding with spaces before the cut makes a short value fill the column: part
                ' number "A12" plus 15 spaces is 18 bytes, which is cut to 15 bytes, leaving "A12"
                ' and 12 spaces.
                strData = strData & Fncバイトカット(FncHINBAN_GET() & "               ", 15)
                strData = strData & " " & Fncバイトカット(FncCOLOR_GET() & "          ", 10)
                strData = strData & " " & Fncバイトカット(FncSIZE_GET() & "          ", 10)
            End If
        End With
        Return strData
    End Function
    ''' <summary>
    ''' Reads the maker code from the product already loaded in slot 0. It returns an empty string
    ''' when the code is 0 or less or the maker check fails; there is no message fallback.
    ''' </summary>
    Public Function FncMAKER_GET() As String
        Dim strData As String = ""
        With gobjSyohn
            If .mudtSYOHN(0).mintMAKER > 0 Then
                gobjMaker.mintKaisya = gintIni会社
                gobjMaker.mintCd = .mudtSYOHN(0).mintMAKER
                If gobjMaker.fncMaker_Check = True Then
                    strData = gobjMaker.mstrMaker_Name
                End If
            End If
        End With
        Return strData
    End Function
    ''' <summary>
    ''' Returns the part number from whatever product slot 0 currently holds, so it depends on a
    ''' prior product load.
    ''' </summary>
    Public Function FncHINBAN_GET() As String
        Dim strData As String = ""
        With gobjSyohn
            strData = .mudtSYOHN(0).mstrHINBAN
        End With
        Return strData
    End Function
    ''' <summary>
    ''' When gintColor_Select is 1, the color text on the product record is used. Otherwise the
    ''' color number is looked up in gobjSNAME with main key 8. A number of 0 or less, or a failed
    ''' lookup, gives an empty string.
    ''' </summary>
    Public Function FncCOLOR_GET() As String
        Dim strData As String = ""
        With gobjSyohn
            If gintColor_Select = 1 Then
                strData = .mudtSYOHN(0).mstrCOLOR
            Else
                If .mudtSYOHN(0).mintCOLONO > 0 Then
                    gobjSNAME.mintKaisya = gintIni会社
                    gobjSNAME.mintMain = 8
                    gobjSNAME.mlngSub = .mudtSYOHN(0).mintCOLONO
                    If gobjSNAME.fncSname_Check = True Then
                        strData = gobjSNAME.mstrSname_Name
                    End If
                End If
            End If
        End With
        Return strData
    End Function
    ''' <summary>
    ''' Same scheme as FncCOLOR_GET, using gintSize_Select, the size text or size number, and main
    ''' key 6.
    ''' </summary>
    Public Function FncSIZE_GET() As String
        Dim strData As String = ""
        With gobjSyohn
            If gintSize_Select = 1 Then
                strData = .mudtSYOHN(0).mstrSSIZE
            Else
                If .mudtSYOHN(0).mintSIZENO > 0 Then
                    gobjSNAME.mintKaisya = gintIni会社
                    gobjSNAME.mintMain = 6
                    gobjSNAME.mlngSub = .mudtSYOHN(0).mintSIZENO
                    If gobjSNAME.fncSname_Check = True Then
                        strData = gobjSNAME.mstrSname_Name
                    End If
                End If
            End If
        End With
        Return strData
    End Function
    ''' <summary>
    ''' Cuts strDATA to at most intBYTE bytes in Shift_JIS, which the callers use to build columns
    ''' of fixed byte width. Text that already fits is returned unchanged and is not padded; a
    ''' Nothing input yields an empty string.
    ''' </summary>
    Private Function Fncバイトカット(ByVal strDATA As String, ByVal intBYTE As Integer) As String

        Dim intBYTE2 As Integer
        Dim strValue As String = ""
        Dim sjisEnc As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        If strDATA = Nothing Then
        Else
            ' Bytes are counted, not characters, so a two-byte character takes two of the intBYTE
            ' bytes.
            intBYTE2 = sjisEnc.GetByteCount(strDATA)
            If intBYTE2 <= intBYTE Then
                strValue = strDATA
            Else
                Dim bytes() As Byte = sjisEnc.GetBytes(strDATA)

                ' The cut is made on the byte array, so it can fall between the two bytes of one
                ' character.
                strValue = sjisEnc.GetString(bytes, 0, intBYTE)
                ' When the decoded cut ends in ・, it is redone one byte shorter. A real ・ at the
                ' limit is dropped the same way, and the result may then be one byte narrower than
                ' intBYTE.
                If strValue.EndsWith("・") = True Then
                    strValue = sjisEnc.GetString(bytes, 0, intBYTE - 1)
                End If
            End If
        End If

        Return strValue

    End Function

End Module
