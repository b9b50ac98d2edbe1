' Drives the header key fields (区分 through 発注伝番, addressed by KeyCtrl index through mctrlKey and
' gudt項目Data0301) and the mrsMeisai detail grid of frmH0301NS. subInit_KeyControl fills the fields
' from gudt項目Data0301 and subSetFocus_KeyControl places the first focus; both hold mblnChk_Cancel
' True so the lock-date handlers stay silent meanwhile. Code fields are filled from master search
' dialogs, drop-down combos or typed codes, with each name label refreshed next to its field, and
' a 仕入先 code also pulls supplier settings into globals through fncGetSiireInfo.
' fncCheck_HeddaKeyValue re-checks the header before use. Grid edits are validated cell by cell
' and written back to gudtMeisai, whose index is always the grid row plus one.
Option Strict On

Imports GrapeCity.Win.MultiRow

Partial Public Class frmH0301NS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Refreshes the name label from the typed code whenever the field is left, so a hand-typed
    ''' code gets its name even without a search.
    ''' </summary>
    Private Sub txtTyouai_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTyouai.Validated
        lblTyouaiNM.Text = fncGetNM_MyTable(gdtbTYOUAI, fncCheck_CInt(txtTyouai.Text))
        lblTyouaiNM.Refresh()
    End Sub
    ''' <summary>
    ''' Warns when the entered date is on or before gintLockDate and puts focus back; the value
    ''' itself is not cleared or rejected.
    ''' </summary>
    Private Sub txtSDate_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSDate.Validated

        ' Both conditions must hold: the feature flag for this field and a positive lock date, so
        ' a lock date of 0 turns the check off.
        If gblnEnableLockDate_SDate = True And 0 < gintLockDate Then

            If fncCheck_CInt(txtSDate.Text) <= gintLockDate Then
                ' mblnChk_Cancel is True while subInit_KeyControl or subSetFocus_KeyControl run,
                ' which stops the message from firing during programmatic resets.
                If mblnChk_Cancel = False Then
                    '仕入ロック日以前は入力出来ません
                    Dim strmsg As String = "仕入ロック日 " & Format(gintLockDate, "0000/00/00") & " 以前は入力出来ません"
                    MessageBox.Show(strmsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    txtSDate.Focus()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same lock-date rule as txtSDate, switched by its own flag gblnEnableLockDate_DDate.
    ''' </summary>
    Private Sub txtDDate_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDDate.Validated

        If gblnEnableLockDate_DDate = True And 0 < gintLockDate Then

            If fncCheck_CInt(txtDDate.Text) <= gintLockDate Then
                If mblnChk_Cancel = False Then
                    '仕入ロック日以前は入力出来ません
                    Dim strmsg As String = "仕入ロック日 " & Format(gintLockDate, "0000/00/00") & " 以前は入力出来ません"
                    MessageBox.Show(strmsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    txtDDate.Focus()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Loads one 仕入先 record by company and code through gobjSiire and returns whether it was found;
    ''' on success it shows the name, marks 内税 and copies tax, order and rounding settings into the
    ''' globals that later grid calculations read.
    ''' </summary>
    Private Function fncGetSiireInfo(ByVal intSiire As Integer) As Boolean
        fncGetSiireInfo = False
        Dim strKey As String = ""
        Dim strMsg As String = ""
        '仕入先取得
        gobjSiire.mudtSIIRE = New clsSIIRE.mclsSIIRE.Data(0) {}

        gobjSiire.mudtSIIRE(0).mintKAISYA = gintIni会社
        gobjSiire.mudtSIIRE(0).mintCD = intSiire

        fncGetSiireInfo = gobjSiire.fnc仕入先_get()
        ' On failure none of the labels or globals are touched, so they keep the previous
        ' supplier's values; callers then write 未登録 into the name label themselves.
        If fncGetSiireInfo = True Then
            lblSiireNM.Text = gobjSiire.mudtSIIRE(0).mstrNM.TrimEnd()
            lblSOUGAKU.Text = ""
            If gobjSiire.mudtSIIRE(0).mintSOUGAKU = 1 Then
                lblSOUGAKU.Text = "内税"
            End If
            gintTAXKUBN = gobjSiire.mudtSIIRE(0).mintTAXKUBN
            gintTAXCOMP = gobjSiire.mudtSIIRE(0).mintTAXCOMP
            gint発注区分 = gobjSiire.mudtSIIRE(0).mintHAKUBN
            gint発注方法 = gobjSiire.mudtSIIRE(0).mintHAHOU
            gintRound原価 = gobjSiire.mudtSIIRE(0).mintDKEI_COMP
            ' gintRound原価 and gintRound売価 feed the fncRound calls in fncCheckSet_MrsValue, so
            ' changing the supplier changes how later line totals round.
            gintRound売価 = gobjSiire.mudtSIIRE(0).mintUKEI_COMP

            txtTyouai.Text = gobjSiire.mudtSIIRE(0).mintCYOUAI.ToString
            lblTyouaiNM.Text = fncGetNM_MyTable(gdtbTYOUAI, gobjSiire.mudtSIIRE(0).mintCYOUAI)

        End If
        ' These enable steps run whether or not the lookup succeeded.
        txtUnsou.Enabled = True
        txtNEBIK.Enabled = True
        ' The tax field is enabled only for a supplier with a positive tax class that is not shown
        ' as 内税; for example mintSOUGAKU = 1 disables it even with TAXKUBN 2, while SOUGAKU 0 and
        ' TAXKUBN 2 enables it.
        If 0 < gintTAXKUBN And lblSOUGAKU.Text = "" Then
            txtTAX.Enabled = True
        Else
            txtTAX.Enabled = False
        End If
        lblSiireNM.Refresh()
        lblSOUGAKU.Refresh()
    End Function
    ''' <summary>
    ''' Items 区分 to 発注伝番 address both mctrlKey and gudt項目Data0301. An entry is reset when
    ''' its intInit is above 0, or for all entries when bln初期化 is True. 備考 falls to Case Else.
    ''' </summary>
    Private Sub subInit_KeyControl(ByVal bln初期化 As Boolean)

        For i As Integer = KeyCtrl.区分 To KeyCtrl.発注伝番

            '初期化？
            If 0 < gudt項目Data0301(i).intInit Or bln初期化 Then
                ' Set True per reset entry and cleared only after the loop ends, so focus or
                ' validation events raised while fields are rewritten skip the lock-date warning.
                mblnChk_Cancel = True
                Select Case i
                    Case KeyCtrl.区分
                        '伝票区分
                        cboKUBUN.SelectedIndex = CType(gudt項目Data0301(i).strNewSet, Integer)
                    Case KeyCtrl.委託仕入
                        '委託
                        chkItaku.Checked = CType(gudt項目Data0301(i).strNewSet, Boolean) And chkItaku.Visible
                    Case KeyCtrl.特売仕入
                        '特売
                        chkTOKUBAI.Checked = CType(gudt項目Data0301(i).strNewSet, Boolean) And chkTOKUBAI.Visible
                    Case KeyCtrl.伝票印刷
                        'プリント
                        chkPrint.Checked = CType(gudt項目Data0301(i).strNewSet, Boolean) And chkPrint.Visible
                    Case KeyCtrl.店舗
                        '出荷店舗
                        If gintIni処理店舗 <> 99999 Then
                            mctrlKey(i).Text = gintIni処理店舗.ToString
                            lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, gintIni処理店舗)
                        Else
                            mctrlKey(i).Text = gintIni店舗.ToString
                            lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, gintIni店舗)
                        End If
                    Case KeyCtrl.仕入先
                        '仕入先
                        mctrlKey(i).Text = gudt項目Data0301(i).strNewSet
                        lblSiireNM.Text = ""
                        lblSOUGAKU.Text = ""
                    Case KeyCtrl.担当者
                        '担当者
                        mctrlKey(i).Text = glngIni担当者.ToString
                        lblTantoNM.Text = fncGetNM_MyTable(gdtbTANTO, glngIni担当者)
                    Case KeyCtrl.帳合先
                        '帳合先   
                        mctrlKey(i).Text = gudt項目Data0301(i).strNewSet
                        ' When the 帳合先 field is hidden it is forced to "0", which
                        ' fncCheck_HeddaKeyValue treats as no 帳合先 and skips its lookup.
                        If mctrlKey(i).Visible = False Then
                            mctrlKey(i).Text = "0"
                        End If
                        lblTyouaiNM.Text = ""
                    Case KeyCtrl.処理日付, KeyCtrl.伝票日付
                        '処理日、伝票日付
                        If 0 = fncCheck_CInt(gudt項目Data0301(i).strNewSet) Then
                            mctrlKey(i).Text = ""
                        Else
                            mctrlKey(i).Text = Format(Today, "yyyy/MM/dd")
                        End If
                    Case Else
                        mctrlKey(i).Text = gudt項目Data0301(i).strNewSet
                End Select

            End If
        Next i
        mblnChk_Cancel = False

    End Sub
    ''' <summary>
    ''' Focuses the first entry from 区分 to 発注伝番 whose intFocus is above 0, otherwise 区分.
    ''' The flag keeps the lock-date check quiet for the control being left.
    ''' </summary>
    Private Sub subSetFocus_KeyControl()

        '初期フォーカス設定か？
        mblnChk_Cancel = True

        For i As Integer = KeyCtrl.区分 To KeyCtrl.発注伝番
            If 0 < gudt項目Data0301(i).intFocus Then
                mctrlKey(i).Focus()
                mblnChk_Cancel = False
                Exit Sub
            End If
        Next i
        mctrlKey(KeyCtrl.区分).Focus()

        mblnChk_Cancel = False
    End Sub
    ''' <summary>
    ''' Returns True only when every required header field is filled, each code is found in its
    ''' master table and 伝票番号 is not zero; on the first failure it shows one message and focuses
    ''' that field.
    ''' </summary>
    Private Function fncCheck_HeddaKeyValue() As Boolean

        Dim strMsg As String = ""

        '必須入力項目の再チェック
        Dim i As Integer = KeyCtrl.店舗
        ' 備考 is not required. Exit Do stops at the first empty field, and i keeps its index
        ' so focus can go to it.
        Do While i <= KeyCtrl.発注伝番
            If i <> KeyCtrl.備考 Then
                If mctrlKey(i).Text = "" Then
                    Select Case i
                        Case KeyCtrl.店舗
                            strMsg = mXml画面定義.XmlTENPO & "番号の入力がありません"
                        Case KeyCtrl.仕入先
                            strMsg = mXml画面定義.XmlSIIRE & "の入力がありません"
                        Case KeyCtrl.担当者
                            strMsg = mXml画面定義.XmlTANTO & "の入力がありません"
                        Case KeyCtrl.帳合先
                            If txtTyouai.Visible Then
                                strMsg = "帳合先の入力がありません"
                            End If
                        Case KeyCtrl.処理日付
                            strMsg = "処理日の入力がありません"
                        Case KeyCtrl.伝票日付
                            strMsg = "伝票日付の入力がありません"

                        Case KeyCtrl.伝票番号
                            strMsg = "伝票番号の入力がありません"
                        Case KeyCtrl.備考
                    End Select
                    Exit Do
                End If
            End If
            i += 1
        Loop
        ' strMsg stays empty when the loop finds no blank field, or when the blank field is a
        ' hidden 帳合先, which has no message.
        If strMsg <> "" Then
            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            mctrlKey(i).Focus()
            Return False
        End If
        '出荷店舗
        If "未登録" = fncGetNM_MyTable(gdtbTENPO, CType(txtTenpo.Text, Integer)) Then
            strMsg = mXml画面定義.XmlTENPO & "番号の登録がありません"
            i = KeyCtrl.店舗
        End If
        '仕入先
        If "" = strMsg Then
            If "未登録" = fncGetNM_MyTable(gdtbSIIRE, CType(txtSiire.Text, Integer)) Then
                strMsg = mXml画面定義.XmlSIIRE & "の登録がありません"
                i = KeyCtrl.仕入先
            End If
        End If
        '担当者
        If "" = strMsg Then
            If "未登録" = fncGetNM_MyTable(gdtbTANTO, CType(txtTanto.Text, Integer)) Then
                strMsg = mXml画面定義.XmlTANTO & "番号の登録がありません"
                i = KeyCtrl.担当者
            End If
        End If
        '帳合先
        If "" = strMsg Then
            ' "0" means no 帳合先 and skips the lookup; a hidden field is also not checked.
            If txtTyouai.Text = "0" Then

            Else
                If txtTyouai.Visible Then
                    If "未登録" = fncGetNM_MyTable(gdtbTYOUAI, CType(txtTyouai.Text, Integer)) Then
                        strMsg = "正しい帳合先ではありません"
                        i = KeyCtrl.帳合先
                    End If

                End If

            End If
        End If
        If "" <> strMsg Then
            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            mctrlKey(i).Focus()
            Return False
        Else
            ' A 伝票番号 of 0 fails without any message or focus change.
            If CType(mctrlKey(KeyCtrl.伝票番号).Text.Trim, Integer) = 0 Then
                Return False
            End If
            Return True
        End If

    End Function
    ''' <summary>
    ''' Shows the guidance text stored for the focused field and highlights checkboxes; the
    ''' control's Tag must hold its KeyCtrl index into gudt項目Data0301.
    ''' </summary>
    Private Sub HeddaControl_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
   Handles txtBiko.GotFocus, txtSDate.GotFocus, txtDenp.GotFocus, txtDDate.GotFocus, txtTanto.GotFocus, txtSiire.GotFocus, _
   chkItaku.GotFocus, cboKUBUN.GotFocus, txtTenpo.GotFocus, txtH_Denp.GotFocus, chkPrint.GotFocus, chkTOKUBAI.GotFocus, _
   txtTyouai.GotFocus


        '他の画面から戻ってきた場合はスキップする
        If gblnFlgGuidMsg残す Then
            gblnFlgGuidMsg残す = False
            Exit Sub
        End If

        Dim intindex As Integer = CType(CType(sender, Control).Tag, Integer)

        '---ガイダンスの表示
        CntFP.mcntFPstrMsg = gudt項目Data0301(intindex).strMemo1
        CntFP.cntsubFP_Disp(5)

        '---背景色の設定
        If CType(sender, Control).GetType Is GetType(CheckBox) Then
            CType(sender, Control).BackColor = Color.Orange
        End If

    End Sub
    Private Sub chk_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkItaku.Leave, chkTOKUBAI.Leave, chkPrint.Leave

        '---背景色の設定
        CType(sender, Control).BackColor = Color.Transparent

    End Sub
    ''' <summary>
    ''' Home opens the master search; a result of 0 or more is taken as the chosen code, while -1
    ''' leaves the text and reloads the name label for the current code.
    ''' </summary>
    Private Sub txtTenpo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTenpo.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Home Then
            Dim lngCode As Long = fnc検索ByMasterGet(3, lblTenpoNM)
            If -1 < lngCode Then
                txtTenpo.Text = lngCode.ToString
            Else
                lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, fncCheck_CInt(txtTenpo.Text))
            End If
        End If
        lblTenpoNM.Refresh()
    End Sub
    ''' <summary>
    ''' Double-click or a click on the code label does the same search, then moves on to txtH_Denp
    ''' when a code was chosen or returns focus to txtTenpo.
    ''' </summary>
    Private Sub txtTenpo_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTenpo.DoubleClick, lblTenpoCD.Click
        If txtTenpo.Enabled = False Then
            Exit Sub
        End If
        Dim lngCode As Long = fnc検索ByMasterGet(3, lblTenpoNM)
        If -1 < lngCode Then
            txtTenpo.Text = lngCode.ToString
            txtH_Denp.Focus()
        Else
            lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, fncCheck_CInt(txtTenpo.Text))
            txtTenpo.Focus()
        End If
        lblTenpoNM.Refresh()
    End Sub
    ''' <summary>
    ''' Home opens the 仕入先 search; fncGetSiireInfo runs even when nothing is chosen, re-reading the
    ''' supplier for whatever code is in the field.
    ''' </summary>
    Private Sub txtSiire_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSiire.KeyDown

        If e.KeyCode = System.Windows.Forms.Keys.Home Then

            Dim lngCode As Long = fnc検索ByMasterGet(8, lblSiireNM)
            If -1 < lngCode Then
                txtSiire.Text = lngCode.ToString
            End If
            '該当情報取得
            If Not fncGetSiireInfo(fncCheck_CInt(txtSiire.Text)) Then
                lblSiireNM.Text = "未登録"
                lblSOUGAKU.Text = ""
            End If
        End If

    End Sub
    ''' <summary>
    ''' Like txtSiire_KeyDown, then moves on to txtTanto only when the supplier was found, otherwise
    ''' stays on txtSiire.
    ''' </summary>
    Private Sub txtSiire_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSiire.DoubleClick, lblSiireCD.Click
        If txtSiire.Enabled = False Then
            Exit Sub
        End If

        Dim lngCode As Long = fnc検索ByMasterGet(8, lblSiireNM)
        If -1 < lngCode Then
            txtSiire.Text = lngCode.ToString
        End If
        '該当情報取得
        If Not fncGetSiireInfo(fncCheck_CInt(txtSiire.Text)) Then
            lblSiireNM.Text = "未登録"
            lblSOUGAKU.Text = ""
            txtSiire.Focus()
        Else
            txtTanto.Focus()
        End If

    End Sub
    ''' <summary>
    ''' Home opens the 担当者 search; without a choice the label is reloaded from the typed code.
    ''' </summary>
    Private Sub txtTanto_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTanto.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Home Then
            Dim lngCode As Long = fnc検索ByMasterGet(14, lblTantoNM)
            If -1 < lngCode Then
                txtTanto.Text = lngCode.ToString
            Else
                lblTantoNM.Text = fncGetNM_MyTable(gdtbTANTO, fncCheck_CInt(txtTanto.Text))
            End If
            lblTantoNM.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Search by double-click or label click, moving to txtBiko on a choice or back to txtTanto
    ''' otherwise.
    ''' </summary>
    Private Sub txtTanto_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTanto.DoubleClick, lblTantoCD.Click
        If txtTanto.Enabled = False Then
            Exit Sub
        End If
        Dim lngCode As Long = fnc検索ByMasterGet(14, lblTantoNM)
        If -1 < lngCode Then
            txtTanto.Text = lngCode.ToString
            txtBiko.Focus()
        Else
            lblTantoNM.Text = fncGetNM_MyTable(gdtbTANTO, fncCheck_CInt(txtTanto.Text))
            txtTanto.Focus()
        End If
        lblTantoNM.Refresh()
    End Sub
    Private Sub cboTenpo_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTenpo.DropDown
        ' Widens the combo over its name label while the list is open; DropDownClosed subtracts
        ' the same width, so the two must stay paired or the combo keeps growing.
        cboTenpo.Width += lblTenpoNM.Width
    End Sub
    Private Sub cboTenpo_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTenpo.DropDownClosed
        cboTenpo.Width -= lblTenpoNM.Width
        txtH_Denp.Focus()
    End Sub
    Private Sub cboTenpo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTenpo.SelectionChangeCommitted
        ' SelectedIndex is used directly as a row number of gdtbTENPO, so the combo items must be
        ' in the same order as the table rows.
        txtTenpo.Text = gdtbTENPO.Rows(cboTenpo.SelectedIndex).Item("CD").ToString
        lblTenpoNM.Text = gdtbTENPO.Rows(cboTenpo.SelectedIndex).Item("NM").ToString
        txtH_Denp.Focus()
    End Sub
    Private Sub cboSiire_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSiire.DropDown
        cboSiire.Width += lblSiireNM.Width
    End Sub
    Private Sub cboSiire_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSiire.DropDownClosed
        cboSiire.Width -= lblSiireNM.Width
        txtTanto.Focus()
    End Sub
    Private Sub cboSiire_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSiire.SelectionChangeCommitted
        ' After taking the code from gdtbSIIRE, the full supplier record is loaded so tax and
        ' rounding globals follow the new choice.
        txtSiire.Text = gdtbSIIRE.Rows(cboSiire.SelectedIndex).Item("CD").ToString
        lblSiireNM.Text = gdtbSIIRE.Rows(cboSiire.SelectedIndex).Item("NM").ToString
        '該当情報取得
        If Not fncGetSiireInfo(fncCheck_CInt(txtSiire.Text)) Then
            lblSiireNM.Text = "未登録"
            lblSOUGAKU.Text = ""
        End If
    End Sub
    Private Sub cboTanto_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTanto.DropDown
        cboTanto.Width += lblTantoNM.Width
    End Sub
    Private Sub cboTanto_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTanto.DropDownClosed
        cboTanto.Width -= lblTantoNM.Width
        txtBiko.Focus()
    End Sub
    ''' <summary>
    ''' Copies code and name from the gdtbTANTO row at the selected index and moves on to txtBiko.
    ''' </summary>
    Private Sub cboTanto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTanto.SelectionChangeCommitted
        txtTanto.Text = gdtbTANTO.Rows(cboTanto.SelectedIndex).Item("CD").ToString
        lblTantoNM.Text = gdtbTANTO.Rows(cboTanto.SelectedIndex).Item("NM").ToString
        txtBiko.Focus()
    End Sub
    Private Sub cboTyouai_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTyouai.DropDown
        ' The extra 20 must match the amount subtracted when the list closes.
        cboTyouai.Width += lblTyouaiNM.Width + 20
    End Sub
    Private Sub cboTyouai_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTyouai.DropDownClosed
        cboTyouai.Width -= lblTyouaiNM.Width + 20
        txtSDate.Focus()
    End Sub
    ''' <summary>
    ''' Copies code and name from the gdtbTYOUAI row at the selected index and moves on to txtSDate.
    ''' </summary>
    Private Sub cboTyouai_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTyouai.SelectionChangeCommitted
        txtTyouai.Text = gdtbTYOUAI.Rows(cboTyouai.SelectedIndex).Item("CD").ToString
        lblTyouaiNM.Text = gdtbTYOUAI.Rows(cboTyouai.SelectedIndex).Item("NM").ToString
        txtSDate.Focus()
    End Sub
    ''' <summary>
    ''' A True result from subShowCalendar advances focus: txtSDate goes on to txtDDate, and
    ''' txtDDate goes on to txtDenp.
    ''' </summary>
    Private Sub txtSDate_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSDate.DoubleClick
        If subShowCalendar(sender, Me) = True Then
            txtDDate.Focus()
        End If
    End Sub
    Private Sub lblSDate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblSDate.Click
        ' The label passes txtSDate rather than sender, so the calendar writes into the date field
        ' and not into the label.
        If subShowCalendar(txtSDate, Me) = True Then
            txtDDate.Focus()
        End If
    End Sub
    Private Sub txtSDate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSDate.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Home Then
            If subShowCalendar(sender, Me) = True Then
                txtDDate.Focus()
            End If
        End If
    End Sub
    Private Sub txtDDate_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDDate.DoubleClick

        If subShowCalendar(sender, Me) = True Then
            txtDenp.Focus()
        End If

    End Sub
    Private Sub lblDDate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblDDate.Click

        If subShowCalendar(txtDDate, Me) = True Then
            txtDenp.Focus()
        End If

    End Sub
    Private Sub txtDDate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDDate.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Home Then
            If subShowCalendar(sender, Me) = True Then
                txtDenp.Focus()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Toggles the delete mark of a row between 0 and 1 in both the grid cell and gudtMeisai, then
    ''' recalculates totals; rows whose Section is not Selectable are ignored.
    ''' </summary>
    Private Sub mrsMeisai_CellContentClick(ByVal sender As Object, ByVal e As CellEventArgs) Handles mrsMeisai.CellContentClick

        Dim intRow As Integer = e.RowIndex
        Dim strCol As String = e.CellName

        Select Case strCol
            Case "chkDelete"
                If Not CType(mrsMeisai.Rows(e.RowIndex), Section).Selectable Then
                    Exit Sub
                End If

                If CType(mrsMeisai.Item(intRow, "chkDelete").Value, Integer) = 0 Then
                    mrsMeisai.Item(intRow, "chkDelete").Value = 1
                    ' Grid rows are zero-based while gudtMeisai is addressed from 1, so grid row 0
                    ' maps to gudtMeisai(1).
                    gudtMeisai(intRow + 1).intchkDelete = 1
                Else
                    mrsMeisai.Item(intRow, "chkDelete").Value = 0
                    gudtMeisai(intRow + 1).intchkDelete = 0
                End If
                subTotal_Mrs(True)

        End Select

    End Sub
    ''' <summary>
    ''' On entering a cell, any numeric editor has its text selected so typing replaces the old
    ''' value, and the guidance line shows a hint for TEISEI, DKIN or chkDelete.
    ''' </summary>
    Private Sub mrsMeisai_CellEnter(ByVal sender As Object, ByVal e As CellEventArgs) Handles mrsMeisai.CellEnter
        Dim nudNum As NumericUpDown = TryCast(mrsMeisai.EditingControl, NumericUpDown)

        If Not nudNum Is Nothing Then
            ' Selecting up to 100 characters from position 0 covers the whole number.
            nudNum.Select(0, 100)
        End If

        Dim strCol As String = mrsMeisai.CurrentCell.Name

        Select Case strCol
            Case "TEISEI"
                CntFP.mcntFPstrMsg = "仕入数量を確認、訂正してください"
            Case "DKIN"
                CntFP.mcntFPstrMsg = "原単価を確認、入力してください"
            Case "chkDelete"
                CntFP.mcntFPstrMsg = "この行を除く場合、チェックしてください"

        End Select
        ' For any other column the previous guidance message is shown again.
        CntFP.cntsubFP_Disp(5)

    End Sub
    ''' <summary>
    ''' Returns early when there is no current row or its index is negative; Enter is caught so that
    ''' nothing further happens here.
    ''' </summary>
    Private Sub mrsMeisai_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles mrsMeisai.KeyDown
        If mrsMeisai.CurrentRow Is Nothing Then Exit Sub
        Dim intRow As Integer = CType(mrsMeisai.CurrentRow, Section).Index
        If intRow < 0 Then
            Exit Sub
        End If

        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Enter
                Exit Sub

        End Select
    End Sub
    '---------------------------------------------------------------------------------------
    ' Procedure : mrsMeisai_CellValidating  マルチロー検証イベント
    '
    ' Description :このイベントは、CellCollection 内のセルを変更し、そのセルが
    '              フォーカスを失うときに発生します。
    '                                                                      
    '---------------------------------------------------------------------------------------
    Private Sub mrsMeisai_CellValidating(ByVal sender As Object, ByVal e As GrapeCity.Win.MultiRow.CellValidatingEventArgs) _
            Handles mrsMeisai.CellValidating
        ' A True result commits the edit; False sets e.Cancel so the cell keeps focus with the
        ' rejected value.
        If fncCheckSet_MrsValue(sender, e) = True Then
            mrsMeisai.EndEdit()
        Else
            e.Cancel = True
        End If


    End Sub
    ''' <summary>
    ''' Applies an edited TEISEI or DKIN value to gudtMeisai, recomputes that line's totals, shows
    ''' DKEI and UKEI in the grid and refreshes the grand total; returns False only to reject a
    ''' price change.
    ''' </summary>
    Private Function fncCheckSet_MrsValue(ByVal sender As Object, ByVal e As GrapeCity.Win.MultiRow.CellValidatingEventArgs) As Boolean
        Dim decKOSU As Decimal = 0
        ' The current row index, plus one, selects the gudtMeisai entry that mirrors the grid row.
        Dim intRow As Integer = CType(mrsMeisai.CurrentRow, Section).Index
        ' The processing date is passed to the tax helpers below along with the line's department.
        Dim intProcDate As Integer = fncCheck_CInt(txtSDate.Text)

        Select Case mrsMeisai.CurrentCell.Name
            Case "TEISEI"

                '訂正数が変更された時は合計欄を更新する
                decKOSU = CDec(e.FormattedValue)


                ' Recomputes only when the quantity really changed, so tabbing through a cell does
                ' not trigger subTotal_Mrs.
                If gudtMeisai(intRow + 1).decKOSU <> decKOSU Then
                    With gudtMeisai(intRow + 1)
                        .decKOSU = decKOSU
                        ' Each total is quantity times the unit price, rounded by the supplier's
                        ' rule; quantity 3 at DKINN 120 gives 360 before fncRound applies
                        ' gintRound原価.
                        .decDKEIN = fncRound(.decDKINN * .decKOSU, 0, gintRound原価)
                        .decUKEIN = fncRound(.decUKINN * .decKOSU, 0, gintRound売価)
                        .decDKEI = fncRound(.decKOSU * .decDKIN, 0, gintRound原価)
                        .decDKEIS = fncRound(.decKOSU * .decDKINS, 0, gintRound原価)
                        .decUKEI = fncRound(.decKOSU * .decUKIN, 0, gintRound売価)
                        .decUKEIS = fncRound(.decKOSU * .decUKINS, 0, gintRound売価)

                        ' Only the DKEIN and UKEIN totals are written back to the visible grid;
                        ' the other totals stay in gudtMeisai.
                        mrsMeisai.Item(intRow, "DKEI").Value = .decDKEIN
                        mrsMeisai.Item(intRow, "UKEI").Value = .decUKEIN
                        subTotal_Mrs(True)
                    End With
                End If
            Case "DKIN"
                Dim strMsg As String = ""
                Dim decDKIN As Decimal = 0

                '原単価見込 が変更された時は合計欄を更新する
                decDKIN = CDec(e.FormattedValue)
                If gudtMeisai(intRow + 1).decDKINN <> decDKIN Then
                    ' A line with intKIKAKCD6 = 1 may not change its price; returning False
                    ' cancels the cell edit through mrsMeisai_CellValidating.
                    If gudtMeisai(intRow + 1).intKIKAKCD6 = 1 Then
                        If gudtMeisai(intRow + 1).decDKINN <> decDKIN Then
                            strMsg = "この商品は商品マスターの原価の価格以外では登録出来ません。"
                            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Return False
                        End If
                    End If
                    With gudtMeisai(intRow + 1)
                        .decDKINN = decDKIN

                        ' DKINN holds the entered price; depending on the line's intTAXKUBN it
                        ' becomes the price without tax, the price with tax, or both, and the
                        ' other one is derived.
                        Select Case .intTAXKUBN      '0:外税 1:内税 2:非課税
                            Case 0
                                '外税
                                .decDKIN = .decDKINN                            '原単価
                                .decDKINS = fncGet税込額(.decDKIN, gint端数処理, .intBUMON, intProcDate, 0) '原単価税込
                            Case 1
                                '内税
                                .decDKINS = .decDKINN                           '原単価税込
                                .decDKIN = fncGet税抜額(.decDKINS, gint端数処理, .intBUMON, intProcDate)              '原単価
                            Case 2     ' 非課税
                                .decDKIN = .decDKINN                            '原単価
                                .decDKINS = .decDKINN                           '原単価税込
                            ' For any other tax class a message is shown, DKIN and DKINS keep
                            ' their earlier values and the totals below are still recomputed from
                            ' them.
                            Case Else
                                strMsg = "税区分データが不正です。  TAXKUBN = " & .intTAXKUBN.ToString
                                MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End Select
                        ' Uses the same quantity-times-price rounding as the TEISEI case, so both
                        ' edit paths keep the three cost totals consistent.
                        .decDKEIN = fncRound(.decKOSU * .decDKINN, 0, gintRound原価)
                        .decDKEI = fncRound(.decKOSU * .decDKIN, 0, gintRound原価)
                        .decDKEIS = fncRound(.decKOSU * .decDKINS, 0, gintRound原価)
                        mrsMeisai.Item(intRow, "DKEI").Value = .decDKEIN
                        subTotal_Mrs(True)
                    End With
                End If
        End Select
        ' Every path that does not reject a fixed price returns True, including cells other than
        ' TEISEI and DKIN.
        Return True
    End Function

End Class
