' Handles keyboard, double-click and validation input for the detail grid mrsMeisai. The key and
' double-click handlers resolve an EOS code or open a product or department lookup, write the code
' into the NumericUpDown editing control, then move to the next cell so that CellValidating runs.
' CellValidating calls fncCheckSet_MrsValue, and its return code decides whether the edit is
' committed and the row array and totals refreshed, focus jumps to txtGoukei, or the cell stays
' open. A JAN entry goes through fncCell_JAN, which reads the product and department masters,
' settles the tax class and fills gudtIniValue and gudtMeisai. Both arrays are indexed by grid row
' + 1, and the flags mblnEOS, mblnChk_Cancel and mblnFlagMT1210 change which checks and messages
' run.
Imports GrapeCity.Win.MultiRow
Partial Public Class frmH0302NS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles keys typed into a grid cell's editing control. The sender is cast to
    ''' NumericUpDownEditingControl, so this only works while such a control is editing.
    ''' </summary>
    Private Sub EditingControl_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        Dim objFrmSYOHN_SELECT As frmSYOHN_SELECT.mFrmSYOHN_SELECT
        Dim lngRETCD As Integer
        Dim strMsgText As String
        Dim varValue As Object
        Dim intMRow As Integer

        '現在の行を取得
        If mrsMeisai.CurrentRow Is Nothing Then
            ' Every branch below reads the current row and cell, so nothing is done without a
            ' current row.
            Exit Sub
        End If
        intMRow = mrsMeisai.CurrentRow.Index

        Select Case e.KeyCode
            ' Arrow keys are matched only so that they take no action here and keep the grid's
            ' normal movement.
            Case Keys.Left, Keys.Right, Keys.Up, Keys.Down
            Case Keys.Add, Keys.Oemplus
                ' The plus key in the JAN cell treats the typed number as an EOS code instead of a
                ' JAN. Zero or negative values are ignored.
                varValue = CType(sender, NumericUpDownEditingControl).Value
                If mrsMeisai.CurrentCell.Name = "JAN" AndAlso 0 < CLng(varValue) Then
                    'EOSコード処理
                    '--------------------------------
                    '入力チェック
                    gobjEosCd.mudtEOSCD = New clsEOSCD.mclsEOSCD.Data(0) {}
                    ' Builds a one-element lookup key from company, store, supplier and the typed
                    ' EOS code.
                    With gobjEosCd
                        .mudtEOSCD(0).mintKAISYA = gintIni会社                                  '会社
                        .mudtEOSCD(0).mintTENPO = fncCheck_CInt(txtTenpo.Text)                  'テンポ
                        .mudtEOSCD(0).mintSIIRE = fncCheck_CInt(txtSiire.Text)                  '仕入先
                        .mudtEOSCD(0).mlngEOSCD = CLng(varValue)                                '柄No.
                        ' With gintSyohnTenpoLock = 1, the store key is sent as 0 instead of the
                        ' value in txtTenpo.
                        If gintSyohnTenpoLock = 1 Then
                            .mudtEOSCD(0).mintTENPO = 0                                         '店舗  2017/06/01
                        End If
                    End With
                    ' On a hit, the EOS column keeps the typed code as text, and the cell value is
                    ' replaced by the JAN that was found.
                    If gobjEosCd.fnc仕入単品_get() Then
                        Me.mrsMeisai.Item(intMRow, "EOS").Value = "EOSｺｰﾄﾞ: " & varValue.ToString
                        CType(sender, NumericUpDownEditingControl).Value = gobjEosCd.mudtEOSCD(0).mlngJAN     '行は移動しJANｺｰﾄﾞをセットする
                        ' mblnEOS stays True only while MoveToNextCell runs validation, so
                        ' fncCheckSet_MrsValue does not clear the EOS column it just filled.
                        mblnEOS = True
                        SelectionActions.MoveToNextCell.Execute(mrsMeisai)                      '値セットされた.Validatingを実行させる処理
                        mblnEOS = False
                        ' Marks the key as handled so the plus key has no further effect once the
                        ' cell has been moved.
                        e.Handled = True                                                        'KeyDownが行移動していけないので対応
                    Else
                        ' On a miss, the typed EOS code stays in the cell and focus does not move.
                        strMsgText = "このＥＯＳコードはありません"
                        MessageBox.Show(strMsgText, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        e.Handled = True
                    End If
                End If
            Case Keys.End
                ' End in the JAN cell jumps to the total box only when the grid has more than one
                ' row. With a single row it falls through to default handling.
                If mrsMeisai.CurrentCell.Name = "JAN" AndAlso mrsMeisai.RowCount > 1 Then
                    e.Handled = True
                    txtGoukei.Focus()
                    Exit Select
                End If
            Case Keys.Home
                'Home: 他マスター検索
                If mrsMeisai.CurrentCell.Name = "JAN" Then
                    ' Home in the JAN cell opens the product selection dialog for a single
                    ' product, preset with company, store, supplier and tax mode.
                    objFrmSYOHN_SELECT = New frmSYOHN_SELECT.mFrmSYOHN_SELECT
                    With objFrmSYOHN_SELECT
                        .CommDB = gobjCommDB
                        .mintInKaisya = gintIni会社
                        .mintInTENPO = fncCheck_CInt(txtTenpo.Text)
                        .mblnMultiSelect = False
                        .mbln初期表示 = False
                        .mblnTaxMode = True
                        .mintSyohnTenpoLock = gintSyohnTenpoLock                    '2017/06/01 仕入商品も未設定でもサーチ無
                        .mintSiire_Type = gintSyohnSelectMode
                        .mintSiire_CD = fncCheck_CInt(txtSiire.Text)
                        .mstrSiire = lblSiireCD.Text
                        .mstrSiire_NM = lblSiireNM.Text
                    End With
                    objFrmSYOHN_SELECT.ShowDialog()
                    Me.Refresh()
                    ' Only when the dialog reports a selection is the first returned code written
                    ' and the cursor advanced, which triggers validation of that code.
                    If objFrmSYOHN_SELECT.mblnOutFlag Then
                        CType(sender, NumericUpDownEditingControl).Value = objFrmSYOHN_SELECT.mudtOutSYOHN(0).lngCD
                        SelectionActions.MoveToNextCell.Execute(mrsMeisai)
                        e.Handled = True
                    End If
                End If
                'Home: 他マスター検索
                If mrsMeisai.CurrentCell.Name = "BUMON" Then
                    Const DP As Integer = 5  '部門マスタ
                    ' fnc検索ByMasterGet is asked for master 5, the department master. A negative
                    ' result is treated as no selection, and 0 or more is written into the cell.
                    lngRETCD = fnc検索ByMasterGet(DP, Nothing)
                    If -1 < lngRETCD Then
                        CType(sender, NumericUpDownEditingControl).Value = lngRETCD
                        Me.mrsMeisai.Focus()
                        SelectionActions.MoveToNextCell.Execute(mrsMeisai)
                    End If
                End If
            Case Keys.Return   ' Enter キー
                '未使用
            Case Keys.End
                '未使用
        End Select

    End Sub
    ''' <summary>
    ''' Double-click performs the same product and department lookups as Home in
    ''' EditingControl_KeyDown, without the handled flag.
    ''' </summary>
    Private Sub EditingControl_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim objFrmSYOHN_SELECT As frmSYOHN_SELECT.mFrmSYOHN_SELECT
        Dim lngRETCD As Integer

        Select Case mrsMeisai.CurrentCell.Name
            Case "JAN"
                objFrmSYOHN_SELECT = New frmSYOHN_SELECT.mFrmSYOHN_SELECT
                With objFrmSYOHN_SELECT
                    .CommDB = gobjCommDB
                    .mintInKaisya = gintIni会社
                    .mintInTENPO = fncCheck_CInt(txtTenpo.Text)
                    .mblnMultiSelect = False
                    .mbln初期表示 = False
                    .mblnTaxMode = True
                    .mintSyohnTenpoLock = gintSyohnTenpoLock                           '2017/06/01 仕入先も未設定でもサーチ無
                    .mintSiire_Type = gintSyohnSelectMode
                    .mintSiire_CD = fncCheck_CInt(txtSiire.Text)
                    .mstrSiire = lblSiireCD.Text
                    .mstrSiire_NM = lblSiireNM.Text
                End With
                objFrmSYOHN_SELECT.ShowDialog()
                Me.Refresh()
                If objFrmSYOHN_SELECT.mblnOutFlag Then
                    CType(sender, NumericUpDownEditingControl).Value = objFrmSYOHN_SELECT.mudtOutSYOHN(0).lngCD
                    SelectionActions.MoveToNextCell.Execute(mrsMeisai)
                End If
            Case "BUMON"
                Const DP As Integer = 5
                lngRETCD = fnc検索ByMasterGet(DP, Nothing)
                If -1 < lngRETCD Then
                    CType(sender, NumericUpDownEditingControl).Value = lngRETCD
                    Me.mrsMeisai.Focus()
                    SelectionActions.MoveToNextCell.Execute(mrsMeisai)
                End If
        End Select
    End Sub

    Private Sub mrsMeisai_CellLeave(ByVal sender As Object, ByVal e As GrapeCity.Win.MultiRow.CellEventArgs) Handles mrsMeisai.CellLeave
    End Sub

    ''' <summary>
    ''' Runs on each cell commit and turns the result of fncCheckSet_MrsValue into commit, focus
    ''' jump or cancel.
    ''' </summary>
    Private Sub mrsMeisai_CellValidating(ByVal sender As Object, ByVal e As GrapeCity.Win.MultiRow.CellValidatingEventArgs) Handles mrsMeisai.CellValidating
        Dim intMRow As Integer
        Dim intRtn As Integer


        intMRow = mrsMeisai.CurrentRow.Index    'カーソルのある行
        intRtn = 0
        ' While mblnFlagMT1210 is True the checks are skipped, intRtn stays 0, and the commit path
        ' always runs.
        If mblnFlagMT1210 = False Then
            intRtn = fncCheckSet_MrsValue(sender, e)
        End If

        Select Case intRtn
            Case 0  '正常時
                ' EndEdit commits the value before subDisp_MeisaiArray reads the row, and the
                ' totals are recalculated after that.
                mrsMeisai.EndEdit()
                'データをセット
                Call subDisp_MeisaiArray(intMRow)
                Call subTotal_Mrs(True)
            ' Return code 1 comes from an empty BUMON on the last row with a zero JAN when other
            ' rows exist, so input moves on to the total.
            Case 1  'txtGOUKEIへフォーカスを移す
                txtGoukei.Focus()
            Case Else
                ' The cell is held open only in normal mode. When mblnChk_Cancel or mblnFlagMT1210
                ' is set, rejected values are still let through.
                If mblnChk_Cancel = False And mblnFlagMT1210 = False Then
                    e.Cancel = True
                End If
        End Select

        'キャンセル時にe.FormattedValueが空白でくるため、lngJAN履歴を残すための処理
        If e.CellName = "JAN" Then
            ' Records the row's JAN in mlngLostJan: the value just entered when the JAN cell is
            ' validated, otherwise the stored JAN of the row.
            mlngLostJan = CLng(e.FormattedValue)
        Else
            mlngLostJan = CLng(mrsMeisai.Item(intMRow, "JAN").Value)
        End If
    End Sub

    ''' <summary>
    ''' Checks and applies one cell by column name. It returns -1 to keep the cursor in the cell, 0
    ''' when the value is accepted, and 1 to move to the total box.
    ''' </summary>
    Private Function fncCheckSet_MrsValue(ByVal sender As Object, ByVal e As GrapeCity.Win.MultiRow.CellValidatingEventArgs) As Integer
        '   機能     :データがCellValidatingした時のROW チェック
        '   返り値   : '   -1   :Nextを空欄でとばす時
        '           :          0   : OK
        '           :          1 : TXT合計へフォーカスを移す

        Dim intMRow As Integer          'GRID行
        Dim intKanriKeisiki As Integer
        Dim strConmsg As String = ""
        Dim strMText As String
        Dim lngVal As Long
        Dim intBUMON As Integer


        intKanriKeisiki = 0
        Try
            '初期設定
            intMRow = mrsMeisai.CurrentRow.Index    'カーソルのある行

            strConmsg = ""
            ' The arrays are read at row + 1, so their length must exceed RowCount. For example,
            ' with 10 rows and length 10, both are grown to upper bound 15, giving length 16.
            If gudtMeisai.Length <= mrsMeisai.RowCount Then
                ReDim Preserve gudtMeisai(mrsMeisai.RowCount + 5)     '行を追加する
                ReDim Preserve gudtIniValue(mrsMeisai.RowCount + 5)
            End If


            Select Case mrsMeisai.CurrentCell.Name      'カーソルのある列
                Case "JAN"
                    ' A JAN of 0 makes the row a department-only row: BUMON becomes selectable and
                    ' the product name shows gstrMsg部門扱い.
                    lngVal = CLng(e.FormattedValue)
                    If lngVal = 0 Then
                        mrsMeisai.Item(intMRow, "BUMON").Selectable = True
                        ' mstrNextFocus is set to BUMON only when no other target is already
                        ' pending.
                        If mstrNextFocus = "" Then
                            mstrNextFocus = "BUMON"
                        End If
                        mrsMeisai.Item(intMRow, "JAN_NM").Value = gstrMsg部門扱い
                        ' If the row held a product before, its department name, tax, initial
                        ' prices and array entry are cleared with an empty product record, so old
                        ' values do not stay.
                        If gudtMeisai(intMRow + 1).lngJAN > 0 Then
                            mrsMeisai.Item(intMRow, "BUMON_NM").Value = ""      'セットされている値を初期化
                            mrsMeisai.Item(intMRow, "TAX").Value = ""
                            gudtIniValue(intMRow + 1).decDKINN = 0
                            gudtIniValue(intMRow + 1).decUKINN = 0
                            gudtIniValue(intMRow + 1).decDKIN = 0
                            gudtIniValue(intMRow + 1).decUKIN = 0
                            gudtIniValue(intMRow + 1).decDKINS = 0
                            gudtIniValue(intMRow + 1).decUKINS = 0

                            gobjSYOHN.mudtSYOHN = New clsSYOHN.mclsSYOHN.Data(0) {}
                            Call subSet_MeisaiArray(intMRow, gobjSYOHN.mudtSYOHN(0))
                        End If
                        fncCheckSet_MrsValue = 0        '合計へ
                        Exit Function
                    Else
                        ' A nonzero JAN locks BUMON, because the department then comes from the
                        ' product master.
                        mrsMeisai.Item(intMRow, "BUMON").Selectable = False
                        ' The raw editor text is normalized by fnc商品コード編集, then written back to
                        ' the editor and parsed again as the JAN.
                        strMText = Trim(mrsMeisai.EditingControl.Text)

                        'JAN編集
                        If fnc商品コード編集(strMText, mblnChk_Cancel) = False Then
                            'フォーカス移動を許可しない
                            fncCheckSet_MrsValue = -1
                            Exit Function
                        End If
                        mrsMeisai.EditingControl.Text = strMText
                        lngVal = CLng(strMText)

                        '入力チェック
                        intKanriKeisiki = fncCheckJAN_Tool(lngVal.ToString, mblnChk_Cancel)
                        If intKanriKeisiki < 0 Then
                            fncCheckSet_MrsValue = -1
                            Exit Function

                        ElseIf gudtMeisai(intMRow + 1).lngJAN = lngVal AndAlso gudtMeisai(intMRow + 1).intERR = 0 Then
                            fncCheckSet_MrsValue = 0
                            Exit Function
                        End If
                        ' A JAN changed by hand clears the EOS column. During the EOS flow the
                        ' text set by the key handler is kept.
                        If mblnEOS = False And gudtMeisai(intMRow + 1).lngJAN <> lngVal Then        'EOS処理中のチェックを飛ばす
                            mrsMeisai.Item(intMRow, "EOS").Value = ""
                        End If
                        'コードから商品検索
                        strConmsg = fncCell_JAN(intMRow, lngVal)

                        ' For an unregistered product, quick registration is offered unless
                        ' gblnMT1210 is set. After a successful registration the lookup is
                        ' repeated. When gblnMT1210 is set, the not-registered message falls
                        ' through to the general error branch below.
                        If strConmsg = gstrMsg商品未登録 AndAlso mblnChk_Cancel = False Then
                            Dim blnRet As Boolean
                            If gblnMT1210 = True Then
                                blnRet = False          'V1-1追加処理を無効にする
                            Else
                                blnRet = ShowSyohn_Quick(intMRow, intKanriKeisiki, lngVal)
                            End If
                            If blnRet = True Then
                                '追加後は再検索を行う
                                strConmsg = fncCell_JAN(intMRow, lngVal)
                            Else
                                '商品追加しなければ
                                If gblnMT1210 = True Then
                                Else
                                    fncCheckSet_MrsValue = -1
                                    Exit Function
                                End If
                            End If
                        End If
                        ' The supplier mismatch was already confirmed in fncCell_JAN, so the value
                        ' is rejected without a second message.
                        If strConmsg = gstrMsg仕入先不一致 Then
                            fncCheckSet_MrsValue = -1
                            Exit Function
                        End If

                        'エラーなしの場合
                        If strConmsg <> "" Then
                            ' In cancel or MT1210 mode the message is suppressed, but the value is
                            ' still rejected.
                            If mblnChk_Cancel = False And mblnFlagMT1210 = False Then
                                MessageBox.Show(strConmsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            End If
                            fncCheckSet_MrsValue = -1
                            Exit Function
                        End If

                        '金額が入力されてエラーがあり金額エラーが解除された場合、行色はオレンジ色の状態である場合。行色を通常色に戻す
                        If mrsMeisai.Rows(intMRow).Cells(0).Style.BackColor = Color.Orange And Me.lblTyouaiNM.BackColor <> Color.Red Then
                            Call ChageRowColor(intMRow, Color.GreenYellow)
                            gudtMeisai(intMRow + 1).intERR = 0
                        End If
                    End If
                    ' Validating the last row appends a blank row while RowCount is at most
                    ' gintMAX仕入伝票行. For example, with a limit of 10 and 10 rows, validating row
                    ' index 9 makes 11 rows.
                    If intMRow + 1 = mrsMeisai.RowCount AndAlso mrsMeisai.RowCount <= gintMAX仕入伝票行 Then
                        mrsMeisai.RowCount += 1
                    End If

                Case "BUMON"
                    intBUMON = CInt(e.FormattedValue)
                    ' An empty department on the last row is accepted without a lookup. It returns
                    ' 1 when the JAN is also 0 and other rows exist, otherwise 0.
                    If intMRow = mrsMeisai.RowCount - 1 AndAlso intBUMON = 0 Then
                        If CLng(mrsMeisai.Item(intMRow, "JAN").Value) = 0 AndAlso 1 < mrsMeisai.RowCount Then
                            '行を消したので
                            fncCheckSet_MrsValue = 1
                        Else
                            fncCheckSet_MrsValue = 0
                        End If
                        Exit Function
                    End If
                    ' An unchanged, nonzero department on a row without errors skips the lookup.
                    If gudtMeisai(intMRow + 1).intBUMON = intBUMON AndAlso intBUMON <> 0 AndAlso gudtMeisai(intMRow + 1).intERR = 0 Then
                        fncCheckSet_MrsValue = 0
                        Exit Function
                    End If
                    If fncSet_CellBUMON(intMRow, intBUMON) = False Then
                        fncCheckSet_MrsValue = -1
                        Exit Function
                    End If
                    'エラーが解除された場合、行色はオレンジ色の状態である場合。行色を通常色に戻す
                    If mrsMeisai.Rows(intMRow).Cells(0).Style.BackColor = Color.Orange And Me.lblTyouaiNM.BackColor <> Color.Red Then
                        Call ChageRowColor(intMRow, Color.GreenYellow)
                        gudtMeisai(intMRow + 1).intERR = 0
                    End If
                    If intMRow + 1 = mrsMeisai.RowCount AndAlso mrsMeisai.RowCount <= gintMAX仕入伝票行 Then
                        mrsMeisai.RowCount += 1
                    End If
                Case "KOSU"
                    ' Quantity, cost and sale price are handed to their subCell routines, and the
                    ' function returns 0 unless an ApplicationException is raised.
                    Call subCell_KOSU(intMRow, CDec(e.FormattedValue))
                Case "DKIN"
                    ' When intKIKAKCD6 = 1, any cost other than the master cost decDKINN only
                    ' raises a warning. Exit Select skips subCell_DKIN, yet the function still
                    ' returns 0.
                    If gudtMeisai(intMRow + 1).intKIKAKCD6 = 1 AndAlso gudtMeisai(intMRow + 1).decDKINN <> CDec(e.FormattedValue) Then
                        strConmsg = "この商品は商品マスターの原価の価格以外では登録出来ません。"
                        MessageBox.Show(strConmsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Select
                    End If
                    Call subCell_DKIN(intMRow, CDec(e.FormattedValue))
                Case "UKIN"
                    Call subCell_UKIN(intMRow, CDec(e.FormattedValue))
            End Select
            fncCheckSet_MrsValue = 0

        Catch AppExcept As ApplicationException
            ' An ApplicationException is shown with the cell value, written to the error log, and
            ' the cell is rejected. Other exception types are not caught here.
            strMText = "セルの値>" & e.FormattedValue.ToString & "<  " & AppExcept.Message
            MessageBox.Show(strMText, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            gobjCommDB.psbログ出力ERR_LOG(gstrPGMID, strMText, Nothing)
            fncCheckSet_MrsValue = -1
        End Try

    End Function

    ''' <summary>
    ''' Loads the product for a JAN into a grid row. It returns an empty string on success or a
    ''' message text, and the caller decides whether to show it.
    ''' </summary>
    Private Function fncCell_JAN(ByVal intMRow As Integer, ByVal lngJan As Long) As String
        '   機能　        :商品コードeditingContoroleが action・focusLostに呼んでいる
        '   Ref           : gudtMeisai・gobjSYOHN
        '   Argument       :intMRow - 行 ・ lngJan - JAN値
        '   返り値        :エラーメッセージ処理もする
        '   備考　        :fncCellchangingは導入と同時にコンバートされなくなった(全て記述は．mgrid_validaingへ)

        Dim strMsg As String
        Dim intTenpo As Integer
        Dim strSyBumon As String
        Dim lngSIRTAX As Integer
        Dim decWork As Decimal
        Dim decWorks As Decimal
        Dim intDate As Integer

        Try
            strSyBumon = ""
            intTenpo = fncCheck_CInt(txtTenpo.Text)

            ' A product that is missing or has a nonzero mintDELDATE is reported as not
            ' registered.
            gobjSYOHN.mudtSYOHN = New clsSYOHN.mclsSYOHN.Data(0) {}
            With gobjSYOHN
                .mudtSYOHN(0).mintKAISYA = gintIni会社
                .mudtSYOHN(0).mintTENPO = intTenpo      '店舗
                .mudtSYOHN(0).mlngCD = lngJan           '商品CD
                If .fnc商品_get And .mudtSYOHN(0).mintDELDATE = 0 Then
                Else
                    fncCell_JAN = gstrMsg商品未登録
                    Exit Function
                End If
            End With
            ' The name is shown before the mode checks, so a product rejected below still shows
            ' its name.
            mrsMeisai.Item(intMRow, "JAN_NM").Value = gobjSYOHN.mudtSYOHN(0).mstrNM         '商品名     パラメータリセット時に行われるが再セット
            ' Only in new-entry mode: mintITAK 2 is always rejected. With chkItaku checked,
            ' mintITAK 0 is rejected, and with it unchecked, mintITAK 1 is rejected.
            If genmMode = 処理Mode.新規 Then
                If gobjSYOHN.mudtSYOHN(0).mintITAK = 2 Then
                    fncCell_JAN = "消化仕入商品は 登録出来ません。"
                    Exit Function
                End If
                If Me.chkItaku.Checked Then
                    If gobjSYOHN.mudtSYOHN(0).mintITAK = 0 Then
                        fncCell_JAN = "委託商品ではありません。 登録出来ません。"
                        Exit Function
                    End If
                Else
                    If gobjSYOHN.mudtSYOHN(0).mintITAK = 1 Then
                        fncCell_JAN = "委託商品です。 登録出来ません。"
                        Exit Function
                    End If
                End If
            End If

            '仕入先
            If gobjSYOHN.mudtSYOHN(0).mintSIIRE <> fncCheck_CInt(Me.txtSiire.Text) AndAlso mblnChk_Cancel = False AndAlso gblnDiffSiire = True Then
                ' The question defaults to No. Answering No returns gstrMsg仕入先不一致, which the
                ' caller rejects silently.
                If DialogResult.No = MessageBox.Show(gstrMsg仕入先不一致, "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) Then
                    fncCell_JAN = gstrMsg仕入先不一致
                    Exit Function
                End If
            End If

            ' For mintSETKUB = 1, fncCheck_Bara must find a per-store entry, and any message it
            ' returns is passed on.
            If gobjSYOHN.mudtSYOHN(0).mintSETKUB = 1 Then     'バラ商品の場合
                strMsg = fncCheck_Bara(intTenpo, lngJan)      '店別バラマスタが登録済みか検証
                If strMsg <> "" Then
                    fncCell_JAN = strMsg
                    Exit Function
                End If
            End If

            'JAN から部門取得
            gobjBumon.mudtBUMON = New clsBUMON.mclsBUMON.Data(0) {}
            ' The department comes from the product's mintBUMON. A missing department gives
            ' gstrMsg部門未登録.
            gobjBumon.mudtBUMON(0).mintKAISYA = gintIni会社
            gobjBumon.mudtBUMON(0).mintCD = gobjSYOHN.mudtSYOHN(0).mintBUMON      '部門コード
            If gobjBumon.fnc部門_get = False Then
                fncCell_JAN = gstrMsg部門未登録
                Exit Function
            End If
            Me.mrsMeisai.Item(intMRow, "BUMON_NM").Value = gobjBumon.mudtBUMON(0).mstrNM    '部門マスター名

            '課税区分　設定 2016/07/15 消費税率によって税区分を設定   
            lngSIRTAX = 0
            ' A product tax class of 9 is replaced by the department's class.
            If gobjSYOHN.mudtSYOHN(0).mintSIRTAX = 9 Then   '商品が9の場合は部門マスターをセットする
                lngSIRTAX = gobjBumon.mudtBUMON(0).mintSIRTAX
            Else
                lngSIRTAX = gobjSYOHN.mudtSYOHN(0).mintSIRTAX
            End If
            ' When lblSOUGAKU has text, every class except 2 becomes 1. For example, a product
            ' class of 0 is treated as 1 (内税).
            If lblSOUGAKU.Text.Trim() <> "" And lngSIRTAX <> 2 Then
                '内税
                lngSIRTAX = 1
            End If
            ' For mintITAK 2, cost is derived from the sale price with GetDkinFromUkin, and its
            ' tax-inclusive amount is computed for the slip date. With tax class 2, both costs are
            ' the same.
            If gobjSYOHN.mudtSYOHN(0).mintITAK = 2 Then
                intDate = fncCheck_CInt(Me.txtSDate.Text)
                decWork = GetDkinFromUkin(gobjSYOHN.mudtSYOHN(0).mdecUKIN, intTenpo, lngJan, gintRound原価)
                decWorks = fncGet税込額(decWork, gint端数処理, gobjSYOHN.mudtSYOHN(0).mintBUMON, intDate, 2)
                gobjSYOHN.mudtSYOHN(0).mdecDKIN = decWork
                gobjSYOHN.mudtSYOHN(0).mdecDKINS = decWorks
                If lngSIRTAX = 2 Then           '税消費者非課税はDKIN=DKINS
                    gobjSYOHN.mudtSYOHN(0).mdecDKINS = decWork
                End If
            End If
            ' Class 0 keeps the tax-exclusive prices as initial values, while classes 1 and 2 use
            ' the tax-inclusive S prices. Any other class returns gstrMsg税区分不正.
            Select Case lngSIRTAX
                Case 0      '外税
                    Me.mrsMeisai.Item(intMRow, "TAX").Value = "外税"
                    gudtIniValue(intMRow + 1).decDKINN = gobjSYOHN.mudtSYOHN(0).mdecDKIN
                    gudtIniValue(intMRow + 1).decUKINN = gobjSYOHN.mudtSYOHN(0).mdecUKIN
                Case 1      '内税
                    Me.mrsMeisai.Item(intMRow, "TAX").Value = "内税"
                    gudtIniValue(intMRow + 1).decDKINN = gobjSYOHN.mudtSYOHN(0).mdecDKINS
                    gudtIniValue(intMRow + 1).decUKINN = gobjSYOHN.mudtSYOHN(0).mdecUKINS
                Case 2      '非課税
                    Me.mrsMeisai.Item(intMRow, "TAX").Value = "非課税"
                    gudtIniValue(intMRow + 1).decDKINN = gobjSYOHN.mudtSYOHN(0).mdecDKINS
                    gudtIniValue(intMRow + 1).decUKINN = gobjSYOHN.mudtSYOHN(0).mdecUKINS
                Case Else
                    '商品マスタ審査0,1,2しか設定できない
                    fncCell_JAN = gstrMsg税区分不正  '未定義は入力制限となるので無し
                    Exit Function
            End Select

            ''ジャン別スクロール用配列
            gudtIniValue(intMRow + 1).decDKIN = gobjSYOHN.mudtSYOHN(0).mdecDKIN
            gudtIniValue(intMRow + 1).decUKIN = gobjSYOHN.mudtSYOHN(0).mdecUKIN
            gudtIniValue(intMRow + 1).decDKINS = gobjSYOHN.mudtSYOHN(0).mdecDKINS
            gudtIniValue(intMRow + 1).decUKINS = gobjSYOHN.mudtSYOHN(0).mdecUKINS

            ' The resolved class is written back before subSet_MeisaiArray, so the row stores the
            ' class that is actually in effect.
            gobjSYOHN.mudtSYOHN(0).mintSIRTAX = lngSIRTAX                               '課税区分の更新
            subSet_MeisaiArray(intMRow, gobjSYOHN.mudtSYOHN(0))                         'データをセット

            fncCell_JAN = ""

        Catch AppExcept As ApplicationException
            ' After showing and logging the error, the exception text is returned, so the caller
            ' treats the JAN as rejected.
            strMsg = "セルの値>" & lngJan.ToString & "<  " & AppExcept.Message
            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            gobjCommDB.psbログ出力ERR_LOG(gstrPGMID, strMsg, Nothing)
            fncCell_JAN = AppExcept.Message
        End Try
    End Function


End Class
