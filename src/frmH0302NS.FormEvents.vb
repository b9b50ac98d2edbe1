' Runs the screen lifecycle and function-key handling for this purchase-slip entry form. Load
' reads the screen definition and fills in default display names, then Shown paints the panels
' before subInitDB loads master tables, binds the combo boxes and fixes the staff and store.
' sub画面初期化 resets the totals and rebuilds mblnFkeyUse, and subFkey_Function copies those flags
' into the CntFP key panel. F-key presses reach CntFP by number, and CntFP_cntFkey_Down turns each
' function code into a mode change, print, search, execute or sub-dialog. These steps share
' genmMode, mblnChk_Cancel and mblnFkeyUse.
Imports System.Data.Odbc
Imports System.Windows
Imports NnsTextBox

Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Document
Imports GrapeCity.Win.MultiRow

Partial Public Class frmH0302NS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Enabled flag per function key, indexed from 1 to C_MAX_Fkey; subFkey_Function copies only
    ''' indexes 1 and up, so index 0 never reaches the panel.
    ''' </summary>
    Private mblnFkeyUse(C_MAX_Fkey) As Boolean
    Private mctrlKey(C_MAX_項目0302) As System.Windows.Forms.Control
    Private mlng総合計額 As Long = 0
    ''' <summary>
    ''' F実行 returns at once while this is True and clears it after each run.
    ''' </summary>
    Private mblnDoubleAction As Boolean = False
    ''' <summary>
    ''' Set True while the product search dialog is open (F商品), or when the F商品 key is signalled
    ''' through CntFP_cntFkey_Mouse; cleared afterwards.
    ''' </summary>
    Private mblnFlagMT1210 As Boolean = False
    Private mlstDKIN As New List(Of clsDKIN_UPDATE.MclsDkin_UpDate.Syohn)
    Private mstrNextFocus As String = ""
    Private mblnEOS As Boolean = False
    ''' <summary>
    ''' JAN handed to the product search and purchase history dialogs as their starting value;
    ''' sub画面初期化 resets it to 0, and a positive value moves focus to the grid after product search.
    ''' </summary>
    Private mlngLostJan As Long = 0


#Region " Windows フォーム デザイナによって生成されたコード "



    ''' <summary>
    ''' Every construction sets the global gstrVER from this assembly's ProductVersion.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'この呼び出しは フォーム デザイナで必要です。
        InitializeComponent()
        Me.cboKUBUN.FlatStyle = FlatStyle.Popup

        'この呼び出しで Ver 表示
        gstrVER = "Ver " & Me.ProductVersion

    End Sub
    ''' <summary>
    ''' strArg is accepted but not used; the form builds exactly as the parameterless constructor
    ''' does.
    ''' </summary>
    Public Sub New(ByVal strArg As String)
        Me.New()

    End Sub
    ''' <summary>
    ''' Sets the global gobjCommDB ahead of Load, so Load reuses the caller's DB object and does not
    ''' create its own.
    ''' </summary>
    Public Sub New(ByVal objCommDB As clsCommDB.mclsCommDB)
        Me.New()

        gobjCommDB = objCommDB
    End Sub

    Public Sub New(ByVal objCommDB As clsCommDB.mclsCommDB, ByVal strArg As String)
        Me.New()

        gobjCommDB = objCommDB
    End Sub


#End Region

    ''' <summary>
    ''' XmlSystemDataの名称設定処理
    ''' </summary>
    ''' <remarks>　２００８／０９／２５　０５４０</remarks>
    Private Sub subCheckMasterName()

        If mXml画面定義.XmlTENPO Is Nothing Then
            mXml画面定義.XmlTENPO = "店舗"
        Else
            gstrMsg店舗未登録 = mXml画面定義.XmlTENPO & " 未登録"

        End If

        If mXml画面定義.XmlBUMON Is Nothing Then
            mXml画面定義.XmlBUMON = "部門"
        Else
            gstrMsg部門未登録 = mXml画面定義.XmlBUMON & " 未登録"
            gstrMsg部門扱い = mXml画面定義.XmlBUMON & "扱い"
        End If

        If mXml画面定義.XmlSIIRE Is Nothing Then
            mXml画面定義.XmlSIIRE = "仕入先"
        Else
            ' Uses Replace instead of rebuilding the message, so the existing message must already
            ' contain the word 仕入先 for the custom name to appear.
            gstrMsg仕入先不一致 = gstrMsg仕入先不一致.Replace("仕入先", mXml画面定義.XmlSIIRE)
        End If

        If mXml画面定義.XmlSYOHN Is Nothing Then
            mXml画面定義.XmlSYOHN = "商品"
        Else
            gstrMsg商品未登録 = mXml画面定義.XmlSYOHN & " 未登録"
        End If

        If mXml画面定義.XmlTANTO Is Nothing Then
            mXml画面定義.XmlTANTO = "担当者"
        Else
            gstrMsg担当者未登録 = mXml画面定義.XmlTANTO & " 未登録"
        End If
    End Sub

    ''' <summary>
    ''' フォームロード処理
    ''' </summary>
    '''<remarks>初期処理の部品化を行う</remarks>
    Private Sub frmH0302NS_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '--- DBオープン
        If gobjCommDB Is Nothing Then
            gobjCommDB = New clsCommDB.mclsCommDB
        End If

        ' Records the connection state before the form does any work; FormClosed closes the
        ' connection only if it was closed at this point, so a connection the caller had open
        ' stays open.
        mIniCnnState = gobjCommDB.mcnnMate.State

        genmMode = 処理Mode.新規      'ASPへ

        ' End stops the whole process, not just this form, when startup fails.
        If fncStartMain() = False Then End


        Call subXml_画面定義_Read() '画面項目セット　'ASPへ

        Call subCheckMasterName()   'ASPへ

        Call subInit_HeadPanel()

        Call subInit_FuncPanel(mblnFkeyUse) 'ASPへ

        Call subSet_MrsPropaty()

        ' Any nonzero setting makes the total field editable, so the entered total can be checked
        ' against the lines.
        If gintIni合計検証 <> 0 Then                                        'ASPへ
            txtGoukei.ReadOnly = False
        End If


        gblnModeASP = False
        ' Only system type 1 turns on ASP mode; the flag later disables F設定.
        If gobjCommDB.gintSYS_TYPE = 1 Then
            gblnModeASP = True
        End If

        ' With True, only the key controls and totals are reset; F-key flags and the grid are
        ' rebuilt later, when subInitDB calls this with False.
        Call sub画面初期化(True)    'ASPへ

        lbl原価DateStart.Text = ""
        lbl原価DateEnd.Text = ""
        gstr原価DateStart = ""
        gstr原価DateEnd = ""
        chk原価変更.Checked = False

    End Sub

    ''' <summary>
    ''' フォーム表示後処理
    ''' </summary>
    ''' <remarks>サーキットエラー対応</remarks>
    Private Sub frmH0302NS_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        ' Shows the function keys and header and forces a repaint, so the form is visible before
        ' the slow database load in subInitDB.
        Call subFkey_Function()

        Call CntHP.mcntHP_Disp()
        Me.Refresh()

        Call subInitDB()

        Dim frm As New H1210NS.FrmH1210NS(gobjCommDB, gstrPGMID)

    End Sub

    Private Sub frmH0302NS_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        gobjCommDB.Xml初期設定.Xml担当者 = glngIni担当者.ToString
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")

        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast

        Call gobjCommDB.psb共通終了()

        ' Closes only a connection that was closed when the form loaded, leaving a shared open
        ' connection to its owner.
        If mIniCnnState = ConnectionState.Closed Then
            gobjCommDB.mcnnMate.Close()
        End If


    End Sub

    ''' <summary>
    ''' 初期情報取得処理
    ''' </summary>
    ''' <remarks>Dim strMsg As String　追加はASP用</remarks>
    Private Sub subInitDB()

        Dim strMsg As String


        ' Shows a wait message and refreshes the panel at once, because fncInitDB blocks the UI
        ' thread.
        CntFP.mcntFPstrMsg = " 初期情報を取得中・・・  しばらくお待ち下さい"
        CntFP.cntsubFP_Disp(5)
        Me.CntFP.Refresh()

        strMsg = fncInitDB()

        ' A nonempty message means setup failed; after the user confirms, End terminates the
        ' program.
        If strMsg <> "" Then
            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End
        End If

        ' These loads run before the combo bindings below, which read the global tables gdtbTENPO,
        ' gdtbSIIRE, gdtbTANTO and gdtbTYOUAI.
        Call subMF_Index_Get_Tenpo(Nothing)

        Call subMF_Index_Get_Siire(Nothing)

        Call subMF_Index_Get_Tanto(Nothing)

        Call subMF_Index_Get_Bumon(Nothing)

        Call subMF_Index_Get_Tyouai(Nothing)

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


        ' The printer label shows whatever fncCheckPrinter returns for the configured printer
        ' name, trimmed of spaces.
        lblPrinter.Text = fncCheckPrinter(mXml画面定義.XmlMyPrinter.Trim)

        '担当者 設定テーブル取得
        Call subTANTO_Get(False)

        ' Header slot 8 holds the staff code; the loop repeats subTANTO_Get while that slot holds
        ' zero or less, so setup cannot finish without a staff code.
        CntHP.mcntHP_NAME(8) = glngIni担当者.ToString

        Do Until CLng(CntHP.mcntHP_NAME(8)) > 0
            Call subTANTO_Get(False)
        Loop


        Call CntHP.mcntHP_Disp()

        Call sub画面初期化(False)

        txtTanto.Text = glngIni担当者.ToString
        lblTantoNM.Text = fncGetNM_MyTable(gdtbTANTO, glngIni担当者)

        ' 99999 means no fixed processing store: the store stays editable and defaults to
        ' gintIni店舗. Any other value, for example 12, locks both the text box and the combo to
        ' store 12.
        If gintIni処理店舗 <> 99999 Then
            txtTenpo.Text = gintIni処理店舗.ToString
            txtTenpo.Enabled = False
            lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, gintIni処理店舗)
            cboTenpo.Enabled = False
        Else
            txtTenpo.Text = gintIni店舗.ToString
            lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, gintIni店舗)
        End If

        '↓↓2014/11/30 RESERVE ADD-----------------------------------------------------
        '数量小数桁ＯＮの時のみテンプレートインスタンスを生成
        '-------------------------------------------------------------------------------------

        If gbln数量小数桁 Then

            Dim objTemplate As H0302NS.Template_F0302
            objTemplate = New H0302NS.Template_F0302

            objTemplate.KOSU.DecimalPlaces = 2
            mrsMeisai.Template = objTemplate

        End If

        '↑↑2014/11/30 RESERVE ADD-----------------------------------------------------

        If gint原価変更 = 1 Then
            chk原価変更.Visible = True
            btnDateIn.Visible = True
        End If

        pnlKey.Enabled = True
        cboKUBUN.Focus()

        ' sub画面初期化 holds mblnChk_Cancel True during the reset; it is cleared here once setup is
        ' complete.
        mblnChk_Cancel = False

        Me.Refresh()

    End Sub


    ''' <summary>
    ''' Ｆキー表示制御処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subFkey_Function()

        Dim intCnt As Integer

        ' Copies the flags into the panel, then redraws with Disp(1), the same call KeyUp makes
        ' when Shift is released.
        For intCnt = 1 To C_MAX_Fkey
            CntFP.mcntFPintF_FUNC(intCnt) = mblnFkeyUse(intCnt)
        Next

        CntFP.cntsubFP_Disp(1)

    End Sub

    Private Sub subTextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub


    ''' <summary>
    ''' 画面初期化処理
    ''' </summary>
    ''' <remarks>アクティブコントロールの設定　ＰＣチェック済み</remarks>

    Private Sub sub画面初期化(ByVal blnKeyInit As Boolean)

        ' Held True for the whole reset and set back to False at the end.
        mblnChk_Cancel = True

        Call subInit_KeyControl(blnKeyInit)

        With Me
            .txtUnsou.Text = "0"
            .txtUnsou.Enabled = False
            .lblTkosu.Text = "0"
            .txtGoukei.Text = "0"
            .lblTDkei.Text = "0"
            .lblTUkei.Text = "0"
            .txtTAX.Text = "0"
            .txtTAX.Enabled = False
            .txtNEBIK.Text = "0"
            .txtNEBIK.Enabled = False
            .lblHDenp.Visible = False
            .lblHDenpNM.Visible = False
        End With

        Call sub処理区分画面設定(genmMode)

        If blnKeyInit = False Then

            With Me

                If .pnlKey.Enabled = False Then .pnlKey.Enabled = True

                If .cboKUBUN.Enabled = False Then .cboKUBUN.Enabled = True

                If .txtSiire.Enabled = False Then .txtSiire.Enabled = True
                If .cboSiire.Enabled = False Then .cboSiire.Enabled = True


                If .chkItaku.Enabled = False Then .chkItaku.Enabled = True

                ' Store inputs are re-enabled only without a fixed store, matching the lock
                ' applied in subInitDB.
                If gintIni処理店舗 = 99999 Then
                    If .txtTenpo.Enabled = False Then .txtTenpo.Enabled = True
                    If .cboTenpo.Enabled = False Then .cboTenpo.Enabled = True
                End If

                If .txtSDate.Enabled = False Then .txtSDate.Enabled = True

                If .txtDenp.Enabled = False Then .txtDenp.Enabled = True

                If .txtDDate.Enabled = False Then .txtDDate.Enabled = True

                '4/23 背景色を統一
                .lblTenpoNM.BackColor = System.Drawing.Color.FromArgb(&HC0, &HFF, &HFF)
                .lblSiireNM.BackColor = System.Drawing.Color.FromArgb(&HC0, &HFF, &HFF)
                .lblTyouaiNM.BackColor = System.Drawing.Color.FromArgb(&HC0, &HFF, &HFF)
                .lblTantoNM.BackColor = System.Drawing.Color.FromArgb(&HC0, &HFF, &HFF)

            End With

            '処理区分にかかわらず F12:機能は使えない
            mblnFkeyUse(F終了) = True
            mblnFkeyUse(F中止) = True
            mblnFkeyUse(Fモニター) = True
            mblnFkeyUse(F新規) = True
            mblnFkeyUse(F変更) = True

            mblnFkeyUse(F削除) = True
            mblnFkeyUse(F印刷) = True
            ' When gint返品DDATE is 1, printing is off for KUBUN indexes 1, 2, 3 and 5; index 4, for
            ' example, keeps F印刷 enabled.
            If gint返品DDATE = 1 Then
                If cboKUBUN.SelectedIndex = 1 Or cboKUBUN.SelectedIndex = 2 Or cboKUBUN.SelectedIndex = 3 Or cboKUBUN.SelectedIndex = 5 Then
                    mblnFkeyUse(F印刷) = False
                End If
            End If

            ' F商品 is only ever turned on here, so a True value from an earlier call is never
            ' turned off by this method.
            If gblnMT1210 = True Then
                mblnFkeyUse(F商品) = True
            End If

            ' Search is available only outside new mode, where an existing slip must be recalled
            ' first.
            If genmMode = 処理Mode.新規 Then
                mblnFkeyUse(F検索) = False
            Else
                mblnFkeyUse(F検索) = True
            End If

            mblnFkeyUse(F実行) = False
            mblnFkeyUse(F担当) = True
            mblnFkeyUse(F設定) = Not gblnModeASP           'ASPへ

            ' Key 5 opens frmH0301NS in CntFP_cntFkey_Down and is enabled only when the program ID
            ' is "H0302NS".
            If gstrPGMID = "H0302NS" Then
                mblnFkeyUse(5) = True
            Else
                mblnFkeyUse(5) = False
            End If


            Call subFkey_Function()

            ' Clears the selection before dropping all rows from the grid.
            If 0 < mrsMeisai.RowCount Then

                mrsMeisai.ClearSelection()
                mrsMeisai.RowCount = 0

            End If

            ' ReDim without Preserve discards all previous line data and leaves six empty
            ' elements, indexes 0 to 5.
            ReDim gudtMeisai(5)
            ReDim gudtIniValue(5)

            ' Assigning Nothing to a value-type field sets it to its default, zero.
            mdecOldTax = Nothing

        End If

        '2012/04/11　積送品伝票処理追加
        If gblnUse = False Then
            ' When gblnUse is False the total text is drawn in white; F実行 sets it back to black
            ' before executing.
            lblTDkei.ForeColor = Color.White
            lblTDkei.Refresh()
        End If

        mlngLostJan = 0
        mblnChk_Cancel = False


    End Sub

    ''' <summary>
    ''' キーコントロールダウン処理
    ''' </summary>
    ''' <remarks>キー入力制御処理</remarks>
    'NA 20150820 Ｆキーの機能をウィンドウズのスタンダードに合わせる
    Private Sub frmH0302NS_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown


        Select Case e.KeyCode

            Case Keys.ShiftKey
                'Shiftキーだけを押した時
                CntFP.cntsubFP_Disp(2)

            Case Keys.F1 To Keys.F24

                ' Maps the key to its number: F1 becomes 1 and F10 becomes 10, up to 24 for F24.
                Call CntFP.cntFkey_Down_Chk(e.KeyCode - System.Windows.Forms.Keys.F1 + 1)


            Case Keys.Up
                'Upキー(テンキー)が押されたときの処理
                If Me.ActiveControl.CompanyName <> "GrapeCity" Then
                    If Me.ActiveControl IsNot cboKUBUN Then

                        ' Raised only around the backward focus move and cleared right after it,
                        ' so it is True only while that focus change runs.
                        mblnFlgUpKey = True
                        Me.SelectNextControl(Me.ActiveControl, False, True, True, True)
                    End If
                End If
                mblnFlgUpKey = False


            Case Keys.Down
                'Downキー(テンキー) が押されたときの処理
                If Me.ActiveControl.CompanyName <> "GrapeCity" Then
                    If Me.ActiveControl IsNot cboKUBUN Then
                        ' Down does not leave cboKUBUN or txtDenp; from any other control it moves
                        ' forward in tab order, wrapping at the end.
                        If Me.ActiveControl IsNot txtDenp Then

                            Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                        End If
                    End If
                End If

            Case Keys.PageUp
                'Up Ctrl(テンキー)が押されたときの処理

            Case Keys.PageDown
                'Down Ctrl(テンキー)が押されたときの処理

        End Select


    End Sub

    ''' <summary>
    ''' キーコントロールアップ処理
    ''' </summary>
    ''' <remarks>Shiftキーだけの制御</remarks>
    Private Sub frmH0302NS_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp

        If e.KeyCode = Keys.ShiftKey Then
            'Shiftキーを押して離されたとき

            CntFP.cntsubFP_Disp(1)
        End If
    End Sub


    ''' <summary>
    ''' When e is True and the key is exit, cancel or staff, field checks are turned off so a
    ''' pending input check does not block those keys. When e is False, both checks are restored and
    ''' the product search flag is cleared.
    ''' </summary>
    Private Sub CntFP_cntFkey_Mouse(ByVal e As Boolean, ByVal intI As Integer) Handles CntFP.cntFkey_Mouse


        If e = False Then

            mblnChk_Cancel = False
            NnsTextBox.NnsTextBox.NnsExitCheckSh = True

            mblnFlagMT1210 = False

        Else

            If intI = F終了 Or intI = F中止 Or intI = F担当 Then
                NnsTextBox.NnsTextBox.NnsExitCheckSh = False
                mblnChk_Cancel = True
            End If

            If intI = F商品 Then
                mblnFlagMT1210 = True
            End If

        End If

    End Sub

    ''' <summary>
    ''' Dispatches each function code; most branches end by refreshing the key panel and returning
    ''' focus to the key controls.
    ''' </summary>
    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down

        Dim strMsg As String
        Dim yn As DialogResult


        Select Case e

            Case F終了

                '終了 F01　Esc
                Me.Close()

            Case F中止
                '画面クリア F03　

                Call sub画面初期化(False)

                CntFP.mcntFPstrMsg = ""
                CntFP.cntsubFP_Disp(5)

                Call subSetFocus_KeyControl()

            Case 5

                ' Saves genmMode before opening frmH0301NS and restores it afterwards, because the
                ' dialog can change the shared mode; the printer label and header slots 8 and 9
                ' are passed to the dialog.
                Dim mode As 処理Mode = genmMode

                With frmH0301NS
                    .lblPrinter.Text = lblPrinter.Text
                    .CntHP.mcntHP_NAME(8) = CntHP.mcntHP_NAME(8)
                    .CntHP.mcntHP_NAME(9) = CntHP.mcntHP_NAME(9)
                End With

                frmH0301NS.ShowDialog()

                genmMode = mode

                Call subSetFocus_KeyControl()

                chk原価変更.Checked = False

            Case F新規

                '新規モード F06

                Call subInit_KeyControl(True)

                genmMode = 処理Mode.新規

                Call sub処理区分画面設定(genmMode)

                txtDenp.Text = ""

                ' New mode clears the slip number and sets the cost date range from the slip date
                ' to today.
                lbl原価DateStart.Text = txtSDate.Text
                lbl原価DateEnd.Text = Today().ToString("yyyy/MM/dd")

                mblnFkeyUse(F検索) = False

                Call subFkey_Function()

                Call subSetFocus_KeyControl()

            Case F変更

                Dim objfrmPassW As FrmPassWard.frmPassW

                objfrmPassW = Nothing
                If 0 < gintIni伝票変更Pass Then
                    objfrmPassW = New FrmPassWard.frmPassW
                    objfrmPassW.ShowDialog()
                End If

                ' The password dialog runs only when the setting is above 0; when the setting is
                ' 0, OrElse skips the check, so the Nothing reference is never read.
                If gintIni伝票変更Pass = 0 OrElse objfrmPassW.DialogResult = DialogResult.Yes Then
                    genmMode = 処理Mode.変更

                    Call sub処理区分画面設定(genmMode)

                    mblnFkeyUse(F検索) = True

                    Call subFkey_Function()

                    Call subSetFocus_KeyControl()
                End If

            Case F削除

                Dim objfrmPassW As FrmPassWard.frmPassW

                objfrmPassW = Nothing
                If 0 < gintIni伝票削除Pass Then
                    objfrmPassW = New FrmPassWard.frmPassW
                    objfrmPassW.ShowDialog()
                End If

                If gintIni伝票削除Pass = 0 OrElse objfrmPassW.DialogResult = DialogResult.Yes Then
                    genmMode = 処理Mode.削除

                    Call sub処理区分画面設定(genmMode)

                    mblnFkeyUse(F検索) = True

                    Call subFkey_Function()

                    Call subSetFocus_KeyControl()

                    chk原価変更.Checked = False
                End If

            Case Fモニター, F印刷

                Dim intFLGNO As Integer
                Dim blnMonitor As Boolean
                Dim strSQL As String
                Dim strMsg1 As String


                ' Turns the KUBUN index into a print flag number: indexes 0 to 3 give 1 to 4, and
                ' anything above 4 shifts by 6, so index 4 gives 11 and index 5 gives 12.
                intFLGNO = cboKUBUN.SelectedIndex + 1
                blnMonitor = False

                If e = Fモニター Then blnMonitor = True

                If 4 < intFLGNO Then
                    intFLGNO = intFLGNO + 6
                End If


                '　初期化モードは画面のDATA
                If genmMode = 処理Mode.新規 Then

                    strSQL = fncMakePrintSQL(fncCheck_CInt(txtTenpo.Text), blnMonitor)

                Else

                    If mrsMeisai.RowCount < 1 Then

                        strMsg1 = "印刷する伝票データを検索、選択し、 表示してから行います。"
                        MessageBox.Show(strMsg1, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub

                    End If

                    strSQL = fncMakeNowSQL(blnMonitor)

                End If

                Me.Cursor = Cursors.WaitCursor

                ' fncPrint always runs; the printed flag is written only when it succeeds in new
                ' mode.
                If fncPrint(Me.CntFP, strSQL, intFLGNO, blnMonitor) = True And genmMode = 処理Mode.新規 Then
                    Call fncUpdatePrintFlg(Me.CntFP)
                End If

                Me.Cursor = Cursors.Default

                ' Resets the progress bar and clears the message after printing, whatever the
                ' result.
                CntFP.mcntFPintPbar(0) = 0
                CntFP.cntsubFP_Disp(6)

                CntFP.mcntFPstrMsg = ""
                CntFP.cntsubFP_Disp(5)

                Call subSetFocus_KeyControl()

            Case F商品
                'F10：商品マスタ検索
                mblnFlagMT1210 = True   'F10利用フラグON
                CntFP.cntsubFP_Focus(10)
                Dim objfrmMT1210 As New H1210NS.FrmH1210NS(gobjCommDB, gstrPGMID)

                ' The dialog starts with the entered store and the last JAN; after it closes, a
                ' positive JAN sends focus to the grid.
                objfrmMT1210.gintInTenpo = fncCheck_CInt(txtTenpo.Text)

                objfrmMT1210.glngInJan = mlngLostJan

                objfrmMT1210.ShowDialog()
                Me.Refresh()

                mblnFlagMT1210 = False

                If 0 < mlngLostJan Then
                    Me.ActiveControl = mrsMeisai
                End If

            Case F検索

                If genmMode = 処理Mode.変更 Or genmMode = 処理Mode.削除 Then

                    ' Three steps: pick a slip, load its data, then display it; a False at any
                    ' step stops the chain without a message here.
                    If fnc検索_FrmDENP_GET() = True Then

                        If gobjSITZ.FncSITZ_DATA_Get() = True Then

                            Call sub表示_1仕入伝票()

                        End If
                    End If

                End If


            Case F実行


                If mblnDoubleAction Then Exit Sub

                lblTDkei.ForeColor = Color.Black
                lblTDkei.Refresh()

                ' After a successful run, new mode also clears the slip number. A full reset
                ' follows, with gblnFlgGuidMsg残す set so the guide message stays visible.
                If fnc実行処理(genmMode) = True Then

                    If genmMode = 処理Mode.新規 Then

                        txtDenp.Text = ""
                        txtDenp.Refresh()

                    End If

                    Call sub画面初期化(False)
                    gblnFlgGuidMsg残す = True


                    Call subSetFocus_KeyControl()

                End If

                mblnDoubleAction = False

            Case F担当

                ' Clears the cancel flag that CntFP_cntFkey_Mouse set for F担当 before the staff
                ' lookup runs.
                mblnChk_Cancel = False

                Call fnc検索ByMasterGet(-14, Nothing)

                CntFP.cntsubFP_Disp(1)

                Call subSetFocus_KeyControl()


            Case F印刷ｸﾘｱ
                '印刷済にする
                strMsg = "伝票印刷対象となっているデータを" & vbCrLf & _
                         "　　印刷対象外に変更します。よろしいですか？"
                ' The confirmation defaults to No, and either result message is shown on the
                ' panel.
                yn = MessageBox.Show(strMsg, "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                If yn = DialogResult.Yes Then
                    If fncUpdatePrintFlg(Me.CntFP) = True Then
                        CntFP.mcntFPstrMsg = " 伝票印刷対象データを対象外に変更しました"
                    Else
                        CntFP.mcntFPstrMsg = " 印刷済フラグの更新処理に失敗しました"
                    End If

                    CntFP.cntsubFP_Disp(5)
                    CntFP.Refresh()
                End If

                CntFP.cntsubFP_Disp(1)

            Case F設定

                'F17:表示項目設定
                Dim objfrm設定 As New frmH0302NS_設定

                objfrm設定.ShowDialog()

                ' Changes apply only on Yes, in this order: save the XML, reread the screen
                ' definition, map it to item data, rebuild the layout, then reset the key
                ' controls. Each step reads what the previous one wrote.
                If objfrm設定.DialogResult = DialogResult.Yes Then
                    '画面項目設定テーブルの内容をセット
                    Call subSaveMyXML()
                    Call subXml_画面定義_Read()
                    Call subXml_to_項目Data()
                    Call sub画面項目セット処理()
                    Call sub画面初期化(True)
                End If
                objfrm設定.Dispose()

                CntFP.cntsubFP_Disp(1)

                Call subSetFocus_KeyControl()


            Case F履歴
                '商品仕入履歴

                CntFP.cntsubFP_Focus(7)

                ' The history dialog receives the shared DB object, the entered store as both its
                ' store and own store, the last JAN, the store lock setting and the processing
                ' store.
                Dim objfrm仕入 As New Frm商品仕入履歴.mFrm商品仕入履歴

                With objfrm仕入
                    '共通クラスの場合
                    .CommDB = gobjCommDB

                    .intTenpo = fncCheck_CInt(txtTenpo.Text)


                    .lngJAN = mlngLostJan

                    .intSyohnTenpoLock = gintSyohnTenpoLock

                    .intSyoriTenpo = gintIni処理店舗


                    .intMyTenpo = fncCheck_CInt(txtTenpo.Text)


                End With

                objfrm仕入.ShowDialog()

                Me.Refresh()

                CntFP.cntsubFP_Disp(1)
                Me.ActiveControl = mrsMeisai

        End Select

    End Sub


End Class
