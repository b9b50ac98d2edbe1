' Drives the header area of the frmH0302NS entry form and two detail-grid events. Code fields
' typed in, picked by Home key, double click, combo box or calendar are resolved to names through
' fncGetNM_MyTable against the in-memory tables gdtbTENPO, gdtbSIIRE, gdtbTANTO and gdtbTYOUAI. A
' successful 仕入先 lookup copies that record's tax, rounding and order settings into form-wide
' globals that other code reads. Header reset and initial focus follow the per-item settings in
' gudt項目Data0302, and fncCheck_HeddaKeyValue checks blanks first and master registration second
' before confirmation. The shared flag mblnChk_Cancel is raised while controls are changed from
' code and lowered afterwards, so fncGetNM skips its lookup in between.
Option Explicit On

Imports GrapeCity.Win.MultiRow
Imports GrapeCity.Win.Editors

Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports.Data
Imports GrapeCity.ActiveReports.Export
Imports GrapeCity.ActiveReports.Export.Image

Imports System.Runtime.InteropServices

Imports clsDKIN_UPDATE

Partial Public Class frmH0302NS
    Inherits System.Windows.Forms.Form

    '======================================================================================
    '   HED項目　入力チェック関連
    '======================================================================================
    'フィールド定義

#Region " 仕入先情報取得 "
    'ヘッダーの仕入先をセット
    Private Function fncGetSiireInfo(ByVal intSiire As Integer) As Boolean
        ' Starts False so a failed lookup returns False, while the enabling of the unit, discount
        ' and tax fields below still runs.
        Dim blnResult As Boolean = False

        ' A fresh one-element array is the lookup key: company and code go into element 0, and
        ' every value read after the call comes from that same element.
        gobjSiire.mudtSIIRE = New clsSIIRE.mclsSIIRE.Data(0) {}
        With gobjSiire.mudtSIIRE(0)
            .mintKAISYA = gintIni会社
            .mintCD = intSiire
        End With

        ' All label and global updates are gated on this result, so on failure the previous
        ' supplier's labels and globals stay as they were.
        blnResult = gobjSiire.fnc仕入先_get()
        If blnResult Then
            '課税対象外または非課税は対象外とするので、ここでﾁｪｯｸする必要なし

            lblSiireNM.Text = gobjSiire.mudtSIIRE(0).mstrNM.TrimEnd
            lblSOUGAKU.Text = ""
            ' Only 総額 value 1 shows 内税; any other value leaves the label blank, and that blank
            ' later decides whether txtTAX is enabled.
            If gobjSiire.mudtSIIRE(0).mintSOUGAKU = 1 Then lblSOUGAKU.Text = "内税"

            ' Kept in form-wide globals so later calculations use the settings of the supplier
            ' last loaded.
            gintTAXKUBN = gobjSiire.mudtSIIRE(0).mintTAXKUBN
            gintTAXCOMP = gobjSiire.mudtSIIRE(0).mintTAXCOMP

            '単価計算時ｺﾝﾍﾟ区分
            gint発注区分 = gobjSiire.mudtSIIRE(0).mintHAKUBN
            ' The order and rounding settings are copied the same way; on a failed lookup the
            ' previous values remain.
            gint発注方法 = gobjSiire.mudtSIIRE(0).mintHAHOU
            gintRound原価 = gobjSiire.mudtSIIRE(0).mintDKEI_COMP
            gintRound売価 = gobjSiire.mudtSIIRE(0).mintUKEI_COMP

            '帳合先
            txtTyouai.Text = gobjSiire.mudtSIIRE(0).mintCYOUAI.ToString
            ' The name comes from the local 帳合 table, and the Validated handler is then called
            ' directly with Nothing for its arguments so its checks run as if the user had left
            ' the field.
            lblTyouaiNM.Text = fncGetNM_MyTable(gdtbTYOUAI, gobjSiire.mudtSIIRE(0).mintCYOUAI)
            txtTyouai_Validated(txtTyouai, Nothing)

            ' Light cyan marks a resolved name; red on these labels is what fncCheckHeddaRed looks
            ' for.
            lblSiireNM.BackColor = Color.FromArgb(192, 255, 255)
        End If

        ' Enabled whether or not the lookup succeeded.
        txtUnsou.Enabled = True
        txtNEBIK.Enabled = True

        ' Tax entry opens only for a positive tax class on a non-内税 supplier: TAXKUBN 1 with
        ' SOUGAKU 0 enables it, while SOUGAKU 1 or TAXKUBN 0 disables it. After a failed lookup
        ' the older values decide.
        If 0 < gintTAXKUBN And lblSOUGAKU.Text = "" Then
            txtTAX.Enabled = True
        Else
            txtTAX.Enabled = False
        End If

        '名称 再表示
        lblSiireNM.Refresh()
        ' Refresh repaints the labels at once rather than waiting for the message loop.
        lblSOUGAKU.Refresh()

        ' True only when fnc仕入先_get succeeded.
        fncGetSiireInfo = blnResult
    End Function
#End Region

#Region " 名称取得 "
    'コード検索 ＆ 名称取得
    Private Function fncGetNM(ByVal bln未登録_許可 As Boolean, ByVal sender As Object, ByRef strNM As String, dtb As DataTable) As Integer
        ' Returns 0 when no lookup ran (cancelled, error value or blank text), 1 when the code is
        ' found and -1 when it is 未登録. strNM is written only on 1; for example text "12" found as
        ' "ABC" sets strNM to "ABC", returns 1 and clears the error flag.
        Dim txt検索 As NnsTextBox.NnsTextBox
        Dim objCD As Object
        Dim strFind As String
        '   CD外 --> 0、 失敗 --> -1
        fncGetNM = 0

        ' sender must be an NnsTextBox or the cast throws.
        txt検索 = CType(sender, NnsTextBox.NnsTextBox)
        strFind = ""

        ' The error state is assumed until a successful lookup clears it, so the cancelled and
        ' blank paths leave it on.
        mblnERR_On = True               'エラーON

        ' The empty branch means that while a cancel is pending or the box holds an error value,
        ' nothing is looked up and the result stays 0.
        If mblnChk_Cancel Or txt検索.NnsErrValue Then
        ElseIf txt検索.Text = "" Then
            ' Blank text keeps the focus on the box and returns 0.
            txt検索.Focus()
            mblnERR_On = True               'エラーON
        Else
            objCD = txt検索.Text            'コード
            strFind = fncGetNM_MyTable(dtb, objCD)

            '登録あり
            If strFind <> "未登録" Then
                ' The found name is compared against the string 未登録 that fncGetNM_MyTable returns
                ' for a missing code.
                txt検索.Text = objCD.ToString
                mblnERR_On = False          'エラーOFF
                strNM = strFind
                fncGetNM = 1
            Else
                '-- 失敗 --
                fncGetNM = -1

                ' When unregistered codes are allowed, only the error flag is cleared; the result
                ' stays -1 so the caller can still tell.
                If bln未登録_許可 Then          '未登録 許可

                    mblnERR_On = False          'エラーOFF
                Else
                    txt検索.SelectAll()
                    txt検索.Focus()
                    mblnERR_On = True           'エラーON
                End If
            End If
        End If

        ' Cleared on every path, so one raise of the cancel flag suppresses a single call only.
        mblnChk_Cancel = False
    End Function
#End Region

#Region " 画面上項目　初期化"
    ''' <summary>
    ''' Only items whose intInit is positive are reset, unless bln初期化 forces a full reset of every
    ''' header item.
    ''' </summary>
    Private Sub subInit_KeyControl(ByVal bln初期化 As Boolean)
        Dim intLPCnt As Integer

        '***ヘッダ
        For intLPCnt = KeyCtrl.区分 To KeyCtrl.伝票番号
            ' Items 区分 to 伝票番号 are the header controls in mctrlKey; an item is reset when it is
            ' marked for init, or always when bln初期化 is True.
            If gudt項目Data0302(intLPCnt).intInit > 0 Or bln初期化 = True Then
                ' Raised before each assignment so the handlers triggered by these changes skip
                ' validation; it is lowered once after the loop.
                mblnChk_Cancel = True               '各KeyDwon無効用
                Select Case intLPCnt
                    Case KeyCtrl.区分
                        ' strNewSet must hold an index number here, because CInt throws on other
                        ' text.
                        cboKUBUN.SelectedIndex = CInt(gudt項目Data0302(intLPCnt).strNewSet)

                    Case KeyCtrl.委託仕入
                        ' The And with Visible keeps a hidden check box from ending up checked
                        ' whatever the setting says.
                        chkItaku.Checked = CBool(gudt項目Data0302(intLPCnt).strNewSet) And chkItaku.Visible

                    Case KeyCtrl.特売仕入
                        chkTOKUBAI.Checked = CBool(gudt項目Data0302(intLPCnt).strNewSet) And chkTOKUBAI.Visible

                    Case KeyCtrl.伝票印刷
                        chkPrint.Checked = CBool(gudt項目Data0302(intLPCnt).strNewSet) And chkPrint.Visible

                    Case KeyCtrl.店舗 ''初期値は進行中ファイル、または院内在庫管理マスタより

                        ' gintIni処理店舗 is used unless it equals 99999; in that case gintIni店舗
                        ' supplies the store.
                        If gintIni処理店舗 <> 99999 Then
                            mctrlKey(intLPCnt).Text = gintIni処理店舗.ToString
                            lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, gintIni処理店舗)
                        Else
                            mctrlKey(intLPCnt).Text = gintIni店舗.ToString
                            lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, gintIni店舗)
                        End If
                    Case KeyCtrl.仕入先 '空白で初期化
                        mctrlKey(intLPCnt).Text = gudt項目Data0302(intLPCnt).strNewSet
                        lblSiireNM.Text = ""
                        lblSOUGAKU.Text = ""
                    Case KeyCtrl.担当者
                        mctrlKey(intLPCnt).Text = glngIni担当者.ToString
                        lblTantoNM.Text = fncGetNM_MyTable(gdtbTANTO, glngIni担当者)
                    Case KeyCtrl.帳合先
                        mctrlKey(intLPCnt).Text = gudt項目Data0302(intLPCnt).strNewSet
                        ' A hidden 帳合先 gets "0", which the confirmation check treats as needing no
                        ' master lookup.
                        If mctrlKey(intLPCnt).Visible = False Then mctrlKey(intLPCnt).Text = "0"
                        lblTyouaiNM.Text = ""
                    Case KeyCtrl.処理日付, KeyCtrl.伝票日付 '処理日etc  空欄　or　当日日付で初期化
                        ' A setting that converts to 0 leaves the date blank; any other value
                        ' fills in today's date as yyyy/MM/dd.
                        If 0 = fncCheck_CInt(gudt項目Data0302(intLPCnt).strNewSet) Then
                            mctrlKey(intLPCnt).Text = ""
                        Else
                            mctrlKey(intLPCnt).Text = Format(Today, "yyyy/MM/dd")
                        End If
                    Case Else
                        ' Other header items take strNewSet as it stands.
                        mctrlKey(intLPCnt).Text = gudt項目Data0302(intLPCnt).strNewSet
                End Select

            End If
        Next intLPCnt

        'ヘッダー Keyエラー解除
        mblnChk_Cancel = False
    End Sub
#End Region

#Region " ヘッダー項目 Keyフォーカスセット "
    ''' <summary>
    ''' Focus moves from code here, so the cancel flag is raised first to keep those moves from
    ''' triggering validation.
    ''' </summary>
    Private Sub subSetFocus_KeyControl()
        Dim intLPCnt As Integer

        mblnChk_Cancel = True           ''Key操作無効

        For intLPCnt = KeyCtrl.区分 To KeyCtrl.伝票番号
            ' Focus goes to the first item marked for focus; if none is marked, it goes to 区分.
            If gudt項目Data0302(intLPCnt).intFocus > 0 Then
                mctrlKey(intLPCnt).Focus()
                ' Lowered before the early exit too, so the flag is never left raised.
                mblnChk_Cancel = False
                Exit Sub
            End If
        Next intLPCnt

        ' Fallback used when no item has intFocus set.
        mctrlKey(KeyCtrl.区分).Focus()

        mblnChk_Cancel = False          ''Key操作可にする
    End Sub
#End Region

#Region " 項目 Null check '確定キー押下時用 "
    'ヘッダー 画面上の項目 Nullチェック(P:伝票番号&日付・仕入先・店舗・処理日・伝票日付・担当者)
    Private Function fncCheck_HeddaKeyValue() As Boolean
        Dim strMsg As String = ""
        ' The starting value is overwritten by the loop; after an Exit For the variable holds the
        ' index of the first blank field, and that control gets the focus.
        Dim intLPCnt As Integer = KeyCtrl.店舗  '店舗から

        '伝票番号チェック
        For intLPCnt = KeyCtrl.店舗 To KeyCtrl.伝票番号
            ' 備考 is not required and is skipped.
            If intLPCnt = KeyCtrl.備考 Then Continue For
            ' Fields are checked in KeyCtrl order, so the first blank one in that order is the one
            ' reported.
            If mctrlKey(intLPCnt).Text = "" Then
                Select Case intLPCnt
                    Case KeyCtrl.店舗
                        strMsg = mXml画面定義.XmlTENPO & "番号の入力がありません"
                        Exit For
                    Case KeyCtrl.仕入先
                        strMsg = mXml画面定義.XmlSIIRE & "の入力がありません"
                        Exit For
                    Case KeyCtrl.担当者
                        strMsg = mXml画面定義.XmlTANTO & "の入力がありません"
                        Exit For
                    Case KeyCtrl.帳合先
                        '入力できない場合
                        If txtTyouai.Visible = False Then
                            ' A hidden 帳合先 ends the blank check without a message.
                            Exit For
                        Else
                            strMsg = "帳合先の入力がありません"
                            Exit For
                        End If
                    Case KeyCtrl.処理日付
                        strMsg = "処理日の入力がありません"
                        Exit For
                    Case KeyCtrl.伝票日付
                        strMsg = "伝票日付の入力がありません"
                        Exit For
                    Case KeyCtrl.伝票番号
                        strMsg = "伝票番号の入力がありません"
                        Exit For
                End Select
            End If
        Next intLPCnt

        '伝票コード以外 Blankチェック
        If strMsg <> "" Then
            ' Reached only through an Exit For that set a message, so intLPCnt names the blank
            ' control.
            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            mctrlKey(intLPCnt).Focus()
            Return False
        End If

        '店舗
        If "未登録" = fncGetNM_MyTable(gdtbTENPO, CInt(txtTenpo.Text)) Then
            ' Registration checks run in the order 店舗, 仕入先, 担当者, 帳合先; each later check runs only
            ' while strMsg is empty, so the first failure is reported and focused.
            strMsg = mXml画面定義.XmlTENPO & "番号の登録がありません"
            intLPCnt = KeyCtrl.店舗
        End If

        '仕入先
        If strMsg = "" AndAlso "未登録" = fncGetNM_MyTable(gdtbSIIRE, CInt(txtSiire.Text)) Then
            strMsg = mXml画面定義.XmlSIIRE & "の登録がありません"
            intLPCnt = KeyCtrl.仕入先
        End If

        '担当者
        If strMsg = "" AndAlso "未登録" = fncGetNM_MyTable(gdtbTANTO, CInt(txtTanto.Text)) Then
            strMsg = mXml画面定義.XmlTANTO & "番号の登録がありません"
            intLPCnt = KeyCtrl.担当者
        End If

        ' 帳合先が表示で、0以外　画面上項目より
        If strMsg = "" AndAlso (txtTyouai.Text <> "0") AndAlso txtTyouai.Visible AndAlso "未登録" = fncGetNM_MyTable(gdtbTYOUAI, CInt(txtTyouai.Text)) Then
            ' The 帳合先 is looked up only when it is visible and not "0".
            strMsg = "正しい帳合先ではりません"
            intLPCnt = KeyCtrl.帳合先
        End If

        If strMsg <> "" Then
            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            mctrlKey(intLPCnt).Focus()
            Return False
        End If

        ' A slip number of 0 fails the check without any message.
        If CInt(mctrlKey(KeyCtrl.伝票番号).Text.Trim) = 0 Then Return False

        Return True
    End Function

    'ヘッダー　必須項目　背景色チェック
    Private Function fncCheckHeddaRed(ByVal lbl As Label) As Boolean
        ' The label passed in is excluded, so its own red is ignored: passing lblSiireNM while
        ' lblTenpoNM is red gives False, and passing lblTenpoNM while only lblTenpoNM is red gives
        ' True.
        If lbl.Name <> "lblTenpoNM" And lblTenpoNM.BackColor = Color.Red Then
            Return False

        ElseIf lbl.Name <> "lblSiireNM" And lblSiireNM.BackColor = Color.Red Then
            Return False

        ElseIf lbl.Name <> "lblTyouaiNM" And lblTyouaiNM.BackColor = Color.Red Then
            Return False
        End If

        Return True
    End Function
#End Region

#Region " HeddaControl_GotFocus "
    Private Sub HeddaControl_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles txtBiko.GotFocus, txtSDate.GotFocus, txtDenp.GotFocus, txtDDate.GotFocus _
          , txtTenpo.GotFocus, txtTanto.GotFocus, txtSiire.GotFocus _
      , chkItaku.GotFocus, chkPrint.GotFocus, cboKUBUN.GotFocus, chkTOKUBAI.GotFocus _
      , txtTyouai.GotFocus

        ' One-shot flag: when set, the guidance message already shown is kept for this focus
        ' change and the flag is cleared.
        If gblnFlgGuidMsg残す Then
            gblnFlgGuidMsg残す = False
            Exit Sub
        End If

        ' Tag must hold the control's numeric index into gudt項目Data0302, whose strMemo1 is the
        ' guidance text.
        Dim intIndex As Integer = CInt(CType(sender, Control).Tag)
        CntFP.mcntFPstrMsg = gudt項目Data0302(intIndex).strMemo1
        CntFP.cntsubFP_Disp(5)

        ' Only check boxes are highlighted; chk_Leave turns them back to Transparent.
        If CType(sender, Control).GetType Is GetType(CheckBox) Then
            CType(sender, Control).BackColor = Color.Orange
        End If
    End Sub
#End Region

#Region " 複数チェック項目　離れた時はTransparent"
    Private Sub chk_Leave(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles chkItaku.Leave, chkPrint.Leave, chkTOKUBAI.Leave

        CType(sender, Control).BackColor = Color.Transparent
    End Sub
#End Region

#Region " 店舗コード検索ByMaster  (KeyDown)"
    '各店 * コード検索機能 *  (KeyDown)
    Private Sub txtTenpo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTenpo.KeyDown
        ' Home opens the master search for the table number given; a result of -1 means nothing
        ' was picked.
        Dim lng店 As Long

        If e.KeyCode = Keys.Home Then
            Dim intTbl As Integer = 3
            lng店 = fnc検索ByMasterGet(intTbl, lblTenpoNM)

            ' When nothing is picked, the name is recomputed from the current text, and
            ' fncCheck_CInt is used for the text-to-number conversion.
            If -1 < lng店 Then
                txtTenpo.Text = lng店.ToString
            Else
                lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, fncCheck_CInt(txtTenpo.Text))
            End If
        End If

        ' Runs on every key press, not only on Home.
        lblTenpoNM.Refresh()
    End Sub
#End Region

#Region " 店舗コード検索ByMaster (DoubleClick)"
    '各店 Wクリック コード検索機能  (DoubleClick)
    Private Sub txtTenpo_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblTenpoCD.Click, txtTenpo.DoubleClick
        ' Also wired to lblTenpoCD.Click, so clicking the caption opens the same search.
        Dim lng店 As Long
        Dim intTbl As Integer = 3

        ' A disabled field opens no search.
        If txtTenpo.Enabled Then
            lng店 = fnc検索ByMasterGet(intTbl, lblTenpoNM)

            If -1 < lng店 Then
                ' A pick moves on to 仕入先, while no pick keeps the focus on the store field.
                txtTenpo.Text = lng店.ToString
                txtSiire.Focus()
            Else
                lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, fncCheck_CInt(txtTenpo.Text))
                txtTenpo.Focus()
            End If

            lblTenpoNM.Refresh()
        End If
    End Sub
#End Region

#Region " 仕入コード検索ByMaster   (KeyDown)"
    ''' <summary>
    ''' Unlike the store and staff handlers, the supplier details are reloaded after every Home
    ''' search, even when nothing was picked.
    ''' </summary>
    Private Sub txtSiire_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSiire.KeyDown
        Dim lng仕入先 As Long

        If e.KeyCode = Keys.Home Then
            Dim intTbl As Integer = 8
            lng仕入先 = fnc検索ByMasterGet(intTbl, lblSiireNM)

            If -1 < lng仕入先 Then
                txtSiire.Text = lng仕入先.ToString
            End If

            ' fncGetSiireInfo also refreshes the tax and rounding globals, so a failure leaves the
            ' labels saying 未登録 with a blank 内税 mark.
            If fncGetSiireInfo(fncCheck_CInt(txtSiire.Text)) = False Then
                lblSiireNM.Text = "未登録"
                lblSOUGAKU.Text = ""
            End If
        End If
    End Sub
#End Region

#Region " 仕入コード検索ByMaster (DoubleClick)"
    ''' <summary>
    ''' On success focus moves to 担当者; on failure it stays on the supplier field.
    ''' </summary>
    Private Sub txtSiire_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblSiireCD.Click, txtSiire.DoubleClick
        Dim lng仕入先 As Long
        Dim intTbl As Integer = 8

        If txtSiire.Enabled Then
            lng仕入先 = fnc検索ByMasterGet(intTbl, lblSiireNM)

            If -1 < lng仕入先 Then
                txtSiire.Text = lng仕入先.ToString
            End If

            If fncGetSiireInfo(fncCheck_CInt(txtSiire.Text)) = False Then
                lblSiireNM.Text = "未登録"
                lblSOUGAKU.Text = ""
                txtSiire.Focus()
            Else
                txtTanto.Focus()
            End If
        End If
    End Sub
#End Region

#Region " 担当者コード検索ByMaster  (KeyDown)"
    '各店 * コード検索機能 *  (KeyDown)
    Private Sub txtTanto_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTanto.KeyDown
        ' The same Home-key search as the store field, using the 担当者 table and label.
        Dim lng担当者 As Long

        If e.KeyCode = Keys.Home Then
            Dim intTbl As Integer = 14
            lng担当者 = fnc検索ByMasterGet(intTbl, lblTantoNM)

            If -1 < lng担当者 Then
                txtTanto.Text = lng担当者.ToString
            Else
                lblTantoNM.Text = fncGetNM_MyTable(gdtbTANTO, fncCheck_CInt(txtTanto.Text))
            End If

            lblTantoNM.Refresh()
        End If
    End Sub
#End Region

#Region " 担当者コード検索ByMaster (DoubleClick)"
    '各店 Wクリック コード検索機能  (DoubleClick)
    Private Sub txtTanto_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblTantoCD.Click, txtTanto.DoubleClick
        ' A pick moves on to 備考; otherwise the name is recomputed and focus stays.
        Dim lng担当者 As Long
        Dim intTbl As Integer = 14

        If txtTanto.Enabled Then
            lng担当者 = fnc検索ByMasterGet(intTbl, lblTantoNM)

            If -1 < lng担当者 Then
                txtTanto.Text = lng担当者.ToString
                txtBiko.Focus()
            Else
                lblTantoNM.Text = fncGetNM_MyTable(gdtbTANTO, fncCheck_CInt(txtTanto.Text))
                txtTanto.Focus()
            End If
            lblTantoNM.Refresh()
        End If
    End Sub
#End Region

#Region " 店舗 Comboｺｰﾄﾞ検索 Click "
    '各店 * 一覧検索機能 *  (Click)
    Private Sub cboTenpo_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTenpo.DropDown
        ' The combo box is widened by the name label's width only while the list is open;
        ' DropDownClosed subtracts the same width.
        cboTenpo.Width += lblTenpoNM.Width
    End Sub

    'フォーカス消失
    Private Sub cboTenpo_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTenpo.DropDownClosed
        'ｺﾝﾎﾞﾎﾞｯｸｽ正規サイズ
        cboTenpo.Width -= lblTenpoNM.Width
        ' Closing the list always advances to 仕入先, whether or not an item was chosen.
        txtSiire.Focus()
    End Sub

    Private Sub cboTenpo_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cboTenpo.SelectionChangeCommitted
        'Codeを表示
        txtTenpo.Text = gdtbTENPO.Rows(cboTenpo.SelectedIndex).Item("CD").ToString
        ' SelectedIndex is used directly as the row index, so the combo items must be in the same
        ' order as the rows of gdtbTENPO.
        lblTenpoNM.Text = gdtbTENPO.Rows(cboTenpo.SelectedIndex).Item("NM").ToString

        txtSiire.Focus()
    End Sub

#End Region

#Region " 仕入 Comboｺｰﾄﾞ検索 Click "
    '各仕入 一覧検索機能 *  (Click)
    Private Sub cboSiire_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSiire.DropDown
        cboSiire.Width += lblSiireNM.Width
    End Sub

    'フォーカス消失
    Private Sub cboSiire_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSiire.DropDownClosed
        cboSiire.Width -= lblSiireNM.Width
        txtTanto.Focus()
    End Sub

    Private Sub cboSiire_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cboSiire.SelectionChangeCommitted
        'Codeを表示
        txtSiire.Text = gdtbSIIRE.Rows(cboSiire.SelectedIndex).Item("CD").ToString
        ' The name is taken from the table row first and then overwritten by the full supplier
        ' lookup below.
        lblSiireNM.Text = gdtbSIIRE.Rows(cboSiire.SelectedIndex).Item("NM").ToString

        '仕入れ情報取得
        If fncGetSiireInfo(fncCheck_CInt(txtSiire.Text)) = False Then
            ' A failed full lookup overrides the name taken from the combo row.
            lblSiireNM.Text = "未登録"
            lblSOUGAKU.Text = ""
        End If
    End Sub
#End Region

#Region " 担当 Comboｺｰﾄﾞ検索 Click "
    '各仕入 一覧検索機能 *  (Click)
    Private Sub cboTanto_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTanto.DropDown
        cboTanto.Width += lblTantoNM.Width
    End Sub

    'フォーカス消失
    Private Sub cboTanto_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTanto.DropDownClosed
        cboTanto.Width -= lblTantoNM.Width
        txtBiko.Focus()
    End Sub

    Private Sub cboTanto_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cboTanto.SelectionChangeCommitted
        'Codeを表示
        txtTanto.Text = gdtbTANTO.Rows(cboTanto.SelectedIndex).Item("CD").ToString
        ' Same index-to-row mapping as the store combo box, here against gdtbTANTO.
        lblTantoNM.Text = gdtbTANTO.Rows(cboTanto.SelectedIndex).Item("NM").ToString

        txtBiko.Focus()
    End Sub
#End Region

#Region " 帳合 Comboｺｰﾄﾞ検索 Click "
    '帳合（詳細）検索機能 *  (Click)
    Private Sub cboTyouai_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTyouai.DropDown
        cboTyouai.Width += lblTyouaiNM.Width
    End Sub

    'フォーカス消失
    Private Sub cboTyouai_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTyouai.DropDownClosed
        cboTyouai.Width -= lblTyouaiNM.Width
        If txtSDate.Enabled Then
            txtSDate.Focus()
        Else
            txtDDate.Focus()
        End If
    End Sub

    Private Sub cboTyouai_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cboTyouai.SelectionChangeCommitted
        'Codeを表示
        txtTyouai.Text = gdtbTYOUAI.Rows(cboTyouai.SelectedIndex).Item("CD").ToString
        ' Both code and name are taken from the gdtbTYOUAI row at the chosen index.
        lblTyouaiNM.Text = gdtbTYOUAI.Rows(cboTyouai.SelectedIndex).Item("NM").ToString

        ' A nonzero code with no registered name turns the label red, and that red makes
        ' fncCheckHeddaRed fail for the other labels.
        If txtTyouai.Text <> "0" And lblTyouaiNM.Text = "未登録" Then
            lblTyouaiNM.BackColor = Color.Red
        Else
            '修正時で、行が１件以上 ときに
            If (genmMode = 処理Mode.変更 And 0 < mrsMeisai.RowCount And
                    lblTyouaiNM.BackColor = Color.Red) AndAlso
                    (lblTenpoNM.Text <> "未登録" And lblSiireNM.Text <> "未登録") Then

                ' Runs only when an edit in 変更 mode with detail rows turns a red 帳合先 valid while
                ' store and supplier are both registered, so the detail rows are checked again.
                Call subCheckUpdateMeisaiErr()

                '帳合変更前に　すでにマイナス在庫が発生しているかチェック
                '直接外税 -> 本体　更新しようとしているかチェック

            End If

            ' Any valid or zero code ends with the cyan "resolved" color.
            lblTyouaiNM.BackColor = Color.FromArgb(192, 255, 255)
        End If

        ' 処理日 is skipped when it is disabled.
        If txtSDate.Enabled Then
            txtSDate.Focus()
        Else
            txtDDate.Focus()
        End If
    End Sub
#End Region

#Region " カレンダーコントロール "

#Region " 処理日　Control "
    Private Sub txtSDate_DoubleClick(sender As Object, e As System.EventArgs) Handles txtSDate.DoubleClick
        ' Focus moves on only when subShowCalendar returns True; otherwise it stays on the date
        ' box.
        If subShowCalendar(sender, Me) Then
            txtDDate.Focus()
        End If
    End Sub

    Private Sub lblSDate_Click(sender As Object, e As EventArgs) Handles lblSDate.Click
        ' The label is not the date box, so txtSDate is passed explicitly instead of sender.
        If subShowCalendar(txtSDate, Me) Then
            txtDDate.Focus()
        End If
    End Sub

    Private Sub txtSDate_KeyDown(sender As Object, e As KeyEventArgs) Handles txtSDate.KeyDown
        If e.KeyCode = Keys.Home Then
            If subShowCalendar(sender, Me) Then
                txtDDate.Focus()
            End If
        End If
    End Sub
#End Region

#Region " 伝票日付　Control "
    Private Sub txtDDate_DoubleClick(sender As Object, e As System.EventArgs) Handles txtDDate.DoubleClick
        ' The same calendar flow for 伝票日付, moving on to the slip number field.
        If subShowCalendar(sender, Me) Then
            txtDenp.Focus()
        End If
    End Sub

    Private Sub lblDDate_Click(sender As Object, e As EventArgs) Handles lblDDate.Click
        If subShowCalendar(txtDDate, Me) Then
            txtDenp.Focus()
        End If
    End Sub

    Private Sub txtDDate_KeyDown(sender As Object, e As KeyEventArgs) Handles txtDDate.KeyDown
        If e.KeyCode = Keys.Home Then
            If subShowCalendar(sender, Me) Then
                txtDenp.Focus()
            End If
        End If
    End Sub
#End Region

#End Region

    'ボタン押下
    Private Sub mrsMeisai_CellContentClick(ByVal sender As Object, ByVal e As GrapeCity.Win.MultiRow.CellEventArgs) Handles mrsMeisai.CellContentClick
        ' Toggles the delete mark between 0 and 1 in both the grid and gudtMeisai.
        Dim intRow As Integer = e.RowIndex
        Dim strCellName As String = e.CellName

        If strCellName = "chkDelete" Then
            If CInt(mrsMeisai.Item(intRow, "chkDelete").Value) = 0 Then
                mrsMeisai.Item(intRow, "chkDelete").Value = 1
                ' gudtMeisai counts from 1, so grid row 0 maps to element 1.
                gudtMeisai(intRow + 1).intchkDelete = 1
            Else
                mrsMeisai.Item(intRow, "chkDelete").Value = 0
                gudtMeisai(intRow + 1).intchkDelete = 0
            End If
            ' Totals are recomputed right away so a marked row's effect shows at once.
            subTotal_Mrs(True)  'Mrs 合計再表示
        End If
    End Sub

    'フォーカス入った時　メッセージ　BackColor　設定
    Private Sub mrsMeisai_CellEnter(ByVal sender As Object, ByVal e As CellEventArgs) Handles mrsMeisai.CellEnter
        Dim nudNum As NumericUpDown
        Dim strMsg As String

        '行が上になくなったので　エラーOFF
        If mblnFlagMT1210 = False Then mlngLostJan = 0

        '行数
        If gintMAX仕入伝票行 <= e.RowIndex Then
            ' Entering a row at index gintMAX仕入伝票行 or above is refused: with a maximum of 10,
            ' entering index 10 (the eleventh row) shows this warning and steps back one row.
            strMsg = "登録は最大 " & gintMAX仕入伝票行 & "行までです。  追加出来ません。"
            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)

            GrapeCity.Win.MultiRow.SelectionActions.MoveToPreviousRow.Execute(mrsMeisai)
        End If

        ' mstrNextFocus is a one-shot redirect to a named cell in the entered row; it is cleared
        ' whether or not the move happens.
        If mstrNextFocus <> "" Then
            ' BUMON is a target only when that cell can be selected in this row.
            If mstrNextFocus <> "BUMON" Or (mstrNextFocus = "BUMON" And mrsMeisai(e.RowIndex, "BUMON").Selectable) Then
                mrsMeisai.CurrentCellPosition = New CellPosition(e.RowIndex, mstrNextFocus)
            End If
            mstrNextFocus = ""
        End If

        ''全選択
        nudNum = TryCast(mrsMeisai.EditingControl, NumericUpDown)
        ' Selects the whole text of a numeric editor so that typing replaces the value.
        If nudNum IsNot Nothing Then nudNum.Select(0, 100)

        ' Cells not listed here keep the previous guidance message.
        Select Case mrsMeisai.CurrentCell.Name
            Case "chkCheck"
                CntFP.mcntFPstrMsg = "内容の確認をしてチェックして下さい"
            Case "JAN"
                CntFP.mcntFPstrMsg = mXml画面定義.XmlSYOHN & "コードを入力して下さい。 Homeｷｰ 又は ﾀﾞﾌﾞﾙｸﾘｯｸ で" & mXml画面定義.XmlSYOHN & "検索"
            Case "BUMON"
                CntFP.mcntFPstrMsg = mXml画面定義.XmlBUMON & "コードを入力して下さい。 Homeｷｰ 又は ﾀﾞﾌﾞﾙｸﾘｯｸ で" & mXml画面定義.XmlBUMON & "一覧"
            Case "KOSU"
                CntFP.mcntFPstrMsg = "数量を入力してください"
            Case "DKIN"
                CntFP.mcntFPstrMsg = "原単価を確認、入力してください"
            Case "UKIN"
                CntFP.mcntFPstrMsg = "売単価を確認、入力してください"
            Case "chkDelete"
                ' The wording depends on the mode: in 新規 the mark drops the row from registration,
                ' otherwise it deletes the row.
                If genmMode = 処理Mode.新規 Then
                    CntFP.mcntFPstrMsg = "この行を取り消す（登録しない）場合、チェックして下さい"
                Else
                    CntFP.mcntFPstrMsg = "この行を削除する場合、チェックして下さい"
                End If
        End Select

        ' Shows the message chosen above.
        CntFP.cntsubFP_Disp(5)

    End Sub

End Class
