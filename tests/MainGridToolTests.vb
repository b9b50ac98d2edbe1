Imports System.Reflection
Imports Xunit

'--- frmH0302NS (仕入入力) の明細の検索・EOS・簡易登録、F10 / Shift+F7 / Shift+F5、原価変更
Public Class MainGridToolTests

    '--- subSeed に加えて EOS コードとその他名 (オプション) の行を入れる
    Private Shared Sub subSeedTool(ByVal ParamArray intOption() As Integer)
        ' On top of the common seed, product 4901111111118 is removed so it starts unregistered,
        ' and EOS code 12345 of supplier 10 maps to the apple juice JAN.
        Call subSeed()
        fncSQL("DELETE FROM EOSCD WHERE KAISYA = 1; DELETE FROM SYOHN WHERE KAISYA = 1 AND CD = 4901111111118; " & _
               "INSERT INTO EOSCD (KAISYA, TENPO, SIIRE, EOSCD, JAN) VALUES (1, 1, 10, 12345, 4901234567894)")
        ' Each option number adds an SNAME row with MAIN 999 and VALUE1 1; with no arguments none
        ' are added, and subSeed has already cleared SNAME.
        For Each intSub As Integer In intOption
            fncSQL("INSERT INTO SNAME (KAISYA, MAIN, SUB, VALUE1) VALUES (1, 999, " & intSub & ", 1)")
        Next
    End Sub

    '--- 仕入先 10・伝票番号を入れて明細へ
    Private Shared Function fncOpenSlip(ByVal intDenp As Integer) As frmH0302NS
        ' The supplier is typed through subType so its validation runs; the slip number is set
        ' directly and committed by an Enter KeyDown.
        Dim frm As frmH0302NS = fncOpenMain()
        Call subType(frm.txtSiire, "10")
        frm.txtDenp.Text = intDenp.ToString
        Call subPress(frm.txtDenp, Keys.Enter)
        Return frm
    End Function

    '--- ダイアログの非公開フィールド (WithEvents は "_" 付き)
    Private Shared Function fncField(ByVal frm As Form, ByVal strName As String) As Object
        Const C_FLAG As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        ' If takes the plain field name first and falls back to the underscore-prefixed field that
        ' backs a WithEvents member; when neither exists, GetValue on Nothing throws.
        Return If(frm.GetType.GetField(strName, C_FLAG), frm.GetType.GetField("_" & strName, C_FLAG)).GetValue(frm)
    End Function

    Private Shared Sub subClick(ByVal frm As Form, ByVal strText As String)
        ' Captions must match exactly, full-width characters included, so "ＯＫ" and "OK" are
        ' different buttons.
        Dim btn As Button = fncAll(frm).OfType(Of Button).First(Function(b) b.Text = strText)
        btn.PerformClick()
    End Sub


    '--- 一覧ダイアログで strCol = strValue の行を選んで ＯＫ
    Private Shared Function fncPick(ByVal strCol As String, ByVal strValue As String) As Action(Of Form)
        ' The returned action is queued with gqueForm and runs on the list dialog once it opens;
        ' an empty grid is filled by clicking 検索 first.
        Return Sub(frm)
                   Dim grd As DataGridView = fncAll(frm).OfType(Of DataGridView).First
                   If grd.Rows.Count = 0 Then Call subClick(frm, "検索")
                   Dim row As DataGridViewRow = grd.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells(strCol).Value.ToString = strValue)
                   ' The current cell is set, then the selection cleared and only the matching row
                   ' selected, so exactly one row is selected when ＯＫ is clicked.
                   grd.CurrentCell = row.Cells(0)
                   grd.ClearSelection()
                   row.Selected = True
                   Call subClick(frm, "ＯＫ")
               End Sub
    End Function

    '--- Shift を押したまま F キー (Shift だけの KeyDown で F キー欄が Shift ページになる)
    Private Shared Sub subShiftKey(ByVal frm As Form, ByVal intKey As Integer)
        ' A KeyDown of Shift on the form flips the F-key panel to its Shift page, subKey presses
        ' the key, and the KeyUp of Shift turns the page back.
        Dim mtd As MethodInfo = GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance)
        mtd.Invoke(frm, New Object() {New KeyEventArgs(Keys.ShiftKey Or Keys.Shift)})
        Call subKey(frm, intKey)
        GetType(Control).GetMethod("OnKeyUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, New Object() {New KeyEventArgs(Keys.ShiftKey)})
    End Sub

    '--- 明細のセルへ移る
    Private Shared Sub subGoCell(ByVal frm As frmH0302NS, ByVal intRow As Integer, ByVal strCell As String)
        frm.mrsMeisai.Focus()
        frm.mrsMeisai.CurrentCellPosition = New GrapeCity.Win.MultiRow.CellPosition(intRow, strCell)
        Call subPump(20)
    End Sub

    '--- 断られて残った 1 行目の商品コードを BackSpace で消して打ち直す
    Private Shared Sub subRetype(ByVal frm As frmH0302NS, ByVal strJAN As String)
        frm.mrsMeisai.Focus()
        ' One BackSpace per character of the editing control's text erases the refused code
        ' without leaving the cell; subTypeCell then types the new code into row 0.
        Call subTypeKeys(frm.mrsMeisai, New String(ControlChars.Back, frm.mrsMeisai.EditingControl.Text.Length))
        Call subTypeCell(frm.mrsMeisai, 0, "JAN", strJAN)
    End Sub

    <Fact>
    Public Sub Grid_SearchEosAndQuickRegistration_FillLines()
        Call subSeedTool()
        Dim frm As frmH0302NS = fncOpenSlip(6001)
        Try
            '--- Home: 商品検索で選んだ商品が行に入る
            Call subGoCell(frm, 0, "JAN")
            ' Home in the JAN cell opens product search, and the queued action picks the row whose
            ' CD is 4909999999996.
            gqueForm.Enqueue(fncPick("CD", "4909999999996"))
            Call subPress(frm.mrsMeisai.EditingControl, Keys.Home)
            Assert.Equal("コップ", frm.mrsMeisai(0, "JAN_NM").Value)
            Call subTypeCell(frm.mrsMeisai, 0, "KOSU", "1")

            '--- 部門行でダブルクリック: 部門一覧
            Call subTypeCell(frm.mrsMeisai, 1, "JAN", "0")
            Call subGoCell(frm, 1, "BUMON")
            gqueForm.Enqueue(fncPick("CD", "2"))
            ' The double click is raised on the editing control of the BUMON cell through the
            ' protected OnDoubleClick.
            GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm.mrsMeisai.EditingControl, New Object() {EventArgs.Empty})
            Call subPump(50)
            Assert.Equal(2D, CDec(frm.mrsMeisai(1, "BUMON").Value))
            Call subTypeCell(frm.mrsMeisai, 1, "KOSU", "1")
            Call subTypeCell(frm.mrsMeisai, 1, "DKIN", "10")

            '--- "+": EOS コード → JAN
            Call subGoCell(frm, 2, "JAN")
            ' 12345 followed by numpad + turns the EOS code into JAN 4901234567894 in the same
            ' cell and records the code in the EOS column.
            Call subTypeKeys(frm.mrsMeisai, "12345+")
            Assert.Equal(4901234567894D, CDec(frm.mrsMeisai(2, "JAN").Value))
            Assert.Equal("りんごジュース", frm.mrsMeisai(2, "JAN_NM").Value)
            Assert.Equal("EOSｺｰﾄﾞ: 12345", frm.mrsMeisai(2, "EOS").Value)
            Call subTypeCell(frm.mrsMeisai, 2, "KOSU", "1")

            '--- 未登録の商品: 簡易登録して行を埋める
            gqueForm.Enqueue(Sub(f)
                                 CType(fncField(f, "txtNM"), TextBox).Text = "新茶"
                                 CType(fncField(f, "txtBUMON"), TextBox).Text = "1"
                                 CType(fncField(f, "txtDKIN"), TextBox).Text = "70"
                                 Call subClick(f, "登録")
                             End Sub)
            Call subTypeCell(frm.mrsMeisai, 3, "JAN", "4901111111118")
            ' Registration writes the SYOHN row with cost 70, and department 1 brings in the name
            ' 食品.
            Assert.Equal("新茶", frm.mrsMeisai(3, "JAN_NM").Value)
            Assert.Equal("食品", frm.mrsMeisai(3, "BUMON_NM").Value)
            Assert.Equal(70D, fncDec("SELECT DKIN FROM SYOHN WHERE KAISYA = 1 AND TENPO = 1 AND CD = 4901111111118"))
            Call subTypeCell(frm.mrsMeisai, 3, "KOSU", "2")

            ' F実行 saves the slip; the empty message log shows that no message box appeared.
            Call subKey(frm, F実行)
            Assert.Empty(glstMsg)
            ' Lines in GYO order: departments 2,2,1,1 come from the cup (department 2), the picked
            ' department 2, and department 1 for the last two products.
            Assert.Equal("4909999999996,0,4901234567894,4901111111118", String.Join(",", _
                fncCol("SELECT JAN FROM SITZM WHERE KAISYA = 1 AND DENP = 6001 ORDER BY GYO")))
            Assert.Equal("2,2,1,1", String.Join(",", fncCol("SELECT BUMON FROM SITZM WHERE KAISYA = 1 AND DENP = 6001 ORDER BY GYO")))
            Assert.Equal("1,1,1,2", String.Join(",", fncCol("SELECT KOSU FROM SITZM WHERE KAISYA = 1 AND DENP = 6001 ORDER BY GYO")))
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub Grid_UnknownEosCodeAndCancelledRegistration_AreRefused()
        Call subSeedTool()
        Dim frm As frmH0302NS = fncOpenSlip(6002)
        Try
            Call subGoCell(frm, 0, "JAN")
            ' 99999 has no EOSCD row, so a message box appears, answered Yes by default, and the
            ' EOS column stays empty.
            Call subTypeKeys(frm.mrsMeisai, "99999+")
            Assert.Equal({"このＥＯＳコードはありません"}, glstMsg)
            ' Appending "" turns Nothing into "", so an unset cell and an empty one compare equal.
            Assert.Equal("", frm.mrsMeisai(0, "EOS").Value & "")

            '--- 簡易登録を取り消すと行は入らず、商品も増えない
            Call subRetype(frm, "4901111111118")
            Assert.Equal("JAN", frm.mrsMeisai.CurrentCell.Name)
            Assert.Equal("", frm.mrsMeisai(0, "JAN_NM").Value & "")
            Assert.Equal(0D, fncDec("SELECT COUNT(*) FROM SYOHN WHERE KAISYA = 1 AND CD = 4901111111118"))
            ' Row 0 must hold a valid product so the form can close in Finally.
            Call subRetype(frm, "4901234567894")       ' 閉じられるように直す

            '--- 頭 22 の 12 桁はチェックデジットを付けた 13 桁で引く
            fncSQL("INSERT INTO SYOHN (KAISYA, TENPO, CD, NM, BUMON, SIIRE, DKIN, UKIN) VALUES (1, 1, 2200000000019, '量り売り', 1, 10, 100, 150)")
            ' 220000000001 gets an EAN-13 check digit: weights 1,3 from the left give
            ' 2×1+2×3+1×3=11, and (10−1) mod 10 = 9, so the code becomes 2200000000019, the row
            ' just inserted.
            Call subTypeCell(frm.mrsMeisai, 1, "JAN", "220000000001")
            Assert.Equal(2200000000019D, CDec(frm.mrsMeisai(1, "JAN").Value))
            Assert.Equal("量り売り", frm.mrsMeisai(1, "JAN_NM").Value)
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub WithProductEntryOption_UnregisteredCodeIsRefusedWithoutQuickRegistration()
        ' With option 58 seeded an unknown code only shows 商品 未登録; the queued action would log
        ' "opened …", so the single-message assertion proves no dialog opened.
        Call subSeedTool(58)
        Dim frm As frmH0302NS = fncOpenSlip(6003)
        Try
            gqueForm.Enqueue(Sub(f)
                                 glstMsg.Add("opened " & f.Text)
                                 f.DialogResult = DialogResult.Cancel
                             End Sub)
            Call subTypeCell(frm.mrsMeisai, 0, "JAN", "4901111111118")
            Assert.Equal({"商品 未登録"}, glstMsg)
            Assert.Equal("JAN", frm.mrsMeisai.CurrentCell.Name)
            Call subRetype(frm, "4901234567894")
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub F10AndShiftF7_OpenProductEntryAndPurchaseHistoryOfTheLine()
        Call subSeedTool(58)
        ' 以前の仕入 2 伝票 (5901 は別の商品、5902 は削除済み)
        fncSQL("INSERT INTO SITZT (KAISYA, S_DATE, TENPO, KUBN, SIIRE, DDATE, DENP, SEQ, DELDATE) VALUES " & _
               " (1, 20240110, 1, 1, 10, 20240110, 5900, 1, 0), (1, 20240111, 1, 1, 10, 20240111, 5901, 1, 0), (1, 20240112, 1, 1, 10, 20240112, 5902, 1, 20240113); " & _
               "INSERT INTO SITZM (KAISYA, S_DATE, TENPO, KUBN, SIIRE, DDATE, DENP, SEQ, GYO, JAN, KOSU, DKIN, DELDATE) VALUES " & _
               " (1, 20240110, 1, 1, 10, 20240110, 5900, 1, 1, 4901234567894, 5, 98, 0), (1, 20240111, 1, 1, 10, 20240111, 5901, 1, 1, 4909999999996, 1, 50, 0)," & _
               " (1, 20240112, 1, 1, 10, 20240112, 5902, 1, 1, 4901234567894, 9, 99, 20240113)")
        ' Seeded history: 5900 holds the same product and is live, 5901 holds another product, and
        ' 5902 holds the same product but has DELDATE set; only 5900 should be listed.
        Dim frm As frmH0302NS = fncOpenSlip(6101)
        Try
            Call subTypeCell(frm.mrsMeisai, 0, "JAN", "4901234567894")
            Call subTypeCell(frm.mrsMeisai, 0, "KOSU", "3")

            '--- Shift+F7: 今の行の商品の仕入履歴
            Dim strDenp As String = ""
            ' The action reads the DENP column of the history grid into strDenp before cancelling
            ' the dialog.
            gqueForm.Enqueue(Sub(f)
                                 Dim grd As DataGridView = fncAll(f).OfType(Of DataGridView).First
                                 strDenp = String.Join(",", grd.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("DENP").Value.ToString))
                                 f.DialogResult = DialogResult.Cancel
                             End Sub)
            Call subShiftKey(frm, F履歴)
            Assert.Equal("5900", strDenp)

            '--- F10: 商品マスタ登録がその商品で開く
            Dim strNM As String = ""
            gqueForm.Enqueue(Sub(f)
                                 ' The product entry dialog's code and name boxes are read before
                                 ' it is cancelled, showing it opened on the current line's
                                 ' product.
                                 strNM = CType(fncField(f, "txtJAN"), TextBox).Text & " " & CType(fncField(f, "txtNM"), TextBox).Text
                                 f.DialogResult = DialogResult.Cancel
                             End Sub)
            Call subKey(frm, F商品)
            Assert.Equal("4901234567894 りんごジュース", strNM)
            Assert.Empty(glstMsg)
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ShiftF5_ItemSettingsAreSavedAndApplied()
        Call subSeedTool()
        ' The form's own settings file is copied as bytes and written back in Finally, so the test
        ' leaves it as it was.
        Dim strXml As String = IO.Path.Combine(Application.StartupPath, "INI", "H0302NS_仕入入力.xml")
        Dim bytOld() As Byte = IO.File.ReadAllBytes(strXml)
        Dim frm As frmH0302NS = fncOpenMain()
        Try
            Assert.True(frm.chkItaku.Visible)
            gqueForm.Enqueue(Sub(f)
                                 ' The item grid's DataTable is edited directly: row No 9 gets 初期値
                                 ' 定期便 and row No 3 gets レベル 0.
                                 Dim dtb As DataTable = CType(CType(fncField(f, "dgv項目"), DataGridView).DataSource, DataTable)
                                 dtb.Select("No = 9")(0)("初期値") = "定期便"        ' 備考の初期値
                                 dtb.Select("No = 3")(0)("レベル") = 0               ' 委託仕入を隠す
                                 Call subClick(f, "ＯＫ")
                             End Sub)
            Call subShiftKey(frm, F設定)
            ' An empty queue shows the settings dialog opened and the action ran.
            Assert.Equal(0, gqueForm.Count)
            Assert.Equal("定期便", frm.txtBiko.Text)
            Assert.False(frm.chkItaku.Visible)
            Dim strSaved As String = IO.File.ReadAllText(strXml)
            ' The saved lines are checked in their stored comma-separated form, the initial value
            ' padded to its field width.
            Assert.Contains("<Xml備考>備考 :,0001,0001,0006,0001,00000,     定期便,", strSaved)
            Assert.Contains("<Xml委託仕入>委託仕入,0000,", strSaved)
        Finally
            frm.Close()
            IO.File.WriteAllBytes(strXml, bytOld)
        End Try
    End Sub

    <Fact>
    Public Sub CostChange_F12AppliesNewCostToMovesInTheDateRangeOnly()
        ' With option 307 seeded, the cost change check box is shown once the supplier is entered.
        Call subSeedTool(307)
        ' Three stock moves: the apple juice in January and in March, and the cup in January.
        fncSQL("DELETE FROM IDO WHERE KAISYA = 1; INSERT INTO IDO (KAISYA, TENPO, DDATE, JAN, KOSU, DKIN) VALUES " & _
               " (1, 1, 20240110, 4901234567894, 1, 100), (1, 1, 20240301, 4901234567894, 1, 100), (1, 1, 20240110, 4909999999996, 1, 50)")
        Dim frm As frmH0302NS = fncOpenMain()
        Try
            Call subType(frm.txtSiire, "10")
            Assert.True(frm.chk原価変更.Visible)
            ' Checking the box opens the date range dialog; the action sets 1 to 31 January and
            ' clicks OK, and the labels then show the range as yyyy/MM/dd.
            gqueForm.Enqueue(Sub(f)
                                 CType(fncField(f, "dtpStart"), DateTimePicker).Value = New Date(2024, 1, 1)
                                 CType(fncField(f, "dtpEnd"), DateTimePicker).Value = New Date(2024, 1, 31)
                                 Call subClick(f, "OK")
                             End Sub)
            frm.chk原価変更.Checked = True
            Call subPump(50)
            Assert.Equal("2024/01/01", frm.lbl原価DateStart.Text)
            Assert.Equal("2024/01/31", frm.lbl原価DateEnd.Text)
            frm.txtDenp.Text = "6201"
            Call subPress(frm.txtDenp, Keys.Enter)
            Call subTypeCell(frm.mrsMeisai, 0, "JAN", "4901234567894")
            Call subTypeCell(frm.mrsMeisai, 0, "KOSU", "2")
            Call subTypeCell(frm.mrsMeisai, 0, "DKIN", "120")
            Call subKey(frm, F実行)
            Assert.Empty(glstMsg)
            ' Only the 20240110 move falls inside the range and takes the new cost 120; the March
            ' move keeps 100, and the cup, not on the slip, keeps 50.
            Assert.Equal("20240110:120.00,20240301:100.00", String.Join(",", _
                fncCol("SELECT DDATE || ':' || DKIN FROM IDO WHERE KAISYA = 1 AND JAN = 4901234567894 ORDER BY DDATE")))
            Assert.Equal(50D, fncDec("SELECT DKIN FROM IDO WHERE KAISYA = 1 AND JAN = 4909999999996"))
        Finally
            frm.Close()
        End Try
    End Sub

    ''' <summary>
    ''' One connection fills a DataTable, and the first column of every row is returned as text, in
    ''' the order the query's ORDER BY gives.
    ''' </summary>
    Private Shared Function fncCol(ByVal strSQL As String) As List(Of String)
        Dim lst As New List(Of String)
        Using cnn As New Oracle.DataAccess.Client.OracleConnection(CommDBTests.C_CONNECT)
            cnn.Open()
            Dim dtb As New DataTable
            Using da As New Oracle.DataAccess.Client.OracleDataAdapter(strSQL, cnn)
                da.Fill(dtb)
            End Using
            For Each row As DataRow In dtb.Rows
                lst.Add(row(0).ToString)
            Next
        End Using
        Return lst
    End Function

End Class
