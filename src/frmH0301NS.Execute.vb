' Drives a purchase-slip entry form: registering, changing or deleting a slip, and setting up the
' header panel, function-key panel, detail grid and field layout. A run goes through fnc実行処理,
' which checks the header keys, rejects a duplicate new slip, optionally asks for confirmation and
' builds the purchase data. It then loads gobjSITZ with counts and totals and calls the mode's
' insert, update or delete, with purchase-order remainders updated through gobjHACY. The field
' layout is read from an XML file into gudt項目Data0301 by subXml_画面定義_Read and subXml_to_項目Data,
' then applied to the controls by sub画面項目セット処理, which must run after the array is filled. Key and
' Validated handlers load an existing order or slip, refresh name labels and recalculate totals,
' and the panel cntFP shows prompts, progress and results.
Option Explicit On

Imports H0302NS.modH0302NS
Imports H0302NS.modH0302MF_Get

Partial Public Class frmH0301NS
    Inherits System.Windows.Forms.Form

    Private Function fnc実行処理(ByVal enmMode As 処理Mode) As Boolean
        ' Assigning Nothing to a Boolean gives False, so every Exit Function before the Select
        ' Case reports failure to the caller.
        fnc実行処理 = Nothing
        Dim objResult As DialogResult
        Dim strMsg As String = ""
        Dim strYesNo As String = ""

        If fncCheck_HeddaKeyValue() = False Then Exit Function
        If enmMode = 処理Mode.新規 Then
            ' Only in new mode: a positive count from fncGetDenpCount(True) means the slip number
            ' is already in use, so registration stops before any insert is attempted.
            If 0 < fncGetDenpCount(True) Then
                strMsg = "既にこの伝票はあります。 " & _
                         "処理を中止します。"
                MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Function
            End If
        End If
        ' The confirmation appears only when gblnIni実行chk is set; otherwise strYesNo stays empty
        ' and the progress text below is just " 実行中・・・".
        If gblnIni実行chk Then
            Select Case enmMode
                Case 処理Mode.新規
                    strYesNo = "　新規登録処理　"
                Case 処理Mode.変更
                    strYesNo = "　変更登録処理　"
                Case 処理Mode.削除
                    strYesNo = "　削除処理　"
            End Select
            strMsg = strYesNo & "を実行してもいよろしいですか？　"
            objResult = MessageBox.Show(strMsg, "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If objResult = DialogResult.No Then Exit Function
        End If

        ' The progress text is shown and the panel refreshed before the database work starts, so
        ' it is painted while that work runs.
        cntFP.mcntFPstrMsg = strYesNo & " 実行中・・・"
        cntFP.cntsubFP_Disp(5)
        cntFP.Refresh()
        ' The form-level genmMode is passed here, not enmMode. A negative result is reported as a
        ' set item with no matching loose item, and the status text is cleared before leaving.
        If 0 > fncMake仕入Data(genmMode) Then
            strMsg = "セット" & mXml画面定義.XmlSYOHN & _
                     "の該当バラ" & mXml画面定義.XmlSYOHN & _
                     "の登録がありません。 " & _
                     "処理を中止します。"
            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            cntFP.mcntFPstrMsg = ""
            cntFP.cntsubFP_Disp(5)
            Exit Function
        End If

        ' Everything the Insert, Update and Delete calls below read from gobjSITZ is filled in
        ' here first: terminal, staff, company, program id, row counts and totals.
        With gobjSITZ
            .mintTNMTNO = gintIni端末
            .mlngTANTO = fncCheck_CLng(txtTanto.Text)
            .mintKaisya = gintIni会社
            .mstrPGMID = gstrPGMID

            .mintM_udt_Max = mrsMeisai.RowCount
            ' The highest index of mudtMB rather than its length, e.g. an array of length 4 gives
            ' 3.
            .mintMB_udt_Max = .mudtMB.Length - 1
            .mintM_Raed_Max = gintReadMax
            .mudtT = gudtGoukei
        End With

        Select Case enmMode
            Case 処理Mode.新規
                fnc実行処理 = gobjSITZ.FncSITZ_Insert_Syori()
                If fnc実行処理 = True Then
                    '発注残データ更新
                    fnc実行処理 = fncUpdateHacyu()
                    If fnc実行処理 = True Then
                        strMsg = "伝票番号 : " & txtDenp.Text & " を新規登録しました。"
                    Else
                        ' If the purchase-order update fails, the slip just inserted is deleted
                        ' again, and the run still reports failure.
                        Call gobjSITZ.FncSITZ_Delete_Syori()
                    End If
                End If

            Case 処理Mode.変更
                fnc実行処理 = gobjSITZ.FncSITZ_Update_Syori()
                If fnc実行処理 = True Then
                    '発注残データ更新
                    gobjHACY.mintM_udt_Max = gobjHACY.mintM_Raed_Max
                    gobjHACY.mstrPGMID = gstrPGMID
                    fnc実行処理 = gobjHACY.FncHACYU_Update_Syori()
                    If fnc実行処理 = True Then
                        strMsg = "伝票番号 : " & txtDenp.Text & " を新規登録しました。"
                    End If
                End If
                ' The change message is set whatever the outcome of the order update; it is shown
                ' only if fnc実行処理 ends True.
                strMsg = "伝票番号 : " & txtDenp.Text & " を変更登録しました。"

            Case 処理Mode.削除
                ' Delete mode removes only the slip through gobjSITZ; no purchase-order update is
                ' made in this branch.
                fnc実行処理 = gobjSITZ.FncSITZ_Delete_Syori()
                strMsg = "伝票番号 : " & txtDenp.Text & " を削除しました。"
        End Select

        ' On success the message goes only to the status panel; on failure a dialog is shown and
        ' the panel text is cleared.
        If fnc実行処理 = True Then
            cntFP.mcntFPstrMsg = strMsg
            cntFP.cntsubFP_Disp(5)
        Else
            strMsg = "伝票番号 : " & txtDenp.Text & " の登録(削除)に失敗しました。"
            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            cntFP.mcntFPstrMsg = ""
            cntFP.cntsubFP_Disp(5)
        End If
    End Function
    ''' <summary>
    ''' Each GotFocus handler here writes an input prompt to the function panel through
    ''' cntsubFP_Disp(5), the same call used for progress and result text.
    ''' </summary>
    Private Sub txtUnsou_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUnsou.GotFocus
        cntFP.mcntFPstrMsg = "運送費を入力してください"
        cntFP.cntsubFP_Disp(5)
    End Sub
    Private Sub txtNEBIK_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNEBIK.GotFocus
        cntFP.mcntFPstrMsg = "値引額を入力してください"
        cntFP.cntsubFP_Disp(5)
    End Sub
    Private Sub txtTAX_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTAX.GotFocus
        cntFP.mcntFPstrMsg = "消費税額を入力してください"
        cntFP.cntsubFP_Disp(5)
    End Sub
    Private Sub txtGoukei_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGoukei.GotFocus
        ' A read-only total field gets a "cannot be entered" message instead of an input prompt.
        If txtGoukei.ReadOnly Then
            cntFP.mcntFPstrMsg = "伝票合計額の入力は出来ません"
        Else
            cntFP.mcntFPstrMsg = "伝票合計額を入力してください"
        End If
        cntFP.cntsubFP_Disp(5)
    End Sub
    ''' <summary>
    ''' Tax, freight and discount share this handler, so totals are recalculated whenever any of the
    ''' three passes validation.
    ''' </summary>
    Private Sub subTotal_Validated(sender As Object, e As EventArgs) Handles txtTAX.Validated, txtUnsou.Validated, txtNEBIK.Validated
        subTotal_ALL()
    End Sub
    ''' <summary>
    ''' Joins a 項目 record into one comma-separated line in the field order that sub各項目定義変換処理 splits:
    ''' name, level, init, index, tab stop, focus, new-set, memo1, memo2. Level, init, index and tab
    ''' stop become four digits and focus five, so level 1 gives "0001" and focus 12 gives "00012".
    ''' strNewSet is right-aligned to width 8, so "1" gives seven spaces then "1".
    ''' </summary>
    Private Function fncMake1Line(ByVal udt項目Data As 項目) As String
        fncMake1Line = Nothing

        Dim strLine As String = udt項目Data.strName
        strLine &= "," & Format(udt項目Data.intLevel, "0000")
        strLine &= "," & Format(udt項目Data.intInit, "0000")
        strLine &= "," & Format(udt項目Data.intIndex, "0000")
        strLine &= "," & Format(udt項目Data.intTabStop, "0000")
        strLine &= "," & Format(udt項目Data.intFocus, "00000")
        strLine &= "," & udt項目Data.strNewSet.PadLeft(8)
        strLine &= "," & udt項目Data.strMemo1
        strLine &= "," & udt項目Data.strMemo2

        fncMake1Line = strLine
    End Function
    ''' <summary>
    ''' Updates the purchase-order line behind each grid row that is not marked deleted, one
    ''' single-line write per row. It returns False at the first failed write, and rows after it are
    ''' not processed.
    ''' </summary>
    Private Function fncUpdateHacyu() As Boolean
        Dim intI As Integer
        Dim intJ As Integer

        ' ReDim to 1 gives indices 0 and 1. Only element 1 is filled, matching mintM_udt_Max = 1
        ' below.
        ReDim gobjHACY.mudtM(1)

        For intI = 0 To mrsMeisai.RowCount - 1
            If CInt(mrsMeisai(intI, "chkDelete").Value) = 1 Then Continue For

            ' Grid rows count from 0 while gudtHACY_Key, gudtHACY_M and gudtMeisai are read from
            ' 1, so grid row 0 maps to index 1.
            intJ = intI + 1
            gobjHACY.mudtKey = gudtHACY_Key(intJ)
            gobjHACY.mudtM(1) = gudtHACY_M(intJ)
            With gobjHACY.mudtM(1)
                .lngTANTO = txtTanto.Text
                .intSIDATE = fncCheck_CInt(txtSDate.Text)
                ' Received quantity accumulates: ordered 10, previously received 4 and 6 on this
                ' slip give decSIKOSU 10, which equals decKOSU, so the end date below is set.
                .decSIKOSU += gudtMeisai(intJ).decKOSU
                .intSIDENP = txtDenp.Text
                .intchkDelete = 0
                ' The order line gets the processing date as its end date once the received
                ' quantity reaches or exceeds the ordered quantity; otherwise the loaded end date
                ' is kept.
                If .decKOSU <= .decSIKOSU Then
                    .intSIENDDATE = .intSIDATE
                End If
            End With

            gobjHACY.mintKaisya = gintIni会社
            gobjHACY.mintM_udt_Max = 1
            gobjHACY.mstrPGMID = gstrPGMID
            gobjHACY.mlngTANTO = txtTanto.Text
            If gobjHACY.FncHACYU_Update_Syori() = False Then Return False
        Next

        Return True
    End Function
    ''' <summary>
    ''' Fills header captions 0 to 8 and locks the window controls. Each key control is registered
    ''' under its KeyCtrl id twice, in its Tag and in mctrlKey, so code can go from control to id
    ''' and from id to control.
    ''' </summary>
    Private Sub subInit_HeadPanel()
        With CntHP
            .mcntHP_Init()
            .mcntHP_NAME(0) = mXml画面定義.XmlTitle
            .mcntHP_NAME(1) = gstrPGMID
            .mcntHP_NAME(2) = gstrVER
            .mcntHP_NAME(3) = mXml画面定義.XmlTENPO & "番号:"
            .mcntHP_NAME(4) = gintIni店舗.ToString()

            .mcntHP_NAME(5) = "端末番号:"
            .mcntHP_NAME(6) = gintIni端末.ToString()
            .mcntHP_NAME(7) = mXml画面定義.XmlTANTO & ":"
            .mcntHP_NAME(8) = glngIni担当者.ToString()

        End With

        With Me
            .MaximizeBox = False
            .MinimizeBox = False
            .ControlBox = False
            .StartPosition = FormStartPosition.CenterScreen
            ' KeyPreview lets the form receive key presses, such as function keys, before the
            ' focused control does.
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
            .txtH_Denp.Tag = KeyCtrl.発注伝番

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
            mctrlKey(KeyCtrl.発注伝番) = .txtH_Denp
        End With
    End Sub
    ''' <summary>
    ''' Sets captions, colours and enabled flags for the function keys, then copies flags 1 to
    ''' C_MAX_Fkey into blnFkeyUse. The caller's array therefore needs an upper bound of at least
    ''' C_MAX_Fkey.
    ''' </summary>
    Private Sub subInit_FuncPanel(ByRef blnFkeyUse() As Boolean)
        Dim strFkey As String = "終了"
        ' F1 reads "戻る" when running as H0302NS and "終了" otherwise.
        If gstrPGMID = "H0302NS" Then strFkey = "戻る"

        With cntFP
            .mcntFP_Init()
            ' Flag 0 is set True here but is not copied by the loop below, which starts at 1.
            .mcntFPintF_FUNC(0) = True
            .mcntFPintF_FUNC(1) = True
            .mcntFPstrL_NAME(1) = "F1"
            .mcntFPstrB_NAME(1) = strFkey
            .mcntFPcolBColor(1) = Color.LightCoral
            .mcntFPcolFColor(1) = Color.Black

            .mcntFPintF_FUNC(3) = False
            .mcntFPstrL_NAME(3) = "F3"
            .mcntFPstrB_NAME(3) = "中止"
            .mcntFPcolBColor(3) = Color.LightPink
            .mcntFPcolFColor(3) = Color.Red

            .mcntFPintF_FUNC(5) = False
            .mcntFPstrL_NAME(5) = "F5"
            .mcntFPstrB_NAME(5) = "通常"
            .mcntFPcolBColor(5) = gcolBフリー
            .mcntFPcolFColor(5) = gcolFフリー

            .mcntFPintF_FUNC(6) = False
            .mcntFPstrL_NAME(6) = "F6"
            .mcntFPstrB_NAME(6) = "新規"
            .mcntFPcolBColor(6) = gcolB新規
            .mcntFPcolFColor(6) = gcolF新規

            .mcntFPintF_FUNC(7) = False
            .mcntFPstrL_NAME(7) = "F7"
            .mcntFPstrB_NAME(7) = "変更"
            .mcntFPcolBColor(7) = gcolB変更
            .mcntFPcolFColor(7) = gcolF変更

            .mcntFPintF_FUNC(8) = False
            .mcntFPstrL_NAME(8) = "F8"
            .mcntFPstrB_NAME(8) = "削除"
            .mcntFPcolBColor(8) = gcolB削除
            .mcntFPcolFColor(8) = gcolF削除

            .mcntFPintF_FUNC(9) = False
            .mcntFPstrL_NAME(9) = "F9"
            .mcntFPstrB_NAME(9) = "未入荷"
            .mcntFPcolBColor(9) = gcolB印字
            .mcntFPcolFColor(9) = gcolF印字

            .mcntFPintF_FUNC(11) = False
            .mcntFPstrL_NAME(11) = "F11"
            .mcntFPstrB_NAME(11) = "検索"
            .mcntFPcolBColor(11) = Color.LightGray
            .mcntFPcolFColor(11) = Color.Black

            .mcntFPintF_FUNC(12) = False
            .mcntFPstrL_NAME(12) = "F12"
            .mcntFPstrB_NAME(12) = "実行"
            .mcntFPcolBColor(12) = Color.WhiteSmoke
            .mcntFPcolFColor(12) = Color.DarkGreen

            .mcntFPintF_FUNC(13) = True
            .mcntFPstrL_NAME(13) = "F1 "
            .mcntFPstrB_NAME(13) = mXml画面定義.XmlTANTO & ""
            .mcntFPcolBColor(13) = Color.LightGray
            .mcntFPcolFColor(13) = Color.Black

            .mcntFPintF_FUNC(15) = True
            .mcntFPstrL_NAME(15) = "F3 "
            .mcntFPstrB_NAME(15) = "印刷ｸﾘｱ"
            .mcntFPcolBColor(15) = Color.LightPink
            .mcntFPcolFColor(15) = Color.Red

            .mcntFPintF_FUNC(17) = True
            .mcntFPstrL_NAME(17) = "F5 "
            .mcntFPstrB_NAME(17) = "設定"
            .mcntFPcolBColor(17) = Color.LightGray
            .mcntFPcolFColor(17) = Color.Black

            For intI As Integer = 1 To C_MAX_Fkey
                blnFkeyUse(intI) = .mcntFPintF_FUNC(intI)
            Next
        End With
    End Sub
    ''' <summary>
    ''' Sets the detail grid's alternating-row colour, edit mode and Enter-to-next-cell shortcut,
    ''' and blocks user-added rows. It then applies a fresh Template_F0301 with optional two-decimal
    ''' quantities and a selectable DKIN column.
    ''' </summary>
    Private Sub subSet_MrsPropaty()

        With mrsMeisai
            .AlternatingRowsDefaultCellStyle.GradientColors = {Color.FromArgb(192, 255, 255), Color.FromArgb(192, 255, 255)}
            .AlternatingRowsDefaultCellStyle.GradientDirection = GrapeCity.Win.MultiRow.GradientDirection.Center
            .AlternatingRowsDefaultCellStyle.GradientStyle = GrapeCity.Win.MultiRow.GradientStyle.Vertical
            .EditMode = GrapeCity.Win.MultiRow.EditMode.EditOnKeystrokeOrShortcutKey
            .AllowUserToAddRows = False
            .ShortcutKeyManager.Register(GrapeCity.Win.MultiRow.SelectionActions.MoveToNextCell, Keys.Enter)
        End With

        Dim template As New Template_F0301

        If gbln数量小数桁 Then
            template.KOSU.DecimalPlaces = 2
            template.TEISEI.DecimalPlaces = 2
        End If

        If gblnEnableDKIN = True Then
            template.DKIN.Selectable = True
        End If
        mrsMeisai.Template = template

        With mrsMeisai
            ' Header captions are set after the template is assigned so they land on the header
            ' cells of the template now in use.
            .ColumnHeaders(0).Cells(0).Value = mXml画面定義.XmlSYOHN & "コード*"
            .ColumnHeaders(0).Cells(1).Value = mXml画面定義.XmlSYOHN & "名称"
            .ColumnHeaders(0).Cells(2).Value = mXml画面定義.XmlBUMON & "*"
            .ColumnHeaders(0).Cells(3).Value = mXml画面定義.XmlBUMON & "名称"
        End With
    End Sub
    Private Sub subXml_画面定義_Read()
        Dim strMyXmlPass As String
        ' The definition file is read from the application path with the system default encoding.
        strMyXmlPass = gstrAPL_PATH & C_FILE_MyXML

        Dim xmlSerial As New System.Xml.Serialization.XmlSerializer(GetType(XmlData))
        Dim stReader As System.IO.StreamReader = Nothing
        ' Any exception while opening, deserializing, converting or applying the definitions ends
        ' the whole program after the message.
        Try
            stReader = New System.IO.StreamReader(strMyXmlPass, System.Text.Encoding.Default)
            'XMLファイルから読み込み、逆シリアル化
            mXml画面定義 = CType(xmlSerial.Deserialize(stReader), XmlData)
            stReader.Close()
            ' subXml_to_項目Data must run before sub画面項目セット処理 because the latter reads the
            ' gudt項目Data0301 entries it fills.
            subXml_to_項目Data()
            '各項目のSET

            sub画面項目セット処理()
        Catch ex As Exception
            '開けなかったときの処理
            If stReader IsNot Nothing Then stReader.Close()
            Dim msg As String
            msg = "運用設定情報の取得エラー" & vbCrLf & "プログラムを終了します"
            MessageBox.Show(msg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End
        End Try
    End Sub
    ''' <summary>
    ''' Entries 0 and 1 take only a name: the title and the printer. Each KeyCtrl entry is filled
    ''' from its own comma-separated definition string.
    ''' </summary>
    Private Sub subXml_to_項目Data()
        'Xml定義の内容を画面項目にセットする処理
        gudt項目Data0301(0).strName = mXml画面定義.XmlTitle '画面タイトル項目のXmlセット
        gudt項目Data0301(1).strName = mXml画面定義.XmlMyPrinter '印刷プリンター名項目のXmlセット
        '  '各項目ごと設定（区分,レベル,イニシャル,Tindex,TabStop,クリアキー,新規にしておく,次項目指定,前項目指定

        Dim strData() As String
        strData = Split(mXml画面定義.Xml区分, ",")
        sub各項目定義変換処理(strData, KeyCtrl.区分)
        '定義データを変換して画面項目用配列にセット

        strData = Split(mXml画面定義.Xml委託仕入, ",")
        sub各項目定義変換処理(strData, KeyCtrl.委託仕入)

        strData = Split(mXml画面定義.Xml特売仕入, ",")
        sub各項目定義変換処理(strData, KeyCtrl.特売仕入)

        strData = Split(mXml画面定義.Xml伝票印刷, ",")
        sub各項目定義変換処理(strData, KeyCtrl.伝票印刷)

        strData = Split(mXml画面定義.Xml店舗, ",")
        sub各項目定義変換処理(strData, KeyCtrl.店舗)

        strData = Split(mXml画面定義.Xml仕入先, ",")
        sub各項目定義変換処理(strData, KeyCtrl.仕入先)

        strData = Split(mXml画面定義.Xml担当者, ",")
        sub各項目定義変換処理(strData, KeyCtrl.担当者)

        strData = Split(mXml画面定義.Xml備考, ",")
        sub各項目定義変換処理(strData, KeyCtrl.備考)

        strData = Split(mXml画面定義.Xml帳合先, ",")
        sub各項目定義変換処理(strData, KeyCtrl.帳合先)

        strData = Split(mXml画面定義.Xml処理日付, ",")
        sub各項目定義変換処理(strData, KeyCtrl.処理日付)

        strData = Split(mXml画面定義.Xml伝票日付, ",")
        sub各項目定義変換処理(strData, KeyCtrl.伝票日付)

        strData = Split(mXml画面定義.Xml伝票番号, ",")
        sub各項目定義変換処理(strData, KeyCtrl.伝票番号)

        strData = Split(mXml画面定義.Xml発注伝番, ",")
        sub各項目定義変換処理(strData, KeyCtrl.発注伝番)


    End Sub
    ''' <summary>
    ''' Needs at least nine fields: fewer raise an index error and a non-numeric field 1 to 5 fails
    ''' in CInt. Both end the program through the Catch in subXml_画面定義_Read. For example "x, 2, 0,
    ''' 7, 1, 0, 1 , m , n" gives level 2, index 7, strNewSet "1", strMemo1 "m" and strMemo2 " n".
    ''' The name is kept untrimmed, and only memo2 keeps its leading spaces.
    ''' </summary>
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        'Xml定義内容の帳票項目毎の項目をセット
        With gudt項目Data0301(intI)
            .strName = strData(0)
            .intLevel = CInt(strData(1))
            .intInit = CInt(strData(2))
            .intIndex = CInt(strData(3))
            .intTabStop = CInt(strData(4))
            .intFocus = CInt(strData(5))
            .strNewSet = strData(6).Trim
            .strMemo1 = strData(7).Trim
            .strMemo2 = strData(8).TrimEnd
        End With
    End Sub
    Private Sub sub画面項目セット処理()
        'Xml定義値を画面上に反映する処理
        'lbl名,Txt名,Tag(項目定義ID),Index(項目定義ID),イニシャルTextに設定するか否か

        With Me
            ' Check boxes pass Nothing for the label, and only code, name-bearing fields pass a
            ' third label for the looked-up name.
            subSet画面項目属性(KeyCtrl.区分, .lbl区分, .cboKUBUN)
            subSet画面項目属性(KeyCtrl.委託仕入, Nothing, .chkItaku)
            subSet画面項目属性(KeyCtrl.特売仕入, Nothing, .chkTOKUBAI)
            subSet画面項目属性(KeyCtrl.伝票印刷, Nothing, .chkPrint)

            subSet画面項目属性(KeyCtrl.店舗, .lblTenpoCD, .txtTenpo, .lblTenpoNM)
            subSet画面項目属性(KeyCtrl.仕入先, .lblSiireCD, .txtSiire, .lblSiireNM)
            subSet画面項目属性(KeyCtrl.担当者, .lblTantoCD, .txtTanto, .lblTantoNM)
            subSet画面項目属性(KeyCtrl.備考, .lblBiko, .txtBiko)
            subSet画面項目属性(KeyCtrl.帳合先, .lblTyouaiCD, .txtTyouai, lblTyouaiNM)
            subSet画面項目属性(KeyCtrl.処理日付, .lblSDate, .txtSDate)
            subSet画面項目属性(KeyCtrl.伝票日付, .lblDDate, .txtDDate)
            subSet画面項目属性(KeyCtrl.伝票番号, .lblDenp, .txtDenp)
            subSet画面項目属性(KeyCtrl.発注伝番, .lblH_Denp, .txtH_Denp)
            ' The level converts from Integer to Boolean: 0 hides the combo and any other value,
            ' even a negative one, shows it.
            .cboTyouai.Visible = gudt項目Data0301(KeyCtrl.帳合先).intLevel
        End With
    End Sub
    ''' <summary>
    ''' Hides the label, control and comment label first and shows them again only when the level is
    ''' above 0. At level 0 or below they stay hidden and TabIndex and TabStop are left unchanged. A
    ''' nonzero tab-stop value turns TabStop on.
    ''' </summary>
    Private Sub subSet画面項目属性(ByVal intI As Integer, ByVal lbl項目名 As Label, ByVal NnsTxt As Control, Optional ByVal lblコメント As Label = Nothing)
        '明細以降の各項目の属性（表示/非表示,Tabindex,Tebstop)の設定

        '初期はすべて非表示とする
        If lbl項目名 IsNot Nothing Then lbl項目名.Visible = False
        NnsTxt.Visible = False
        If lblコメント IsNot Nothing Then lblコメント.Visible = False
        With gudt項目Data0301(intI)
            If .intLevel > 0 Then
                If lbl項目名 IsNot Nothing Then lbl項目名.Visible = True
                NnsTxt.Visible = True
                If lbl項目名 IsNot Nothing Then lbl項目名.Text = Trim(.strName)
                NnsTxt.TabIndex = .intIndex
                NnsTxt.TabStop = (.intTabStop <> 0)
                If lblコメント IsNot Nothing Then lblコメント.Visible = True
                ' The total label is shown along with the supplier.
                If intI = KeyCtrl.仕入先 Then lblSOUGAKU.Visible = True          '実行時には総額を表示

            End If
        End With
    End Sub
    Private Sub cboKUBUN_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboKUBUN.SelectedIndexChanged

    End Sub
    ''' <summary>
    ''' The combo and check boxes move focus forward on Enter. SelectNextControl is called with
    ''' forward, tab stops only, nested controls included and wrap-around.
    ''' </summary>
    Private Sub subNextCtrl_KeyDown(sender As Object, e As KeyEventArgs) Handles cboKUBUN.KeyDown, chkItaku.KeyDown, chkTOKUBAI.KeyDown, chkPrint.KeyDown
        If e.KeyCode = Keys.Enter Then SelectNextControl(ActiveControl, True, True, True, True)
    End Sub
    Private Sub txtH_Denp_KeyDown(sender As Object, e As KeyEventArgs) Handles txtH_Denp.KeyDown
        Dim intS_DATE As Integer = 0

        If e.KeyCode <> Keys.Enter Then Exit Sub
        ' An empty or "0" order number means no order is being loaded, and focus goes straight to
        ' the supplier field.
        If txtH_Denp.Text = "" OrElse txtH_Denp.Text = "0" Then
            txtSiire.Focus()
            Exit Sub
        End If

        ' The order is fetched with a date argument of 0 and, if found, displayed in the current
        ' form mode.
        If fncGet_1発注伝票(intS_DATE) = True Then
            sub表示_1伝票(genmMode)
        End If

    End Sub
    Private Sub txtDenp_KeyDown(sender As Object, e As KeyEventArgs) Handles txtDenp.KeyDown
        Dim strChkMsg As String = ""
        Dim intDATE As Integer
        If e.KeyCode <> Keys.Enter Then Exit Sub

        ' When the grid already has rows, Enter only requires a slip number and moves into the
        ' grid; the search below runs only on an empty grid.
        If 0 < mrsMeisai.RowCount Then
            If txtDenp.Text = "" Then
                strChkMsg = "伝票番号の入力がありません"
                MessageBox.Show(strChkMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                Exit Sub
            End If
            mrsMeisai.Focus()
            Exit Sub

        End If

        If fnc検索_FrmDENP_GET() = True Then
            intDATE = fncCheck_CInt(txtSDate.Text)
            ' After a slip is picked in the search, the matching order is loaded using the
            ' processing date typed in txtSDate.
            If fncGet_1発注伝票(intDATE) = True Then
                sub表示_1伝票(genmMode)
            End If
        End If
    End Sub
    Private Sub txtTenpo_Validated(sender As Object, e As EventArgs) Handles txtTenpo.Validated
        '店舗が決まったら店舗マスターから店舗名を表示する
        lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, fncCheck_CInt(txtTenpo.Text))
        lblTenpoNM.Refresh()

    End Sub
    Private Sub txtSiire_Validated(sender As Object, e As EventArgs) Handles txtSiire.Validated
        Dim intSiire As Integer

        intSiire = fncCheck_CInt(txtSiire.Text)
        ' When the supplier lookup fails, the name shows "未登録" and the total label is cleared.
        If fncGetSiireInfo(intSiire) = False Then
            lblSiireNM.Text = "未登録"
            lblSOUGAKU.Text = ""
        End If
    End Sub
    Private Sub txtTanto_Validated(sender As Object, e As EventArgs) Handles txtTanto.Validated
        '担当者が決まったら担当者マスターから担当者名を表示する
        lblTantoNM.Text = fncGetNM_MyTable(gdtbTANTO, fncCheck_CInt(txtTanto.Text))
        lblTantoNM.Refresh()
    End Sub
End Class
