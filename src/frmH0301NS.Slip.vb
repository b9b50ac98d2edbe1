' Turns one order slip into a purchase slip on this form. It loads the order's lines, or a
' purchase slip already registered for that order, into the shared line array gudtMeisai and the
' MultiRow grid, where grid row i is element i+1. It totals those lines into gudtGoukei and
' rebuilds the tax. It then fills gobjSITZ with the key, lines and split-out records to be saved.
' fncGet_1発注伝票 must run before sub表示_1伝票, because it sets genmMode and fills gobjHACY or gobjSITZ,
' which the display reads. Totals flow from subTotal_Mrs into subTotal_ALL, and the tax, shipping
' and discount text boxes feed back into the stored totals.
Imports GrapeCity.Win.MultiRow

Imports System.Data.SqlClient
Imports GrapeCity.ActiveReports.Document
Imports GrapeCity
Imports GrapeCity.ActiveReports
Imports H0302NS.modH0302NS
Imports H0302NS.modH0302MF_Get

Partial Public Class frmH0301NS
    Inherits System.Windows.Forms.Form

#Region "ユーザー定義関数"

#Region "表示_合計項目(clsSITZ.Data_T))"
    ''' <summary>
    ''' Shows a stored totals record on the header labels and text boxes. It always returns True, so
    ''' callers ignore the result.
    ''' </summary>
    Private Function fnc表示_合計項目(ByVal udtT As clsSITZ.clsSITZ.Data_T) As Boolean
        Dim blnRtn As Boolean = True
        Dim decZsoryo As Decimal
        ' The grand total is slip amount plus tax plus shipping minus discount. For example, 10000
        ' + 800 + 500 - 300 gives 11000.
        decZsoryo = udtT.decTDKEIN + udtT.decTAXKIN + udtT.decSORYO - udtT.decNEBIKI
        If gbln数量小数桁 Then
            Me.lblTkosu.Text = Format(udtT.decTKOSU, "##,###,###,##0.00")
        Else
            Me.lblTkosu.Text = Format(udtT.decTKOSU, "##,###,###,##0")
        End If
        Me.lblTDkei.Text = Format(udtT.decTDKEIN, "##,###,###,##0")
        Me.lblTUkei.Text = Format(udtT.decTUKEIN, "##,###,###,##0")
        Me.txtGoukei.Text = Format(decZsoryo, "##,###,###,##0")
        Me.txtTAX.Text = Format(udtT.decTAXKIN, "##,###,###,##0")
        Me.txtNEBIK.Text = Format(udtT.decNEBIKI, "##,###,###,##0")
        Me.txtUnsou.Text = Format(udtT.decSORYO, "##,###,###,##0")

        Return blnRtn
    End Function

#End Region

#Region "subTotal_MRS"
    ''' <summary>
    ''' Recomputes line totals from gudtMeisai for every grid row, stores them in gudtGoukei and
    ''' ends by calling subTotal_ALL. Pass blnDsp = False to fill gudtGoukei without overwriting the
    ''' totals already on screen.
    ''' </summary>
    Private Sub subTotal_Mrs(Optional ByVal blnDsp As Boolean = True)
        Dim iCnt As Integer
        Dim decZD数量計 As Decimal = 0
        Dim decZD原伝計 As Decimal = 0
        Dim decZD更新計 As Decimal = 0
        Dim decZD入伝計 As Decimal = 0
        Dim decZU売伝計 As Decimal = 0
        Dim decZU更新計 As Decimal = 0
        Dim decZU入伝計 As Decimal = 0

        Dim decZD税込額 As Decimal
        Dim decZD相殺額 As Decimal = 0
        Dim intDDATE As Integer

        intDDATE = fncCheck_CInt(txtDDate.Text)
        ' gudtGoukei is cleared first because the tax-kind buckets below are added to it directly.
        subClearT(gudtGoukei)

        With mrsMeisai
            For iCnt = 0 To .RowCount - 1
                ' Grid rows are 0-based and the line array is 1-based, so row 0 reads
                ' gudtMeisai(1).
                With gudtMeisai(iCnt + 1)
                    ' Rows marked deleted or carrying an error are left out of every total and
                    ' every tax bucket.
                    If .intchkDelete = 0 And .intERR = 0 Then
                        decZD数量計 = decZD数量計 + .decKOSU
                        decZD原伝計 = decZD原伝計 + .decDKEI
                        decZD更新計 = decZD更新計 + .decDKEIS
                        decZD入伝計 = decZD入伝計 + .decDKEIN
                        decZU売伝計 = decZU売伝計 + .decUKEI
                        decZU更新計 = decZU更新計 + .decUKEIS
                        decZU入伝計 = decZU入伝計 + .decUKEIN
                        ' A row whose tax kind is outside 0 to 2 still counts in the plain totals
                        ' but in none of the tax buckets.
                        Select Case .intTAXKUBN           '課税区分(0:課税/1:内税/2:非課税)
                            Case 0
                                gudtGoukei.decSZEI_TAISYO_D = gudtGoukei.decSZEI_TAISYO_D + .decDKEI
                                gudtGoukei.decSZEI_TAISYO_U = gudtGoukei.decSZEI_TAISYO_U + .decUKEI
                            Case 1
                                gudtGoukei.decUZEI_TAISYO_D = gudtGoukei.decUZEI_TAISYO_D + .decDKEI
                                gudtGoukei.decUZEI_TAISYO_U = gudtGoukei.decUZEI_TAISYO_U + .decUKEI
                            Case 2
                                gudtGoukei.decHZEI_TAISYO_D = gudtGoukei.decHZEI_TAISYO_D + .decDKEI
                                gudtGoukei.decHZEI_TAISYO_U = gudtGoukei.decHZEI_TAISYO_U + .decUKEI
                        End Select
                    End If
                End With

            Next
        End With

        '消費税再計算(課税金額のみ)
        decZD税込額 = fncGet税込額(gudtGoukei.decSZEI_TAISYO_D, gintTAXCOMP, 0, intDDATE, 0)
        ' Only the bucket for tax kind 0 is taxed again. The tax is the tax-included amount minus
        ' the taxable base.
        decZD相殺額 = decZD税込額 - gudtGoukei.decSZEI_TAISYO_D
        ' Unless gintTAXKUBN is 1, the tax computed here is forced to 0.
        If gintTAXKUBN <> 1 Then        '外税は、相殺税ゼロ
            decZD相殺額 = 0
        End If


        If blnDsp Then
            With Me
                If gbln数量小数桁 Then
                    .lblTkosu.Text = Format(decZD数量計, "##,###,###,##0.00")
                Else
                    .lblTkosu.Text = Format(decZD数量計, "##,###,###,##0")
                End If
                .lblTDkei.Text = Format(decZD入伝計, "##,###,###,##0")
                .lblTUkei.Text = Format(decZU入伝計, "##,###,###,##0")
                ' txtTAX is overwritten only when the computed tax differs from the last computed
                ' value. A hand-entered tax therefore survives recalculations that give the same
                ' figure.
                If mdecOldTax <> decZD相殺額 Then
                    .txtTAX.Text = Format(decZD相殺額, "##,###,###,##0")
                End If

            End With
        End If

        ' The stored value is the computed tax, not the displayed one, so the next call compares
        ' computed against computed.
        mdecOldTax = decZD相殺額      '前回値退避
        '退避
        gudtGoukei.lngTANTO = fncCheck_CLng(txtTanto.Text)
        gudtGoukei.decTKOSU = decZD数量計
        gudtGoukei.decTDKEI = decZD原伝計
        gudtGoukei.decTDKEIS = decZD更新計
        gudtGoukei.decTDKEIN = decZD入伝計
        gudtGoukei.decTUKEI = decZU売伝計
        gudtGoukei.decTUKEIS = decZU更新計
        gudtGoukei.decTUKEIN = decZU入伝計
        gudtGoukei.decNEBIKI = CDec(txtNEBIK.Text)
        gudtGoukei.decSORYO = CDec(txtUnsou.Text)
        ' The stored tax is read back from txtTAX. This keeps a manually edited tax rather than
        ' the computed one.
        gudtGoukei.decTAXKIN = fncCheck_CLng(txtTAX.Text)

        ' The K-side totals are copies of the D-side totals, and the TP total is fixed at 0.
        gudtGoukei.decTKKEI = gudtGoukei.decTDKEI
        gudtGoukei.decTKKEIS = gudtGoukei.decTDKEIS
        gudtGoukei.decTKKEIN = gudtGoukei.decTDKEIN
        gudtGoukei.decSZEI_TAISYO_K = gudtGoukei.decSZEI_TAISYO_D
        gudtGoukei.decTPKEIN = 0
        gudtGoukei.decTAXKKIN = gudtGoukei.decTAXKIN

        Call subTotal_ALL()
    End Sub

#End Region

#Region "合計計算(送料、値引、明細合計(伝票金額計＋消費税)"
    ''' <summary>
    ''' Rebuilds the grand total from the displayed slip amount, tax, shipping and discount, then
    ''' stores shipping and discount back into gudtGoukei.
    ''' </summary>
    Private Sub subTotal_ALL()
        Dim lngZ伝票金額計 As Long = 0
        Dim lngZ値引額 As Long = 0
        Dim lngZ送料 As Long = 0
        Dim lngZ税込額 As Long
        Dim lngTAX_Tax As Long = 0

        With Me
            ' Empty boxes are set to "0" so the total can be built from them and the screen shows
            ' zero rather than blank.
            If .lblTDkei.Text = "" Then
                .lblTDkei.Text = "0"
            End If
            If .txtUnsou.Text = "" Then
                .txtUnsou.Text = "0"
            End If
            If .txtNEBIK.Text = "" Then
                .txtNEBIK.Text = "0"
            End If
            If .txtTAX.Text = "" Then
                .txtTAX.Text = "0"
            End If
            lngZ伝票金額計 = fncCheck_CLng(.lblTDkei.Text)
            lngZ送料 = fncCheck_CLng(.txtUnsou.Text)
            lngZ値引額 = fncCheck_CLng(.txtNEBIK.Text)
            lngTAX_Tax = fncCheck_CLng(.txtTAX.Text)
            ' The slip amount comes from lblTDkei. After subTotal_Mrs with display on, that label
            ' holds the sum of the lines' DKEIN amounts.
            lngZ税込額 = lngZ伝票金額計 + lngTAX_Tax + lngZ送料 - lngZ値引額

            .txtGoukei.Text = Format(lngZ税込額, "##,###,###,##0")

        End With


        ' These overwrite the decimal values subTotal_Mrs stored with whole-number values from
        ' fncCheck_CLng.
        gudtGoukei.decSORYO = lngZ送料
        gudtGoukei.decNEBIKI = lngZ値引額

    End Sub

#End Region
    ''' <summary>
    ''' Builds the save data in gobjSITZ from the screen and gudtMeisai. It returns the last result
    ''' of fncAdd仕入バラ, which is negative if adding a line failed, or 0 if no line qualified.
    ''' </summary>
    Private Function fncMake仕入Data(ByVal enmMode As 処理Mode) As Integer

        Dim intX As Integer
        Dim iRtn As Integer = 0

        Dim intCnt As Integer = 0
        Dim lstDataB As New List(Of clsSITZ.clsSITZ.Data_M)

        Dim intKUBN As Integer
        Dim intTENPO As Integer

        intKUBN = cboKUBUN.SelectedIndex + 1

        intTENPO = fncCheck_CInt(txtTenpo.Text)

        ' Totals are recomputed first so gudtGoukei matches the grid before it is saved.
        Call subTotal_Mrs(True)

        gudtGoukei.intITAK = IIf(chkItaku.Checked, 1, 0)

        ' In new mode, the fields named SKEI, TEGATA, TEDATE, TESURYO and ZAN start at zero. In
        ' change mode they keep the values loaded with the slip.
        If genmMode = 処理Mode.新規 Then
            gudtGoukei.decSKEI = 0
            gudtGoukei.lngTEGATA = 0
            gudtGoukei.intTEDATE = 0
            gudtGoukei.decTESURYO = 0
            gudtGoukei.lngZAN = 0
        End If
        gudtGoukei.strMEMO = txtBiko.Text.TrimEnd

        With gobjSITZ
            .mudtKey.intS_DATE = fncCheck_CInt(txtSDate.Text)
            .mudtKey.intTENPO = fncCheck_CInt(txtTenpo.Text)
            .mudtKey.intKUBN = intKUBN
            .mudtKey.intSIIRE = fncCheck_CInt(txtSiire.Text)
            .mudtKey.intDDATE = fncCheck_CInt(txtDDate.Text)
            .mudtKey.intDENP = fncCheck_CInt(txtDenp.Text)
            .mudtKey.intCYOUAI = fncCheck_CInt(txtTyouai.Text)

            If mblnAction未入荷 = False Then
                ' Sizing to RowCount gives slots 0 to RowCount, so 1-based row numbers fit and
                ' slot 0 stays unused. When mblnAction未入荷 is True, the existing arrays are kept.
                ReDim gudtHACY_Key(mrsMeisai.RowCount)
                ReDim gudtHACY_M(mrsMeisai.RowCount)
            End If


            For intCnt = 0 To mrsMeisai.RowCount - 1
                intX = intCnt + 1
                '明細数分
                '仕入データ（ジャーナル）作成。
                If gudtMeisai(intX).intMKUBN = 1 _
                    AndAlso gudtMeisai(intX).intchkDelete = 0 _
                    AndAlso gudtMeisai(intX).decKOSU <> 0 _
                    AndAlso gudtMeisai(intX).intERR = 0 Then

                    ' Only lines with MKUBN 1 that are not deleted, have a nonzero quantity and no
                    ' error go into lstDataB. The first negative result stops the loop, and later
                    ' rows are not processed.
                    iRtn = fncAdd仕入バラ(gudtMeisai(intX), lstDataB, intTENPO, intKUBN)
                    If iRtn < 0 Then Exit For

                End If

                '発注データの 入荷済数増加
                If mblnAction未入荷 = False Then

                    ' Each row stores the same order key together with that row's order line,
                    ' indexed like gudtMeisai.
                    gudtHACY_Key(intX) = gobjHACY.mudtKey
                    gudtHACY_M(intX) = gobjHACY.mudtM(intX)

                End If

                '新規で入力行が０個なら、既存行削除。
                If genmMode = 処理Mode.新規 And gudtMeisai(intX).decKOSU = 0 Then
                    ' In new mode, zero-quantity rows are flagged deleted so they are not saved as
                    ' purchase lines.
                    gudtMeisai(intX).intchkDelete = 1
                End If

            Next

            ReDim .mudtM(gudtMeisai.Length)
            ReDim .mudtMB(lstDataB.Count)

            .mudtM = gudtMeisai
            ' Copying from index 1 keeps the 1-based layout. With 3 records, mudtMB has slots 0 to
            ' 3 and the records fill 1 to 3.
            lstDataB.CopyTo(.mudtMB, 1)

        End With        'end with gobjSITZ

        Return iRtn
    End Function
#Region "発注伝票基本の取得＆仕入伝票番号採番＆処理区分設定"
    ''' <summary>
    ''' 発注伝票基本の取得＆仕入伝票番号採番＆処理区分設定
    ''' </summary>
    Private Function fncGet_1発注伝票(ByVal intS_DATE As Integer) As Boolean
        ' Reads the order slip named on screen, then decides new or change mode from whether a
        ' purchase slip number already exists for it. Returns False after showing a message when
        ' the slip cannot be used.
        Dim blnFlg As Boolean = False
        Dim strMSG As String = ""
        Dim intDENP As Integer
        Dim intSIIRE As Integer

        intSIIRE = fncCheck_CInt(txtSiire.Text)

        intDENP = 0

        '発注伝票マスタ からMaxM数分読み込み
        gobjHACY.mintKaisya = gintIni会社

        With gobjHACY
            .mudtKey.intKAISYA = gintIni会社
            .mudtKey.intS_DATE = intS_DATE

            .mudtKey.intTENPO = fncCheck_CInt(txtTenpo.Text)
            .mudtKey.intKUBN = 1
            ' A processing date of 0 also sends supplier 0 to the read, and the order class is
            ' always 1.
            .mudtKey.intSIIRE = IIf(intS_DATE = 0, 0, intSIIRE)
            .mudtKey.intDENP = fncCheck_CInt(txtH_Denp.Text)

            blnFlg = gobjHACY.FncHACYU_DATA_Get(0)
            If blnFlg Then
                ' A successful read with no lines means the order slip does not exist.
                If gobjHACY.mintM_Raed_Max = 0 Then
                    strMSG = "この発注伝票はありません。" & vbCrLf & _
                        "    処理を中止します"
                    MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If
                If intS_DATE = 0 Then
                    ' With no processing date, the slip number can match several orders.
                    ' fncCheck同一発注日 must confirm they belong together, or the user is sent to the
                    ' search dialog.
                    If fncCheck同一発注日(gobjHACY) = False Then
                        strMSG = "この発注伝票番号は複数あります。" & vbCrLf & _
                            "    検索で選択して下さい。"
                        MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return False
                    End If
                End If

            End If

            ' fncGetSIDENP returns 0 for new mode and -1 for the case handled below. Any other
            ' value is the number of the purchase slip already registered.
            intDENP = fncGetSIDENP(gobjHACY.mudtM, gobjHACY.mintM_Raed_Max)
            If intDENP = 0 Then
                genmMode = 処理Mode.新規
            ElseIf intDENP = -1 Then
                '同じ仕入先で伝票番号が１件しか有効データが無い場合は、
                '仕入データのMaxから取得してみる
                If gblnNewType = True Then
                    genmMode = 処理Mode.新規
                    blnFlg = True
                Else
                    strMSG = "この発注伝票は、既に仕入処理されているものがあります。" & vbCrLf & _
                        "                処理を中止します"
                    MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If
            Else


                genmMode = 処理Mode.変更
                gobjSITZ.mintKaisya = gintIni会社
                With gobjSITZ
                    .mudtKey.intKAISYA = gintIni会社

                    .mudtKey.intS_DATE = gobjHACY.mudtKey.intS_DATE

                    .mudtKey.intTENPO = gobjHACY.mudtKey.intTENPO
                    .mudtKey.intKUBN = gobjHACY.mudtKey.intKUBN
                    .mudtKey.intSIIRE = gobjHACY.mudtKey.intSIIRE
                    ' The purchase key is built from the order key, and its slip date comes from
                    ' the first order line's SIDATE.
                    .mudtKey.intDDATE = gobjHACY.mudtM(1).intSIDATE

                    .mudtKey.intDENP = intDENP

                    '最新のSEQ_SDATEを取得してからMasterを取得する。
                    If gobjSITZ.FncSITZ_Check_SEQ_SDATE() > 0 Then
                        blnFlg = gobjSITZ.FncSITZ_SEQ_Get_SDATE
                        If blnFlg = True Then
                            blnFlg = gobjSITZ.FncSITZ_DATA_Get()
                        End If
                    Else
                        blnFlg = False
                    End If

                    If blnFlg = False Then
                        strMSG = "既に仕入処理されていますが、仕入データに見つかりません。"
                        MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return False
                    End If

                    strMSG = "既に仕入登録されたデータです。"
                    MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End With
            End If
        End With

        ' The screen mode is set even when blnFlg is False after a failed order read.
        Call sub処理区分画面設定(genmMode)              'Mode関連項目設定

        Return blnFlg

    End Function
#End Region

#Region "１発注伝票分の読み込み処理"
    ''' <summary>
    ''' １発注伝票分の読み込み処理
    ''' </summary>
    Private Sub sub表示_1伝票(ByVal enmMode As 処理Mode)
        ' Fills gudtMeisai, the grid and the header controls for the mode chosen by fncGet_1発注伝票,
        ' locks the key fields and places the cursor.
        Dim intRtn As Integer
        Dim strMSG As String = ""
        Dim iCnt As Integer

        '画面に反映
        If enmMode = 処理Mode.新規 Then
            gintReadMax = gobjHACY.mintM_Raed_Max

            ' Five extra slots are added beyond the lines read so rows can be appended. Slot 0 is
            ' unused.
            ReDim gudtMeisai(gintReadMax + 5)               '不足行数分
            ReDim gudtIniValue(gintReadMax + 5)

            Call subSetMeisaiFromHACY(gintReadMax)

        Else
            gintReadMax = gobjSITZ.mintM_Raed_Max

            ReDim gudtMeisai(gintReadMax + 5)
            ReDim gudtIniValue(gintReadMax + 5)

            ' In change mode, the stored lines are copied from index 0, so the 1-based purchase
            ' lines land in the same positions.
            gobjSITZ.mudtM.CopyTo(gudtMeisai, 0)

        End If

        intRtn = fnc表示MrsGrid(gobjHACY.mudtKey, gintReadMax, Me.mrsMeisai)


        With Me
            ' The class combo is set only for class 1 or 2. For any other value, the current
            ' selection is kept.
            If 0 < gobjHACY.mudtKey.intKUBN And gobjHACY.mudtKey.intKUBN < 3 Then
                .cboKUBUN.SelectedIndex = gobjHACY.mudtKey.intKUBN - 1
            End If
            ' The staff member, consignment flag and special-sale flag come from the first line.
            .txtTanto.Text = gudtMeisai(1).lngTANTO.ToString
            .lblTantoNM.Text = fncGetNM_MyTable(gdtbTANTO, gudtMeisai(1).lngTANTO)

            .chkItaku.Checked = (gudtMeisai(1).intITAK <> 0)
            .chkTOKUBAI.Checked = (gudtMeisai(1).intTOKUBAI <> 0)

            '仕入先情報
            .txtSiire.Text = gobjHACY.mudtKey.intSIIRE.ToString
            If Not fncGetSiireInfo(gobjHACY.mudtKey.intSIIRE) Then
                strMSG = mXml画面定義.XmlSIIRE & "情報 なし"
            End If

            '発注伝票時点の処理
            If enmMode = 処理Mode.新規 Then
                '開始日は、当日
                '伝票日付は、発注の納期日を初期値にする。
                .txtTenpo.Text = gobjHACY.mudtKey.intTENPO.ToString
                .lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, gobjHACY.mudtKey.intTENPO)

                .txtBiko.Text = gobjHACY.mudtM(1).strMEMO1.TrimEnd

                .txtSDate.Text = Format(Today, "yyyy/MM/dd")
                .txtDDate.Text = Format(gobjHACY.mudtM(1).intNDATE, "0000/00/00")
                ' An order with no delivery date falls back to today's date.
                If gobjHACY.mudtM(1).intNDATE = 0 Then
                    .txtDDate.Text = .txtSDate.Text
                End If

                .txtDenp.Text = ""
                Call subTotal_Mrs()
            Else
                '仕入伝票時点の処理
                '変更モードの場合
                .txtTenpo.Text = gobjSITZ.mudtKey.intTENPO.ToString
                .lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, gobjSITZ.mudtKey.intTENPO)

                .txtBiko.Text = gobjSITZ.mudtT.strMEMO

                .txtSDate.Text = Format(gobjSITZ.mudtKey.intS_DATE, "0000/00/00")
                .txtDDate.Text = Format(gobjSITZ.mudtKey.intDDATE, "0000/00/00")
                .txtDenp.Text = gobjSITZ.mudtKey.intDENP.ToString
                ' The saved totals are shown first. subTotal_Mrs(False) then rebuilds gudtGoukei
                ' without replacing them on screen.
                Call fnc表示_合計項目(gobjSITZ.mudtT)
                Call subTotal_Mrs(False)

            End If

        End With

        With Me
            '仕入先コードを押下後に，カーソルキーをクリックしたことを考慮
            If enmMode = 処理Mode.新規 Then
                .txtTenpo.Enabled = False
                .cboTenpo.Enabled = False
                .txtSiire.Enabled = False
                .cboSiire.Enabled = False
                .txtH_Denp.Enabled = False
            Else
                .txtTenpo.Enabled = False
                .cboTenpo.Enabled = False
                .txtSiire.Enabled = False
                .cboSiire.Enabled = False
                .txtH_Denp.Enabled = False
                ' In change mode, the class, consignment flag, dates and slip number are also
                ' locked, beyond the key fields locked in both modes.
                .cboKUBUN.Enabled = False
                .chkItaku.Enabled = False

                .txtSDate.Enabled = False
                .txtDDate.Enabled = False
                .txtDenp.Enabled = False

            End If
        End With

        Call sub処理区分Fkey設定(genmMode)

        'カーソル設定
        If intRtn = Me.mrsMeisai.Rows.Count Then
            strMSG = "全て仕入完了となっています"
            MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            For iCnt = 0 To Me.mrsMeisai.Rows.Count - 1
                If Me.mrsMeisai.Rows(iCnt).Selectable Then
                    SelectionActions.MoveToFirstCell.Execute(mrsMeisai)
                    Exit For
                End If
            Next
        End If

        Me.txtTanto.Focus()

    End Sub
#End Region
#Region "発注データより初期値設定"
    ''' <summary>
    ''' 発注データより初期値設定
    ''' </summary>
    Private Sub subSetMeisaiFromHACY(ByVal intReadMax As Integer)
        Dim intRSCnt As Integer

        For intRSCnt = 1 To gintReadMax
            With gudtMeisai(intRSCnt)
                .intMKUBN = 0
                .intGYO = gobjHACY.mudtM(intRSCnt).intGYO
                .intBGYO = 0
                .lngTANTO = gobjHACY.mudtM(intRSCnt).lngTANTO


                .intMAKER = gobjHACY.mudtM(intRSCnt).intMAKER
                .intBUMON = gobjHACY.mudtM(intRSCnt).intBUMON
                .lngJAN = gobjHACY.mudtM(intRSCnt).lngJAN
                .intTOKUBAI = 0
                .intHAHOU = gobjHACY.mudtM(intRSCnt).intHAHOU
                .intITAK = gobjHACY.mudtM(intRSCnt).intITAK

                .intTAXKUBN = gobjHACY.mudtM(intRSCnt).intTAXKUBN

                .intZKOSIN = 0
                .intchkDelete = 0

                .decDKIN = gobjHACY.mudtM(intRSCnt).decDKIN
                .decDKINS = gobjHACY.mudtM(intRSCnt).decDKINS
                .decUKIN = gobjHACY.mudtM(intRSCnt).decUKIN
                .decUKINS = gobjHACY.mudtM(intRSCnt).decUKINS
                ' The quantity is what remains unpurchased, never below zero. An order of 10 with
                ' 4 already purchased gives 6, and with 12 purchased gives 0.
                .decKOSU = gobjHACY.mudtM(intRSCnt).decKOSU
                .decKOSU -= gobjHACY.mudtM(intRSCnt).decSIKOSU
                If .decKOSU < 0 Then .decKOSU = 0

                '外税の場合、単価と金額とも税抜き額で設定
                '内税の時は、単価は税込額。金額は、税込額を入伝
                If .intTAXKUBN = 1 Then
                    .decDKINN = gobjHACY.mudtM(intRSCnt).decDKINS
                    .decUKINN = gobjHACY.mudtM(intRSCnt).decUKINS
                Else
                    .decDKINN = gobjHACY.mudtM(intRSCnt).decDKIN
                    .decUKINN = gobjHACY.mudtM(intRSCnt).decUKIN
                End If
                ' Each amount is unit price times remaining quantity, rounded to whole units by
                ' the cost or sale rounding mode. For example, 123.4 × 3 = 370.2 is rounded by
                ' gintRound原価.
                .decDKEIN = fncRound(.decDKINN * .decKOSU, 0, gintRound原価)
                .decUKEIN = fncRound(.decUKINN * .decKOSU, 0, gintRound売価)
                .decDKEI = fncRound(.decDKIN * .decKOSU, 0, gintRound原価)
                .decDKEIS = fncRound(.decDKINS * .decKOSU, 0, gintRound原価)
                .decUKEI = fncRound(.decUKIN * .decKOSU, 0, gintRound売価)
                .decUKEIS = fncRound(.decUKINS * .decKOSU, 0, gintRound売価)

                .intNDATE = gobjHACY.mudtM(intRSCnt).intNDATE
                '履歴更新用の発注No.
                .intHSDate = gobjHACY.mudtKey.intS_DATE
                .intHDenp = gobjHACY.mudtKey.intDENP
                .intHGyo = gobjHACY.mudtM(intRSCnt).intGYO
            End With
        Next
    End Sub
#End Region
    ''' <summary>
    ''' 検索ヘルプ起動
    ''' </summary>
    Private Function fnc検索_FrmDENP_GET() As Boolean

        ' Opens the slip search dialog filtered by the screen's store and supplier. If the user
        ' chooses a slip, its keys are copied into the header fields and True is returned.
        Dim blnRtn As Boolean = False

        With mobjDENP_Get
            .mcnnMate = gobjCommDB.mcnnMate
            .gintInMode = 1
            .gintInDenpNo = 33
            .gintInIKaisya = gintIni会社
            .gintIn区分 = 1         '単一指定とする
            ' When gintS_DateMode is 0 or the date box is empty, the search gets processing date
            ' 0.
            If gintS_DateMode = 0 OrElse txtSDate.Text = "" Then
                .gintIn処理日付 = 0
            Else
                .gintIn処理日付 = fncCheck_CInt(txtSDate.Text)
            End If
            .gintIn伝票日付 = 0
            If gint返品DDATE = 1 Then
                .gintIn伝票日付 = 99999999
            End If
            .gintIn店舗 = fncCheck_CInt(txtTenpo.Text)
            .glngIn担当者 = 0
            .gintIn伝票番号 = 0
            .gintIn仕入先 = fncCheck_CInt(txtSiire.Text)

        End With

        ' The dialog is modal. Its output fields are read only when gblnOutFlag is True.
        Call mobjDENP_Get.ShowDialog()
        Me.Refresh()

        If mobjDENP_Get.gblnOutFlag = True Then
            With mobjDENP_Get
                '指定された区分（デフォルト１）
                If 0 < .gintOut区分 And .gintOut区分 < 3 Then
                    Me.cboKUBUN.SelectedIndex = .gintOut区分 - 1
                End If

                Me.txtSDate.Text = Format(.gintOut処理日付, "0000/00/00")
                Me.txtDDate.Text = Format(.gintOut伝票日付, "0000/00/00")
                Me.txtTenpo.Text = .gintOut店舗.ToString
                Me.txtH_Denp.Text = .gintOut伝票番号.ToString
                Me.txtSiire.Text = .gintOut仕入先.ToString

            End With

            blnRtn = True
        End If


        Return blnRtn
    End Function


#End Region




End Class
