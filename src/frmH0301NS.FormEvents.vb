' Runs the screen lifecycle of frmH0301NS. On load it reads the XML screen definition, fills in
' default master captions and builds the panels. On first show it binds the combo boxes to the
' global master tables: directly when the shared connection is already open, or after subInitDB
' connects and loads them. Function keys, whether pressed or clicked on the CntFP panel, end in
' CntFP_cntFkey_Down, which switches genmMode between 新規, 変更 and 削除 and recolours the screen
' through sub処理区分画面設定. mblnFkeyUse holds key availability, but a change only reaches the panel
' once subFkey_Function copies it across.
Imports System.IO
Imports GrapeCity.Win.MultiRow
Imports H0302NS.modH0302NS
Imports H0302NS.modH0302MF_Get
Imports GrapeCity.ActiveReports.Document

Partial Public Class frmH0301NS
    Inherits System.Windows.Forms.Form

#Region "コントロール宣言"
#End Region

#Region "ローカル定数"
#End Region

#Region "Form Event"
    ''' <summary>
    ''' Only a caption that is Nothing gets its default, so a caption the XML supplied, even an
    ''' empty one, is kept. It has to run after subXml_画面定義_Read, or the read would overwrite the
    ''' defaults.
    ''' </summary>
    Private Sub subCheckMasterName()
        If mXml画面定義.XmlTENPO Is Nothing Then mXml画面定義.XmlTENPO = "店舗"
        If mXml画面定義.XmlBUMON Is Nothing Then mXml画面定義.XmlBUMON = "部門"
        If mXml画面定義.XmlSIIRE Is Nothing Then mXml画面定義.XmlSIIRE = "仕入先"
        If mXml画面定義.XmlSYOHN Is Nothing Then mXml画面定義.XmlSYOHN = "商品"
        If mXml画面定義.XmlTANTO Is Nothing Then mXml画面定義.XmlTANTO = "担当者"
    End Sub

    ''' <summary>
    ''' Load always starts in 新規 mode. The XML read comes first because the panel setup that follows
    ''' uses the definition and the fallback captions.
    ''' </summary>
    Private Sub frmH0301MT_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        genmMode = 処理Mode.新規
        subXml_画面定義_Read()
        subCheckMasterName()    ' → XML_read 以降に
        subInit_HeadPanel()
        subInit_FuncPanel(mblnFkeyUse)
        subSet_MrsPropaty()
    End Sub

    ''' <summary>
    ''' The first sub画面初期化(True) resets key controls and totals before any data is bound. The second
    ''' call, with False, runs once the combos have data and also unlocks controls, sets the
    ''' function keys and clears the grid.
    ''' </summary>
    Private Sub frmH0301MT_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        sub画面初期化(True)

        subFkey_Function()
        CntHP.mcntHP_Disp()

        ' When the shared master connection is already open, the global tables are bound without
        ' being reloaded. Otherwise subInitDB connects, loads and binds them itself, so both
        ' branches end with the same combo bindings and shop setup.
        If gobjCommDB.mcnnMate.State = ConnectionState.Open Then
            '必要データを読込 'work
            With cboTenpo
                .DataSource = gdtbTENPO
                .DisplayMember = "NM"
            End With
            With cboSiire
                .DataSource = gdtbSIIRE
                .DisplayMember = "NM"
            End With
            With cboTanto
                .DataSource = gdtbTANTO
                .DisplayMember = "NM"
            End With
            With cboTyouai
                .DataSource = gdtbTYOUAI
                .DisplayMember = "NM"
            End With
            CntHP.mcntHP_Disp()
            Call sub画面初期化(False)

            ' The default person code shows in txtTanto, and its name is looked up in the same
            ' global table that backs cboTanto.
            txtTanto.Text = glngIni担当者.ToString
            lblTantoNM.Text = fncGetNM_MyTable(gdtbTANTO, glngIni担当者)
            ' 処理店舗に値がある場合
            If gintIni処理店舗 <> 99999 Then
                txtTenpo.Text = gintIni処理店舗.ToString
                txtTenpo.Enabled = False
                lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, gintIni処理店舗)
                cboTenpo.Enabled = False
                ' データ項目へ
                txtH_Denp.Focus()
            Else
                ' 店舗に値がある場合
                txtTenpo.Text = gintIni店舗.ToString
                lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, gintIni店舗)
                txtTenpo.Focus()
            End If

            ' This is cleared last, so checks that were suppressed while the fields were filled
            ' become active again.
            mblnChk_Cancel = False
        Else
            Me.Refresh()     '親を再表示
            subInitDB()
        End If
    End Sub

    Private Sub frmH0301MT_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

    End Sub

    ''' <summary>
    ''' Shows a wait message on the function panel (display mode 5) and repaints it at once, so the
    ''' text is visible while fncInitDB blocks the UI thread.
    ''' </summary>
    Private Sub subInitDB()

        CntFP.mcntFPstrMsg = " 初期情報を取得中・・・  しばらくお待ち下さい"
        CntFP.cntsubFP_Disp(5)
        CntFP.Refresh()

        Dim strErrMessage As String = fncInitDB()
        ' A non-empty string from fncInitDB means initialisation failed. End then terminates the
        ' whole application instead of leaving the form open without data.
        If strErrMessage <> vbNullString Then
            MessageBox.Show(strErrMessage, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End
        End If

        '必要データを読込 'work
        'Combo BOX に　MasterPGのDataInit関数で読込ずみ
        subMF_Index_Get_Tenpo()
        subMF_Index_Get_Siire()
        subMF_Index_Get_Tanto()
        subMF_Index_Get_Bumon()
        subMF_Index_Get_Tyouai()

        With cboTenpo
            .DataSource = gdtbTENPO
            .DisplayMember = "NM"
        End With
        With cboSiire
            .DataSource = gdtbSIIRE
            .DisplayMember = "NM"
        End With
        With cboTanto
            .DataSource = gdtbTANTO
            .DisplayMember = "NM"
        End With
        With cboTyouai
            .DataSource = gdtbTYOUAI
            .DisplayMember = "NM"
        End With
        'プリンタのチェック
        '-プレビュー印刷か -> 印刷なしプレビューのみ
        '-サーマルか -> サーマルとプレビュー
        '-上記以外は -> 標準プレビューのみ　プリンタ名　表示
        lblPrinter.Text = fncCheckPrinter(mXml画面定義.XmlMyPrinter.Trim)

        ' Checks the default person without asking for a password (blnCheck False). On success
        ' subTANTO_OK writes the five-digit code into head-panel slot 8, and that value is then
        ' reloaded from glngIni担当者.
        subTANTO_Get(False)
        CntHP.mcntHP_NAME(8) = glngIni担当者.ToString
        ' The check is repeated for as long as head-panel slot 8 does not hold a positive code.
        While CLng(CntHP.mcntHP_NAME(8)) <= 0
            subTANTO_Get(False)
        End While

        CntHP.mcntHP_Disp()

        Call sub画面初期化(False)

        ' pnlKey is enabled explicitly here, after the reset. The shop branch below is the same
        ' logic that Shown uses when the connection was already open.
        pnlKey.Enabled = True
        ' 処理店舗に値がある場合
        If gintIni処理店舗 <> 99999 Then
            txtTenpo.Text = gintIni処理店舗.ToString
            txtTenpo.Enabled = False
            lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, gintIni処理店舗)
            cboTenpo.Enabled = False
            ' データ項目へ
            txtH_Denp.Focus()
        Else
            ' 処理店舗に値がない場合
            txtTenpo.Text = gintIni店舗.ToString
            lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, gintIni店舗)
            txtTenpo.Focus()
        End If

        mblnChk_Cancel = False

    End Sub

    ''' <summary>
    ''' Copies flags 1 through C_MAX_Fkey into the panel and redraws it in display mode 1. Every
    ''' change to mblnFkeyUse elsewhere needs this call before the panel reflects it.
    ''' </summary>
    Private Sub subFkey_Function()
        Dim intI As Integer
        For intI = 1 To C_MAX_Fkey

            CntFP.mcntFPintF_FUNC(intI) = mblnFkeyUse(intI)
        Next
        CntFP.cntsubFP_Disp(1)
    End Sub

#End Region

    Private Sub subTextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' With blnKeyInit True, only the key controls, totals and mode colours are reset. With False
    ''' it also unlocks the header inputs, rebuilds the function-key set, empties the grid and
    ''' reallocates the work arrays, which is the state expected before a new slip is entered.
    ''' </summary>
    Private Sub sub画面初期化(ByVal blnKeyInit As Boolean)
        ' Held True for the whole reset, so subTANTO_Get skips its check while fields change. It
        ' is lowered again at the end of the method.
        mblnChk_Cancel = True

        subInit_KeyControl(blnKeyInit)

        With Me

            .txtUnsou.Text = "0"
            .lblTkosu.Text = "0"
            .txtGoukei.Text = "0"
            .lblTDkei.Text = "0"
            .lblTUkei.Text = "0"
            .txtTAX.Text = "0"
            .txtNEBIK.Text = "0"
            .txtTAX.Enabled = False

            .lblUNSOU.Visible = False
            .txtUnsou.Visible = False
            .lblNEBIK.Visible = False
            .txtNEBIK.Visible = False
        End With
        genmMode = 処理Mode.新規   '新規モード設定
        sub処理区分画面設定(genmMode)
        If blnKeyInit = False Then
            ' 処理モードで設定後再設定
            With Me
                If .pnlKey.Enabled = False Then .pnlKey.Enabled = True '入力部基本情報
                If .cboKUBUN.Enabled = True Then .cboKUBUN.Enabled = False
                If .txtSiire.Enabled = False Then .txtSiire.Enabled = True
                If .cboSiire.Enabled = False Then .cboSiire.Enabled = True
                If .chkItaku.Enabled = False Then .chkItaku.Enabled = True
                If .chkItaku.Checked = True Then .chkItaku.Checked = False
                If .txtH_Denp.Enabled = False Then .txtH_Denp.Enabled = True
                If .txtSDate.Enabled = False Then .txtSDate.Enabled = True
                If .txtDDate.Enabled = False Then .txtDDate.Enabled = True
                If .txtDenp.Enabled = False Then .txtDenp.Enabled = True
                ' The shop inputs are unlocked only when gintIni処理店舗 equals 99999. With any other
                ' value they stay disabled, as Shown and subInitDB set them.
                If gintIni処理店舗 = 99999 Then
                    If .txtTenpo.Enabled = False Then .txtTenpo.Enabled = True
                    If .cboTenpo.Enabled = False Then .cboTenpo.Enabled = True
                End If
            End With
            'ファンクションキー設定
            mblnFkeyUse(F終了) = True
            mblnFkeyUse(F中止) = True
            mblnFkeyUse(F新規) = False
            mblnFkeyUse(F変更) = False
            mblnFkeyUse(F削除) = False
            mblnFkeyUse(9) = True
            mblnFkeyUse(F検索) = True
            mblnFkeyUse(F実行) = False
            mblnFkeyUse(13) = True
            ' The settings key is usable only when gblnModeASP is False.
            mblnFkeyUse(F設定) = Not (gblnModeASP)     '20141130 Mode追加

            mblnAction未入荷 = False
            ' Key 5 is offered only when gstrPGMID is exactly "H0301MT". Any other program ID
            ' hides it.
            If gstrPGMID = "H0301MT" Then
                mblnFkeyUse(5) = True   'ガイド表示
            Else
                mblnFkeyUse(5) = False   'ガイド表示
            End If

            subFkey_Function()  'ファンクションキー表示設定

            ''グリッドクリア                                        'Gridの行数が現在０でないならクリア
            If 0 < Me.mrsMeisai.RowCount Then
                Me.mrsMeisai.ClearSelection()               'クリア
                Me.mrsMeisai.RowCount = 0                   'クリア
            End If

            ' ReDim with upper bound 5 gives six elements, indexes 0 to 5, and discards earlier
            ' contents, because no Preserve is used.
            ReDim gudtMeisai(5)
            ReDim gudtIniValue(5)         'コントロールの初期値（変更があれば）
            'Work
            ReDim gudtHACY_Key(5)         'Workテーブル用発注データ
            ReDim gudtHACY_M(5)           'Workテーブル用発注データ
            ReDim gobjHACY.mudtM(5)
            mdecOldTax = 0

        End If

        mblnChk_Cancel = False

    End Sub

#Region "MultiRow(mrsMeisai 仕入明細）"
#End Region

    ''' <summary>
    ''' Shift switches the function panel to display mode 2 while it is held, and KeyUp returns it
    ''' to mode 1. Up and Down move focus like Shift+Tab and Tab, with wrapping.
    ''' </summary>
    Private Sub frmH0301MT_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.ShiftKey
                CntFP.cntsubFP_Disp(2)
            Case Keys.F1 To Keys.F24
                ' KeyCode minus Keys.F1 plus 1 turns a key into its panel index: F1 gives 1, F12
                ' gives 12 and F24 gives 24.
                CntFP.cntFkey_Down_Chk(e.KeyCode - Keys.F1 + 1)
            Case Keys.Up

                ' Controls whose CompanyName is "GrapeCity", such as the MultiRow grid, keep their
                ' own arrow-key handling. cboKUBUN is excluded so the arrows still change its
                ' selection.
                If Not Me.ActiveControl.CompanyName() = "GrapeCity" Then
                    If Me.ActiveControl IsNot Me.cboKUBUN Then
                        mblnFlgUpKey = True
                        Me.SelectNextControl(Me.ActiveControl, False, True, True, True)
                    End If
                End If

                ' The flag is True only during the SelectNextControl call, so handlers fired by
                ' the focus change can tell it came from the Up key.
                mblnFlgUpKey = False

            Case Keys.Down
                If Not Me.ActiveControl.CompanyName() = "GrapeCity" Then
                    If Me.ActiveControl IsNot Me.cboKUBUN Then
                        ' Down does not leave txtDenp, so focus stays there.
                        If Me.ActiveControl IsNot Me.txtDenp Then Me.SelectNextControl(Me.ActiveControl, True, True, True, True)

                    End If
                End If
            Case Keys.PageUp
            Case Keys.PageDown

        End Select
    End Sub

    Private Sub frmH0301MT_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Select Case e.KeyCode
            Case Keys.ShiftKey
                CntFP.cntsubFP_Disp(1)
        End Select
    End Sub

#Region "Control Event"
#End Region

#Region "Fkey Event"
    ''' <summary>
    ''' A False argument turns exit checking back on. A True argument disables it only for panel
    ''' keys 1, 3 and 13 and raises mblnChk_Cancel, so leaving the current field through those keys
    ''' skips validation.
    ''' </summary>
    Private Sub CntFP_cntFkey_Mouse(e As Boolean, intI As Integer) Handles CntFP.cntFkey_Mouse
        If e = False Then
            mblnChk_Cancel = False
            NnsTextBox.NnsTextBox.NnsExitCheckSh = True
        Else
            If intI = 1 Or intI = 3 Or intI = 13 Then
                NnsTextBox.NnsTextBox.NnsExitCheckSh = False
                mblnChk_Cancel = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Receives the key index from CntFP, whether it came from the keyboard or a click. Each branch
    ''' changes genmMode or mblnFkeyUse as needed and redraws the panel through subFkey_Function or
    ''' cntsubFP_Disp.
    ''' </summary>
    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
        'ファンクションキー
        Select Case e
            Case F終了  '閉じる
                Me.Close()
            Case F中止  '取消
                Call sub画面初期化(False)
                CntFP.mcntFPstrMsg = ""
                CntFP.cntsubFP_Disp(5)
                Call subSetFocus_KeyControl()
            Case 5  'ガイド
                Call subSetFocus_KeyControl()
            Case F新規  '新規
                subInit_KeyControl(True)
                genmMode = 処理Mode.新規
                Call sub処理区分画面設定(genmMode)
                mblnFkeyUse(F検索) = False 'Clear
                subFkey_Function()  'ファンクションキー表示設定、Mode設定 -> Fkey必須
                Call subSetFocus_KeyControl()
            Case F変更  '変更
                genmMode = 処理Mode.変更
                Call sub処理区分画面設定(genmMode)
                mblnFkeyUse(F検索) = True 'Clear
                subFkey_Function()  'ファンクションキー表示設定、Mode設定 -> Fkey必須
            Case F削除  '削除
                genmMode = 処理Mode.削除
                Call sub処理区分画面設定(genmMode)
                mblnFkeyUse(F検索) = True 'Clear
                subFkey_Function()  'ファンクションキー表示設定、Mode設定 -> Fkey必須
            Case 9  '未入荷
                Using frmF As New frm未入荷選択
                    Dim intTempRow As Integer
                    Dim strWarnMSG As String
                    With frmF
                        intTempRow = mrsMeisai.RowCount  '現在行数
                        strWarnMSG = ""
                        ' A shop or supplier value that converts to 0 stops the dialog from
                        ' opening, shows a warning and returns focus to the missing field. The
                        ' grid itself is passed in mMrs, so the dialog adds its rows directly to
                        ' mrsMeisai.
                        .mintTenpo = fncCheck_CInt(txtTenpo.Text)
                        .mintSiire = fncCheck_CInt(txtSiire.Text)
                        .mMrs = mrsMeisai

                        If .mintTenpo = 0 Then
                            strWarnMSG = mXml画面定義.XmlTENPO & "番号の入力がありません。"
                            MessageBox.Show(strWarnMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            txtTenpo.Focus()
                            Exit Sub
                        End If

                        If .mintSiire = 0 Then
                            strWarnMSG = mXml画面定義.XmlSIIRE & "の入力がありません"
                            MessageBox.Show(strWarnMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            txtSiire.Focus()
                            Exit Sub
                        End If
                    End With
                    ' Only a Yes result totals the grid and locks shop and supplier, because the
                    ' rows added now depend on them. sub処理区分Fkey設定 then enables key 9 again
                    ' through mblnAction未入荷.
                    If frmF.ShowDialog() = Windows.Forms.DialogResult.Yes Then
                        Me.Refresh()     '変更が多かったので再描画
                        subTotal_Mrs(True) '集計
                        mblnAction未入荷 = True
                        sub処理区分Fkey設定(genmMode)

                        '仕入先ヘッダーの変更不可
                        txtTenpo.Enabled = False
                        cboTenpo.Enabled = False
                        txtSiire.Enabled = False
                        cboSiire.Enabled = False

                        ' The row count saved before the dialog decides focus. If the grid was
                        ' empty, focus goes to txtTanto; otherwise it goes to the grid's last row.
                        If intTempRow = 0 Then  '項目入力に行ってしまう
                            txtTanto.Focus()
                        Else
                            mrsMeisai.Focus()
                            SelectionActions.MoveToLastRow.Execute(mrsMeisai)

                        End If
                    End If
                End Using
            Case F検索 '選択
                ' A slip is loaded only if the search succeeds. The slip date is read back from
                ' txtSDate as an integer and passed to the fetch, so a date that fails to convert
                ' is passed as the result fncCheck_CInt gives.
                If fnc検索_FrmDENP_GET() = True Then
                    Dim intS_DATE As Integer

                    intS_DATE = fncCheck_CInt(txtSDate.Text)
                    If fncGet_1発注伝票(intS_DATE) = True Then
                        Call sub表示_1伝票(genmMode)
                    End If
                End If
            Case F実行   '実行
                ' The screen is reset only when fnc実行処理 reports success. On failure the entered
                ' data stays in place for correction.
                If fnc実行処理(genmMode) = True Then
                    Call sub画面初期化(False)
                    gblnFlgGuidMsg残す = True
                    Call subSetFocus_KeyControl()
                End If
            Case 13 　'一覧
                mblnChk_Cancel = False
                fnc検索ByMasterGet(-14, Nothing)
                CntFP.cntsubFP_Disp(1)

                Call subSetFocus_KeyControl()
            Case F印刷ｸﾘｱ '印刷済に変更
                Dim strMSG As String
                ' The default button is Button2, so pressing Enter answers No. Whether the flag
                ' update succeeds or not, the result appears in display mode 5 before the panel
                ' returns to mode 1.
                strMSG = "伝票印刷対象となっているデータを" & vbCrLf & "　　印刷対象外に変更します。よろしいですか？"
                Dim result As DialogResult = MessageBox.Show(strMSG, "確認", _
                                                            MessageBoxButtons.YesNo, _
                                                            MessageBoxIcon.Question, _
                                                            MessageBoxDefaultButton.Button2)
                'デフォルトボタン   Button2
                If result = Windows.Forms.DialogResult.Yes Then
                    '「はい」が選択された時
                    If fncUpdatePrintFlg(CntFP) = True Then
                        CntFP.mcntFPstrMsg = " 伝票印刷対象データを対象外に変更しました"
                    Else
                        CntFP.mcntFPstrMsg = " 印刷済フラグの更新処理に失敗しました"
                    End If
                    CntFP.cntsubFP_Disp(5)
                    CntFP.Refresh()
                End If
                CntFP.cntsubFP_Disp(1)
            Case F設定 '設定
                ' After Yes, the order matters: save the edited items to the XML file, read it
                ' back, copy it into the item data, apply that to the controls, and only then
                ' reset the screen.
                Dim frmS As New frmH0301NS_設定

                frmS.ShowDialog()
                If frmS.DialogResult = Windows.Forms.DialogResult.Yes Then
                    Call subSaveMyXML()
                    Call subXml_画面定義_Read()
                    Call subXml_to_項目Data()       'ここで最終セット
                    Call sub画面項目セット処理()
                    Call sub画面初期化(True)
                End If
                frmS.Dispose()
                CntFP.cntsubFP_Disp(1)
                Call subSetFocus_KeyControl()

        End Select
    End Sub

    ''' <summary>
    ''' Builds the file path from gstrAPL_PATH and C_FILE_MyXML and overwrites any existing file.
    ''' Before serialising, each item of gudt項目Data0301 is folded by fncMake1Line into its matching
    ''' property of mXml画面定義.
    ''' </summary>
    Private Sub subSaveMyXML()
        'ファイル書込み
        'XMLファイルを書き込む StreamWriter を作成する
        '書き込み先ファイル、文字コードを指定する
        Dim strFileName As String = gstrAPL_PATH & C_FILE_MyXML
        ' Append False truncates the file, and Encoding.Default writes the system ANSI code page
        ' rather than UTF-8.
        Dim objStreamWriter As New StreamWriter(strFileName, False, System.Text.Encoding.Default)

        'XMLシリアライザ を作成する
        Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(XmlData))

        'XMLシリアライズを実行する
        mXml画面定義.Xml区分 = fncMake1Line(gudt項目Data0301(KeyCtrl.区分))
        mXml画面定義.Xml委託仕入 = fncMake1Line(gudt項目Data0301(KeyCtrl.委託仕入))
        mXml画面定義.Xml特売仕入 = fncMake1Line(gudt項目Data0301(KeyCtrl.特売仕入))
        mXml画面定義.Xml伝票印刷 = fncMake1Line(gudt項目Data0301(KeyCtrl.伝票印刷))
        mXml画面定義.Xml店舗 = fncMake1Line(gudt項目Data0301(KeyCtrl.店舗))
        mXml画面定義.Xml仕入先 = fncMake1Line(gudt項目Data0301(KeyCtrl.仕入先))
        mXml画面定義.Xml担当者 = fncMake1Line(gudt項目Data0301(KeyCtrl.担当者))
        mXml画面定義.Xml備考 = fncMake1Line(gudt項目Data0301(KeyCtrl.備考))
        mXml画面定義.Xml帳合先 = fncMake1Line(gudt項目Data0301(KeyCtrl.帳合先))
        mXml画面定義.Xml処理日付 = fncMake1Line(gudt項目Data0301(KeyCtrl.処理日付))
        mXml画面定義.Xml伝票日付 = fncMake1Line(gudt項目Data0301(KeyCtrl.伝票日付))
        mXml画面定義.Xml伝票番号 = fncMake1Line(gudt項目Data0301(KeyCtrl.伝票番号))
        mXml画面定義.Xml発注伝番 = fncMake1Line(gudt項目Data0301(KeyCtrl.発注伝番))
        ' Every property is filled from gudt項目Data0301 first, so the file written here holds the
        ' latest setting for each item.
        serializer.Serialize(objStreamWriter, mXml画面定義)

        objStreamWriter.Close()
    End Sub

    ''' <summary>
    ''' Sets the form, pnlKey and pnlTAIL background colours, the mode label and its colour for each
    ''' mode. The grid is read-only only in 削除 mode.
    ''' </summary>
    Private Sub sub処理区分画面設定(ByVal enmMode As 処理Mode)
        '処理区分によって項目及び背景色の設定
        Select Case enmMode
            Case 処理Mode.新規
                Me.BackColor = gcolB新規
                pnlKey.BackColor = gcolB新規
                pnlTAIL.BackColor = gcolB新規
                lbl処理区分.Text = gstr新規処理
                lbl処理区分.ForeColor = gcolF新規
                lbl処理区分.Text = gstr新規処理
                mrsMeisai.ReadOnly = False  'Grid 可
            Case 処理Mode.変更
                Me.BackColor = gcolB変更
                pnlKey.BackColor = gcolB変更
                pnlTAIL.BackColor = gcolB変更
                lbl処理区分.Text = gstr新規処理
                lbl処理区分.ForeColor = gcolF変更
                lbl処理区分.Text = gstr変更処理
                mrsMeisai.ReadOnly = False  'Grid 可
                ' The box is ticked only if the stored new-entry setting is True and the box is
                ' visible, so a hidden box is always left unticked. strNewSet must be text that
                ' CBool can convert, or the cast throws.
                chkPrint.Checked = CBool(gudt項目Data0301(KeyCtrl.伝票印刷).strNewSet) And chkPrint.Visible
            Case 処理Mode.削除
                Me.BackColor = gcolB削除
                pnlKey.BackColor = gcolB削除
                pnlTAIL.BackColor = gcolB削除
                lbl処理区分.Text = gstr新規処理
                lbl処理区分.ForeColor = gcolF削除
                lbl処理区分.Text = gstr削除処理
                mrsMeisai.ReadOnly = True  'Grid不可
        End Select

    End Sub

    ''' <summary>
    ''' Closing, mode switching, search and list stay off while a slip is being edited; cancel and
    ''' execute stay on. The freight and discount fields show only in 変更 and 削除 modes.
    ''' </summary>
    Private Sub sub処理区分Fkey設定(ByVal enmMode As 処理Mode)
        '処理区分によって項目及び背景色の設定
        Select Case enmMode
            Case 処理Mode.新規
                mblnFkeyUse(F終了) = False '閉じる使用不可
                mblnFkeyUse(F中止) = True  '取消
                mblnFkeyUse(5) = False 'ガイド表示
                mblnFkeyUse(F新規) = False  '新規
                mblnFkeyUse(F変更) = False  '変更
                mblnFkeyUse(F削除) = False    '削除
                ' In 新規 mode, key 9 stays available only after the 未入荷 dialog has returned Yes.
                mblnFkeyUse(9) = mblnAction未入荷 '未入荷
                mblnFkeyUse(F検索) = False  '選択
                mblnFkeyUse(F実行) = True   '実行
                mblnFkeyUse(13) = False   '一覧
                mblnFkeyUse(F設定) = False   '設定   '20141130 Mode追加

                lblUNSOU.Visible = False
                txtUnsou.Visible = False
                lblNEBIK.Visible = False        '値引き対象額 nebik
                txtNEBIK.Visible = False
            Case 処理Mode.変更, 処理Mode.削除
                mblnFkeyUse(F終了) = False        '閉じる使用不可
                mblnFkeyUse(F中止) = True  '取消
                mblnFkeyUse(5) = False  'ガイド表示
                mblnFkeyUse(F新規) = False  '新規
                mblnFkeyUse(F変更) = False  '変更
                mblnFkeyUse(F削除) = False   '削除
                mblnFkeyUse(9) = False   '未入荷
                mblnFkeyUse(F検索) = False  '選択
                mblnFkeyUse(F実行) = True   '実行
                mblnFkeyUse(13) = False   '一覧
                mblnFkeyUse(F設定) = False   '設定  '20141130 Mode追加

                lblUNSOU.Visible = True
                txtUnsou.Visible = True
                lblNEBIK.Visible = True        '値引き対象額 nebik
                txtNEBIK.Visible = True

        End Select
        ' The closing call pushes the new flags to the panel, so callers do not need to call
        ' subFkey_Function themselves.
        subFkey_Function()
    End Sub

#End Region

    ''' <summary>
    ''' Looks up the person code in head-panel slot 8 through gobjTanto. mblnERR_On starts True and
    ''' only subTANTO_OK clears it, so any failure path leaves it set. The whole check is skipped
    ''' while mblnChk_Cancel is True, but the panel is still redrawn and the flag is lowered at the
    ''' end.
    ''' </summary>
    Private Sub subTANTO_Get(ByVal blnCheck As Boolean)
        Dim blnSyain As Boolean
        Dim lngTANTO As Long
        mblnERR_On = True
        If mblnChk_Cancel = False Then

            lngTANTO = CntHP.mcntHP_NAME(8)
            gobjTanto.mintKAISYA = gintIni会社
            gobjTanto.mlngCD = lngTANTO
            blnSyain = gobjTanto.fncTANTO_Check
            If blnSyain = True Then
                If blnCheck = False Then
                    subTANTO_OK(lngTANTO)
                Else
                    ' With blnCheck True, a stored password of 0 is accepted without a prompt. Any
                    ' other value must match what the password dialog returns, or the person is
                    ' rejected.
                    If gobjTanto.mintPassWord = 0 Then
                        subTANTO_OK(lngTANTO)
                    Else
                        Call gobjPassWord.ShowDialog()
                        If gobjTanto.mintPassWord = gobjPassWord.mintPassWord Then
                            subTANTO_OK(lngTANTO)
                        Else
                            Dim strMsg As String
                            strMsg = "パスワードが違います。" & mXml画面定義.XmlTANTO & "入力できません"
                            MessageBox.Show(strMsg, "確認", _
                                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            mblnERR_On = True
                            Call fnc検索ByMasterGet(-14, Nothing)
                        End If
                    End If
                End If
            Else
                Dim strWork As String
                strWork = mXml画面定義.XmlTANTO & "未登録"
                CntHP.mcntHP_NAME(9) = strWork
                mblnERR_On = True
                Call fnc検索ByMasterGet(-14, Nothing)       '画面表示クリア　一部のみ
            End If
        End If

        ' Both flags are reset on every path, including when the check was skipped.
        CntHP.mcntHP_Disp()
        mblnChk_Cancel = False
    End Sub
    ''' <summary>
    ''' Accepts a verified person: it updates both the head panel and the global defaults, so later
    ''' screens start with this person and level.
    ''' </summary>
    Private Sub subTANTO_OK(ByVal lngTANTO As Long)
        ' The code is padded to five digits, so 42 is shown as "00042".
        CntHP.mcntHP_NAME(8) = Format(lngTANTO, "00000")
        CntHP.mcntHP_NAME(9) = gobjTanto.mstrTANTO_Name
        glngIni担当者 = lngTANTO             'グローバルも変更
        gintIni担当Level = gobjTanto.mintLevel
        mblnERR_On = False
    End Sub

End Class
