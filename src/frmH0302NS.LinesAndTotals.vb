' Keeps the detail grid (mrsMeisai) and its backing rows (gudtMeisai) in step, and computes the
' document totals shown in the footer boxes. Grid row n always maps to array element n+1. Loaded
' rows are snapshotted into gudtIniValue by subDisp_MrsGrid or fncSet_CellBUMON, and subCell_DKIN
' and subCell_UKIN compare an edited price against that snapshot before recomputing tax.
' subTotal_Mrs sums the rows into gudtGoukei and then calls subTotal_ALL, which derives the grand
' total from the footer text boxes.
Partial Public Class frmH0302NS
	Inherits System.Windows.Forms.Form

#Region "メンバー変数"

#End Region

#Region "コントロール"
#End Region

	''' <summary>
	''' Looks up the department, validates it, sets the row's tax cell and then fills the backing
	''' row through subSet_MeisaiArray. Returns False on any error. The name and tax cells may
	''' already have been written by then, because the new-mode checks only set a message.
	''' </summary>
	Private Function fncSet_CellBUMON(ByVal intMRow As Integer, ByVal intBUMON As Integer) As Boolean
		Dim strErrMsg As String = ""
		Dim blnRtn As Boolean
		Dim intTKBN As Integer

		gobjBumon.mudtBUMON = New clsBUMON.mclsBUMON.Data(0) {}
		gobjBumon.mudtBUMON(0).mintKAISYA = gintIni会社
		gobjBumon.mudtBUMON(0).mintCD = intBUMON
		blnRtn = gobjBumon.fnc部門_get()
		If blnRtn = True Then
			' New mode first checks the department kind. When several checks fail, only the last
			' message assigned is shown.
			If genmMode = 処理Mode.新規 Then
				If gobjBumon.mudtBUMON(0).mintIKUBN = 2 Then
					strErrMsg = "消化仕入の部門は 登録出来ません。"
				End If
				If chkItaku.Checked = True Then
					If gobjBumon.mudtBUMON(0).mintIKUBN = 0 Then
						strErrMsg = "委託の部門ではありません。 登録出来ません。"
					End If
				Else
					If gobjBumon.mudtBUMON(0).mintIKUBN = 1 Then
						strErrMsg = "委託の部門です。 登録出来ません。"
					End If
				End If
			End If
			mrsMeisai(intMRow, "BUMON_NM").Value = gobjBumon.mudtBUMON(0).mstrNM
			'--------------------------------
			If lblSOUGAKU.Text.Trim() <> "" And gobjBumon.mudtBUMON(0).mintSIRTAX <> 2 Then		'税コード非課税以外
				intTKBN = 1 	'内税 
			Else
				intTKBN = gobjBumon.mudtBUMON(0).mintSIRTAX
			End If
			'-------------------------------
			Select Case intTKBN
				Case 0
					mrsMeisai(intMRow, "TAX").Value = "外税"
				Case 1
					mrsMeisai(intMRow, "TAX").Value = "内税"
				Case 2
					mrsMeisai(intMRow, "TAX").Value = "非課税"
				' Only 0, 1 and 2 are accepted; any other SIRTAX rejects the row.
				Case Else
					strErrMsg = gstrMsg税区分不正
			End Select
		Else
			strErrMsg = gstrMsg部門未登録
		End If
		If strErrMsg <> "" Then
			' While checks are cancelled (mblnChk_Cancel) the message is suppressed, but the row is
			' still rejected.
			If mblnChk_Cancel = False Then
				MessageBox.Show(strErrMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			End If
			Return False
		End If

		' Builds a one-element product record from the department and the row's current prices.
		' Those prices are also stored in gudtIniValue, so later edits can tell whether an entered
		' price changed.
		gobjSYOHN.mudtSYOHN = New clsSYOHN.mclsSYOHN.Data(0) {}
		With gobjSYOHN.mudtSYOHN(0)
			.mintSIRTAX = intTKBN
			.mintBUMON = gobjBumon.mudtBUMON(0).mintCD
			.mintITAK = gobjBumon.mudtBUMON(0).mintIKUBN

			.mdecDKIN = gudtMeisai(intMRow + 1).decDKIN
			.mdecDKINS = gudtMeisai(intMRow + 1).decDKINS
			.mdecUKIN = gudtMeisai(intMRow + 1).decUKIN
			.mdecUKINS = gudtMeisai(intMRow + 1).decUKINS

			gudtIniValue(intMRow + 1).decDKINN = gudtMeisai(intMRow + 1).decDKINN
			gudtIniValue(intMRow + 1).decUKINN = gudtMeisai(intMRow + 1).decUKINN

			gudtIniValue(intMRow + 1).decDKIN = gobjSYOHN.mudtSYOHN(0).mdecDKIN
			gudtIniValue(intMRow + 1).decUKIN = gobjSYOHN.mudtSYOHN(0).mdecUKIN
			gudtIniValue(intMRow + 1).decDKINS = gobjSYOHN.mudtSYOHN(0).mdecDKINS
			gudtIniValue(intMRow + 1).decUKINS = gobjSYOHN.mudtSYOHN(0).mdecUKINS
		End With
		Call subSet_MeisaiArray(intMRow, gobjSYOHN.mudtSYOHN(0))

		Return True

	End Function

	''' <summary>
	''' Recomputes every line amount as unit price × quantity, rounded to whole units with the
	''' gintRound原価 or gintRound売価 mode. For example, DKIN 98.5 × 3 = 295.5 gives 295 or 296
	''' depending on the mode.
	''' </summary>
	Private Sub subCell_KOSU(ByVal intMRow As Integer, ByVal decKOSU As Decimal)
		Dim intMi As Integer

		intMi = intMRow + 1
		With gudtMeisai(intMi)
			.decKOSU = decKOSU
			.decDKEI = fncRound(.decDKIN * .decKOSU, 0, gintRound原価)
			.decDKEIS = fncRound(.decDKINS * .decKOSU, 0, gintRound原価)
			.decUKEI = fncRound(.decUKIN * .decKOSU, 0, gintRound売価)
			.decUKEIS = fncRound(.decUKINS * .decKOSU, 0, gintRound売価)

			.decDKEIN = fncRound(.decDKINN * .decKOSU, 0, gintRound原価)
			.decUKEIN = fncRound(.decUKINN * .decKOSU, 0, gintRound売価)
		End With

	End Sub

	''' <summary>
	''' Stores the entered unit price as DKINN and derives the paired price from the row's tax kind,
	''' using txtSDate as the tax date. Kind 0 treats the entry as DKIN and adds tax to get DKINS.
	''' Kind 1 treats it as DKINS and removes tax to get DKIN. Kind 2 uses it for both.
	''' </summary>
	Private Sub subCell_DKIN(ByVal intMRow As Integer, ByVal decDKINN As Decimal)
		Dim intMi As Integer
		Dim intDDATE As Integer
		Dim strErrMsg As String

		intMi = intMRow + 1
		intDDATE = fncCheck_CInt(txtSDate.Text)
		With gudtMeisai(intMi)
			.decDKINN = decDKINN

			Select Case .intTAXKUBN
				Case 0	'外税
					.decDKIN = decDKINN
					' When the entry equals the snapshot, the stored paired value is reused
					' instead of recalculated, so re-entering a loaded price cannot shift it
					' through rounding.
					If gudtIniValue(intMi).decDKINN = decDKINN Then		'20100126-2
						.decDKINS = gudtIniValue(intMi).decDKINS
					Else
						.decDKINS = fncGet税込額(.decDKIN, gint端数処理, .intBUMON, intDDATE, 0)
					End If
				Case 1	'内税
					.decDKINS = decDKINN
					If gudtIniValue(intMi).decDKINN = decDKINN Then		'20100126-2
						.decDKIN = gudtIniValue(intMi).decDKIN
					Else
						.decDKIN = fncGet税抜額(.decDKINS, gint端数処理, .intBUMON, intDDATE)
					End If
				Case 2	'非課税
					.decDKINS = decDKINN
					.decDKIN = decDKINN
				' For an unknown tax kind only a message is shown, and the totals below are still
				' recomputed from the previous prices.
				Case Else
					strErrMsg = "税区分データが不正です。  TAXKUBN = " & .intTAXKUBN.ToString
					MessageBox.Show(strErrMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			End Select

			.decDKEI = fncRound(.decDKIN * .decKOSU, 0, gintRound原価)
			.decDKEIS = fncRound(.decDKINS * .decKOSU, 0, gintRound原価)

			.decDKEIN = fncRound(.decDKINN * .decKOSU, 0, gintRound原価)

		End With

	End Sub

	''' <summary>
	''' Same tax-kind handling as subCell_DKIN, applied to the UKIN price fields and rounded with
	''' gintRound売価.
	''' </summary>
	Private Sub subCell_UKIN(ByVal intMRow As Integer, ByVal decUKINN As Decimal)
		Dim intMi As Integer
		Dim intDDATE As Integer
		Dim strErrMsg As String

		intMi = intMRow + 1
		intDDATE = fncCheck_CInt(txtSDate.Text)
		With gudtMeisai(intMi)
			.decUKINN = decUKINN

			Select Case .intTAXKUBN
				Case 0	'外税
					.decUKIN = decUKINN
					If gudtIniValue(intMi).decUKINN = decUKINN Then		'20100126-2
						.decUKINS = gudtIniValue(intMi).decUKINS
					Else
						.decUKINS = fncGet税込額(.decUKIN, gint端数処理, .intBUMON, intDDATE, 0)
					End If
				Case 1	'内税
					.decUKINS = decUKINN
					If gudtIniValue(intMi).decUKINN = decUKINN Then		'20100126-2
						.decUKIN = gudtIniValue(intMi).decUKIN
					Else
						.decUKIN = fncGet税抜額(.decUKINS, gint端数処理, .intBUMON, intDDATE)
					End If
				Case 2	'非課税
					.decUKINS = decUKINN
					.decUKIN = decUKINN
				Case Else
					strErrMsg = "税区分データが不正です。  TAXKUBN = " & .intTAXKUBN.ToString
					MessageBox.Show(strErrMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			End Select

			.decUKEI = fncRound(.decUKIN * .decKOSU, 0, gintRound売価)
			.decUKEIS = fncRound(.decUKINS * .decKOSU, 0, gintRound売価)
			.decUKEIN = fncRound(.decUKINN * .decKOSU, 0, gintRound売価)

		End With

	End Sub

	''' <summary>
	''' Copies the product record into the backing row. The quantity already on the row is kept and
	''' multiplied by the new prices.
	''' </summary>
	Private Sub subSet_MeisaiArray(ByVal intMRow As Integer, ByVal udtSYOHN As clsSYOHN.mclsSYOHN.Data)
		Dim intMi As Integer
		Dim intCTRLKBN As Integer

		intCTRLKBN = cboKUBUN.SelectedIndex + 1
		intMi = intMRow + 1
		With gudtMeisai(intMi)
			.intLine = intMRow + 1
			.intMKUBN = udtSYOHN.mintSETKUB
			.intBGYO = 0
			.lngTANTO = fncCheck_CInt(txtTanto.Text)
			.intMAKER = udtSYOHN.mintMAKER
			.intBUMON = udtSYOHN.mintBUMON
			.lngJAN = udtSYOHN.mlngCD
			' intZKOSIN is reset only for rows whose intGYO is 0; other rows keep their value.
			If .intGYO = 0 Then
				.intZKOSIN = 0
			End If
			.intTOKUBAI = IIf(chkTOKUBAI.Checked = True, 1, 0)
			.intHAHOU = gint発注方法
			.intITAK = udtSYOHN.mintITAK
			.intTAXKUBN = udtSYOHN.mintSIRTAX
			'20110303-2
			.decDKIN = udtSYOHN.mdecDKIN
			.decDKINS = udtSYOHN.mdecDKINS
			.decUKIN = udtSYOHN.mdecUKIN
			.decUKINS = udtSYOHN.mdecUKINS
			' The entered prices come back from the gudtIniValue snapshot that fncSet_CellBUMON
			' filled just before this call.
			.decDKINN = gudtIniValue(intMRow + 1).decDKINN
			.decUKINN = gudtIniValue(intMRow + 1).decUKINN
			' The combo's third entry (index 2) zeroes all D prices, and its fourth entry zeroes
			' all U prices, before the amounts are computed.
			If intCTRLKBN = 3 Then .decDKIN = 0 : .decDKINS = 0 : .decDKINN = 0
			If intCTRLKBN = 4 Then .decUKIN = 0 : .decUKINS = 0 : .decUKINN = 0

			.decDKEIN = fncRound(.decDKINN * .decKOSU, 0, gintRound原価)
			.decUKEIN = fncRound(.decUKINN * .decKOSU, 0, gintRound売価)

			.decDKEI = fncRound(.decDKIN * .decKOSU, 0, gintRound原価)
			.decDKEIS = fncRound(.decDKINS * .decKOSU, 0, gintRound原価)

			.decUKEI = fncRound(.decUKIN * .decKOSU, 0, gintRound売価)
			.decUKEIS = fncRound(.decUKINS * .decKOSU, 0, gintRound売価)
			.intKIKAKCD6 = udtSYOHN.mintKIKAKCD6			'20160502
		End With

	End Sub

	''' <summary>
	''' Shows the entered prices and amounts (the N fields), not the tax-adjusted ones, then
	''' reapplies the row text colour.
	''' </summary>
	Private Sub subDisp_MeisaiArray(ByVal intMRow As Integer)
		Dim intMi As Integer

		intMi = intMRow + 1
		With gudtMeisai(intMi)
			mrsMeisai(intMRow, "JAN").Value = .lngJAN
			mrsMeisai(intMRow, "BUMON").Value = .intBUMON
			mrsMeisai(intMRow, "KOSU").Value = .decKOSU
			mrsMeisai(intMRow, "DKIN").Value = .decDKINN
			mrsMeisai(intMRow, "UKIN").Value = .decUKINN
			mrsMeisai(intMRow, "DKEI").Value = .decDKEIN
			mrsMeisai(intMRow, "UKEI").Value = .decUKEIN
		End With
		Call SetForeColor(intMRow)

	End Sub

	''' <summary>
	''' Loads intReadMax rows into a grid of intReadMax + 1 rows, so the grid keeps one row past the
	''' data.
	''' </summary>
	Private Sub subDisp_MrsGrid(ByVal udtkey As clsSITZ.ClsSITZ.Data_Key, ByVal intReadMax As Integer)
		Dim blnRtn As Boolean
		Dim intMi, intMRow As Integer
		Dim strErrMsg As String = ""

		' A single product record is reused for every lookup in the loop.
		gobjSYOHN.mudtSYOHN = New clsSYOHN.mclsSYOHN.Data(0) {}

		mrsMeisai.RowCount = intReadMax + 1
		For intMi = 1 To intReadMax
			intMRow = intMi - 1
			With gudtMeisai(intMi)
				.intLine = intMi
				' For key kind 3, the quantity is derived back from the amount. For example, DKEIN
				' 1500 / DKINN 500 gives quantity 3, and UKEIN becomes UKINN × 3 without rounding.
				' The > 0 test prevents division by zero. Kind 4 does the same from the U side.
				If udtkey.intKUBN = 3 AndAlso .decDKINN > 0 Then		'創作商品
					.decKOSU = .decDKEIN / .decDKINN				'数量変更
					.decUKEIN = .decUKINN * .decKOSU					'売上金額計算
				End If
				If udtkey.intKUBN = 4 AndAlso .decUKINN > 0 Then		'創作商品
					.decKOSU = .decUKEIN / .decUKINN				'数量変更
					.decDKEIN = .decDKINN * .decKOSU					'仮売上金額計算
				End If

				mrsMeisai(intMRow, "JAN").Value = .lngJAN
				mrsMeisai(intMRow, "BUMON").Value = .intBUMON
				mrsMeisai(intMRow, "KOSU").Value = .decKOSU
				mrsMeisai(intMRow, "TAX").Value = fncGetTaxName(.intTAXKUBN)
				mrsMeisai(intMRow, "DKIN").Value = .decDKINN
				mrsMeisai(intMRow, "UKIN").Value = .decUKINN
				mrsMeisai(intMRow, "DKEI").Value = .decDKEIN
				mrsMeisai(intMRow, "UKEI").Value = .decUKEIN
				mrsMeisai(intMRow, "BUMON_NM").Value = fncGetNM_MyTable(gdtbBUMON, .intBUMON)

				If lblHDenp.Visible = True Then
					mrsMeisai(intMRow, "KOSU").ToolTipText = "発注数:" & gudtHACY_M(intMi).decKOSU
				End If
				' A row with a code is looked up per store. A deleted or missing product shows the
				' not-registered text, and its department cell can no longer be selected.
				If .lngJAN > 0 Then
					gobjSYOHN.mudtSYOHN(0).mintKAISYA = gintIni会社
					gobjSYOHN.mudtSYOHN(0).mintTENPO = udtkey.intTENPO
					gobjSYOHN.mudtSYOHN(0).mlngCD = .lngJAN
					blnRtn = gobjSYOHN.fnc商品_get()
					If blnRtn = True And gobjSYOHN.mudtSYOHN(0).mintDELDATE = 0 Then
						mrsMeisai(intMRow, "JAN_NM").Value = gobjSYOHN.mudtSYOHN(0).mstrNM
						.intKIKAKCD6 = gobjSYOHN.mudtSYOHN(0).mintKIKAKCD6			'20160502
					Else
						mrsMeisai(intMRow, "JAN_NM").Value = gstrMsg商品未登録
					End If
					mrsMeisai(intMRow, "BUMON").Selectable = False
				Else
					mrsMeisai(intMRow, "JAN_NM").Value = gstrMsg部門扱い
				End If
				' Rows carrying this intERR value are highlighted orange. Rows with any nonzero
				' intERR are left out of subTotal_Mrs.
				If .intERR = 99999999 Then
					Call ChageRowColor(intMRow, Color.Orange)
				End If
				Call SetForeColor(intMRow)

				' Snapshot of the loaded prices, which later cell edits compare against.
				gudtIniValue(intMi).decDKIN = .decDKIN
				gudtIniValue(intMi).decDKINS = .decDKINS
				gudtIniValue(intMi).decDKINN = .decDKINN
				gudtIniValue(intMi).decUKIN = .decUKIN
				gudtIniValue(intMi).decUKINS = .decUKINS
				gudtIniValue(intMi).decUKINN = .decUKINN

				'20170301
				.lngJan_Old = .lngJAN
				.decZKOSU_Old = .decKOSU
				.decZDKEI_Old = .decDKEI
				.decZUKEI_Old = .decUKEI
			End With
		Next
		lblTDkei.ForeColor = Color.Black
		lblTDkei.Refresh()
	End Sub

	''' <summary>
	''' Shows stored header totals. The grand total is TDKEIN + tax + shipping − discount, computed
	''' the same way as in subTotal_ALL.
	''' </summary>
	Private Sub sub表示_合計項目(ByVal udtT As clsSITZ.ClsSITZ.Data_T)
		Dim decJNK As Decimal

		decJNK = udtT.decTDKEIN + udtT.decTAXKIN + udtT.decSORYO - udtT.decNEBIKI
		If gbln数量小数桁 = True Then
			lblTkosu.Text = Format(udtT.decTKOSU, "##,###,###,##0.00")
		Else
			lblTkosu.Text = Format(udtT.decTKOSU, "##,###,###,##0")
		End If

		lblTDkei.Text = Format(udtT.decTDKEIN, "##,###,###,##0")
		lblTUkei.Text = Format(udtT.decTUKEIN, "##,###,###,##0")
		txtGoukei.Text = Format(decJNK, "##,###,###,##0")
		txtTAX.Text = Format(udtT.decTAXKIN, "##,###,###,##0")
		txtNEBIK.Text = Format(udtT.decNEBIKI, "##,###,###,##0")
		txtUnsou.Text = Format(udtT.decSORYO, "##,###,###,##0")

	End Sub

#Region "合計計算"
	''' <summary>
	''' Sums every grid row except the last, skipping rows marked deleted or in error. Amounts are
	''' grouped by tax kind so tax can be computed only on the kind-0 cost total.
	''' </summary>
	Private Sub subTotal_Mrs(Optional ByVal blnDsp As Boolean = True)
		Dim lngTKOSU As Decimal
		Dim lngTDKEI, lngTDKEIS, lngTDKEIN As Decimal
		Dim lngTUKEI, lngTUKEIS, lngTUKEIN As Decimal
		Dim lngTAXKIN, lngTKKEIN As Decimal
		Dim intMRow As Integer
		Dim intRCount As Integer
		Dim intMI As Integer
		Dim intDDATE As Integer

		lngTKOSU = 0 : lngTDKEI = 0 : lngTDKEIS = 0 : lngTDKEIN = 0
		lngTUKEI = 0 : lngTUKEIS = 0 : lngTUKEIN = 0
		lngTAXKIN = 0 : lngTKKEIN = 0
		intDDATE = fncCheck_CInt(txtDDate.Text)
		Call subClearT(gudtGoukei)

		intRCount = mrsMeisai.RowCount
		For intMRow = 0 To intRCount - 2
			intMI = intMRow + 1
			With gudtMeisai(intMI)
				If .intchkDelete = 0 And .intERR = 0 Then
					lngTKOSU = lngTKOSU + .decKOSU
					lngTDKEI = lngTDKEI + .decDKEI
					lngTDKEIS = lngTDKEIS + .decDKEIS
					lngTDKEIN = lngTDKEIN + .decDKEIN

					lngTUKEI = lngTUKEI + .decUKEI
					lngTUKEIS = lngTUKEIS + .decUKEIS
					lngTUKEIN = lngTUKEIN + .decUKEIN

					'消費税対象額
					Select Case .intTAXKUBN
						Case 0	'外税
							gudtGoukei.decSZEI_TAISYO_D = gudtGoukei.decSZEI_TAISYO_D + .decDKEI
							gudtGoukei.decSZEI_TAISYO_U = gudtGoukei.decSZEI_TAISYO_U + .decUKEI
						Case 1	'内税 
							gudtGoukei.decUZEI_TAISYO_D = gudtGoukei.decUZEI_TAISYO_D + .decDKEI
							gudtGoukei.decUZEI_TAISYO_U = gudtGoukei.decUZEI_TAISYO_U + .decUKEI
						Case 2	'非課税
							gudtGoukei.decHZEI_TAISYO_D = gudtGoukei.decHZEI_TAISYO_D + .decDKEI
							gudtGoukei.decHZEI_TAISYO_U = gudtGoukei.decHZEI_TAISYO_U + .decUKEI
					End Select
				End If
			End With
		Next

		' Tax is the tax-included figure minus the base. For example, if fncGet税込額 returns 1100
		' for 1000, the tax is 100. It is forced to 0 unless gintTAXKUBN is 1.
		lngTKKEIN = fncGet税込額(gudtGoukei.decSZEI_TAISYO_D, gintTAXCOMP, 0, intDDATE, 0)
		lngTAXKIN = lngTKKEIN - gudtGoukei.decSZEI_TAISYO_D
		If gintTAXKUBN <> 1 Then
			lngTAXKIN = 0
		End If

		If blnDsp = True Then
			With Me			'20111020
				If gbln数量小数桁 = True Then
					.lblTkosu.Text = Format(lngTKOSU, "##,###,###,##0.00")
				Else
					.lblTkosu.Text = Format(lngTKOSU, "##,###,###,##0")
				End If

				.lblTDkei.Text = Format(lngTDKEIN, "##,###,###,##0")
				.lblTUkei.Text = Format(lngTUKEIN, "##,###,###,##0")
				' The tax box is overwritten only when the computed tax changes, so a manual entry
				' survives recalculations that leave the tax the same.
				If mdecOldTax <> lngTAXKIN Then		'20101110 if Add
					.txtTAX.Text = Format(lngTAXKIN, "##,###,###,##0")
				End If
			End With

		End If
		mdecOldTax = lngTAXKIN

		gudtGoukei.lngTANTO = fncCheck_CLng(txtTanto.Text)
		gudtGoukei.decTKOSU = lngTKOSU
		gudtGoukei.decTDKEI = lngTDKEI
		gudtGoukei.decTDKEIS = lngTDKEIS
		gudtGoukei.decTDKEIN = lngTDKEIN
		gudtGoukei.decTUKEI = lngTUKEI
		gudtGoukei.decTUKEIS = lngTUKEIS
		gudtGoukei.decTUKEIN = lngTUKEIN
		' A blank box counts as 0; subTotal_ALL fills blanks with "0" afterwards.
		gudtGoukei.decNEBIKI = fncCheck_CLng(txtNEBIK.Text)
		gudtGoukei.decSORYO = fncCheck_CLng(txtUnsou.Text)
		' Stored tax is read back from the box, so a manually entered value wins over the computed
		' one.
		gudtGoukei.decTAXKIN = fncCheck_CLng(txtTAX.Text)

		gudtGoukei.decTKKEI = gudtGoukei.decTDKEI
		gudtGoukei.decTKKEIS = gudtGoukei.decTDKEIS
		gudtGoukei.decTKKEIN = gudtGoukei.decTDKEIN
		gudtGoukei.decSZEI_TAISYO_K = gudtGoukei.decSZEI_TAISYO_D

		gudtGoukei.decTPKEIN = 0

		gudtGoukei.decTAXKKIN = gudtGoukei.decTAXKIN

		Call subTotal_ALL()

	End Sub

	''' <summary>
	''' Fills blank footer boxes with "0", then computes total = cost total + tax + shipping −
	''' discount. For example, 10,000 + 800 + 500 − 200 = 11,100. The total box is updated only when
	''' gblnUse is set, but mlng総合計額 is always updated.
	''' </summary>
	Private Sub subTotal_ALL()
		Dim lngTDKEI, lngNebik, lngTAXKIN, lngUNSOU As Long
		Dim lngTKKEI As Long

		lngTDKEI = 0
		lngTAXKIN = 0
		lngUNSOU = 0
		lngNebik = 0

		With Me
			If .lblTDkei.Text = "" Then .lblTDkei.Text = "0"
			If .txtUnsou.Text = "" Then .txtUnsou.Text = "0"
			If .txtNEBIK.Text = "" Then .txtNEBIK.Text = "0"
			If .txtTAX.Text = "" Then .txtTAX.Text = "0"
			lngTDKEI = fncCheck_CLng(.lblTDkei.Text)
			lngUNSOU = fncCheck_CLng(.txtUnsou.Text)
			lngNebik = fncCheck_CLng(.txtNEBIK.Text)
			lngTAXKIN = fncCheck_CLng(.txtTAX.Text)

			lngTKKEI = lngTDKEI + lngTAXKIN + lngUNSOU - lngNebik
			If gblnUse = True Then
				.txtGoukei.Text = Format(lngTKKEI, "##,###,###,##0")
			End If
		End With

		gudtGoukei.decSORYO = lngUNSOU
		gudtGoukei.decNEBIKI = lngNebik
		mlng総合計額 = lngTKKEI

	End Sub

#End Region

End Class
