' Holds the shared state of the order-data screens and the routines that load it and print from
' it. fncStartMain must run first: it configures gobjCommDB, which the caller must already have
' created, and copies the XML start-up settings into the gIni fields. fncInitDB then opens the
' connection, hands it and gobjCommDB to every shared master and data object, and loads system and
' option settings into further globals. The remaining routines read those globals: fncAdd仕入バラ and
' fncCheck_Bara expand set products through the set master, and fnc表示MrsGrid fills a grid from
' gudtMeisai. fncMakePrintSQL or fncMakeNowSQL builds a query that fncPrint runs into gdtbPrint or
' gdtbMonitor before it shows a report.
Imports GrapeCity.ActiveReports

''' <summary>
''' Every field here is Public inside a Friend module, so any form of the program reads and writes
''' it directly. Values persist until some caller assigns them again; fncInitDB is where most option
''' fields get reassigned.
''' </summary>
Friend Module modH0302NS

    '*****************************************************************************************************
    'NAME           : modH0302NS.vb
    'FUNCTION       : 共通関数(処理選択画面メイン)
    'FUNCTION 一覧  : 
    '       Public Function fncStartMain() As Boolean                                               '開始
    '       Public Function fncInitDB() As String                                                   'DBオープン
    '       Friend Sub subClearT( ByRef udtT As ClsSITZ.Data_T )
    '       Public Function fncAdd仕入バラ
    '*****************************************************************************************************

    Public gintIni会社 As Integer
    ''' <summary>
    ''' The gIni fields hold copies of the start-up XML settings. They stay at their type defaults
    ''' (0, Nothing, False) until fncStartMain succeeds, and fncInitDB relies on gintIni会社 already
    ''' holding the company code.
    ''' </summary>
    Public gintIni店舗 As Integer                                           '##0043
    Public gstrIni名称 As String                                            '##0043
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String                                        '##0043
    Public glngIni担当者 As Long
    Public gintIni複数起動 As Integer
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String                                   '##0051
    Public gstrIniCSV_READ_PATHLast As String                               '##0051
    Public gintIniCSV_READ_Last As Integer                                  '##0051
    Public gstrIniCSV_WRITE_PATH As String                                  '##0051
    Public gstrIniCSV_WRITE_PATHLast As String                              '##0051
    Public gintIniCSV_WRITE_Last As Integer                                 '##0051
    Public gstrIniEXCEL_PATH As String                                      '##0051
    Public gstrIniPDF_PATH As String                                        '##0051
    Public gstrIniLOG_PATH As String                                        '##0051
    Public gstrIniLOG As String                                             '##0051
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer                                      '##0044
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer                                           '##0042
    Public gintIni処理店舗 As Integer
    Public gintIni週開始曜日 As Integer
    Public gintIni合計検証 As Integer
    Public gintIni複数実行 As Integer                                       '##0002
    Public gintIni履歴実行 As Integer                                       '##0005
    Public gintIniMATE As Integer                                           '##0040
    Public gintIni発仕分配 As Integer                                       '##0064 自動的に発仕分配起動
    Public gintIni伝票変更Pass As Integer                                   '##0064
    Public gintIni伝票削除Pass As Integer                                   '##0064
    Public gintIni下代表示 As Integer                                       ' ###0078

    Public gstrVER As String = ""

    ''' <summary>
    ''' Set by fncStartMain to the executable's folder and handed to gobjCommDB as its path before
    ''' the common start routine runs.
    ''' </summary>
    Public gstrAPL_PATH As String                                           '##0051
    Public Const C_本部店舗 As Integer = 99999                              '##0037 

    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer

    ''' <summary>
    ''' The 項目 arrays below use these constants as upper bounds, so each array holds one more
    ''' element than the constant: indexes 0 to 14 and 0 to 13.
    ''' </summary>
    Public Const C_MAX_項目0301 As Integer = 14

    Public Const C_MAX_項目0302 As Integer = 13                             '##0048
    Public Const C_MAX_Fkey As Integer = 24                                 '##0058

    Public Const C_SIZE_INIT As Integer = 5                                 '##0028

    'FunctionKey
    Public Const F終了 As Integer = 1
    Public Const F中止 As Integer = 3
    Public Const Fモニター As Integer = 4
    Public Const Fフリー As Integer = 5
    Public Const F新規 As Integer = 6
    Public Const F変更 As Integer = 7
    Public Const F削除 As Integer = 8
    Public Const F印刷 As Integer = 9
    Public Const F商品 As Integer = 10
    Public Const F検索 As Integer = 11
    Public Const F実行 As Integer = 12
    Public Const F担当 As Integer = 13
    Public Const F印刷ｸﾘｱ As Integer = 15                                  '##0041
    Public Const F設定 As Integer = 17                                      '##0047
    Public Const F履歴 As Integer = 19                                      '##0049


    ''' <summary>
    ''' Detail lines, used 1-based: fnc表示MrsGrid reads gudtMeisai(n) for grid row n-1, so element 0
    ''' is never shown and the array must reach at least the grid's row count.
    ''' </summary>
    Public gudtMeisai() As ClsSITZ.ClsSITZ.Data_M

    Public gudtIniValue() As MasterInfo
    ''' <summary>
    ''' Document totals record; subClearT is the routine that zeroes a Data_T of this kind.
    ''' </summary>
    Public gudtGoukei As ClsSITZ.ClsSITZ.Data_T


    Public gintTAXKUBN As Integer                                           '##0007
    Public gintTAXCOMP As Integer                                           '##0007
    ''' <summary>
    ''' gintLockDate and gint端数処理 are filled from the system master record in fncInitDB.
    ''' </summary>
    Public gintLockDate As Integer
    Public gintReadMax As Integer
    Public gint端数処理 As Integer

    Public gint発注区分 As Integer                                          '##0019
    Public gint発注方法 As Integer                                          '##0019
    Public gblnFlgGuidMsg残す As Boolean = False


    Public gudtHACY_Key() As clsHACY.ClsHACY.Data_Key                       '##0017
    Public gudtHACY_M() As clsHACY.ClsHACY.Data_M                           '##0029

    Public gdtbHACY As New DataTable                                        '##0024

    ''' <summary>
    ''' Stays at 100 unless the system master supplies a positive slip line count in fncInitDB.
    ''' </summary>
    Public gintMAX仕入伝票行 As Integer = 100                               '##0018
    ''' <summary>
    ''' The option flags from here on keep these initial values until fncInitDB reads each one from
    ''' the option-name table. When a read fails the initial value stays, so these are the effective
    ''' settings on a database without the entries.
    ''' </summary>
    Public gblnUse As Boolean = True                                        '##0020
    Public gblnDiffSiire As Boolean = True                                  '##0033
    Public gblnInAllTenpo As Boolean = False                                '##0033
    Public gbln数量小数桁 As Boolean = False                                '##0032　数量小数桁使用　
    ''' <summary>
    ''' When 1, set-master lookups, the SYOHN join in both SQL builders and the rate query in Get掛率
    ''' use store 0 instead of the working store; fncInitDB also passes the value on to gobjSYOHN.
    ''' </summary>
    Public gintSyohnTenpoLock As Integer = 0                                '40
    Public gblnMT1210 As Boolean = False                                    '58
    Public gblnModeASP As Boolean = False                                   '62
    Public gintRound原価 As Integer = 0                                     '63
    Public gintRound売価 As Integer = 0                                     '63
    Public gintPricePrint As Integer = 0                                    '61
    Public gintS_DateMode As Integer = 0                                    '68
    Public gintSyohnSelectMode As Integer = 0                               '90
    Public gint原価変更 As Integer = 0                                      '104
    Public gstr原価DateStart As String = ""                                 '108
    Public gstr原価DateEnd As String = ""                                   '##0095
    Public gblnEnableDKIN As Boolean = False                                '##0098
    Public gblnUpdateHedda As Boolean = False                               ' ###0091
    Public gblnEnableLockDate_SDate As Boolean = True                       '##0107 
    Public gblnEnableLockDate_DDate As Boolean = True                       '##0127
    Public gblnNonCheckS_DATE As Boolean = False                            '##0115 
    Public gintCheckDDATE As Integer = 0                                    '##0175
    Public gint返品DDATE As Integer = 0                                     '##0175

    ''' <summary>
    ''' Only when True does fnc表示MrsGrid add the order-quantity tooltip and memo and lock lines
    ''' whose quantity is zero or negative.
    ''' </summary>
    Public gblnNewType As Boolean = True

    'カーソルの位置を固定
    Public gintDispSort_03 As Integer = 0                                   'Ａグリッド 単価発注
    ''' <summary>
    ''' The gintDispSort values are loaded by fncInitDB from option entries 101 to 114. Each starts
    ''' at 0 and is reset to 0 before loading. They are copied onto the master-get form only when
    ''' its version test passes.
    ''' </summary>
    Public gintDispSort_07 As Integer = 0                                   'Ａグリッド 売上率
    Public gintDispSort_06 As Integer = 0                                   'Ａグリッド 売価発注
    Public gintDispSort_05 As Integer = 0                                   'Ａグリッド 消費税率
    Public gintDispSort_08 As Integer = 0                                   'Ａグリッド 消費税額
    Public gintDispSort_09 As Integer = 0                                   'Ａグリッド 売価計
    Public gintDispSort_14 As Integer = 0                                   'Ａグリッド 売価在庫

    Public gintDispSort_22 As Integer = 0                                   'Ｂグリッド 単価発注
    Public gintDispSort_23 As Integer = 0                                   'Ｂグリッド 売価発注

    Public gintDispSort_1308 As Integer = 0                                 '一覧表２
    Public gintDispSort_1306 As Integer = 0                                 '一覧表３
    Public gintDispSort_1303 As Integer = 0                                 '一覧表１

    Public gintDispSort_10 As Integer = 0                                   ' ###0088 帳合リスト
    Public gintDispSort_04 As Integer = 0                                   ' ###0088 消費税区分リスト

    ''' <summary>
    ''' Starts as Nothing and is never created in this module, so the caller must assign an instance
    ''' before fncStartMain, which dereferences it on its first lines.
    ''' </summary>
    Public gobjCommDB As clsCommDB.mclsCommDB = Nothing
    Public gstrPGMID As String = "H0302NS"
    ''' <summary>
    ''' These shared master and data objects are created with the module. They receive their
    ''' connection and gobjCommDB only in fncInitDB, so none of them may query before that runs.
    ''' </summary>
    Public gobjTanto As New clsTANTO.mclsTANTO
    Public gobjTenpo As New clsTENPO.mclsTENPO
    Public gobjSYOHN As New clsSYOHN.mclsSYOHN '##0007
    Public gobjSiire As New clsSIIRE.mclsSIIRE
    Public gobjBumon As New clsBUMON.mclsBUMON
    Public gobjSETMF As New clsSETMF.mclsSETMF
    Public gobjTaxmf As New clsTAXMF.mclsTAXMF                              '##0008　消費税マスタ
    Public gobjSystem As New clsSYSTM.mclsSYSTM
    Public gobjEosCd As New clsEOSCD.mclsEOSCD
    Public gobjSITZ As New ClsSITZ.ClsSITZ

    Public gobjHACY As New clsHACY.ClsHACY                                  '##0017

    Public gFrmMs_Get As New frmMASTER_GET.mfrmMASTER_GET
    Public gobjPassWord As New cls共通.mFrmPassWord

    Public gobj共通TAX As New cls共通.mclsTAX
    Public gobj共通JAN As New cls共通.mClsＪＡＮ管理
    Public gobj共通4Out5in As New cls共通.mcls4Out5in
    Public mobjDENP_Get As New frmDENP_GET.mFrmDENP_GET

    ''' <summary>
    ''' Created on first use by fncPrint and passed again to the query on each later call; one table
    ''' serves print runs, the other monitor runs.
    ''' </summary>
    Public gdtbPrint As DataTable = Nothing
    Public gdtbMonitor As DataTable = Nothing
    Public gstrIniプリンター As String = ""                               'プリンターの設定

    ''' <summary>
    ''' Foreground colours, background colours and the captions further down come as one set per
    ''' processing mode: free, new, change, delete and print.
    ''' </summary>
    Public gcolFフリー As Color = Color.Black
    Public gcolF新規 As Color = Color.Blue
    Public gcolF変更 As Color = Color.FromArgb(255, 130, 0)
    Public gcolF削除 As Color = Color.FromArgb(255, 0, 130)
    Public gcolF印字 As Color = Color.FromArgb(0, 130, 255)

    Public gcolBフリー As Color = Color.FromArgb(235, 235, 235)
    Public gcolB新規 As Color = Color.LightCyan
    Public gcolB変更 As Color = Color.FromArgb(255, 255, 190)
    Public gcolB削除 As Color = Color.FromArgb(255, 190, 255)
    Public gcolB印字 As Color = Color.FromArgb(190, 255, 255)

    Public gstrフリー処理 As String = ""
    Public gstr新規処理 As String = "[ 新規処理 ]"
    Public gstr変更処理 As String = "[ 変更処理 ]"
    Public gstr削除処理 As String = "[ 削除処理 ]"
    Public gstr印字処理 As String = "[ 印字処理 ]"

    Public gudt項目Data0301(C_MAX_項目0301) As 項目                         '発注データ入力
    Public gudt項目Data0302(C_MAX_項目0302) As 項目                         '発注データ変更･削除(明細)

    ''' <summary>
    ''' Current processing mode. fncPrint and fnc表示MrsGrid branch on it, and it starts as new.
    ''' </summary>
    Public genmMode As 処理Mode = 処理Mode.新規

    Public Enum 処理Mode
        新規 = 0
        変更 = 1
        削除 = 2
    End Enum

    ''' <summary>
    ''' Settings for one screen item; gudt項目Data0301 and gudt項目Data0302 hold one element per item.
    ''' </summary>
    Structure 項目
        Public strName As String
        Public intLevel As Integer
        Public intInit As Integer
        Public intIndex As Integer
        Public intTabStop As Integer
        Public intFocus As Integer
        Public strNewSet As String
        Public strMemo1 As String
        Public strMemo2 As String
    End Structure

    ''' <summary>
    ''' Cost and selling prices in three forms, plus product and department names. The members are
    ''' declared with Dim, which inside a Structure makes them Public.
    ''' </summary>
    Structure MasterInfo
        Dim decDKIN As Decimal
        Dim decDKINS As Decimal
        Dim decDKINN As Decimal
        Dim decUKIN As Decimal
        Dim decUKINS As Decimal
        Dim decUKINN As Decimal
        Dim strJAN_NM As String
        Dim strBUMON_NM As String
    End Structure

    Public Enum KeyCtrl
        区分 = 2
        委託仕入 = 3
        特売仕入 = 4
        伝票印刷 = 5
        店舗 = 6
        仕入先 = 7
        担当者 = 8
        備考 = 9
        帳合先 = 10
        処理日付 = 11
        伝票日付 = 12
        伝票番号 = 13
        発注伝番 = 14
    End Enum


    '*****************************************************************************************************
    'NAME           : fncStartMain()
    'FUNCTION       : 開始
    'PARAMETER      :
    '   I  ( N/A )  :
    '   O  ( N/A )  :
    'RETURN-VALUE   :
    '       Boolean
    '*****************************************************************************************************
    Public Function fncStartMain() As Boolean

        ' Returns False after showing a message when the common start routine fails, and then
        ' leaves every gIni field untouched. On success it copies each XML setting and returns
        ' True. It must run before fncInitDB, which uses gintIni会社 and the configured gobjCommDB.
        Dim strMSG As String = ""


        'APL PATH
        gstrAPL_PATH = Application.StartupPath
        ' Path and program ID are set before pfc共通開始 is called, so the common start routine
        ' already sees them.
        gobjCommDB.mstrPATH = gstrAPL_PATH
        gobjCommDB.mstrPGMID = gstrPGMID

        If Not gobjCommDB.pfc共通開始(Nothing) Then
            strMSG = "プログラム開始できませんでした。強制終了いたします。"
            MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        ' Straight copies with no range checks; each field takes whatever Xml初期設定 holds for that
        ' setting.
        gintIni会社 = gobjCommDB.Xml初期設定.Xml会社
        gintIni店舗 = gobjCommDB.Xml初期設定.Xml店舗                            '##0043
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称                            '##0043
        gintIni端末 = gobjCommDB.Xml初期設定.Xml端末
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称                    '##0043
        glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者
        gintIni複数起動 = gobjCommDB.Xml初期設定.Xml複数起動

        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル

        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH         '##0051
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = gobjCommDB.Xml初期設定.XmlCSV_READ_Last          '##0051
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH        '##0051
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last        '##0051
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH                '##0051
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH                    '##0051
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH                    '##0051
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG                              '##0051
        gintIni端末Level = gobjCommDB.Xml初期設定.Xml端末Level
        gintIni担当Level = gobjCommDB.Xml初期設定.Xml担当Level                  '##0044
        gintIniメンテMode = gobjCommDB.Xml初期設定.XmlメンテMode
        gblnIni実行chk = gobjCommDB.Xml初期設定.Xml実行チェック
        gintIniSuperPassWord = gobjCommDB.Xml初期設定.XmlSuperPassWord
        gintIniPrintNo = gobjCommDB.Xml初期設定.XmlPrintNo
        gintIni検索 = gobjCommDB.Xml初期設定.Xml検索                            '##0042
        gintIni処理店舗 = gobjCommDB.Xml初期設定.Xml処理店舗
        gintIni週開始曜日 = gobjCommDB.Xml初期設定.Xml週開始曜日
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni合計検証 = gobjCommDB.Xml初期設定.Xml合計検証
        gintIni複数実行 = gobjCommDB.Xml初期設定.Xml複数実行                   '##0002
        gintIni履歴実行 = gobjCommDB.Xml初期設定.Xml履歴実行                   '##0005
        gintIniMATE = gobjCommDB.Xml初期設定.XmlMATE                            '##0040
        gintIni発仕分配 = gobjCommDB.Xml初期設定.Xml発仕分配                    '##0064
        gintIni伝票変更Pass = gobjCommDB.Xml初期設定.Xml伝票変更Pass            '##0064
        gintIni伝票削除Pass = gobjCommDB.Xml初期設定.Xml伝票削除Pass            '##0064
        gintIni下代表示 = gobjCommDB.Xml初期設定.Xml下代表示                    ' ###0078

        Return True
    End Function


    '*****************************************************************************************************
    'NAME           : fncInitDB()
    'FUNCTION       : DBオープン
    'PARAMETER      : 
    '   I  ( N/A )  :                                                       
    '   O  ( N/A )  : 
    'RETURN-VALUE   : 
    '       String
    '*****************************************************************************************************
    Public Function fncInitDB() As String

        ' ###0070 fncInitDB()をまるまる微調整

        Dim strMsg As String
        ' Returns an empty string on success, or a message to show before the program ends;
        ' callers tell the two apart by the string alone. The order matters: the connection is
        ' opened and shared first, then the system master is read, then each option entry, and
        ' last the display-sort values are pushed to the master-get form.
        Dim objSYSTM As clsSYSTM.mclsSYSTM
        Dim objSNAME As clsSNAME.mclsSNAME

        ' AndAlso makes pfcDBOpen run only when the connection is closed; a connection that is
        ' already open is reused as it is.
        If gobjCommDB.mcnnMate.State = ConnectionState.Closed _
        AndAlso (Not gobjCommDB.pfcDBOpen()) Then

            strMsg = "データベースに接続できませんでした。強制終了いたします。"
            Return strMsg

        End If

        ' Every shared object is given the same connection object from gobjCommDB, so they all
        ' query through it.
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
        gobjSYOHN.mcnnMate = gobjCommDB.mcnnMate                            '##0007
        gobjSiire.mcnnMate = gobjCommDB.mcnnMate
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate
        gobjSETMF.mcnnMate = gobjCommDB.mcnnMate
        gobjTaxmf.mcnnMate = gobjCommDB.mcnnMate                                '##0008　消費税マスタ
        gobjSystem.mcnnMate = gobjCommDB.mcnnMate
        gobjEosCd.mcnnMate = gobjCommDB.mcnnMate

        gobjSITZ.mcnnMate = gobjCommDB.mcnnMate                                 '発注データ


        gobjHACY.mcnnMate = gobjCommDB.mcnnMate                                 '##0017

        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate                               'マスター入力用Get 
        mobjDENP_Get.mcnnMate = gobjCommDB.mcnnMate                             'マスター入力用Get 

        gobjTanto.mobjcommDB = gobjCommDB
        gobjTenpo.mobjcommDB = gobjCommDB
        gobjSYOHN.mobjcommDB = gobjCommDB                                       '##0007
        gobjSiire.mobjcommDB = gobjCommDB
        gobjBumon.mobjcommDB = gobjCommDB
        gobjSETMF.mobjcommDB = gobjCommDB
        gobjTaxmf.mobjcommDB = gobjCommDB                                       '##0008　消費税マスタ
        gobjSystem.mobjcommDB = gobjCommDB
        gobjEosCd.mobjcommDB = gobjCommDB

        gobjSITZ.mobjcommDB = gobjCommDB                                        '発注データ

        gobjHACY.mobjcommDB = gobjCommDB                                        '##0017

        gFrmMs_Get.mobjCmn = gobjCommDB                                         'マスター入力用Get
        mobjDENP_Get.gobjCommDB = gobjCommDB                                    'マスター入力用Get


        ' Start date and time are taken from gobjCommDB once pfcGetSysdate has run; they are read
        ' only here.
        gobjCommDB.pfcGetSysdate()
        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time

        ' objSYSTM is a second variable for gobjSystem. Setting it to Nothing later drops only the
        ' local variable and leaves gobjSystem as it is. The record is cleared before the company
        ' alone is set as the key.
        objSYSTM = gobjSystem
        objSYSTM.subシステム_Clear_All()

        objSYSTM.mudtSYSTM(0).mintKAISYA = gintIni会社

        ' A failed system-master read ends initialisation with a message, and none of the option
        ' entries below is then read.
        If objSYSTM.fncシステム_get() Then
            gintLockDate = objSYSTM.mudtSYSTM(0).mintSIRLOCK
            gint端数処理 = objSYSTM.mudtSYSTM(0).mintHASU

        Else

            strMsg = "システムマスター情報の取得に失敗しました。強制終了します。"
            Return strMsg

        End If

        '##0018start
        If 0 < objSYSTM.mudtSYSTM(0).mintSIDENGYO Then
            ' A line count of zero or less keeps the default: 60 replaces 100, while 0 leaves 100.
            gintMAX仕入伝票行 = objSYSTM.mudtSYSTM(0).mintSIDENGYO
        End If
        '##0018end

        objSYSTM = Nothing

        ' One option-name object serves every lookup below. Before each fncその他名_get the company,
        ' main key 999 and a sub key are written again, because element 0 carries both the search
        ' key and the result.
        objSNAME = New clsSNAME.mclsSNAME
        objSNAME.mcnnMate = gobjCommDB.mcnnMate
        objSNAME.mobjcommDB = gobjCommDB

        ' ###0020 start
        objSNAME.mudtSNAME(0).mintKAISYA = gintIni会社
        objSNAME.mudtSNAME(0).mintMAIN = 999
        objSNAME.mudtSNAME(0).mlngSUB = 23                                  '発注伝票選択モード

        ' Defaults to True. A positive value turns it off; a failed lookup, or a value of 0 or
        ' below, keeps it on.
        gblnUse = True

        If objSNAME.fncその他名_get() Then
            If 0 < objSNAME.mudtSNAME(0).mdecVALUE1 Then
                gblnUse = False
            End If
        End If
        ' ###0020 end

        '##0033
        objSNAME.mudtSNAME(0).mintKAISYA = gintIni会社
        objSNAME.mudtSNAME(0).mintMAIN = 999
        objSNAME.mudtSNAME(0).mlngSUB = 24                                  '#### =0:仕入先は同一/=1:仕入先は異なる

        ' Same pattern: a positive value sets it False, and anything else keeps True.
        gblnDiffSiire = True

        If objSNAME.fncその他名_get() Then
            If 0 < objSNAME.mudtSNAME(0).mdecVALUE1 Then
                gblnDiffSiire = False
            End If
        End If

        '##0033
        objSNAME.mudtSNAME(0).mintKAISYA = gintIni会社
        objSNAME.mudtSNAME(0).mintMAIN = 999
        objSNAME.mudtSNAME(0).mlngSUB = 27                                 '##0033=1:全店選択
        ' This one has the reverse sense of the two above: only a positive value makes it True.
        gblnInAllTenpo = False

        If objSNAME.fncその他名_get() Then
            If 0 < objSNAME.mudtSNAME(0).mdecVALUE1 Then
                gblnInAllTenpo = True
            End If
        End If
        '##0032
        objSNAME.mudtSNAME(0).mintKAISYA = gintIni会社
        objSNAME.mudtSNAME(0).mintMAIN = 999
        objSNAME.mudtSNAME(0).mlngSUB = 34                                 '##0032 数量小数桁使用　=1:使用
        gbln数量小数桁 = False

        If objSNAME.fncその他名_get() Then
            If 0 < objSNAME.mudtSNAME(0).mdecVALUE1 Then
                gbln数量小数桁 = True
            End If
        End If

        ' ###0040　fncその他名_get の前に　.mintKAISYA 等 がないと　まともな値がとれてこない
        '  ###0040
        objSNAME.mudtSNAME(0).mintKAISYA = gintIni会社
        objSNAME.mudtSNAME(0).mintMAIN = 999
        objSNAME.mudtSNAME(0).mlngSUB = 40                                  '##0040　１ならジェネリック＝>商品検索項目変更
        gintSyohnTenpoLock = 0
        If objSNAME.fncその他名_get() Then
            ' Unlike the flags above, this value is kept as a number through CInt, which rounds
            ' halves to even (2.5 becomes 2). It is then pushed into gobjSYOHN.
            gintSyohnTenpoLock = CInt(objSNAME.mudtSNAME(0).mdecVALUE1)
        End If
        gobjSYOHN.mintSyohnTenpoLock = gintSyohnTenpoLock

        '##0058
        objSNAME.mudtSNAME(0).mintKAISYA = gintIni会社
        objSNAME.mudtSNAME(0).mintMAIN = 999
        objSNAME.mudtSNAME(0).mlngSUB = 58                              '##0058 0以外ならMT1210使用
        gblnMT1210 = False
        ' And does not short-circuit, so the value test runs even when the lookup fails and reads
        ' whatever element 0 then holds. The flag becomes True only when both tests hold.
        If True = objSNAME.fncその他名_get() And
           0 < objSNAME.mudtSNAME(0).mdecVALUE1 Then
            gblnMT1210 = True
        End If

        '##0061
        objSNAME.mudtSNAME(0).mintKAISYA = gintIni会社
        objSNAME.mudtSNAME(0).mintMAIN = 999
        objSNAME.mudtSNAME(0).mlngSUB = 61                              '##0061 0以外なら発注データ作成に価格改定リスト連番印字
        gintPricePrint = 0
        If objSNAME.fncその他名_get() Then
            gintPricePrint = CInt(objSNAME.mudtSNAME(0).mdecVALUE1)
        End If

        '##0068
        objSNAME.mudtSNAME(0).mintKAISYA = gintIni会社
        objSNAME.mudtSNAME(0).mintMAIN = 999
        objSNAME.mudtSNAME(0).mlngSUB = 68                              '##0068 0:伝票日付デフォルト毎日　1:ロック日付
        gintS_DateMode = 0
        If objSNAME.fncその他名_get() Then
            gintS_DateMode = CInt(objSNAME.mudtSNAME(0).mdecVALUE1)
        End If

        '##0090
        objSNAME.mudtSNAME(0).mintKAISYA = gintIni会社
        objSNAME.mudtSNAME(0).mintMAIN = 999
        objSNAME.mudtSNAME(0).mlngSUB = 90                              '##0090 0:発注前のEntry 1 Print後確定
        gintSyohnSelectMode = 0
        If objSNAME.fncその他名_get() Then
            gintSyohnSelectMode = CInt(objSNAME.mudtSNAME(0).mdecVALUE1)
        End If

        '##0104
        objSNAME.mudtSNAME(0).mintKAISYA = gintIni会社
        objSNAME.mudtSNAME(0).mintMAIN = 999
        objSNAME.mudtSNAME(0).mlngSUB = 307                         '##0104 変更日が在庫期間内なら　0;以後の発注また、その期間の実効待ちになってたら　始まらない
        gint原価変更 = 0                                              '       　　　　　　　　　　　1;以後の在庫に上書き　でどちらかにしよう
        If objSNAME.fncその他名_get() Then
            gint原価変更 = CInt(objSNAME.mudtSNAME(0).mdecVALUE1)
        End If

        '##0098
        objSNAME.mudtSNAME(0).mintKAISYA = gintIni会社
        objSNAME.mudtSNAME(0).mintMAIN = 999
        objSNAME.mudtSNAME(0).mlngSUB = 162                             '##0098 掛単価発注
        gblnEnableDKIN = False
        If True = objSNAME.fncその他名_get() Then
            ' CBool makes any nonzero value True, negatives included, unlike the 0 < tests used
            ' for earlier entries: -1 gives True here but False there.
            gblnEnableDKIN = CBool(objSNAME.mudtSNAME(0).mdecVALUE1)
        End If

        '##0091
        objSNAME.mudtSNAME(0).mintKAISYA = gintIni会社
        objSNAME.mudtSNAME(0).mintMAIN = 999
        objSNAME.mudtSNAME(0).mlngSUB = 312                             '##0091 項目数・売価の更新
        gblnUpdateHedda = False
        If objSNAME.fncその他名_get() Then
            gblnUpdateHedda = CBool(objSNAME.mudtSNAME(0).mdecVALUE1)
        End If

        '##0107
        objSNAME.mudtSNAME(0).mintKAISYA = gintIni会社
        objSNAME.mudtSNAME(0).mintMAIN = 999
        objSNAME.mudtSNAME(0).mlngSUB = 179                             '##0107 テストモード
        gblnEnableLockDate_SDate = True
        gblnEnableLockDate_DDate = True
        If objSNAME.fncその他名_get() Then
            ' One entry feeds two flags, from its first and second values. Both flags stay True
            ' when the lookup fails.
            gblnEnableLockDate_SDate = CBool(objSNAME.mudtSNAME(0).mdecVALUE1)    '##0127
            gblnEnableLockDate_DDate = CBool(objSNAME.mudtSNAME(0).mdecVALUE2)    '##0127
        End If

        '##0115
        objSNAME.mudtSNAME(0).mintKAISYA = gintIni会社
        objSNAME.mudtSNAME(0).mintMAIN = 999
        objSNAME.mudtSNAME(0).mlngSUB = 184                             '##0115 常にS_DATEの可変チェック
        gblnNonCheckS_DATE = False
        If objSNAME.fncその他名_get() Then
            gblnNonCheckS_DATE = CBool(objSNAME.mudtSNAME(0).mdecVALUE1)
        End If

        '##0175
        objSNAME.mudtSNAME(0).mintKAISYA = gintIni会社
        objSNAME.mudtSNAME(0).mintMAIN = 999
        objSNAME.mudtSNAME(0).mlngSUB = 185                             '##0175 1の時はデフォルト発注日付
        gintCheckDDATE = 0
        If objSNAME.fncその他名_get() Then
            gintCheckDDATE = CInt(objSNAME.mudtSNAME(0).mdecVALUE1)
        End If

        objSNAME.mudtSNAME(0).mintKAISYA = gintIni会社
        objSNAME.mudtSNAME(0).mintMAIN = 999
        ' A second entry with its own sub key. When gint返品DDATE is 1, fncPrint chooses rptISIMARU
        ' for print runs.
        objSNAME.mudtSNAME(0).mlngSUB = 272                             '##0175 1の時はデフォルト発注日付
        gint返品DDATE = 0
        If objSNAME.fncその他名_get() Then
            gint返品DDATE = CInt(objSNAME.mudtSNAME(0).mdecVALUE1)
        End If

        ' All sort values are zeroed first, so an entry missing from the table reads as 0 rather
        ' than as a value left from an earlier call.
        gintDispSort_03 = 0
        gintDispSort_07 = 0
        gintDispSort_06 = 0
        gintDispSort_05 = 0
        gintDispSort_08 = 0
        gintDispSort_09 = 0
        gintDispSort_14 = 0
        gintDispSort_22 = 0
        gintDispSort_23 = 0
        gintDispSort_1308 = 0
        gintDispSort_1306 = 0
        gintDispSort_1303 = 0
        gintDispSort_10 = 0                                                     ' ###0088
        gintDispSort_04 = 0                                                     ' ###0088

        ' Company and main key are set once at the start of the block; only the sub key changes
        ' between calls. Sub keys 101 to 114 map one-to-one, in the order written, onto the sort
        ' fields.
        With objSNAME

            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 101

            If .fncその他名_get() Then
                gintDispSort_03 = CInt(.mudtSNAME(0).mdecVALUE1)
            End If

            .mudtSNAME(0).mlngSUB = 102

            If .fncその他名_get() Then
                gintDispSort_07 = CInt(.mudtSNAME(0).mdecVALUE1)
            End If

            .mudtSNAME(0).mlngSUB = 103

            If .fncその他名_get() Then
                gintDispSort_06 = CInt(.mudtSNAME(0).mdecVALUE1)
            End If

            .mudtSNAME(0).mlngSUB = 104

            If .fncその他名_get() Then
                gintDispSort_05 = CInt(.mudtSNAME(0).mdecVALUE1)
            End If

            .mudtSNAME(0).mlngSUB = 105

            If .fncその他名_get() Then
                gintDispSort_08 = CInt(.mudtSNAME(0).mdecVALUE1)
            End If

            .mudtSNAME(0).mlngSUB = 106

            If .fncその他名_get() Then
                gintDispSort_09 = CInt(.mudtSNAME(0).mdecVALUE1)
            End If

            .mudtSNAME(0).mlngSUB = 107

            If .fncその他名_get() Then
                gintDispSort_14 = CInt(.mudtSNAME(0).mdecVALUE1)
            End If

            .mudtSNAME(0).mlngSUB = 108

            If .fncその他名_get() Then
                gintDispSort_22 = CInt(.mudtSNAME(0).mdecVALUE1)
            End If

            .mudtSNAME(0).mlngSUB = 109

            If .fncその他名_get() Then
                gintDispSort_23 = CInt(.mudtSNAME(0).mdecVALUE1)
            End If

            .mudtSNAME(0).mlngSUB = 110

            If .fncその他名_get() Then
                gintDispSort_1308 = CInt(.mudtSNAME(0).mdecVALUE1)
            End If

            .mudtSNAME(0).mlngSUB = 111

            If .fncその他名_get() Then
                gintDispSort_1306 = CInt(.mudtSNAME(0).mdecVALUE1)
            End If

            .mudtSNAME(0).mlngSUB = 112

            If .fncその他名_get() Then
                gintDispSort_1303 = CInt(.mudtSNAME(0).mdecVALUE1)
            End If

            .mudtSNAME(0).mlngSUB = 113                                     ' ###0088

            If .fncその他名_get() Then
                gintDispSort_10 = CInt(.mudtSNAME(0).mdecVALUE1)
            End If

            .mudtSNAME(0).mlngSUB = 114                                     ' ###0088

            If .fncその他名_get() Then
                gintDispSort_04 = CInt(.mudtSNAME(0).mdecVALUE1)
            End If

        End With

        If CInt(Replace(gFrmMs_Get.ProductVersion, ".", "")) >= 2000 Then   ' Ver2.0.0.0以上の場合

            gFrmMs_Get.intDispSort_03 = gintDispSort_03
            gFrmMs_Get.intDispSort_07 = gintDispSort_07
            gFrmMs_Get.intDispSort_06 = gintDispSort_06
            gFrmMs_Get.intDispSort_05 = gintDispSort_05
            gFrmMs_Get.intDispSort_08 = gintDispSort_08
            gFrmMs_Get.intDispSort_09 = gintDispSort_09
            gFrmMs_Get.intDispSort_14 = gintDispSort_14

            gFrmMs_Get.intDispSort_22 = gintDispSort_22
            gFrmMs_Get.intDispSort_23 = gintDispSort_23

            gFrmMs_Get.intDispSort_1308 = gintDispSort_1308
            gFrmMs_Get.intDispSort_1306 = gintDispSort_1306
            gFrmMs_Get.intDispSort_1303 = gintDispSort_1303

            gFrmMs_Get.intDispSort_10 = gintDispSort_10                         ' ###0088
            gFrmMs_Get.intDispSort_04 = gintDispSort_04                         ' ###0088

        End If

        Return ""

    End Function


    ''' <summary>
    ''' Zeroes the totals and counters of a Data_T in place through ByRef. The memo becomes a single
    ''' space rather than empty, and any member not listed keeps its value.
    ''' </summary>
    Friend Sub subClearT(ByRef udtT As ClsSITZ.ClsSITZ.Data_T)

        udtT.intGYO = 0
        udtT.lngTANTO = 0
        udtT.decTKOSU = 0
        udtT.decTDKEI = 0
        udtT.decTDKEIS = 0
        udtT.decTDKEIN = 0
        udtT.decTUKEI = 0
        udtT.decTUKEIS = 0
        udtT.decTUKEIN = 0
        udtT.decSZEI_TAISYO_D = 0
        udtT.decSZEI_TAISYO_U = 0
        udtT.decUZEI_TAISYO_D = 0
        udtT.decUZEI_TAISYO_U = 0
        udtT.decHZEI_TAISYO_D = 0
        udtT.decHZEI_TAISYO_U = 0
        udtT.decNEBIKI = 0
        udtT.decSORYO = 0
        udtT.decTAXKIN = 0
        udtT.intITAK = 0                                                    ' ###0120
        udtT.decSKEI = 0
        udtT.lngTEGATA = 0
        udtT.intTEDATE = 0
        udtT.decTESURYO = 0
        udtT.lngZAN = 0
        udtT.strMEMO = " "
        udtT.intDENPR = 0

    End Sub

    '*****************************************************************************************************
    'NAME           : fncAdd仕入バラ()
    'FUNCTION       : 数量を数量×セットのコード数にして、バラ行の追加　##0031
    'PARAMETER      : 
    '   I  ( N/A )  :                                                       
    '   O  ( N/A )  : 
    'RETURN-VALUE   : 
    '       Integer
    '*****************************************************************************************************
    Public Function fncAdd仕入バラ(ByVal udtM As ClsSITZ.ClsSITZ.Data_M, _
                                  ByRef lstBara As List(Of ClsSITZ.ClsSITZ.Data_M), _
                                  ByVal intTenpo As Integer, _
                                  ByVal intKUBN As Integer) As Integer

        ' Expands one set line into its component lines: it reads the set master for the line's
        ' JAN, looks up each component product and appends one line per component to lstBara.
        ' Returns the component count, or the set master's own result when that is 0 or less, or
        ' -1 when a component product lookup fails. In that last case the components already
        ' appended stay in lstBara.
        Dim blnRet As Boolean
        Dim intIndex As Integer
        Dim intMaxCnt As Integer
        Dim udtBara As New ClsSITZ.ClsSITZ.Data_M

        ' With the store lock at 1, the set master is searched under store 0, while the product
        ' lookup below still passes intTenpo.
        With gobjSETMF
            .mintKaisya = gintIni会社
            .mintTenpo = intTenpo
            .mlngCd = udtM.lngJAN

            '##0033
            If gintSyohnTenpoLock = 1 Then
                .mintTenpo = 0
            End If

        End With

        ' fncGetAll's result is taken as the number of filled mudtSETMF entries, which are indexed
        ' from 1.
        intMaxCnt = gobjSETMF.fncGetAll

        If intMaxCnt <= 0 Then

            Return intMaxCnt

        Else

            For intIndex = 1 To intMaxCnt

                gobjSYOHN.sub商品_Clear_All()
                With gobjSYOHN.mudtSYOHN(0)
                    .mintKAISYA = gintIni会社
                    .mintTENPO = intTenpo               '##0007
                    .mlngCD = gobjSETMF.mudtSETMF(intIndex).mlngJAN
                End With

                blnRet = gobjSYOHN.fnc商品_get()
                If blnRet = True Then

                    udtBara.intLine = udtM.intLine
                    udtBara.intMKUBN = gobjSYOHN.mudtSYOHN(0).mintSETKUB
                    udtBara.intBGYO = gobjSETMF.mudtSETMF(intIndex).mintGYO
                    udtBara.intMAKER = gobjSYOHN.mudtSYOHN(0).mintMAKER
                    udtBara.intBUMON = gobjSYOHN.mudtSYOHN(0).mintBUMON
                    udtBara.lngJAN = gobjSETMF.mudtSETMF(intIndex).mlngJAN
                    udtBara.intTOKUBAI = 0
                    udtBara.intHAHOU = udtM.intHAHOU
                    udtBara.intITAK = gobjSYOHN.mudtSYOHN(0).mintITAK
                    udtBara.intTAXKUBN = gobjSYOHN.mudtSYOHN(0).mintSIRTAX

                    ' Quantity is the component quantity per set times the set line's quantity: 3
                    ' per set on a line of 4 sets gives 12 pieces. Each total is then that
                    ' quantity times a unit price, for example 12 × 80 = 960 for the cost total.
                    udtBara.decKOSU = gobjSETMF.mudtSETMF(intIndex).mdecKOSU * udtM.decKOSU  '第1段ループの数量を乗じる
                    udtBara.decDKIN = gobjSETMF.mudtSETMF(intIndex).mdecDKIN
                    udtBara.decDKINS = gobjSETMF.mudtSETMF(intIndex).mdecDKINS
                    udtBara.decUKIN = gobjSETMF.mudtSETMF(intIndex).mdecUKIN
                    udtBara.decUKINS = gobjSETMF.mudtSETMF(intIndex).mdecUKINS
                    udtBara.decDKEI = udtBara.decKOSU * udtBara.decDKIN
                    udtBara.decDKEIS = udtBara.decKOSU * udtBara.decDKINS
                    udtBara.decUKEI = udtBara.decKOSU * udtBara.decUKIN
                    udtBara.decUKEIS = udtBara.decKOSU * udtBara.decUKINS
                    udtBara.intZKOSIN = 0
                    '##0008 start
                    Select Case udtM.intTAXKUBN

                        ' The set line's tax kind chooses which price form fills the N fields; the
                        ' component's own tax kind does not. Kind 0 copies the base prices and
                        ' kinds 1 and 2 copy the S prices. Any other value leaves the N fields as
                        ' they were.
                        Case 0
                            udtBara.decDKINN = udtBara.decDKIN
                            udtBara.decUKINN = udtBara.decUKIN
                            udtBara.decDKEIN = udtBara.decDKEI
                            udtBara.decUKEIN = udtBara.decUKEI

                        Case 1
                            udtBara.decDKINN = udtBara.decDKINS
                            udtBara.decUKINN = udtBara.decUKINS
                            udtBara.decDKEIN = udtBara.decDKEIS
                            udtBara.decUKEIN = udtBara.decUKEIS

                        Case 2                      '##0643
                            udtBara.decDKINN = udtBara.decDKINS
                            udtBara.decUKINN = udtBara.decUKINS
                            udtBara.decDKEIN = udtBara.decDKEIS
                            udtBara.decUKEIN = udtBara.decUKEIS

                    End Select
                    udtBara.intchkDelete = 0

                    '##0095
                    If intKUBN = 3 Then
                        ' Kind 3 keeps only the cost side: quantity and all selling totals become
                        ' 0. At print time subSetKOSU derives a quantity for kind 3 from the cost
                        ' total and cost price.
                        udtBara.decKOSU = 0
                        udtBara.decUKEI = 0
                        udtBara.decUKEIS = 0
                        udtBara.decUKEIN = 0
                    End If

                    '##0095
                    If intKUBN = 4 Then
                        ' Kind 4 mirrors kind 3: quantity and cost totals become 0 and the selling
                        ' side is kept, and subSetKOSU later derives its quantity from the selling
                        ' total and price.
                        udtBara.decKOSU = 0
                        udtBara.decDKEI = 0
                        udtBara.decDKEIS = 0
                        udtBara.decDKEIN = 0
                    End If

                    lstBara.Add(udtBara)

                Else
                    ' Stops at the first component whose product lookup fails, without reading the
                    ' remaining components.
                    Return -1
                End If

            Next

            Return intMaxCnt
        End If

    End Function

    ''' <summary>
    ''' Runs strSQL into the monitor or print table, adjusts kinds 3 and 4 for print runs, binds a
    ''' landscape report and shows it in frmView. Returns True only when the viewer closes with Yes.
    ''' An empty result shows a notice and returns False; a negative result returns False with no
    ''' message from here.
    ''' </summary>
    Public Function fncPrint(ByVal CntFP As cntFkeyPanel.cntFkeyPanel, _
                             ByVal strSQL As String, _
                             ByVal intKUBN As Integer, _
                             ByVal blnMonitor As Boolean) As Boolean

        Dim intRtn As Integer = -1
        Dim Report As SectionReport
        Dim strMSG As String = ""

        ' Progress bar with maximum 100: it starts at 0, moves to 30 after the query and reaches
        ' 100 after the report runs.
        CntFP.mcntFPstrMsg = " 印刷データ収集中・・・"
        CntFP.cntsubFP_Disp(5)
        CntFP.Refresh()
        CntFP.mcntFPintPbar(0) = 100
        CntFP.mcntFPintPbar(1) = 0

        If blnMonitor = True Then

            If gdtbMonitor Is Nothing Then gdtbMonitor = New DataTable
            intRtn = gobjSITZ.FncSQL_DataTable_EXEC(strSQL, gdtbMonitor)

        Else

            If gdtbPrint Is Nothing Then gdtbPrint = New DataTable
            intRtn = gobjSITZ.FncSQL_DataTable_EXEC(strSQL, gdtbPrint)

        End If

        ' The query result is treated as a row count: 0 means there is nothing to print, and a
        ' value below 0 ends the print without a report.
        If intRtn = 0 Then                                                  '##0089
            strMSG = "印刷する伝票はありません。"

            MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        ElseIf intRtn < 0 Then
            Return False
        End If

        '0301,0303Print からの起動で、初期で起動してくる場合ーーー skip
        If blnMonitor = False Then
            ' Quantities are rebuilt for every print run in new mode. In change or delete mode
            ' they are rebuilt only when the caller's kind is 3 or 4. Monitor runs are never
            ' adjusted.
            If genmMode = 処理Mode.新規 Or (genmMode <> 処理Mode.新規 And (intKUBN = 3 Or intKUBN = 4)) Then
                ' Every column is made writable first, because assigning to a read-only DataColumn
                ' throws and the loaded table may mark columns read-only.
                For Each col As DataColumn In gdtbPrint.Columns
                    col.ReadOnly = False
                Next
                subSetKOSU(gdtbPrint)
            End If
        End If

        CntFP.mcntFPintPbar(1) = 30
        CntFP.cntsubFP_Disp(6)

        If blnMonitor = True Then
            Report = New rptMonitor
            Report.DataSource = gdtbMonitor
        Else

            ' For print runs the report follows the option loaded in fncInitDB: 1 picks rptISIMARU
            ' and any other value picks rptSITZ.
            If gint返品DDATE = 1 Then
                Report = New rptISIMARU                                                         ' ###0163
            Else
                Report = New rptSITZ

            End If

            Report.DataSource = gdtbPrint
        End If

        Report.Document.Printer.Landscape = True ' 横印刷を有効

        frmView.Viewer1.Document = Report.Document
        Report.Run()

        CntFP.mcntFPintPbar(1) = 100
        CntFP.cntsubFP_Disp(6)

        ' ShowDialog blocks until the viewer closes, and only a Yes result makes the function
        ' return True.
        If frmView.ShowDialog() = DialogResult.Yes Then
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Builds the print or monitor query for one store. Detail rows of SITZM are joined to their
    ''' SITZT row on all eight key columns, restricted to DENPR = 1 and DELDATE = 0. Names come from
    ''' SYOHN, TENPO, SIIRE, TANTO and BUMON through Oracle (+) outer joins, so a missing master row
    ''' gives a blank name instead of dropping the line. Monitor queries add key and total columns;
    ''' print queries are limited to this terminal.
    ''' </summary>
    Public Function fncMakePrintSQL(ByVal intTenpo As Integer, _
                                    ByVal blnMonitor As Boolean) As String

        Dim strSQL As String = ""
        strSQL += " SELECT "
        ' NVL replaces nulls with 0 or a single space, so none of these columns reaches the
        ' DataTable as DBNull.
        strSQL += "   NVL(A.KUBN    ,0 ) AS KUBN    "
        strSQL += "  ,NVL(A.TENPO   ,0 ) AS TENPO   "
        strSQL += "  ,NVL(C.NM   ,' '  ) AS TENPO_NM "
        strSQL += "  ,NVL(D.NM   ,' '  ) AS SIIRE_NM "
        strSQL += "  ,NVL(A.DDATE   ,0 ) AS DDATE  "
        strSQL += "  ,NVL(A.DENP    ,0 ) AS DENP   "
        strSQL += "  ,NVL(G.MEMO  ,' ' ) AS MEMO "
        strSQL += "  ,NVL(A.GYO     ,0 ) AS GYO    "
        strSQL += "  ,NVL(A.TANTO   ,0 ) AS TANTO  "
        strSQL += "  ,NVL(E.NM   ,' '  ) AS TANTO_NM "
        strSQL += "  ,NVL(A.JAN     ,0 ) AS JAN    "
        strSQL += "  ,NVL(A.BUMON   ,0 ) AS BUMON  "
        strSQL += "  ,NVL(B.NM     ,' ') AS JAN_NM "
        strSQL += "  ,NVL(F.NM     ,' ') AS BUMON_NM "
        strSQL += "  ,NVL(A.KOSU    ,0 ) AS KOSU   "
        strSQL += "  ,NVL(A.DKINN   ,0 ) AS DKINN  "
        strSQL += "  ,NVL(A.UKINN   ,0 ) AS UKINN  "
        strSQL += "  ,NVL(A.DKEIN   ,0 ) AS DKEIN  "
        strSQL += "  ,NVL(A.UKEIN   ,0 ) AS UKEIN  "
        ' FLG_NM is 0 for rows with JAN 0 and 1 otherwise. This matches fnc表示MrsGrid, which shows
        ' JAN 0 lines as department lines.
        strSQL += "  ,DECODE(A.JAN, 0, 0, 1) AS FLG_NM "

        ' Only monitor queries carry SEQ and the other extra columns; the monitor ordering below
        ' sorts on SEQ.
        If blnMonitor Then
            strSQL += " ,NVL(A.SEQ ,0 ) AS SEQ "
            strSQL += " ,NVL(A.S_DATE  ,0 ) AS S_DATE  "
            strSQL += " ,NVL(A.KOSTIME ,0 ) AS KOSTIME "
            strSQL += " ,NVL(A.MAKER ,0 )   AS MAKER   "
            strSQL += " ,NVL(A.SIIRE ,0 ) AS SIIRE "
            strSQL += " ,NVL(A.ITAK  ,0 )   AS ITAK  "
            strSQL += " ,NVL(A.TAXKUBN ,0 ) AS TAXKUBN "
            strSQL += " ,NVL(A.DELDATE ,0 ) AS DELDATE "
            strSQL += " ,NVL(A.CYOUAI ,0 ) AS CYOUAI "
            strSQL += "  ,NVL(G.SORYO    ,0 ) AS SORYO   "
            strSQL += "  ,NVL(G.TDKEIN   ,0 ) AS TDKEIN  "
            strSQL += "  ,NVL(G.NEBIKI   ,0 ) AS NEBIKI  "
        End If

        strSQL += " FROM SITZM A, SYOHN B, TENPO C, SIIRE D, TANTO E, BUMON F, SITZT G"
        strSQL += " WHERE "
        strSQL += "      A.KAISYA  = G.KAISYA "
        strSQL += "  AND A.S_DATE  = G.S_DATE "
        strSQL += "  AND A.TENPO  = G.TENPO "
        strSQL += "  AND A.KUBN  = G.KUBN "
        strSQL += "  AND A.SIIRE  = G.SIIRE "
        strSQL += "  AND A.SEQ  = G.SEQ "
        strSQL += "  AND A.DDATE  = G.DDATE "
        strSQL += "  AND A.DENP  = G.DENP "
        ' Only rows with BGYO 0 are read. For component lines, fncAdd仕入バラ fills intBGYO from the
        ' set-master line number.
        strSQL += "  AND A.BGYO = 0 "

        ' The numbers are concatenated straight into the SQL text; they are integers, so no
        ' quoting is involved.
        strSQL += "  AND G.KAISYA = " & gintIni会社.ToString
        strSQL += "  AND G.TENPO = " & intTenpo.ToString
        strSQL += "  AND G.DENPR = 1 "
        strSQL += "  AND G.DELDATE = 0 "

        If blnMonitor = False Then
            strSQL += "  AND G.TNMTNO = " & gintIni端末.ToString
        End If

        strSQL += "  AND A.KAISYA = B.KAISYA(+)"

        '  ###0040
        If gintSyohnTenpoLock = 1 Then
            ' With the store lock at 1, product names come from the store 0 rows of SYOHN, the
            ' same store used for set-master lookups.
            strSQL += "  AND 0 = B.TENPO(+)"
        Else
            strSQL += "  AND A.TENPO  = B.TENPO(+)"
        End If

        strSQL += "  AND A.JAN    = B.CD(+)"
        strSQL += "  AND A.KAISYA = C.KAISYA(+)"
        strSQL += "  AND A.TENPO = C.CD(+)"
        strSQL += "  AND A.KAISYA = D.KAISYA(+)"
        strSQL += "  AND A.SIIRE = D.CD(+)"
        strSQL += "  AND A.KAISYA = E.KAISYA(+)"
        strSQL += "  AND A.TANTO = E.CD(+)"
        strSQL += "  AND A.KAISYA = F.KAISYA(+)"
        strSQL += "  AND A.BUMON  = F.CD(+)"

        ' Monitor rows come in SEQ order and then line order. Print rows are grouped by kind,
        ' dates and slip number, so each slip's lines stay together in line order.
        If blnMonitor = True Then
            strSQL += " ORDER BY A.SEQ, A.GYO "
        Else
            strSQL += " ORDER BY A.KUBN, A.S_DATE, A.DDATE, A.DENP, A.GYO "
        End If

        Return strSQL

    End Function

    ''' <summary>
    ''' Uses the same columns and joins as fncMakePrintSQL but limits them to the single slip whose
    ''' key is currently in gobjSITZ.mudtKey, so that key must be set before calling. No DENPR or
    ''' terminal filter applies, and rows are ordered by line only.
    ''' </summary>
    Public Function fncMakeNowSQL(ByVal blnMonitor As Boolean) As String

        Dim strSQL As String = ""

        strSQL += " SELECT "
        strSQL += "   NVL(A.KUBN    ,0 ) AS KUBN    "
        strSQL += "  ,NVL(A.TENPO   ,0 ) AS TENPO   "
        strSQL += "  ,NVL(C.NM   ,' '  ) AS TENPO_NM "
        strSQL += "  ,NVL(D.NM   ,' '  ) AS SIIRE_NM "
        strSQL += "  ,NVL(A.DDATE   ,0 ) AS DDATE  "
        strSQL += "  ,NVL(A.DENP    ,0 ) AS DENP   "
        strSQL += "  ,NVL(G.MEMO  ,' ' ) AS MEMO "
        strSQL += "  ,NVL(A.GYO     ,0 ) AS GYO    "
        strSQL += "  ,NVL(A.TANTO   ,0 ) AS TANTO  "
        strSQL += "  ,NVL(E.NM   ,' '  ) AS TANTO_NM "
        strSQL += "  ,NVL(A.JAN     ,0 ) AS JAN    "
        strSQL += "  ,NVL(A.BUMON   ,0 ) AS BUMON  "
        strSQL += "  ,NVL(B.NM     ,' ') AS JAN_NM "
        strSQL += "  ,NVL(F.NM     ,' ') AS BUMON_NM "
        strSQL += "  ,NVL(A.KOSU    ,0 ) AS KOSU   "
        strSQL += "  ,NVL(A.DKINN   ,0 ) AS DKINN  "
        strSQL += "  ,NVL(A.UKINN   ,0 ) AS UKINN  "
        strSQL += "  ,NVL(A.DKEIN   ,0 ) AS DKEIN  "
        strSQL += "  ,NVL(A.UKEIN   ,0 ) AS UKEIN  "
        strSQL += "  ,DECODE(A.JAN, 0, 0, 1) AS FLG_NM "

        If blnMonitor Then
            strSQL += " ,NVL(A.SEQ ,0 ) AS SEQ "
            strSQL += " ,NVL(A.S_DATE  ,0 ) AS S_DATE  "
            strSQL += " ,NVL(A.KOSTIME ,0 ) AS KOSTIME "
            strSQL += " ,NVL(A.MAKER ,0 )   AS MAKER   "
            strSQL += " ,NVL(A.SIIRE ,0 ) AS SIIRE "
            strSQL += " ,NVL(A.ITAK  ,0 )   AS ITAK  "
            strSQL += " ,NVL(A.TAXKUBN ,0 ) AS TAXKUBN "
            strSQL += " ,NVL(A.DELDATE ,0 ) AS DELDATE "
            strSQL += " ,NVL(A.CYOUAI ,0 ) AS CYOUAI "
            strSQL += "  ,NVL(G.SORYO    ,0 ) AS SORYO   "
            strSQL += "  ,NVL(G.TDKEIN   ,0 ) AS TDKEIN  "
            strSQL += "  ,NVL(G.NEBIKI   ,0 ) AS NEBIKI  "
        End If

        strSQL += " FROM SITZM A, SYOHN B, TENPO C, SIIRE D, TANTO E, BUMON F, SITZT G"
        strSQL += " WHERE "
        strSQL += "      A.KAISYA  = G.KAISYA "
        strSQL += "  AND A.S_DATE  = G.S_DATE "
        strSQL += "  AND A.TENPO  = G.TENPO "
        strSQL += "  AND A.KUBN  = G.KUBN "
        strSQL += "  AND A.SIIRE  = G.SIIRE "
        strSQL += "  AND A.SEQ  = G.SEQ "
        strSQL += "  AND A.DDATE  = G.DDATE "
        strSQL += "  AND A.DENP  = G.DENP "
        strSQL += "  AND A.BGYO = 0 "

        strSQL += "  AND G.KAISYA = " & gintIni会社.ToString

        strSQL += "  AND G.DELDATE = 0 "

        With gobjSITZ
            ' All seven key values come from mudtKey and the company from gintIni会社. A key part
            ' left at 0 matches only rows that hold 0 in that column.
            strSQL += "  AND G.S_DATE   = " & .mudtKey.intS_DATE.ToString
            strSQL += "  AND G.TENPO   = " & .mudtKey.intTENPO.ToString
            strSQL += "  AND G.KUBN   = " & .mudtKey.intKUBN.ToString
            strSQL += "  AND G.SIIRE   = " & .mudtKey.intSIIRE.ToString
            strSQL += "  AND G.DDATE   = " & .mudtKey.intDDATE.ToString
            strSQL += "  AND G.DENP   = " & .mudtKey.intDENP.ToString
            strSQL += "  AND G.SEQ   = " & .mudtKey.intSEQ.ToString

        End With

        strSQL += "  AND A.KAISYA = B.KAISYA(+)"

        '  ###0040
        If gintSyohnTenpoLock = 1 Then
            strSQL += "  AND 0 = B.TENPO(+)"
        Else
            strSQL += "  AND A.TENPO  = B.TENPO(+)"
        End If

        strSQL += "  AND A.JAN    = B.CD(+)"
        strSQL += "  AND A.KAISYA = C.KAISYA(+)"
        strSQL += "  AND A.TENPO = C.CD(+)"
        strSQL += "  AND A.KAISYA = D.KAISYA(+)"
        strSQL += "  AND A.SIIRE = D.CD(+)"
        strSQL += "  AND A.KAISYA = E.KAISYA(+)"
        strSQL += "  AND A.TANTO = E.CD(+)"
        strSQL += "  AND A.KAISYA = F.KAISYA(+)"
        strSQL += "  AND A.BUMON  = F.CD(+)"

        strSQL += " ORDER BY A.GYO "

        Return strSQL

    End Function

    ''' <summary>
    ''' Rewrites quantities for kinds 3 and 4 from the stored totals; fncAdd仕入バラ stores component
    ''' lines of these kinds with quantity 0. For kind 3, KOSU = -DKEIN / DKINN: DKEIN -500 and
    ''' DKINN 100 give 5, and then UKEIN = UKINN × 5. Kind 4 mirrors this with UKEIN and UKINN and
    ''' recomputes DKEIN. Rows whose unit price is 0 or below are left as they are, which also keeps
    ''' the division away from zero.
    ''' </summary>
    Private Sub subSetKOSU(ByRef dtbPrint As DataTable)

        For Each dr As DataRow In dtbPrint.Rows

            If CInt(dr("KUBN")) = 3 Then

                Dim decDKIN As Decimal = CDec(dr("DKINN"))

                If 0 < decDKIN Then
                    Dim decKOSU As Decimal = (-1 * CDec(dr("DKEIN"))) / decDKIN
                    dr("KOSU") = decKOSU
                    dr("UKEIN") = CDec(dr("UKINN")) * decKOSU
                End If

            ElseIf CInt(dr("KUBN")) = 4 Then

                Dim decUKIN As Decimal = CDec(dr("UKINN"))

                '##98 掛単価で発注してる時は数量は出ない方がいいのでは？
                If 0 < decUKIN Then
                    Dim decKOSU As Decimal = (-1 * CDec(dr("UKEIN"))) / decUKIN
                    dr("KOSU") = decKOSU
                    dr("DKEIN") = CDec(dr("DKINN")) * decKOSU
                End If

            End If

        Next

    End Sub

    ''' <summary>
    ''' Sets company and program ID on gobjSITZ, then passes this terminal's number to
    ''' FncSITZ_Update_DENPR and returns that call's result unchanged.
    ''' </summary>
    Public Function fncUpdatePrintFlg(ByVal CntFP As cntFkeyPanel.cntFkeyPanel) As Boolean


        '              ◆フラグ更新（売上伝票全体に）
        '                  ・売上伝票全体
        '##0053             UPDATE  SITZT
        '##0053             SET     DENPR   = 1       
        '##0053             WHERE   KAISYA  = 1
        '##0053             And     TENPO   = LincJUDGE_TENPO 
        '##0053             And     TNMTNO  = LincTERMINAL    
        '                   And     DENPR   = 0       

        CntFP.mcntFPstrMsg = " 印刷済フラグ更新中・・・"
        CntFP.cntsubFP_Disp(5)
        CntFP.Refresh()

        With gobjSITZ
            .mintKaisya = gintIni会社
            .mstrPGMID = gstrPGMID
        End With

        Return gobjSITZ.FncSITZ_Update_DENPR(gintIni端末)

    End Function

    ''' <summary>
    ''' Checks that a set product's components are registered. Returns a message when the set master
    ''' has no entries for the JAN or when a component is missing from the product master, and an
    ''' empty string when every component passes. The first missing component ends the check.
    ''' </summary>
    Public Function fncCheck_Bara(ByVal intTenpo As Integer, ByVal lngJAN As Long) As String

        Dim intIndex As Integer = 0
        Dim intMaxCnt As Integer

        With gobjSETMF
            .mintKaisya = gintIni会社
            .mintTenpo = intTenpo
            .mlngCd = lngJAN

            '##0033
            If gintSyohnTenpoLock = 1 Then
                .mintTenpo = 0
            End If

        End With

        intMaxCnt = gobjSETMF.fncGetAll

        If intMaxCnt <= 0 Then
            Return "セットマスターにバラ商品の登録がありません。"
        End If

        For intIndex = 1 To intMaxCnt

            ' This check fills the lookup properties mintKaisya, mintTenpo and mlngCd rather than
            ' the mudtSYOHN record used by fnc商品_get. It passes intTenpo even when the store lock
            ' is 1.
            With gobjSYOHN

                .mintKaisya = gintIni会社
                .mintTenpo = intTenpo
                .mlngCd = gobjSETMF.mudtSETMF(intIndex).mlngJAN

            End With

            If Not gobjSYOHN.fncSyohn_Check() Then
                Return "商品マスターに該当バラ商品の登録がありません。"
            End If

        Next

        Return ""

    End Function

    Public Function fnc表示MrsGrid(ByVal udtkey As clsHACY.ClsHACY.Data_Key, _
                                   ByVal intReadMax As Integer, _
                                   ByVal mrsMEISAI As GrapeCity.Win.MultiRow.GcMultiRow) As Integer
        '##0045
        Dim blnRet As Boolean

        Dim intCNT As Integer = 0
        Dim intIndex As Integer
        Dim intRowIndex As Integer
        Dim intMaxCnt As Integer

        If intReadMax < 0 Then

            intMaxCnt = mrsMEISAI.RowCount

        Else

            intMaxCnt = 1
            mrsMEISAI.RowCount = intReadMax

        End If

        For intIndex = intMaxCnt To mrsMEISAI.RowCount

            intRowIndex = intIndex - 1

            With gudtMeisai(intIndex)
                .intLine = intIndex
                mrsMEISAI(intRowIndex, "JAN").Value = .lngJAN
                mrsMEISAI(intRowIndex, "BUMON").Value = .intBUMON
                mrsMEISAI(intRowIndex, "KOSU").Value = .decKOSU
                mrsMEISAI(intRowIndex, "TEISEI").Value = .decKOSU               ' ###0115

                If gblnNewType = True Then
                    '##0112
                    mrsMEISAI(intRowIndex, "KOSU").ToolTipText = "発注数:" & gobjHACY.mudtM(intIndex).decKOSU
                    ' Like the tooltip above, gobjHACY.mudtM is read with the same 1-based index
                    ' as gudtMeisai, so both arrays must cover every line that is filled.
                    mrsMEISAI(intRowIndex, "MEMO1").Value = "" & gobjHACY.mudtM(intIndex).strMEMO1
                    ' A quantity of 0 or less marks the line deleted in both the grid and
                    ' gudtMeisai, greys the row and makes it unselectable. Each such line adds one
                    ' to the returned count.
                    If .decKOSU <= 0 Then
                        mrsMEISAI.Rows(intRowIndex).Selectable = False
                        mrsMEISAI(intRowIndex, "chkDelete").Value = 1
                        .intchkDelete = 1
                        For Each cell As GrapeCity.Win.MultiRow.Cell In mrsMEISAI.Rows(intRowIndex).Cells
                            cell.Style.GradientStyle = GrapeCity.Win.MultiRow.GradientStyle.Horizontal
                            cell.Style.BackColor = Color.Gainsboro
                            cell.Style.DisabledBackColor = Color.Gainsboro
                        Next

                        intCNT += 1
                    End If
                End If

                mrsMEISAI(intRowIndex, "TAX").Value = fncGetTaxName(.intTAXKUBN)

                mrsMEISAI(intRowIndex, "DKIN").Value = .decDKINN
                mrsMEISAI(intRowIndex, "UKIN").Value = .decUKINN
                mrsMEISAI(intRowIndex, "DKEI").Value = .decDKEIN
                mrsMEISAI(intRowIndex, "UKEI").Value = .decUKEIN
                mrsMEISAI(intRowIndex, "BUMON_NM").Value = fncGetNM_MyTable(gdtbBUMON, .intBUMON)

                ' ReDim without Preserve replaces the product array with one blank element. A
                ' department line (JAN 0) therefore reads blank product values, including the set
                ' kind that new mode copies below.
                ReDim gobjSYOHN.mudtSYOHN(0)

                If 0 < .lngJAN Then

                    gobjSYOHN.mudtSYOHN(0).mintKAISYA = gintIni会社
                    gobjSYOHN.mudtSYOHN(0).mintTENPO = udtkey.intTENPO
                    gobjSYOHN.mudtSYOHN(0).mlngCD = .lngJAN
                    blnRet = gobjSYOHN.fnc商品_get()

                    ' A product that is found but carries a nonzero DELDATE is shown as
                    ' unregistered, the same as one that was not found.
                    If blnRet = True And gobjSYOHN.mudtSYOHN(0).mintDELDATE = 0 Then
                        mrsMEISAI(intRowIndex, "JAN_NM").Value = gobjSYOHN.mudtSYOHN(0).mstrNM

                        .intKIKAKCD6 = gobjSYOHN.mudtSYOHN(0).mintKIKAKCD6  '##0018スルーじゃなかったの？？


                    Else

                        mrsMEISAI(intRowIndex, "JAN_NM").Value = gstrMsg商品未登録
                        ' ###0115

                    End If

                    '##0101
                    mrsMEISAI(intRowIndex, "BUMON").Selectable = False



                Else
                    mrsMEISAI(intRowIndex, "JAN_NM").Value = gstrMsg部門扱い
                End If
                ' New mode takes the set kind from the product record just read. Other modes copy
                ' the loaded JAN, quantity and totals into the _Old fields, keeping the values the
                ' line had when it was read.
                If genmMode = 処理Mode.新規 Then
                    '##0093
                    .intMKUBN = gobjSYOHN.mudtSYOHN(0).mintSETKUB
                Else
                    .lngJan_Old = .lngJAN
                    .decZKOSU_Old = .decKOSU
                    .decZDKEI_Old = .decDKEI
                    .decZUKEI_Old = .decUKEI
                End If
            End With
        Next

        Return intCNT

    End Function

    ''' <summary>
    ''' Reads the rate for one product straight from SYOHN, using store 0 when the store lock is 1.
    ''' Returns 0 when no row matches or the query fails. A failure is logged with the SQL text and
    ''' reported in a message box instead of being thrown.
    ''' </summary>
    Public Function Get掛率(ByVal intInTenpo As Integer, ByVal lngJan As Long) As Decimal
        Dim decKakeritu As Decimal
        Dim intTenpo As Integer
        Dim strSQL As New Text.StringBuilder

        decKakeritu = 0
        intTenpo = intInTenpo

        If gintSyohnTenpoLock = 1 Then
            intTenpo = 0
        End If

        strSQL.AppendLine("select nvl(KAKERITU, 0 ) from SYOHN ")
        strSQL.AppendLine(" where KAISYA = " & gintIni会社.ToString)
        strSQL.AppendLine("   and TENPO  = " & intTenpo.ToString)
        strSQL.AppendLine("   and CD  = " & lngJan.ToString)

        Try
            Using cmdSYOHN As Oracle.DataAccess.Client.OracleCommand = gobjCommDB.mcnnMate.CreateCommand
                ' コマンドを実行して商品情報を取得する
                cmdSYOHN.CommandText = strSQL.ToString
                Using DR As Oracle.DataAccess.Client.OracleDataReader = cmdSYOHN.ExecuteReader()
                    If DR.Read Then
                        ' DR(0) is an Object converted implicitly to Decimal; the NVL in the query
                        ' makes it a number rather than DBNull.
                        decKakeritu = DR(0)
                    End If
                End Using
            End Using
        Catch ex As Exception
            gobjCommDB.psbログ出力ERR_LOG(gstrPGMID, "Get掛率" & vbCrLf & strSQL.ToString, Nothing)
            Dim strMSG As String = "該当商品の掛率の取得に失敗しました"
            MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        End Try

        Return decKakeritu

    End Function

    ''' <summary>
    ''' Cost price is the selling price times the rate taken as a percentage, rounded to 2 decimals
    ''' by fncRound under rounding mode intHasuu: 1234 at a rate of 62.5 gives 771.25. A rate of 0,
    ''' including the 0 from a failed lookup, yields 0.
    ''' </summary>
    Public Function GetDkinFromUkin(ByVal decUKIN As Decimal, ByVal intTenpo As Integer, ByVal lngJan As Long, ByVal intHasuu As Integer) As Decimal

        Dim decDkin As Decimal

        decDkin = decUKIN * Get掛率(intTenpo, lngJan) / 100

        decDkin = fncRound(decDkin, 2, intHasuu)

        Return decDkin

    End Function

End Module
