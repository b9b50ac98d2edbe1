' Backs the 仕入入力 entry screen. It saves the item settings to an XML file, sets colours, read-only
' state and function keys for each processing mode, and checks the 担当者 typed into the head panel,
' with an optional password. It also writes the slip through gobjSITZ and then, when needed, runs
' the 発注 and 原価 follow-up updates. fnc実行処理 works as a chain of checks that each return False
' early, and only the last stage writes. Most state is shared through form-level and global fields
' such as gudt項目Data0302, gobjSITZ, gintReadMax, mudtReadKey and the head panel name slots.
Imports GrapeCity.Win.MultiRow
Imports GrapeCity.Win.MultiRow.InputMan
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

Partial Public Class frmH0302NS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Appended directly to gstrAPL_PATH, so the constant carries its own leading path separator.
    ''' </summary>
    Private Const C_FILE_MyXML As String = "\INI\H0302NS_仕入入力.xml"

    ''' <summary>
    ''' Overwrites the file (no append) in the system default ANSI code page. Items 区分 to 伝票番号 go
    ''' to the XML fields one by one.
    ''' </summary>
    Private Sub subSaveMyXML()

        Dim strFileName As String = gstrAPL_PATH & C_FILE_MyXML
        Dim objStreamWriter As New StreamWriter(strFileName, False, System.Text.Encoding.Default)
        ' The serializer is built for XmlData and is handed mXml画面定義, so that object must be
        ' serializable as that type.
        Dim objXmlSerializer As New XmlSerializer(GetType(XmlData))

        '現行をXMLにセット
        mXml画面定義.Xml区分 = fncMake1Line(gudt項目Data0302(KeyCtrl.区分))
        ' Each Xml field holds one comma-joined line from fncMake1Line, taken from the
        ' gudt項目Data0302 entry at the same KeyCtrl index that subInit_HeadPanel gives each
        ' control.
        mXml画面定義.Xml委託仕入 = fncMake1Line(gudt項目Data0302(KeyCtrl.委託仕入))
        mXml画面定義.Xml特売仕入 = fncMake1Line(gudt項目Data0302(KeyCtrl.特売仕入))
        mXml画面定義.Xml伝票印刷 = fncMake1Line(gudt項目Data0302(KeyCtrl.伝票印刷))
        mXml画面定義.Xml店舗 = fncMake1Line(gudt項目Data0302(KeyCtrl.店舗))
        mXml画面定義.Xml仕入先 = fncMake1Line(gudt項目Data0302(KeyCtrl.仕入先))
        mXml画面定義.Xml担当者 = fncMake1Line(gudt項目Data0302(KeyCtrl.担当者))
        mXml画面定義.Xml備考 = fncMake1Line(gudt項目Data0302(KeyCtrl.備考))
        mXml画面定義.Xml帳合先 = fncMake1Line(gudt項目Data0302(KeyCtrl.帳合先))
        mXml画面定義.Xml処理日付 = fncMake1Line(gudt項目Data0302(KeyCtrl.処理日付))
        mXml画面定義.Xml伝票日付 = fncMake1Line(gudt項目Data0302(KeyCtrl.伝票日付))
        mXml画面定義.Xml伝票番号 = fncMake1Line(gudt項目Data0302(KeyCtrl.伝票番号))

        'XMLファイル保存
        objXmlSerializer.Serialize(objStreamWriter, mXml画面定義)
        ' Closing flushes the writer's buffer; without it the saved XML can be cut short on disk.
        objStreamWriter.Close()

    End Sub

    ''' <summary>
    ''' Only 削除 makes the detail grid read-only, so lines cannot be edited while a slip is being
    ''' deleted; a mode with no Case leaves the screen as it is.
    ''' </summary>
    Private Sub sub処理区分画面設定(ByVal enmMode As 処理Mode)

        Select Case enmMode
            Case 処理Mode.新規
                Me.BackColor = gcolB新規
                pnlKey.BackColor = gcolB新規
                pnlTAIL.BackColor = gcolB新規

                '処理の設定
                lbl処理区分.Text = gstr新規処理
                ' The label text is assigned again after the colour, so the visible text is the
                ' value of the last assignment.
                lbl処理区分.ForeColor = gcolF新規
                lbl処理区分.Text = gstr新規処理

                '表示切り替え
                mrsMeisai.ReadOnly = False

            ' 変更 also restores chkPrint from the saved strNewSet of 伝票印刷, through CBool, and
            ' checks it only when the box is visible.
            Case 処理Mode.変更
                Me.BackColor = gcolB変更
                pnlKey.BackColor = gcolB変更
                pnlTAIL.BackColor = gcolB変更

                '処理の設定
                lbl処理区分.Text = gstr新規処理
                lbl処理区分.ForeColor = gcolF変更
                lbl処理区分.Text = gstr変更処理

                '表示切り替え
                mrsMeisai.ReadOnly = False
                '項目前回入力値セット
                chkPrint.Checked = CBool(gudt項目Data0302(KeyCtrl.伝票印刷).strNewSet) And chkPrint.Visible

            ' 削除 uses its own colours, and the grid becomes read-only below.
            Case 処理Mode.削除
                Me.BackColor = gcolB削除
                pnlKey.BackColor = gcolB削除
                pnlTAIL.BackColor = gcolB削除

                '処理の設定
                lbl処理区分.Text = gstr新規処理
                lbl処理区分.ForeColor = gcolF削除
                lbl処理区分.Text = gstr削除処理

                '表示切り替え
                mrsMeisai.ReadOnly = True

        End Select

    End Sub

    ''' <summary>
    ''' Only fills the mblnFkeyUse flags; subFkey_Function at the end applies them, so it must run
    ''' after every flag is final. 中止 and 実行 are enabled in all three modes, while 印刷 is enabled
    ''' only for 変更 and 削除.
    ''' </summary>
    Private Sub sub処理区分Fkey設定(ByVal enmMode As 処理Mode)

        Select Case enmMode
            Case 処理Mode.新規
                mblnFkeyUse(F終了) = False
                mblnFkeyUse(F中止) = True
                mblnFkeyUse(5) = False
                mblnFkeyUse(F新規) = False
                mblnFkeyUse(F変更) = False
                mblnFkeyUse(F削除) = False
                mblnFkeyUse(F印刷) = False
                mblnFkeyUse(F検索) = False
                mblnFkeyUse(F実行) = True
                mblnFkeyUse(F担当) = False
                mblnFkeyUse(F設定) = False

            Case 処理Mode.変更, 処理Mode.削除
                mblnFkeyUse(F終了) = False
                mblnFkeyUse(F中止) = True
                mblnFkeyUse(5) = False
                mblnFkeyUse(F新規) = False
                mblnFkeyUse(F変更) = False
                mblnFkeyUse(F削除) = False
                mblnFkeyUse(F印刷) = True
                mblnFkeyUse(F検索) = False
                mblnFkeyUse(F実行) = True
                mblnFkeyUse(F担当) = False
                mblnFkeyUse(F設定) = False

        End Select

        ' When return dates update automatically, 印刷 is turned off again for 区分 indexes 1, 2, 3
        ' and 5, overriding the mode table above.
        If gint返品DDATE = 1 Then
            '返品日付の自動更新の設定の場合
            If Me.cboKUBUN.SelectedIndex = 1 Or Me.cboKUBUN.SelectedIndex = 2 Or Me.cboKUBUN.SelectedIndex = 3 Or Me.cboKUBUN.SelectedIndex = 5 Then
                '返品・返品委託・掛け落とし　返品控除の場合
                mblnFkeyUse(F印刷) = False
            End If
        End If

        subFkey_Function()

    End Sub

    ''' <summary>
    ''' Reads the 担当者 code from head panel slot 8 and looks it up through gobjTanto. mblnERR_On is
    ''' set first and only subTANTO_OK clears it, so a cancel, an unknown code or a wrong password
    ''' all leave the error flag True.
    ''' </summary>
    Private Sub subTANTO_Get(ByVal blnCheck As Boolean)

        Dim lngTANTO As Long
        Dim blnRtn As Boolean

        mblnERR_On = True

        If mblnChk_Cancel = False Then

            ' Slot 8 must hold numeric text, because CLng raises an exception on anything else.
            lngTANTO = CLng(CntHP.mcntHP_NAME(8))

            gobjTanto.mintKAISYA = gintIni会社
            gobjTanto.mlngCD = lngTANTO
            ' With blnCheck False the password step is skipped even for a 担当者 who has one.
            blnRtn = gobjTanto.fncTANTO_Check()

            If blnRtn = True Then

                If blnCheck = False Then
                    'ﾊﾟｽﾜｰﾄﾞチェックしないで単純に変更
                    subTANTO_OK(lngTANTO)

                Else
                    If gobjTanto.mintPassWord = 0 Then
                        'ﾊﾟｽﾜｰﾄﾞが設定されてないのでOK！
                        subTANTO_OK(lngTANTO)

                    Else
                        'ﾊﾟｽﾜｰﾄﾞ入力
                        gobjPassWord.ShowDialog()

                        '入力後の処理
                        If gobjTanto.mintPassWord = gobjPassWord.mintPassWord Then
                            'パスワード合ってる？
                            subTANTO_OK(lngTANTO)

                        Else
                            '違った！
                            Dim strMSG As String
                            ' The message uses the screen's own 担当者 caption from the XML
                            ' definition.
                            strMSG = "パスワードが違います。" + mXml画面定義.XmlTANTO + "入力できません"
                            MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                            mblnERR_On = True
                            ' On a wrong password the head panel keeps the typed code, and the
                            ' error flag stays set.
                            fnc検索ByMasterGet(-14, Nothing)

                        End If
                    End If
                End If

            Else
                '該当マスターが無かった時
                CntHP.mcntHP_NAME(9) = mXml画面定義.XmlTANTO + "未登録"

                ' The unknown-code case writes its notice into slot 9, where subTANTO_OK would
                ' otherwise put the name.
                mblnERR_On = True
                fnc検索ByMasterGet(-14, Nothing)

            End If

        End If

        ' The panel is redrawn on every path, and the cancel flag is reset so that a cancel
        ' affects only one call.
        CntHP.mcntHP_Disp()
        mblnChk_Cancel = False

    End Sub

    ''' <summary>
    ''' Example: code 12 becomes "00012" in slot 8. glngIni担当者 is the value later passed to the 原価
    ''' update as glng担当者.
    ''' </summary>
    Private Sub subTANTO_OK(ByVal lngTANTO As Long)
        'OKの時の処理
        CntHP.mcntHP_NAME(8) = Format(lngTANTO, "00000")
        CntHP.mcntHP_NAME(9) = gobjTanto.mstrTANTO_Name

        glngIni担当者 = lngTANTO
        gintIni担当Level = gobjTanto.mintLevel

        mblnERR_On = False
    End Sub

    ''' <summary>
    ''' Returns True only when the slip write, and any 発注 update, succeeded. The checks run in this
    ''' order: detail count, header and key, total, duplicate slip, 原価 dates and confirmation; only
    ''' then is data built and written.
    ''' </summary>
    Private Function fnc実行処理(ByVal enmMode As 処理Mode) As Boolean

        Dim blnRtn As Boolean
        Dim intRtn As Integer
        Dim intTRNNO As Integer
        Dim strMSG As String = ""
        Dim strHeader As String = ""
        Dim lngGoukei As Long
        Dim udtKey As clsSITZ.ClsSITZ.Data_Key

        'MessageBoxの選択結果用
        Dim objResult As DialogResult

        lngGoukei = fncCheck_CLng(txtGoukei.Text)

        ' Set before any check, so it is already True when an early return occurs.
        mblnDoubleAction = True

        '実行処理の実行(DBUpdate)
        'Key,Hedda,Meisai情報検証を行っていない場合のみ検証を行う

        'Meisaiが一件しかない（20061026枝番を１とした訳ではないがIndexが１の部分が枝番扱い）場合
        If mrsMeisai.RowCount = 1 Then
            ' Detail lines start at index 1, as mintM_udt_Max = RowCount - 1 below shows, so a
            ' grid with a single row has nothing to save.
            strMSG = "データが完全に入力されていません。 処理を中止します。"
            MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        ' A delete skips the header and key validation, because those values are not written back.
        If enmMode <> 処理Mode.削除 Then
            'Key,Hedda チェック
            If Not fncCheck_HeddaKeyValue() Then
                Return False
            End If
        End If

        '要・不要はconfig.iniで！
        If gintIni合計検証 <> 0 Then
            ' Runs only when the config value is non-zero. Example: an entered total of 10000
            ' against a computed 9800 stops here and moves focus to the total box.
            If lngGoukei <> mlng総合計額 Then
                strMSG = "伝票合計額が計算額と異なります。" & vbCrLf & _
                         "      処理を中止します。"
                MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtGoukei.Focus()
                Return False
            End If
        End If

        'Updateができる＝既にあれば新規にならない
        If enmMode = 処理Mode.新規 Then
            '同じ伝票番号を上書きしないので、仕入・返品伝票があるかチェックする
            If fncGetDenpCount(True) > 0 Then
                '同じ伝票番号のデータがある場合は上書きしない
                strMSG = "既にこの伝票はあります。 処理を中止します。"
                MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                Return False
            End If
        ElseIf enmMode = 処理Mode.変更 Then
            ' In 新規 mode any existing slip with the number blocks the save. In 変更 mode, with a
            ' changed header, a count of 1 is the slip being edited, so only a count of 2 or more
            ' blocks it; with an unchanged header there is no duplicate check.
            If gblnUpdateHedda = True Then
                '同じ伝票番号を上書きしないので、仕入・返品伝票があるかチェックする(自分の伝票は除く)
                If fncGetDenpCount(True) > 1 Then
                    '同じ伝票番号のデータがある場合は上書きしない
                    strMSG = "既にこの伝票はあります。 処理を中止します。"
                    MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                    Return False
                End If
            End If
        End If

        '原価入力されている場合は日付の入力をチェック
        If gint原価変更 = 1 AndAlso chk原価変更.Checked = True _
                                            And genmMode <> 処理Mode.削除 Then
            '原価入力されている場合は日付の入力をチェック
            If IsDate(lbl原価DateStart.Text) = True And IsDate(lbl原価DateEnd.Text) = True Then
                ''何もしない
            Else
                ' Applies only when 原価変更 is enabled, the box is checked and the mode is not
                ' delete; both labels must parse as dates.
                strMSG = "原価適用日付の値が正しくありません。 処理を中止します。"
                MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
        End If


        '実行するん？（確認）
        If gblnIni実行chk = True Then


            ' strHeader is set only when the confirmation is turned on; otherwise it stays empty,
            ' and the progress text shows no mode name.
            Select Case enmMode
                Case 処理Mode.新規
                    strHeader = "　新規登録処理　"
                Case 処理Mode.変更
                    strHeader = "　変更登録処理　"
                Case 処理Mode.削除
                    strHeader = "　削除処理　"
            End Select

            strMSG = strHeader & "を実行してもいよろしいですか？　"
            ''確認ダイアログの表示
            objResult = MessageBox.Show(strMSG, "確認", _
                        MessageBoxButtons.YesNo, MessageBoxIcon.Question)

            ' The dialog offers only Yes and No, so only No cancels.
            If objResult = System.Windows.Forms.DialogResult.No Then
                ''ボタンが何が押されたか調べる
                '「いいえ」が選択された時の処理
                Return False
            End If
        End If

        'Update中
        CntFP.mcntFPstrMsg = strHeader & " 実行中・・・"
        CntFP.cntsubFP_Disp(5)
        CntFP.Refresh()

        ' A negative result from building the data clears the progress text before returning.
        If fncMake仕入Data(genmMode) < 0 Then
            strMSG = "実行時のデータチェックで失敗しました。 処理を中止します。"
            MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            CntFP.mcntFPstrMsg = ""
            CntFP.cntsubFP_Disp(5)
            Return False
        End If

        'クラス(SITZ)に情報を渡す。

        '固定的に
        With gobjSITZ
            ' These values are set the same way for all three modes before the mode-specific call.
            .mintTNMTNO = gintIni端末 '(EXCEL用端末)
            .mlngTANTO = CLng(txtTanto.Text) '伝票単位の担当者
            .mintKaisya = gintIni会社
            .mstrPGMID = gstrPGMID
            .mintM_udt_Max = mrsMeisai.RowCount - 1
            ' The same count-minus-one rule as the detail lines.
            .mintMB_udt_Max = .mudtMB.Length - 1
            ' gintReadMax is the number of detail lines read when the slip was loaded, not the
            ' number on screen.
            .mintM_Raed_Max = gintReadMax
            .mudtT = gudtGoukei
        End With

        Select Case enmMode
            Case 処理Mode.新規
                '3)仕入・返品の新規登録の場合:データがない時
                blnRtn = gobjSITZ.FncSITZ_Insert_Syori()

                ' The success text is prepared before the result is known; the failure branch at
                ' the end replaces it.
                strMSG = "伝票番号 :   " & txtDenp.Text & " を新規登録しました。"

            ' A changed header is saved as a delete of the old rows plus an insert, committed
            ' together below; an unchanged header uses a single update call.
            Case 処理Mode.変更
                '4)仕入・返品の変更登録の場合:データがある時

                If gblnUpdateHedda = True Then
                    'JANは50行以下なんで影目で完全１版と同じロジック
                    intRtn = Check_JanBumon()
                    ' The key used for the insert is kept here before gobjSITZ.mudtKey is switched
                    ' to mudtReadKey. The old rows are deleted under the key read at load time,
                    ' then the insert below runs under this key. If the order changes, the wrong
                    ' slip is deleted or the new one is written under the old key.
                    udtKey = gobjSITZ.mudtKey

                    ' A positive return is the row number reported as missing its product or
                    ' department code, and nothing is written.
                    If intRtn > 0 Then
                        blnRtn = False
                        strMSG = intRtn.ToString & " 行目の 商品コード 又は 部門コードが マスターに在りません。"
                        MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Else
                        ' The new sequence number is fetched before the delete and passed to the
                        ' insert.
                        gobjCommDB.pfcGetSirtzSEQ_999()
                        intTRNNO = gobjCommDB.mintSirtzSEQ_999

                        'お一人様の場合の更新は遅い、余分にSITZ1からはずれるデータを削るしたほうが早い
                        gobjSITZ.mudtKey = mudtReadKey

                        ' The delete uses the detail count as read (gintReadMax), not the screen
                        ' count, so lines removed on screen are deleted too. The insert below
                        ' then switches to the screen count.
                        gobjSITZ.mintM_udt_Max = gintReadMax '今シーケンスにあるMEISAIの数
                        blnRtn = gobjSITZ.FncSITZ_Delete_Syori(False)

                        If blnRtn = True Then
                            gobjSITZ.mudtKey = udtKey
                            gobjSITZ.mintM_udt_Max = mrsMeisai.RowCount - 1 '今画面に有るMEISAIの数
                            blnRtn = gobjSITZ.FncSITZ_Insert_NonCmmit(intTRNNO)
                        End If

                        If blnRtn Then
                            ' The commit runs only when both the delete and the insert returned
                            ' True.
                            gobjSITZ.mtrnOracle.Commit()
                        End If
                    End If

                Else

                    blnRtn = gobjSITZ.FncSITZ_Update_Syori()
                End If

                '発注変更時処理 (伝票が保存された時だけ)
                If blnRtn AndAlso lblHDenpNM.Visible = True Then
                    ' Order lines are updated only after a successful save, and only when the
                    ' linked 発注 slip label is visible.
                    blnRtn = fncUpdateHacyu0302(enmMode)
                End If

                ' Set regardless of blnRtn; a failure message replaces it at the end.
                strMSG = "伝票番号 :   " & txtDenp.Text & " を変更登録しました。"


            Case 処理Mode.削除
                ' Deletes under the key currently set on gobjSITZ.
                blnRtn = gobjSITZ.FncSITZ_Delete_Syori()

                strMSG = "伝票番号 :   " & txtDenp.Text & " を削除しました。"
                '発注変更時処理 (伝票が削除された時だけ)
                If blnRtn AndAlso lblHDenpNM.Visible = True Then
                    blnRtn = fncUpdateHacyu0302(enmMode)
                End If
        End Select
        ' A failure in the 原価 update below is reported but does not change blnRtn, because the
        ' slip is already written.
        If blnRtn Then


            'クラス(DKIN_UPDATE)に情報を渡す。
            '原価変更関連処理

            If gint原価変更 = 1 AndAlso chk原価変更.Checked = True _
                                                And genmMode <> 処理Mode.削除 Then
                ' The update object shares the connection that gobjCommDB already holds.
                Dim objDKIN_UPDATE As New clsDKIN_UPDATE.MclsDkin_UpDate
                objDKIN_UPDATE.mcnnMate = gobjCommDB.mcnnMate 'CommDB生成時にセットされているｺﾈｸｼｮﾝｵﾌﾞｼﾞｪｸﾄを受け渡す

                '商品データを移し変える
                ReDim objDKIN_UPDATE.gSYOHN_Data(0 To mlstDKIN.Count)
                ' ReDim 0 To Count gives Count + 1 slots, and CopyTo at index 1 leaves slot 0
                ' unused. Example: 3 products give an array of 4 with slots 1 to 3 filled, and
                ' gintSyohn_Max = 3; an empty list gives a maximum of 0.
                mlstDKIN.CopyTo(objDKIN_UPDATE.gSYOHN_Data, 1)

                ' 移動, 売上, 取置, 棚 and 在庫 are updated; 発注, 仕入 and the product master are not.
                With objDKIN_UPDATE
                    '商品の登録件数
                    .gintSyohn_Max = objDKIN_UPDATE.gSYOHN_Data.Length - 1
                    '発注を更新する
                    .gblnHACYU = False
                    '仕入を更新する
                    .gblnSIIRE = False
                    '移動を更新する
                    .gblnIDO = True
                    '売上を更新する
                    .gblnURIAGE = True
                    '取置を更新する
                    .gblnTORIOKI = True
                    '棚を更新する
                    .gblnTANA = True
                    '在庫を更新する
                    .gblnZAIKO = True
                    '商品マスターを更新する
                    .gblnSYOHN = False
                    '会社コード
                    .gintIni会社 = gintIni会社
                    '担当者
                    .glng担当者 = glngIni担当者
                    '端末番号
                    .gintIni端末 = gintIni端末
                    'プログラムＩＤ
                    .gstrPGMID = gstrPGMID
                End With
                '原価更新処理呼び出し
                If objDKIN_UPDATE.FncDKIN_Update_Main() = False Then
                    strMSG = "原価の適用処理に失敗しました。"
                    MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
                objDKIN_UPDATE = Nothing
            End If
            '今のところ原価更新処理は仕入のみ対応
            CntFP.mcntFPstrMsg = strMSG
            CntFP.cntsubFP_Disp(5)
        Else
            ' The failure text replaces the mode's success text, and the footer message is
            ' cleared.
            strMSG = "伝票番号 :   " & txtDenp.Text & " の登録(削除)に失敗しました。"
            MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            CntFP.mcntFPstrMsg = ""
            CntFP.cntsubFP_Disp(5)
        End If

        Return blnRtn

    End Function

    ''' <summary>
    ''' Each GotFocus handler only puts an input prompt in the footer message.
    ''' </summary>
    Private Sub txtUnsou_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
                                  Handles txtUnsou.GotFocus
        CntFP.mcntFPstrMsg = "運送費を入力してください"
        CntFP.cntsubFP_Disp(5)
    End Sub

    Private Sub txtNEBIK_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
                                  Handles txtNEBIK.GotFocus
        CntFP.mcntFPstrMsg = "値引額を入力してください"
        CntFP.cntsubFP_Disp(5)
    End Sub

    Private Sub txtTAX_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
                                Handles txtTAX.GotFocus
        CntFP.mcntFPstrMsg = "消費税額を入力してください"
        CntFP.cntsubFP_Disp(5)
    End Sub

    Private Sub txtGoukei_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
                                   Handles txtGoukei.GotFocus
        ' A read-only total gets a notice instead of an input prompt.
        If Me.txtGoukei.ReadOnly = True Then
            CntFP.mcntFPstrMsg = "伝票合計額の入力は出来ません"
        Else
            CntFP.mcntFPstrMsg = "伝票合計額を入力してください"
        End If
        CntFP.cntsubFP_Disp(5)

    End Sub

    Private Sub txtGoukei_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
                                  Handles txtGoukei.KeyDown
        ' Enter on a read-only total does nothing.
        If Me.txtGoukei.ReadOnly = True Then
            Exit Sub
        End If

        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            '伝票合計額の入力後に計算
            CntFP.cntsubFP_Focus(12)
        End If
    End Sub

    ''' <summary>
    ''' Changing tax, freight or discount recalculates the totals; txtGoukei is not in this list.
    ''' </summary>
    Private Sub subTotal_Validated(ByVal sender As Object, ByVal e As System.EventArgs) _
                                   Handles txtTAX.Validated, txtUnsou.Validated, txtNEBIK.Validated

        subTotal_ALL()
    End Sub

    ''' <summary>Form項目定義Structure Xml出力用1行作成</summary>
    ''' <param name="udt項目Data">項目 Str</param>
    ''' <returns>Xml出力用1行</returns>
    Private Function fncMake1Line(ByVal udt項目Data As 項目) As String
        Dim strLine As String

        ' Example: name 区分, level 1, init 0, index 2, tab stop 1, focus 3, strNewSet "1" and empty
        ' memos give "区分,0001,0000,0002,0001,00003,       1,,". Numbers above the mask width print
        ' in full, so the fields are not fixed width.
        strLine = udt項目Data.strName
        strLine = strLine & "," & Format(udt項目Data.intLevel, "0000")
        strLine = strLine & "," & Format(udt項目Data.intInit, "0000")
        strLine = strLine & "," & Format(udt項目Data.intIndex, "0000")
        strLine = strLine & "," & Format(udt項目Data.intTabStop, "0000")
        strLine = strLine & "," & Format(udt項目Data.intFocus, "00000")

        ' PadLeft right-aligns strNewSet in 8 characters; strNewSet must not be Nothing, or the
        ' call raises an exception.
        strLine = strLine & "," & udt項目Data.strNewSet.PadLeft(8)
        strLine = strLine & "," & udt項目Data.strMemo1
        strLine = strLine & "," & udt項目Data.strMemo2

        Return strLine
    End Function


    Private Sub chk原価変更_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk原価変更.CheckedChanged
        ' Checking the box opens the date dialog starting from the processing date. Unchecking
        ' only hides the panel, so the chosen dates stay in the labels.
        If chk原価変更.Checked = True Then
            ShowDateIn(txtSDate.Text)
        Else
            pnl原価Date.Visible = False
        End If
        pnl原価Date.Refresh()
    End Sub

    Private Sub btnDateIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDateIn.Click
        ' Reopens the dialog starting from the date already chosen.
        If chk原価変更.Checked = True Then
            ShowDateIn(lbl原価DateStart.Text)
        End If
    End Sub

    Private Sub ShowDateIn(ByVal strDateStart As String)
        ' The dates pass to and from frmDateIn through these globals, not through parameters.
        gstr原価DateStart = strDateStart
        gstr原価DateEnd = lbl原価DateEnd.Text
        If IsDate(gstr原価DateEnd) = False Then
            ' An end label that is not a date, such as an empty one, starts the dialog at today's
            ' date.
            gstr原価DateEnd = Today.ToString("yyyy/MM/dd")
        End If
        My.Forms.frmDateIn.ShowDialog()
        ' The labels take whatever the globals hold after the dialog closes, and the panel is then
        ' shown.
        lbl原価DateStart.Text = gstr原価DateStart
        lbl原価DateEnd.Text = gstr原価DateEnd

        pnl原価Date.Visible = True
    End Sub

    Private Function fncUpdateHacyu0302(ByVal enmMode As 処理Mode) As Boolean

        ' Only slot 1 is used; each line is copied there in turn.
        ReDim gobjHACY.mudtM(1)

        Dim intLoop As Integer
        For intLoop = 1 To gintReadMax
            If gudtHACY_Key(intLoop).intDENP = 0 Or gudtHACY_M(intLoop).intGYO = 0 Then
                Continue For
            End If

            If enmMode = 処理Mode.変更 Then
                If gudtMeisai(intLoop).decKOSU <> gudtMeisai(intLoop).decZKOSU_Old OrElse _
                   gudtMeisai(intLoop).intchkDelete <> 0 Then
                Else
                    Continue For
                End If
            End If

            gobjHACY.mudtKey = gudtHACY_Key(intLoop)
            gobjHACY.mudtM(1) = gudtHACY_M(intLoop)

            With gobjHACY.mudtM(1)

                .lngTANTO = CLng(txtTanto.Text)
                .intSIDATE = fncCheck_CInt(txtSDate.Text)
                If enmMode = 処理Mode.削除 Or gudtMeisai(intLoop).intchkDelete = 1 Then
                    ' Example: ordered 10, received 4, old line quantity 4 and new quantity 6 give
                    ' 4 + (6 - 4) = 6. That is below 10, so the end date is 0; a new quantity of
                    ' 10 would give 10 and set the end date. A deleted line subtracts its old
                    ' quantity.
                    .decSIKOSU = .decSIKOSU + (0 - gudtMeisai(intLoop).decZKOSU_Old)
                Else
                    .decSIKOSU = .decSIKOSU + (gudtMeisai(intLoop).decKOSU - gudtMeisai(intLoop).decZKOSU_Old)
                End If
                .intSIDENP = CInt(txtDenp.Text)

                ' The 発注 line's own delete flag is always cleared before the update.
                .intchkDelete = 0

                If .decKOSU <= .decSIKOSU Then
                    .intSIENDDATE = .intSIDATE
                Else
                    .intSIENDDATE = 0
                End If

            End With

            gobjHACY.mintKaisya = gintIni会社
            ' One line per call, matching the single filled slot.
            gobjHACY.mintM_udt_Max = 1
            gobjHACY.mstrPGMID = gstrPGMID

            gobjHACY.mlngTANTO = CLng(txtTanto.Text)

            If gobjHACY.FncHACYU_Update_Syori() = False Then
                Return False
            End If

        Next intLoop
        Return True

    End Function

    ''' <summary>
    ''' Fills head panel slots 0 to 8; slot 8 is where subTANTO_Get later reads the 担当者 code. Each
    ''' key control gets its KeyCtrl index both as its Tag and as its position in mctrlKey.
    ''' </summary>
    Private Sub subInit_HeadPanel()

        With CntHP
            .mcntHP_Init()

            .mcntHP_NAME(0) = mXml画面定義.XmlTitle           '仕入入力
            .mcntHP_NAME(1) = gstrPGMID                       'プログラムID
            .mcntHP_NAME(2) = gstrVER                         'バージョン
            .mcntHP_NAME(3) = mXml画面定義.XmlTENPO & "番号:" '店舗
            .mcntHP_NAME(4) = gintIni店舗.ToString            '番号
            .mcntHP_NAME(5) = "端末番号:"                     '端末
            .mcntHP_NAME(6) = gintIni端末.ToString
            .mcntHP_NAME(7) = mXml画面定義.XmlTANTO & ":"     '担当者
            .mcntHP_NAME(8) = glngIni担当者.ToString

        End With

        With Me
            .MaximizeBox = False
            .MinimizeBox = False
            .ControlBox = False
            .StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            ' Lets form-level key handlers receive keys before the focused control.
            .KeyPreview = True
            .Text = " "

            .lblPrnTitle.BorderStyle = BorderStyle.None
            .lblPrinter.BorderStyle = BorderStyle.None
            .lbl処理区分.BorderStyle = BorderStyle.None
        End With

        With Me
            .cboKUBUN.Tag = KeyCtrl.区分
            .chkItaku.Tag = KeyCtrl.委託仕入
            .chkTOKUBAI.Tag = KeyCtrl.特売仕入
            .chkPrint.Tag = KeyCtrl.伝票印刷
            .txtTenpo.Tag = KeyCtrl.店舗
            .txtSiire.Tag = KeyCtrl.仕入先
            .txtTanto.Tag = KeyCtrl.担当者
            .txtBiko.Tag = KeyCtrl.備考
            .txtTyouai.Tag = KeyCtrl.帳合先
            .txtSDate.Tag = KeyCtrl.処理日付
            .txtDDate.Tag = KeyCtrl.伝票日付
            .txtDenp.Tag = KeyCtrl.伝票番号

            mctrlKey(KeyCtrl.区分) = .cboKUBUN
            mctrlKey(KeyCtrl.委託仕入) = .chkItaku
            mctrlKey(KeyCtrl.特売仕入) = .chkTOKUBAI
            mctrlKey(KeyCtrl.伝票印刷) = .chkPrint
            mctrlKey(KeyCtrl.店舗) = .txtTenpo
            mctrlKey(KeyCtrl.仕入先) = .txtSiire
            mctrlKey(KeyCtrl.担当者) = .txtTanto
            mctrlKey(KeyCtrl.備考) = .txtBiko
            mctrlKey(KeyCtrl.帳合先) = .txtTyouai
            mctrlKey(KeyCtrl.処理日付) = .txtSDate
            mctrlKey(KeyCtrl.伝票日付) = .txtDDate
            mctrlKey(KeyCtrl.伝票番号) = .txtDenp
        End With
    End Sub


End Class
