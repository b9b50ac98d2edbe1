' Reads order detail rows and handles the MultiRow detail grid on this form. GetHacyuData looks up
' the order record behind each qualifying detail row through gobjHACY and copies the key and
' detail line into arrays indexed like gudtMeisai. It returns a slip-number label. The grid
' handlers attach key filters to each cell editor as it is shown. The numeric filter limits sign,
' decimal point and digit count to what the current cell allows. Two helpers recolour a row's
' background, and its text by sign.
Imports GrapeCity.Win.MultiRow

Partial Public Class frmH0302NS
	Inherits System.Windows.Forms.Form

#Region "Private Events & Methods"

	''' <summary>
	''' スプレットデータ取得
	''' </summary>
	''' <returns>伝票番号（複数の場合は「 他」付き）、無しの場合は空文字</returns>
	Private Function GetHacyuData() As String

		Dim blnRtn As Boolean = False
		Dim DenpText As String = ""

		Dim Denp As Integer = 0
		' The arrays match gudtMeisai's length, so entries share their source row's index; index 0
		' is never filled because the loop starts at 1, and skipped rows keep default entries.
		ReDim gudtHACY_Key(gudtMeisai.Length)
		ReDim gudtHACY_M(gudtMeisai.Length)

		For i As Integer = 1 To gudtMeisai.Length - 1
			If gudtMeisai(i).intHSDate > 0 And gudtMeisai(i).intHDenp > 0 And gudtMeisai(i).intHGyo > 0 Then
				' The lookup key uses the row's date and slip number, with store and supplier 0
				' and kind 1; the row's line number goes to the fetch.
				gobjHACY.mintKaisya = gintIni会社
				With gobjHACY
					.mudtKey.intKAISYA = gintIni会社
					.mudtKey.intS_DATE = gudtMeisai(i).intHSDate
					.mudtKey.intTENPO = 0
					.mudtKey.intKUBN = 1
					.mudtKey.intSIIRE = 0
					.mudtKey.intDENP = gudtMeisai(i).intHDenp
				End With

				blnRtn = gobjHACY.FncHACYU_DATA_Get(gudtMeisai(i).intHGyo)

				' Results are kept only when the fetch succeeds and exactly one detail line was
				' read.
				If blnRtn = True And gobjHACY.mintM_Raed_Max = 1 Then
					gudtHACY_Key(i) = gobjHACY.mudtKey
					gudtHACY_M(i) = gobjHACY.mudtM(1)

					' The first kept slip number becomes Denp, and any later differing number adds
					' the suffix, so slips 105, 105, 230 give "105 他".
					If Denp = 0 Then Denp = gobjHACY.mudtKey.intDENP
					If Denp = gobjHACY.mudtKey.intDENP Then
					Else
						DenpText = " 他"
					End If
				End If
			End If
		Next

		' Denp stays 0 when no row was kept, giving an empty string.
		If Denp = 0 Then
			Return ""
		Else
			Return Denp.ToString & DenpText
		End If

	End Function

	''' <summary>ヘッダ部用構造体</summary>
	Public Structure XmlData
		''' <summary>帳票名称</summary>
		Public Xml名称 As String
		Public XmlTitle As String
		Public XmlMyPrinter As String
		''' <summary>区分</summary>
		Public Xml区分 As String
		''' <summary>委託仕入</summary>
		Public Xml委託仕入 As String
		''' <summary>特売仕入</summary>
		Public Xml特売仕入 As String
		Public Xml伝票印刷 As String
		''' <summary>店舗</summary>
		Public Xml店舗 As String
		''' <summary>仕入先</summary>
		Public Xml仕入先 As String
		''' <summary>担当者</summary>
		Public Xml担当者 As String
		''' <summary>備考</summary>
		Public Xml備考 As String
		''' <summary>帳合先</summary>
		Public Xml帳合先 As String
		''' <summary>処理日付</summary>
		Public Xml処理日付 As String
		''' <summary>伝票日付</summary>
		Public Xml伝票日付 As String

		''' <summary>伝票番号</summary>
		Public Xml伝票番号 As String

		''' <summary>店舗</summary>
		Public XmlTENPO As String
		''' <summary>部門</summary>
		Public XmlBUMON As String
		''' <summary>仕入先</summary>
		Public XmlSIIRE As String
		''' <summary>商品</summary>
		Public XmlSYOHN As String
		''' <summary>担当者</summary>
		Public XmlTANTO As String

	End Structure


	Private Sub mrsMeisai_EditingControlShowing(sender As Object, e As GrapeCity.Win.MultiRow.EditingControlShowingEventArgs) Handles mrsMeisai.EditingControlShowing

		' The editor control can be shown again for later edits, so each handler is removed before
		' being added to avoid duplicate subscriptions.
		Dim cellControl As System.Windows.Forms.Control = e.Control
		If cellControl Is Nothing Then Exit Sub

		'※グリッドの場合 
		RemoveHandler cellControl.KeyDown, AddressOf EditingControl_KeyDown
		AddHandler cellControl.KeyDown, AddressOf EditingControl_KeyDown
		' ダブルクリックイベントの再設定 
		RemoveHandler cellControl.DoubleClick, AddressOf EditingControl_DoubleClick
		AddHandler cellControl.DoubleClick, AddressOf EditingControl_DoubleClick
		' 数値セルの場合 
		If TypeOf mrsMeisai.CurrentCell Is NumericUpDownCell Then
			' キーイベントハンドラの再設定
			RemoveHandler cellControl.KeyPress, AddressOf EditingControl_KeyPress
			' EditingControl_KeyPress casts the current cell to NumericUpDownCell, so it is
			' attached only for that cell type.
			AddHandler cellControl.KeyPress, AddressOf EditingControl_KeyPress
		End If
	End Sub

	Private Sub EditingControl_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs)

		Dim numCell As NumericUpDownCell = DirectCast(mrsMeisai.CurrentCell, NumericUpDownCell) ' セル

		' Backspace and Enter both pass; Handled is never set for them.
		Select Case e.KeyChar
			Case ControlChars.Back ' BackSpace
			Case ControlChars.Cr ' Enter
				Return
			Case "-"c
				If numCell.Minimum >= 0 Then
					e.Handled = True
				End If
			Case "."c
				If numCell.DecimalPlaces = 0 Then
					e.Handled = True
				End If
			Case Else
				' テキストボックスコントロール
				Dim ctrl As System.Windows.Forms.Control = DirectCast(sender, System.Windows.Forms.Control)
				If ctrl.Text IsNot Nothing Then
					Dim intLen As Integer
					Dim targetStr As String = ctrl.Text
					' The integer part of the text before this key, with commas removed, is
					' compared with Maximum's length: Maximum 9999 and text "12,345" give 5 > 4,
					' so the key is rejected.
					Dim idx As Integer = targetStr.IndexOf("."c)
					If idx >= 0 Then
						targetStr = targetStr.Substring(0, idx)
					End If
					targetStr = targetStr.Replace(",", "")
					intLen = Len(targetStr)
					If intLen > numCell.Maximum.ToString.Length Then
						e.Handled = True
					End If
				End If
		End Select
	End Sub

	''' <summary>
	''' 行背景色変更
	''' </summary>
	Private Sub ChageRowColor(intMRow As Integer, color As System.Drawing.Color)
		Dim sec = mrsMeisai.Rows(intMRow)
		For Each c As GrapeCity.Win.MultiRow.Cell In sec.Cells
			' The gradient is cleared so the flat colour shows, and the disabled colour is set too
			' so disabled cells match.
			c.Style.GradientStyle = GradientStyle.None
			c.Style.BackColor = color
			c.Style.DisabledBackColor = color
		Next
	End Sub

	''' <summary>
	''' 文字の色の設定
	''' </summary>
	Private Sub SetForeColor(intMRow As Integer)

		For Each c As GrapeCity.Win.MultiRow.Cell In mrsMeisai.Rows(intMRow).Cells
			If TypeOf c Is GrapeCity.Win.MultiRow.NumericUpDownCell Then
				' CDec of an empty value gives 0, so empty numeric cells turn black.
				If CDec(c.Value) < 0 Then
					c.Style.ForeColor = Color.Red
				Else
					c.Style.ForeColor = Color.Black
				End If
			End If
		Next c
	End Sub

#End Region

End Class
