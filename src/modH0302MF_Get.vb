Imports Oracle.DataAccess.Client

Module modH0302MF_Get

    '*****************************************************************************************************
    'NAME           : modH0302MF_Get.vb
    'FUNCTION       : マスター一覧(コンボ用)の取得・画面共通関数・メッセージ
    'FUNCTION 一覧  :
    '       Public Sub subMF_Index_Get_Tenpo/Siire/Tanto/Bumon/Tyouai(Optional cbo)             'マスター一覧取得
    '       Public Function fncGetNM_MyTable(dtb, objCD) As String                               '一覧から名称
    '       Public Function fncCheck_CInt(str) As Integer / fncCheck_CLng(str) As Long           '画面文字→数値
    '       Public Function fncRound(dec, intDigits, intMode) As Decimal                         '端数処理
    '       Public Function fncGet税込額 / fncGet税抜額 / fncGetTaxName                          '消費税
    '       Public Function fncCheckPrinter(str) As String                                       'プリンタ表示
    '       Public Function subShowCalendar(sender, frm) As Boolean                              'カレンダー
    '       Public Function fncCheckJAN_Tool(strJAN, blnChk_Cancel) As Integer                   '商品コード検査
    '*****************************************************************************************************

    '--- マスター一覧 (列 CD, NM : コンボの並び順 = 行の並び順)
    Public gdtbTENPO As New DataTable
    ''' <summary>
    ''' Each subMF_Index_Get_* replaces its table with a new object. A ComboBox bound earlier keeps
    ''' showing the old table until it is bound again.
    ''' </summary>
    Public gdtbSIIRE As New DataTable
    Public gdtbTANTO As New DataTable
    Public gdtbBUMON As New DataTable
    Public gdtbTYOUAI As New DataTable

    '--- メッセージ (画面定義XMLの名称で置き換えられるので変数)
    Public gstrMsg店舗未登録 As String = "店舗 未登録"
    Public gstrMsg部門未登録 As String = "部門 未登録"
    Public gstrMsg部門扱い As String = "部門扱い"
    Public gstrMsg商品未登録 As String = "商品 未登録"
    Public gstrMsg担当者未登録 As String = "担当者 未登録"
    Public gstrMsg税区分不正 As String = "税区分が正しくありません。"
    Public gstrMsg仕入先不一致 As String = "仕入先が違う商品です。よろしいですか？"

    ''' <summary>
    ''' Returned by fncGetNM_MyTable when a name cannot be found. Unlike the gstrMsg values above,
    ''' it is a constant.
    ''' </summary>
    Private Const C_未登録 As String = "未登録"

#Region "マスター一覧"

    '*****************************************************************************************************
    'NAME           : subMF_Index_Get_Tenpo 他
    'FUNCTION       : 会社 gintIni会社 の有効なマスターを コード順に gdtbXXX へ読込
    'PARAMETER      :
    '   I  (cboX)   : 指定時はそのコンボに一覧をセット
    '*****************************************************************************************************
    Public Sub subMF_Index_Get_Tenpo(Optional ByVal cboX As ComboBox = Nothing)
        ' Each wrapper passes a fixed table name into the SQL text. That table must have the
        ' columns KAISYA, CD, NM and DELDATE.
        gdtbTENPO = fncMF_Index_Get("TENPO", cboX)
    End Sub

    Public Sub subMF_Index_Get_Siire(Optional ByVal cboX As ComboBox = Nothing)
        gdtbSIIRE = fncMF_Index_Get("SIIRE", cboX)
    End Sub

    Public Sub subMF_Index_Get_Tanto(Optional ByVal cboX As ComboBox = Nothing)
        gdtbTANTO = fncMF_Index_Get("TANTO", cboX)
    End Sub

    Public Sub subMF_Index_Get_Bumon(Optional ByVal cboX As ComboBox = Nothing)
        gdtbBUMON = fncMF_Index_Get("BUMON", cboX)
    End Sub

    Public Sub subMF_Index_Get_Tyouai(Optional ByVal cboX As ComboBox = Nothing)
        gdtbTYOUAI = fncMF_Index_Get("TYOUAI", cboX)
    End Sub

    Private Function fncMF_Index_Get(ByVal strTable As String, ByVal cboX As ComboBox) As DataTable
        Dim dtb As New DataTable
        ' NVL makes a NULL DELDATE count as not deleted. ORDER BY CD sets the row order, which any
        ' bound combo follows.
        Dim strSQL As String = "SELECT CD, NM FROM " & strTable & _
                               " WHERE KAISYA = :KAISYA AND NVL(DELDATE, 0) = 0 ORDER BY CD"
        Try
            Using cmd As New OracleCommand(strSQL, gobjCommDB.mcnnMate)
                cmd.Parameters.Add(":KAISYA", gintIni会社)
                Using dap As New OracleDataAdapter(cmd)
                    dap.Fill(dtb)
                End Using
            End Using
            ' Renames by position so callers can rely on CD and NM.
            dtb.Columns(0).ColumnName = "CD"
            dtb.Columns(1).ColumnName = "NM"
            For Each dr As DataRow In dtb.Rows
                ' Removes trailing blanks from every name before it is displayed or returned by
                ' fncGetNM_MyTable.
                dr("NM") = dr("NM").ToString.TrimEnd
            Next
            dtb.AcceptChanges()
        Catch ex As Exception
            gobjCommDB.psbログ出力ERR_LOG(gstrPGMID, "fncMF_Index_Get " & strTable & vbCrLf & ex.Message, Nothing)
            ' On error the function returns an empty table that still has CD and NM, so binding
            ' and lookups keep working and names resolve to 未登録.
            dtb = New DataTable
            dtb.Columns.Add("CD", GetType(Long))
            dtb.Columns.Add("NM", GetType(String))
        End Try

        ' Only DisplayMember is set, so the combo's SelectedIndex equals the table row index,
        ' which is code order.
        If cboX IsNot Nothing Then
            With cboX
                .DataSource = dtb
                .DisplayMember = "NM"
            End With
        End If

        Return dtb
    End Function

    '*****************************************************************************************************
    'NAME           : fncGetNM_MyTable
    'FUNCTION       : 一覧からコードの名称を返す (無ければ "未登録")
    '*****************************************************************************************************
    Public Function fncGetNM_MyTable(ByVal dtb As DataTable, ByVal objCD As Object) As String
        Dim lngCD As Long

        ' No table, Nothing or DBNull all give the not-registered text.
        If dtb Is Nothing OrElse objCD Is Nothing OrElse IsDBNull(objCD) Then Return C_未登録
        ' Both sides are compared as Long through fncCheck_CLng, so the Integer 5, the text "5"
        ' and the text "0005" all match CD 5.
        lngCD = fncCheck_CLng(objCD.ToString)

        ' Linear scan, and the first matching row wins.
        For Each dr As DataRow In dtb.Rows
            If fncCheck_CLng(dr("CD").ToString) = lngCD Then
                Return dr("NM").ToString
            End If
        Next

        Return C_未登録
    End Function

#End Region

#Region "数値変換・端数処理"

    '*****************************************************************************************************
    'NAME           : fncCheck_CInt / fncCheck_CLng
    'FUNCTION       : 画面の文字を数値に ("yyyy/MM/dd" → yyyymmdd、"12,345" → 12345、空欄・不正 → 0)
    '*****************************************************************************************************
    Public Function fncCheck_CInt(ByVal strValue As String) As Integer
        Dim lngValue As Long = fncCheck_CLng(strValue)

        ' Values outside the Integer range return 0 instead of overflowing, so "3000000000" gives
        ' 0.
        If lngValue > Integer.MaxValue OrElse lngValue < Integer.MinValue Then Return 0
        Return CInt(lngValue)
    End Function

    Public Function fncCheck_CLng(ByVal strValue As String) As Long
        Dim decValue As Decimal

        If strValue Is Nothing Then Return 0
        ' Slashes and commas are removed first, so " 1,234.9 " becomes "1234.9".
        strValue = strValue.Replace("/", "").Replace(",", "").Trim
        ' Invariant culture makes "." the decimal point, and NumberStyles.Number allows a leading
        ' sign and surrounding blanks. Blank or non-numeric text fails here and gives 0.
        If Not Decimal.TryParse(strValue, Globalization.NumberStyles.Number, _
                                Globalization.CultureInfo.InvariantCulture, decValue) Then Return 0
        ' Truncates toward zero, so 1234.9 gives 1234 and -7.8 gives -7.
        decValue = Decimal.Truncate(decValue)
        ' Decimal's range exceeds Long's, so larger values return 0.
        If decValue > Long.MaxValue OrElse decValue < Long.MinValue Then Return 0
        Return CLng(decValue)
    End Function

    '*****************************************************************************************************
    'NAME           : fncRound
    'FUNCTION       : 小数 intDigits 桁に端数処理 (intMode 0:切捨 1:四捨五入 2:切上、符号は保つ)
    '*****************************************************************************************************
    Public Function fncRound(ByVal decValue As Decimal, ByVal intDigits As Integer, ByVal intMode As Integer) As Decimal
        ' decScale becomes 10 to the power intDigits. A zero or negative intDigits leaves it at 1.
        Dim decScale As Decimal = 1
        Dim decWork As Decimal

        For intI As Integer = 1 To intDigits
            decScale *= 10
        Next
        ' For example, 12.345 with 2 digits gives 1234.5.
        decWork = decValue * decScale

        Select Case intMode
            Case 1      '四捨五入
                ' Halves move away from zero, so 1234.5 becomes 1235 and -1234.5 becomes -1235.
                decWork = Math.Round(decWork, MidpointRounding.AwayFromZero)
            Case 2      '切上
                ' Floor on a negative value moves away from zero (-1234.1 becomes -1235),
                ' mirroring Ceiling on positive values.
                If decWork < 0 Then
                    decWork = Math.Floor(decWork)
                Else
                    decWork = Math.Ceiling(decWork)
                End If
            Case Else   '切捨
                ' Mode 0 and any unlisted mode drop the fraction toward zero.
                decWork = Decimal.Truncate(decWork)
        End Select

        ' Restores the scale, so 1235 / 100 = 12.35.
        Return decWork / decScale
    End Function

#End Region

#Region "消費税"

    '*****************************************************************************************************
    'NAME           : fncGet税込額
    'FUNCTION       : 税抜額 → 税込額 (税率は 部門・日付(yyyymmdd) で消費税マスターから)
    'PARAMETER      :
    '   I  (intHasu): 端数処理 (fncRound の intMode)
    '   I  (intKeta): 結果の小数桁数 (金額 0、単価 2)
    '*****************************************************************************************************
    Public Function fncGet税込額(ByVal decKin As Decimal, ByVal intHasu As Integer, ByVal intBUMON As Integer, _
                                 ByVal intDate As Integer, ByVal intKeta As Integer) As Decimal
        Dim decRate As Decimal = fncGetTaxRate(intBUMON, intDate)

        ' For example, 1000 at 10% gives 1100. At 8%, 999 × 108 / 100 = 1078.92, which mode 0 with
        ' 0 digits makes 1078.
        Return fncRound(decKin * (100 + decRate) / 100, intKeta, intHasu)
    End Function

    '*****************************************************************************************************
    'NAME           : fncGet税抜額
    'FUNCTION       : 税込額 → 税抜額 (税率は fncGet税込額 と同じ)
    '*****************************************************************************************************
    Public Function fncGet税抜額(ByVal decKin As Decimal, ByVal intHasu As Integer, ByVal intBUMON As Integer, _
                                 ByVal intDate As Integer) As Decimal
        Dim decRate As Decimal = fncGetTaxRate(intBUMON, intDate)

        ' The result is always rounded to 0 decimals. For example, 1000 at 10% is 909.09…, which
        ' gives 909 with modes 0 and 1 and 910 with mode 2.
        Return fncRound(decKin * 100 / (100 + decRate), 0, intHasu)
    End Function

    '*****************************************************************************************************
    'NAME           : fncGetTaxRate
    'FUNCTION       : 税率(%)  消費税マスター TAXMF の SDATE～EDATE に日付(yyyymmdd、0 は当日)が入る行
    '                 (TAXMF に部門別の税率は無いので部門は使わない)
    '*****************************************************************************************************
    Private Function fncGetTaxRate(ByVal intBUMON As Integer, ByVal intDate As Integer) As Decimal
        Dim objRate As Object

        ' A zero or negative date means today, as a yyyymmdd number.
        If intDate <= 0 Then intDate = CInt(Format(Today, "yyyyMMdd"))
        Try
            Using cmd As New OracleCommand("SELECT RATE FROM TAXMF WHERE KAISYA = :KAISYA" & _
                                           " AND SDATE <= :DDATE AND EDATE >= :DDATE ORDER BY SDATE DESC", gobjCommDB.mcnnMate)
                cmd.Parameters.Add(":KAISYA", gintIni会社)
                cmd.Parameters.Add(":DDATE", intDate)
                ' ExecuteScalar takes the first row. Because of ORDER BY SDATE DESC, the period
                ' with the latest start wins where periods overlap.
                objRate = cmd.ExecuteScalar()
            End Using
        Catch ex As Exception
            gobjCommDB.psbログ出力ERR_LOG(gstrPGMID, "fncGetTaxRate" & vbCrLf & ex.Message, Nothing)
            objRate = Nothing
        End Try

        ' No matching row, a NULL rate or a query error gives a 0% rate, so the converted amount
        ' equals the input after rounding.
        If objRate Is Nothing OrElse IsDBNull(objRate) Then Return 0
        Return CDec(objRate)
    End Function

    '*****************************************************************************************************
    'NAME           : fncGetTaxName
    'FUNCTION       : 税区分の名称 (0:外税 1:内税 2:非課税)
    '*****************************************************************************************************
    Public Function fncGetTaxName(ByVal intTAXKUBN As Integer) As String
        ' Any other code gives an empty name.
        Select Case intTAXKUBN
            Case 0
                Return "外税"
            Case 1
                Return "内税"
            Case 2
                Return "非課税"
            Case Else
                Return ""
        End Select
    End Function

#End Region

#Region "画面部品"

    '*****************************************************************************************************
    'NAME           : fncCheckPrinter
    'FUNCTION       : プリンタ表示 (空欄・プレビュー → プレビューのみ、サーマル → サーマル＋プレビュー、他 → プリンタ名)
    '*****************************************************************************************************
    Public Function fncCheckPrinter(ByVal strPrinter As String) As String
        ' A blank argument falls back to the configured printer.
        If strPrinter = "" Then strPrinter = gstrIniプリンター.Trim

        ' The tests run in this order, so a name containing both プレビュー and サーマル counts as preview
        ' only.
        If strPrinter = "" OrElse strPrinter.Contains("プレビュー") Then
            Return "プレビューのみ"
        ElseIf strPrinter.Contains("サーマル") Then
            Return strPrinter & " ＋プレビュー"
        End If
        Return strPrinter
    End Function

    '*****************************************************************************************************
    'NAME           : subShowCalendar
    'FUNCTION       : 日付テキストの下にカレンダーを出し、選んだ日付("yyyy/MM/dd")をテキストに入れる
    'RETURN-VALUE   : True : 日付を選んだ  False : 取消
    '*****************************************************************************************************
    Public Function subShowCalendar(ByVal sender As Object, ByVal frm As Form) As Boolean
        ' sender must be a Control, otherwise CType throws.
        Dim ctlDate As Control = CType(sender, Control)
        Dim frmCal As New Form
        Dim calX As New MonthCalendar

        With calX
            .MaxSelectionCount = 1
            ' Only text that parses as a date is pre-selected. Other text leaves the calendar's
            ' default selection.
            If IsDate(ctlDate.Text) Then
                .SetDate(CDate(ctlDate.Text))
            End If
            ' Picking a date sets DialogResult, which closes the modal calendar form.
            AddHandler .DateSelected, Sub(s As Object, e As DateRangeEventArgs) frmCal.DialogResult = DialogResult.OK
            ' Enter accepts the current selection and Escape cancels.
            AddHandler .KeyDown, Sub(s As Object, e As KeyEventArgs)
                                     If e.KeyCode = Keys.Enter Then frmCal.DialogResult = DialogResult.OK
                                     If e.KeyCode = Keys.Escape Then frmCal.DialogResult = DialogResult.Cancel
                                 End Sub
        End With

        With frmCal
            .FormBorderStyle = FormBorderStyle.FixedToolWindow
            .Text = "カレンダー"
            .ShowInTaskbar = False
            .KeyPreview = True
            .StartPosition = FormStartPosition.Manual
            .Controls.Add(calX)
            .ClientSize = calX.Size
            ' Places the calendar just below the text control, in screen coordinates.
            .Location = ctlDate.PointToScreen(New Point(0, ctlDate.Height))
        End With

        Try
            ' Any result other than OK, such as Escape or closing the window, returns False and
            ' leaves the text unchanged.
            If frmCal.ShowDialog(frm) <> DialogResult.OK Then Return False
            ' SelectionStart is the picked day, because MaxSelectionCount is 1.
            ctlDate.Text = Format(calX.SelectionStart, "yyyy/MM/dd")
            Return True
        Finally
            ' A form shown with ShowDialog is not disposed when it closes. Finally disposes it on
            ' every path, including the early Return.
            frmCal.Dispose()
        End Try
    End Function

    '*****************************************************************************************************
    'NAME           : fncCheckJAN_Tool
    'FUNCTION       : 商品コードの検査
    'RETURN-VALUE   : -1 : 不正 (blnChk_Cancel が False ならメッセージ)
    '                 0 : JAN  1 : インストアコード(頭 2)  … 管理形式
    '*****************************************************************************************************
    Public Function fncCheckJAN_Tool(ByVal strJAN As String, ByVal blnChk_Cancel As Boolean) As Integer
        Dim lngJAN As Long

        strJAN = strJAN.Trim
        ' Rejects codes longer than 13 characters, text Long.TryParse cannot read, and values of 0
        ' or below. For example, "0" and "-12" both give -1.
        If strJAN.Length > 13 OrElse Not Long.TryParse(strJAN, lngJAN) OrElse lngJAN <= 0 Then
            If blnChk_Cancel = False Then
                MessageBox.Show("商品コードが正しくありません。", "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            Return -1
        End If

        ' A leading "2" is classed as an in-store code. For example, "2012345678901" gives 1 and
        ' "123" gives 0.
        If strJAN.StartsWith("2") Then Return 1
        Return 0
    End Function

#End Region

End Module
