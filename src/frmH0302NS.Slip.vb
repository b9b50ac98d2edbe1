' Builds, validates and loads purchase slips through the shared gobjSITZ object, with the grid
' mrsMeisai mirrored by the 1-based global array gudtMeisai. To save, fncMake仕入Data copies header
' controls into gobjSITZ.mudtKey and gudtGoukei, walks the grid rows, collects cost-change rows in
' mlstDKIN and split rows through fncAdd仕入バラ, then hands both arrays to gobjSITZ. To load,
' fncGetDenpCount fills the key and counts matches; fncGet_1仕入伝票 continues only on exactly one
' match, and sub表示_1仕入伝票 copies the read rows into gudtMeisai and fills the controls. Row checks
' reuse the single-slot lookup arrays of gobjSYOHN and gobjBumon. The category combo maps to a
' stored code as SelectedIndex + 1, plus 6 when above 4, and fnc検索_FrmDENP_GET reverses that
' mapping.
Option Strict Off
Option Explicit On

Imports clsSITZ.ClsSITZ
Imports clsDKIN_UPDATE.MclsDkin_UpDate
Imports GrapeCity.Win.MultiRow.SelectionActions

Partial Public Class frmH0302NS
    Inherits System.Windows.Forms.Form

#Region "変数"

#End Region

#Region "フォームイベント"

#End Region

#Region "関数"
#Region "データ作成関数"

    '========================================================================================
    '   処理名：データ作成処理
    '   機能　：
    '   備考  :
    '========================================================================================
    Private Function fncMake仕入Data(ByVal enmMode As 処理Mode) As Integer

        Dim intMI As Integer
        Dim intMRow As Integer
        Dim intT As Integer
        Dim intTenpo As Integer
        Dim intErr As Integer
        ' Collects the rows that fncAdd仕入バラ adds for qualifying lines; after the loop they are
        ' copied into gobjSITZ.mudtMB starting at slot 1.
        Dim udtMeisai_B As List(Of Data_M)

        ' Returns 0 unless fncAdd仕入バラ was called, in which case the result of its last call is
        ' returned, a negative one having stopped the loop.
        fncMake仕入Data = 0

        'エラーフラグセット(現在処理正常)
        intErr = 0

        intMRow = 0
        'UPDATEのための、バラ行クリア（削除or作成データリセット用）

        udtMeisai_B = New List(Of Data_M)


        ' Combo position to category number: index 2 gives 3 and index 3 gives 4. The comparisons
        ' with 3 and 4 below run before the shift that is applied to larger values.
        intT = cboKUBUN.SelectedIndex + 1

        intTenpo = fncCheck_CInt(txtTenpo.Text)

        ' The category resets below run after subTotal_Mrs(True), so they apply on top of whatever
        ' totals it leaves in gudtGoukei.
        Call subTotal_Mrs(True)

        ' Category 3 clears the quantity, the sales-side totals and their tax bases; the per-row
        ' sales amounts are cleared the same way inside the loop.
        If intT = 3 Then
            gudtGoukei.decTKOSU = 0
            '標準売上サービス
            gudtGoukei.decTUKEI = 0
            gudtGoukei.decTUKEIS = 0
            gudtGoukei.decTUKEIN = 0
            gudtGoukei.decSZEI_TAISYO_U = 0
            gudtGoukei.decUZEI_TAISYO_U = 0
            gudtGoukei.decHZEI_TAISYO_U = 0
        End If

        ' Category 4 clears the quantity, the cost-side totals, their tax bases and the tax
        ' amount; the per-row cost amounts are cleared inside the loop.
        If intT = 4 Then
            gudtGoukei.decTKOSU = 0
            '標準仕入サービス
            gudtGoukei.decTDKEI = 0
            gudtGoukei.decTDKEIS = 0
            gudtGoukei.decTDKEIN = 0
            gudtGoukei.decSZEI_TAISYO_D = 0
            gudtGoukei.decUZEI_TAISYO_D = 0
            gudtGoukei.decHZEI_TAISYO_D = 0
            gudtGoukei.decTAXKIN = 0
        End If

        ' With Option Strict Off, the Object returned by IIf is converted to the field's type,
        ' which stores a checked box as 1 and an unchecked one as 0.
        gudtGoukei.intITAK = IIf(chkItaku.Checked, 1, 0)

        gudtGoukei.intDENPR = IIf(chkPrint.Checked, 1, 0)

        ' The test reads the global genmMode. For a new slip, the payment-related totals start
        ' from zero.
        If genmMode = 処理Mode.新規 Then

            gudtGoukei.decSKEI = 0
            gudtGoukei.lngTEGATA = 0
            gudtGoukei.intTEDATE = 0
            gudtGoukei.decTESURYO = 0
            gudtGoukei.lngZAN = 0
        End If

        gudtGoukei.strMEMO = RTrim(txtBiko.Text)


        'バラ行分類区分設定
        If intT > 4 Then intT = intT + 6

        ' intT has already been shifted by six when above 4 (combo index 4 gives 5, then 11), so
        ' intKUBN receives the stored category code rather than the combo position.
        With gobjSITZ

            .mudtKey.intS_DATE = fncCheck_CInt(txtSDate.Text)
            .mudtKey.intTENPO = fncCheck_CInt(txtTenpo.Text)
            .mudtKey.intKUBN = intT
            .mudtKey.intSIIRE = fncCheck_CInt(txtSiire.Text)
            .mudtKey.intDDATE = fncCheck_CInt(txtDDate.Text)
            .mudtKey.intDENP = fncCheck_CInt(txtDenp.Text)
            .mudtKey.intCYOUAI = fncCheck_CInt(txtTyouai.Text)

            ' Cleared on each build. Rows are added only when gint原価変更 is 1, the mode is not
            ' delete, the cost-change box is checked and the row is not marked deleted.
            mlstDKIN.Clear()

            ' gudtMeisai is 1-based, so grid row intMRow is array slot intMRow + 1. The grid's last
            ' row is not read.
            For intMRow = 0 To mrsMeisai.RowCount - 2
                intMI = intMRow + 1

                '原価変更(分割作成・後でINSERTのため)
                If gint原価変更 = 1 Then
                    If genmMode <> 処理Mode.削除 Then
                        If chk原価変更.Checked Then
                            If gudtMeisai(intMI).intchkDelete = 0 Then  '### 010 end
                                ' One entry per row: the store comes from the header, the JAN and
                                ' three cost values come from the row, and the date range comes
                                ' from the labels that sub表示_1仕入伝票 sets to the slip date and
                                ' today.
                                Dim dkn As Syohn

                                dkn.intTENPO = intTenpo
                                dkn.lngJAN = gudtMeisai(intMI).lngJAN
                                dkn.intDateS = fncCheck_CInt(lbl原価DateStart.Text)
                                dkn.intDateE = fncCheck_CInt(lbl原価DateEnd.Text)
                                dkn.decDKin = gudtMeisai(intMI).decDKIN
                                dkn.decDkinS = gudtMeisai(intMI).decDKINS
                                dkn.decDkinN = gudtMeisai(intMI).decDKINN

                                mlstDKIN.Add(dkn)

                            End If         '### 010 end
                        End If
                    End If
                End If

                'バラのMrsデータ取得 
                If gudtMeisai(intMI).intMKUBN = 1 AndAlso gudtMeisai(intMI).intchkDelete = 0 Then

                    ' fncAdd仕入バラ receives only rows with intMKUBN 1 that are not deleted, have a
                    ' nonzero quantity and have intERR 0. A negative result leaves the loop, so
                    ' later rows skip the zeroing and copying below, but the arrays are still
                    ' handed over and the negative value is returned.
                    If gudtMeisai(intMI).decKOSU <> 0 Then
                        If gudtMeisai(intMI).intERR = 0 Then

                            intErr = fncAdd仕入バラ(gudtMeisai(intMI), udtMeisai_B, intTenpo, intT)
                            If intErr < 0 Then Exit For

                        End If

                    End If


                End If

                ' This runs after the fncAdd仕入バラ call, so that call still sees the row's original
                ' quantity and amounts.
                If intT = 3 Then
                    gudtMeisai(intMI).decKOSU = 0
                    gudtMeisai(intMI).decUKEI = 0
                    gudtMeisai(intMI).decUKEIS = 0
                    gudtMeisai(intMI).decUKEIN = 0
                End If
                If intT = 4 Then
                    gudtMeisai(intMI).decKOSU = 0
                    gudtMeisai(intMI).decDKEI = 0
                    gudtMeisai(intMI).decDKEIS = 0
                    gudtMeisai(intMI).decDKEIN = 0
                End If

                ' The K amounts copy the D amounts after any zeroing, so under category 4 they end
                ' up 0.
                gudtMeisai(intMI).decKKEI = gudtMeisai(intMI).decDKEI
                gudtMeisai(intMI).decKKEIS = gudtMeisai(intMI).decDKEIS
                gudtMeisai(intMI).decKKEIN = gudtMeisai(intMI).decDKEIN
                gudtMeisai(intMI).decPKEIN = 0

            Next intMRow

            ' Assigning an array in VB shares the array, so after the next line .mudtM and
            ' gudtMeisai refer to the same rows.
            ReDim .mudtM(gudtMeisai.Length)
            ReDim .mudtMB(udtMeisai_B.Count)

            .mudtM = gudtMeisai

            ' ReDim of Count gives Count + 1 slots. With three split rows, slots 1 to 3 are filled
            ' and slot 0 keeps default values, which matches the 1-based layout of the detail
            ' rows.
            udtMeisai_B.CopyTo(.mudtMB, 1)

        End With

        fncMake仕入Data = intErr

    End Function

    '========================================================================================
    '   処理名：エラーチェック処理
    '   機能　：画面入力されている数量０のみチェック
    '   備考  :
    '========================================================================================
    Private Sub subCheckUpdateMeisaiErr()
        ' Re-checks rows whose intERR is 99999999 and that are not marked deleted. A row passes
        ' when its JAN is 0 or less, or is found with mintDELDATE 0, and its department is found.
        ' A passing row has intERR cleared and its grid row painted GreenYellow.
        Dim blnFlag As Boolean
        Dim intMRow As Integer
        Dim intMI As Integer
        Dim intTenpo As Integer

        intTenpo = fncCheck_CInt(txtTenpo.Text)


        ' Each lookup object keeps a single slot that is refilled as the key for every row, so the
        ' ReDim only has to provide slot 0.
        ReDim gobjSYOHN.mudtSYOHN(0)
        ReDim gobjBumon.mudtBUMON(0)

        ' Array slots 1 to RowCount - 1 correspond to grid rows 0 to RowCount - 2, the same range
        ' that fncMake仕入Data reads.
        For intMI = 1 To mrsMeisai.RowCount - 1
            With gudtMeisai(intMI)

                If .intERR = 99999999 And .intchkDelete = 0 Then


                    'Jan更新チェック
                    If 0 < .lngJAN Then
                        gobjSYOHN.mudtSYOHN(0).mintKAISYA = gintIni会社
                        gobjSYOHN.mudtSYOHN(0).mintTENPO = intTenpo
                        gobjSYOHN.mudtSYOHN(0).mlngCD = .lngJAN
                        blnFlag = gobjSYOHN.fnc商品_get()
                        If blnFlag Then
                            If gobjSYOHN.mudtSYOHN(0).mintDELDATE <> 0 Then blnFlag = False
                        End If
                    Else
                        blnFlag = True
                    End If


                    'Bumon更新チェック
                    If blnFlag Then
                        gobjBumon.mudtBUMON(0).mintKAISYA = gintIni会社
                        gobjBumon.mudtBUMON(0).mintCD = .intBUMON
                        blnFlag = gobjBumon.fnc部門_get
                        If blnFlag Then
                            .intERR = 0
                            ' The grid row is the array slot minus one.
                            intMRow = intMI - 1
                            Call ChageRowColor(intMRow, Color.GreenYellow)
                        End If

                    End If

                End If   '### 010 end
            End With
        Next intMI

        ' Totals are recomputed so that rows whose intERR was just cleared are reflected.
        Call subTotal_Mrs(True)


    End Sub

    '========================================================================================
    '   処理名：
    '   機能　：IN 
    '   備考  :
    '========================================================================================
    Private Function ShowSyohn_Quick(ByVal intMRow As Integer, ByVal intMaker As Integer, ByVal lngJan As Long) As Boolean
        ' Opens the quick product dialog at a fixed screen position and passes it the header
        ' values, the prices of the chosen row and the shared lookup tables. It returns the
        ' dialog's gblnOutFlag once the modal window closes.
        Dim loc As Point               'ロケーション
        Dim frmNewForm As New FrmSyohn_Quick.frmQuickSyohn
        loc.X = 465
        loc.Y = 233

        With frmNewForm
            .Location = loc
            .gintInTenpo = fncCheck_CInt(txtTenpo.Text)
            .glngInTanto = fncCheck_CLng(txtTanto.Text)
            .gudtInSiire.mintCD = fncCheck_CInt(txtSiire.Text)
            .gudtInSiire.mstrNM = lblSiireNM.Text
            ' Set to 1 when the label shows any non-blank text, otherwise 0.
            .gudtInSiire.mintSOUGAKU = IIf(lblSOUGAKU.Text.Trim <> "", 1, 0)
            .glngInCD = lngJan
            .gintInMaker = intMaker
            .gstrInPGMID = gstrPGMID
            .gintIn端数処理 = gint端数処理
            .gblnInAllTenpo = gblnInAllTenpo
            .gintInKinkyu = 2

            ' intMRow is a grid row, so its prices are read from array slot intMRow + 1.
            .gdecInDKIN = gudtMeisai(intMRow + 1).decDKIN
            .gdecInDKINS = gudtMeisai(intMRow + 1).decDKINS
            .gdecInUKIN = gudtMeisai(intMRow + 1).decUKIN
            .gdecInUKINS = gudtMeisai(intMRow + 1).decUKINS
            .gintInSyohnTenpoLock = gintSyohnTenpoLock

            .CommDB = gobjCommDB
            .gdtbBUMON = gdtbBUMON
            .gdtbSIIRE = gdtbSIIRE
            .gdtbTENPO = gdtbTENPO
            .gFrmMs_Get = gFrmMs_Get

        End With

        'ダイアログとして表示
        frmNewForm.ShowDialog()

        Me.Refresh()

        'IN 
        ShowSyohn_Quick = frmNewForm.gblnOutFlag
        ' The flag is read before Dispose, because the form's fields are not used after it is
        ' released.
        frmNewForm.Dispose()

    End Function

    '========================================================================================
    '   処理名：
    '   機能　：
    '   備考  :
    '========================================================================================
    Private Function Check_JanBumon() As Integer
        ' Applies the same product and department lookups as subCheckUpdateMeisaiErr to every row
        ' not marked deleted, whatever its intERR. Returns the 1-based slot of the first row that
        ' fails, or 0 when all rows pass; for example, a failure on grid row 2 returns 3.
        Dim blnFlag As Boolean
        Dim intMI As Integer
        Dim intTenpo As Integer

        ' Stays 0 if the loop finishes without a failing row.
        Check_JanBumon = 0

        intTenpo = fncCheck_CInt(txtTenpo.Text)

        ReDim gobjSYOHN.mudtSYOHN(0)
        ReDim gobjBumon.mudtBUMON(0)

        For intMI = 1 To mrsMeisai.RowCount - 1
            With gudtMeisai(intMI)

                If .intchkDelete = 0 Then   '### 010 end
                    'Jan更新チェック
                    If 0 < .lngJAN Then
                        gobjSYOHN.mudtSYOHN(0).mintKAISYA = gintIni会社
                        gobjSYOHN.mudtSYOHN(0).mintTENPO = intTenpo
                        gobjSYOHN.mudtSYOHN(0).mlngCD = .lngJAN
                        blnFlag = gobjSYOHN.fnc商品_get()
                        If blnFlag Then
                            If gobjSYOHN.mudtSYOHN(0).mintDELDATE <> 0 Then blnFlag = False
                        End If
                    Else
                        blnFlag = True
                    End If


                    'Bumon更新チェック
                    If blnFlag Then
                        gobjBumon.mudtBUMON(0).mintKAISYA = gintIni会社
                        gobjBumon.mudtBUMON(0).mintCD = .intBUMON
                        blnFlag = gobjBumon.fnc部門_get
                    End If

                    '更新不可のerrがあったとき
                    If blnFlag = False Then

                        Return intMI

                    End If
                End If   '### 010 end
            End With
        Next intMI

    End Function

    '========================================================================================
    '   処理名：
    '   機能　：IN 
    '   備考  :
    '========================================================================================
    Private Function fnc商品コード編集(ByRef strJanValue As String, ByVal blnChk_Cancel As Boolean) As Boolean

        ' Normalises a typed product code in place. Thirteen or more characters are accepted
        ' unchanged. Eleven characters get the "22" prefix and are returned without the JAN step.
        ' Twelve characters must begin with "22"; otherwise the function returns False, and the
        ' message is suppressed when blnChk_Cancel is True.
        fnc商品コード編集 = False

        '戻り有り

        'XXX-XXX-XXXXX  バーコード1234567890123 BCD 0123456789012 10桁
        If 13 <= strJanValue.Length Then
            fnc商品コード編集 = True
            Exit Function

        End If

        If strJanValue.Length = 12 Then

            If Not (strJanValue.Substring(0, 2) = "22") Then
                If blnChk_Cancel = False Then
                    MessageBox.Show("商品コードの頭2桁が「22」でありません。", "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
                Exit Function
            End If

        ElseIf strJanValue.Length = 11 Then

            strJanValue = "22" + strJanValue
            fnc商品コード編集 = True
            Exit Function

        End If

        ' Shorter input is right-padded to ten digits and prefixed, giving twelve: "12345" becomes
        ' "221234500000". That value, or twelve digits starting "22" as typed, is then passed to
        ' fncＪＡＮ_Chk_Add and replaced by its mlngOutJAN.
        If strJanValue.Length < 12 Then
            strJanValue = strJanValue.PadRight(10, "0")
            strJanValue = "22" + strJanValue
        End If

        ' CType throws if the text is not numeric, so the caller must supply digits.
        gobj共通JAN.mlngInJAN = CType(strJanValue, System.Int64)

        'PB時は1円と入力されるので  没 
        If gobj共通JAN.mlngInJAN < 9999999999999 Then
            ' The value from fncＪＡＮ_Chk_Add is written back with the "#0" format, which has no
            ' separators and no leading zeros.
            gobj共通JAN.fncＪＡＮ_Chk_Add()
            strJanValue = Format(gobj共通JAN.mlngOutJAN, "#0")
        Else
            strJanValue = Format(gobj共通JAN.mlngInJAN, "#0")

        End If

        fnc商品コード編集 = True


    End Function
    '========================================================================================
    '   処理名：
    '   機能　：IN 
    '   備考  :
    '========================================================================================
    Private Function fncGet_1仕入伝票(ByVal blnFullKey As Boolean) As Boolean
        ' Loads a single slip. A negative count gives a check error, 0 gives not found and more
        ' than 1 asks for F11 selection; each of these shows a message and returns False. With
        ' exactly one match, FncSITZ_SEQ_Get runs, and FncSITZ_DATA_Get runs only if it succeeded.
        Dim strWork As String
        Dim blnFLAG As Boolean
        Dim intCount As Integer

        strWork = ""

        blnFLAG = False

        intCount = fncGetDenpCount(blnFullKey)

        If intCount < 0 Then
            strWork = "伝票番号のチェック エラー。"
        End If
        If intCount = 0 Then
            strWork = "この仕入伝票はありません。"
        End If
        If intCount > 1 Then
            strWork = "この仕入伝票は複数あります。  F11 検索 で選択して下さい。"
        End If

        If Not strWork = "" Then

            ' The abort notice is appended on a new line to whichever reason was set.
            strWork = strWork & vbNewLine & _
                                "     処理を中止します"
            MessageBox.Show(strWork, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If


        blnFLAG = gobjSITZ.FncSITZ_SEQ_Get

        If blnFLAG Then
            blnFLAG = gobjSITZ.FncSITZ_DATA_Get
        End If

        fncGet_1仕入伝票 = blnFLAG


    End Function

    '========================================================================================
    '   処理名：
    '   機能　：OUT 画面表示
    '   備考  :
    '========================================================================================
    Private Sub sub表示_1仕入伝票()
        Dim strTemp As String

        Dim curTKOSU As Decimal    '## 事前現在数入力時 2012/01/06
        Dim i As Integer

        strTemp = ""

        ' A nonzero intNFLAG on the first detail row stops the display before any array or control
        ' is changed.
        If gobjSITZ.mudtM(1).intNFLAG Then
            strTemp = strTemp & vbNewLine & _
            "単価値引伝票です。処理を中止します。"
            MessageBox.Show(strTemp, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub

        End If


        ' Both arrays get five slots beyond the read count. CopyTo at index 0 keeps slot 0 in slot
        ' 0, so the rows stay 1-based.
        gintReadMax = gobjSITZ.mintM_Raed_Max
        'gudtMeisai  (はグローパル領域にセット)
        ReDim gudtMeisai(gintReadMax + 5)
        ReDim gudtIniValue(gintReadMax + 5)


        '仕入データは消費税の再計算は行わない。(後で、商品マスタの金額扱い方法区分が???でもそのまま)
        Call gobjSITZ.mudtM.CopyTo(gudtMeisai, 0)
        '初期データ取得
        strTemp = GetHacyuData()
        ' A non-blank result from GetHacyuData is shown in the order-slip label; otherwise that
        ' label keeps its current state.
        If strTemp <> "" Then
            lblHDenp.Text = strTemp
            lblHDenp.Visible = True
            lblHDenpNM.Visible = True
        End If
        Call subDisp_MrsGrid(gobjSITZ.mudtKey, gobjSITZ.mintM_Raed_Max)


        'ヘッダの状態を設定
        chkItaku.Checked = gobjSITZ.mudtT.intITAK
        chkTOKUBAI.Checked = gudtMeisai(1).intTOKUBAI
        chkPrint.Checked = gobjSITZ.mudtT.intDENPR ' 伝票印刷済み 2013/03/05
        txtBiko.Text = gobjSITZ.mudtT.strMEMO
        txtSDate.Text = Format(gobjSITZ.mudtKey.intS_DATE, "0000/00/00")
        txtDDate.Text = Format(gobjSITZ.mudtKey.intDDATE, "0000/00/00")

        ' These labels supply the date range that fncMake仕入Data attaches to each cost-change
        ' entry: from the slip date to today.
        lbl原価DateStart.Text = txtSDate.Text
        lbl原価DateEnd.Text = Today.ToString("yyyy/MM/dd")
        txtTanto.Text = gudtMeisai(1).lngTANTO.ToString
        lblTantoNM.Text = fncGetNM_MyTable(gdtbTANTO, gudtMeisai(1).lngTANTO)
        If lblTantoNM.Text = "未登録" Then
            lblTantoNM.BackColor = Color.Red
        End If

        txtSiire.Text = gobjSITZ.mudtKey.intSIIRE.ToString
        If fncGetSiireInfo(gobjSITZ.mudtKey.intSIIRE) = False Then
            lblSiireNM.Text = "未登録"
            lblSiireNM.BackColor = Color.Red
        End If

        txtTyouai.Text = gobjSITZ.mudtKey.intCYOUAI.ToString
        lblTyouaiNM.Text = fncGetNM_MyTable(gdtbTYOUAI, gobjSITZ.mudtKey.intCYOUAI)

        '空白ではないのに、かつ未登録の時、背景色を変える
        If txtTyouai.Text <> "0" And lblTyouaiNM.Text = "未登録" Then
            lblTyouaiNM.BackColor = Color.Red
        End If

        ' For categories 3 and 4, the total quantity is rebuilt from the rows; quantities 2, 5 and
        ' 3 give 10.
        If gobjSITZ.mudtKey.intKUBN = 3 Or gobjSITZ.mudtKey.intKUBN = 4 Then
            curTKOSU = 0
            gobjSITZ.mudtT.decTKOSU = 0
            For i = 0 To mrsMeisai.RowCount - 2
                curTKOSU = curTKOSU + gudtMeisai(i + 1).decKOSU
            Next i
            gobjSITZ.mudtT.decTKOSU = curTKOSU
        End If
        Call sub表示_合計項目(gobjSITZ.mudtT)

        Call subTotal_Mrs(False)

        'KeyOrMode変更処理項目Enable/Disabale
        cboKUBUN.Enabled = False

        '削除時また見出変更不可の時
        If genmMode = 処理Mode.削除 Or gblnUpdateHedda = False Then
            chkItaku.Enabled = False
            txtTenpo.Enabled = False
            cboTenpo.Enabled = False
            txtSiire.Enabled = False
            cboSiire.Enabled = False
            txtSDate.Enabled = False
        End If

        '読んだときのキー値を保存
        mudtReadKey = gobjSITZ.mudtKey

        Call sub処理区分Fkey設定(genmMode)

        If genmMode = 処理Mode.変更 Then

            mrsMeisai.Focus()
            MoveToFirstCell.Execute(mrsMeisai)   '先頭セル
        ElseIf genmMode = 処理Mode.削除 Then

            txtDDate.Enabled = False

            txtDenp.Enabled = False

            'このデータを削除します
            CntFP.mcntFPstrMsg = " F12実行で、この伝票を削除します。"
            CntFP.cntsubFP_Disp(5)
            CntFP.cntsubFP_Focus(12)

        End If

    End Sub

    '========================================================================================
    '   処理名：
    '   機能　：IN 
    '   備考  :
    '========================================================================================
    Private Function fnc検索_FrmDENP_GET() As Boolean
        ' Opens the slip search dialog filtered by category, store and supplier. The processing
        ' date is 0 when gintS_DateMode is 0 or the box is blank. On OK, it fills the header boxes
        ' and the full gobjSITZ key, including intSEQ, and returns True.
        Dim blnRtn As Boolean

        fnc検索_FrmDENP_GET = False

        blnRtn = False

        Dim intTemp As Integer


        '----
        intTemp = cboKUBUN.SelectedIndex + 1

        ' The same forward mapping as fncMake仕入Data: combo index 4 gives 5, which becomes 11.
        If intTemp > 4 Then intTemp = intTemp + 6

        '----
        With mobjDENP_Get
            .mcnnMate = gobjCommDB.mcnnMate
            .gintInMode = 1
            .gintInDenpNo = 37
            .gintInIKaisya = gintIni会社

            .gintIn区分 = intTemp
            If gintS_DateMode = 0 OrElse txtSDate.Text = "" Then
                .gintIn処理日付 = 0
            Else
                .gintIn処理日付 = fncCheck_CInt(txtSDate.Text)
            End If
            .gintIn伝票日付 = 99999999
            .gintIn店舗 = fncCheck_CInt(txtTenpo.Text)
            .glngIn担当者 = 0
            .gintIn伝票番号 = 0
            .gintIn仕入先 = fncCheck_CInt(txtSiire.Text)

        End With


        mobjDENP_Get.ShowDialog()

        Me.Refresh()

        If mobjDENP_Get.gblnOutFlag Then
            With mobjDENP_Get

                ' Reverse mapping of the returned code: 11 - 1 = 10, which is above 4, giving
                ' combo index 4; code 3 gives index 2.
                intTemp = .gintOut区分 - 1
                If intTemp > 4 Then intTemp = intTemp - 6
                cboKUBUN.SelectedIndex = intTemp
                txtSDate.Text = Format(.gintOut処理日付, "0000/00/00")
                txtDDate.Text = Format(.gintOut伝票日付, "0000/00/00")
                txtTenpo.Text = .gintOut店舗.ToString
                txtDenp.Text = .gintOut伝票番号.ToString
                txtSiire.Text = .gintOut仕入先.ToString


                '20080908 add Mate検索 sta ####################################
                gobjSITZ.mintKaisya = gintIni会社
                gobjSITZ.mudtKey.intKAISYA = gintIni会社
                gobjSITZ.mudtKey.intS_DATE = .gintOut処理日付
                gobjSITZ.mudtKey.intTENPO = .gintOut店舗
                gobjSITZ.mudtKey.intKUBN = .gintOut区分
                gobjSITZ.mudtKey.intSIIRE = .gintOut仕入先
                gobjSITZ.mudtKey.intDDATE = .gintOut伝票日付  '### 020
                gobjSITZ.mudtKey.intDENP = .gintOut伝票番号
                gobjSITZ.mudtKey.intSEQ = .gintOut連番

            End With
            '20080908 add Mate検索 end ####################################

            blnRtn = True

        End If

        fnc検索_FrmDENP_GET = blnRtn

    End Function

    '========================================================================================
    '   処理名：
    '   機能　：indexを返す
    '   備考  :
    '========================================================================================
    Private Function fnc検索ByMasterGet(ByVal intMaster As Integer, Optional ByVal lblNM As Label = Nothing) As Long
        ' Opens the master search form for the absolute value of intMaster. After a selection, the
        ' signed value decides what follows: -14 sets header name slot 8 and calls subTANTO_Get, 5
        ' leaves focus where it is, and any other value moves focus to the next control. Returns
        ' the chosen code, or -1 when the dialog is cancelled.
        fnc検索ByMasterGet = -1
        With gFrmMs_Get

            'frmMASTER_GET起動の前パラメータ チェック&設定
            .mblnInCond1_Flag = False
            .mstrInCond1_Name = ""
            .mlngInCond1_From = 0
            .mlngInCond1_To = 0

            .mblnInCond2_Flag = False
            .mstrInCond2_Name = ""
            .mlngInCond2_From = 0
            .mlngInCond2_To = 0

            ' A negative code selects the same master as its absolute value, and the sign is kept
            ' in intMaster for the follow-up step below.
            If intMaster < 0 Then
                .mintInMaster = intMaster * -1
            Else
                .mintInMaster = intMaster
            End If

            .mintInKaisya = gintIni会社


            Select Case .mintInMaster
                Case 3      'def 2010/02/08
                    .mblnInCond1_Flag = True
                    .mstrInCond1_Name = mXml画面定義.XmlTENPO & ":"
                    .mlngInCond1_From = 0
                    .mlngInCond1_To = 999

                Case 5
                    .mblnInCond1_Flag = True
                    .mstrInCond1_Name = "分類:"
                    .mlngInCond1_From = 0
                    .mlngInCond1_To = 9999

                Case 8
                    .mblnInCond1_Flag = True
                    .mstrInCond1_Name = mXml画面定義.XmlSIIRE & ":"
                    .mlngInCond1_From = 1
                    .mlngInCond1_To = 999999

            End Select

            ' The search form is made taller when a filter condition is shown.
            If .mblnInCond1_Flag = True Then
                .Height = 500
                If .mblnInCond2_Flag = True Then
                    .Height = 525
                End If
            End If


        End With


        'キャンセルボタンＯＫフラグセット
        mblnChk_Cancel = True


        '検索画面呼び出し
        gFrmMs_Get.ShowDialog()

        ' frmMASTER_GET起動の後パラメータ チェック&設定
        Me.Refresh()


        'キャンセルボタンＯＫ
        mblnChk_Cancel = False

        With gFrmMs_Get
            If .mblnOutFlag Then

                Select Case intMaster
                    Case -14
                        CntHP.mcntHP_NAME(8) = .mlngOutCD.ToString
                        Call subTANTO_Get(True)

                    Case 5        'upd 2010/02/08
                        Exit Select
                    Case Else
                        Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                End Select

                fnc検索ByMasterGet = .mlngOutCD
                'ラベルも設定する場合
                If lblNM IsNot Nothing Then lblNM.Text = .mstrOutNM.TrimEnd
            End If
        End With
        Return fnc検索ByMasterGet
    End Function

    '========================================================================================
    '   処理名：
    '   機能　：戻り  0：なし   1：1件    2以上
    '   備考  :
    '========================================================================================
    Private Function fncGetDenpCount(ByVal blnFullKey As Boolean) As Integer
        ' Fills the gobjSITZ key from the header and returns FncSITZ_Check_SEQ, which is -999 if
        ' that call is not reached. When blnFullKey is False, both dates in the key are set to 0,
        ' so the lookup uses store, category, supplier and slip number.
        Dim intTemp As Integer
        Dim lngS_DATE As Integer
        Dim lngDDATE As Integer

        fncGetDenpCount = -999

        '----
        intTemp = cboKUBUN.SelectedIndex + 1

        lngS_DATE = fncCheck_CInt(txtSDate.Text)
        lngDDATE = fncCheck_CInt(txtDDate.Text)


        If intTemp > 4 Then intTemp = intTemp + 6

        '----
        With gobjSITZ

            .mintKaisya = gintIni会社
            .mudtKey.intKAISYA = gintIni会社

            .mudtKey.intS_DATE = IIf(blnFullKey, lngS_DATE, 0)
            .mudtKey.intTENPO = fncCheck_CInt(txtTenpo.Text)
            .mudtKey.intKUBN = intTemp
            .mudtKey.intSIIRE = fncCheck_CInt(txtSiire.Text)
            .mudtKey.intDDATE = IIf(blnFullKey, lngDDATE, 0)  '### 020
            .mudtKey.intDENP = fncCheck_CInt(txtDenp.Text)

        End With

        fncGetDenpCount = gobjSITZ.FncSITZ_Check_SEQ

    End Function

#End Region

#Region "明細制御"

#End Region

#End Region


End Class
