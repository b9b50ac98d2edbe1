Imports System.Reflection
Imports Xunit

'--- frmH0302NS (仕入入力): 印刷 (F9 / F4 / Shift+F3)、マスター参照、カレンダー、F3 / F1
Public Class MainPrintLookupTests

    '--- 伝票を１枚 (明細１行) 入れる: 店舗 1, 仕入先 10, 伝票日付 = 処理日 = 2024/04/01
    Private Sub subSlip(ByVal intKUBN As Integer, ByVal intTNMTNO As Integer, ByVal intDENP As Integer, ByVal intDENPR As Integer, _
                        ByVal decDKINN As Decimal, ByVal decDKEIN As Decimal, ByVal decUKINN As Decimal, ByVal decUKEIN As Decimal)
        ' Builds the key columns both tables share, in this order: company 1, processing date
        ' 20240401, store 1, the given KUBN, supplier 10, slip date 20240401, DENP, and SEQ. {1}
        ' appears twice, so SEQ always equals DENP. For example, subSlip(3, 1, 6003, …) yields "1,
        ' 20240401, 1, 3, 10, 20240401, 6003, 6003".
        Dim strKey As String = String.Format("1, 20240401, 1, {0}, 10, 20240401, {1}, {1}", intKUBN, intDENP)
        fncSQL("INSERT INTO SITZT (KAISYA, S_DATE, TENPO, KUBN, SIIRE, DDATE, DENP, SEQ, TNMTNO, TANTO, DENPR) VALUES (" & _
               strKey & ", " & intTNMTNO & ", 1, " & intDENPR & "); " & _
               "INSERT INTO SITZM (KAISYA, S_DATE, TENPO, KUBN, SIIRE, DDATE, DENP, SEQ, GYO, TANTO, JAN, BUMON, KOSU, DKINN, DKEIN, UKINN, UKEIN) VALUES (" & _
               strKey & ", 1, 1, 4901234567894, 1, 0, " & String.Join(", ", New Decimal() {decDKINN, decDKEIN, decUKINN, decUKEIN}) & ")")
    End Sub

    '--- プレビュー (frmView) の頁を読み、enmResult で閉じる動作
    Private Function fncView(ByVal lstPages As List(Of String), ByVal enmResult As DialogResult) As Action(Of Form)
        ' The returned handler collects the preview's pages into lstPages, one string per page
        ' with its lines joined by LF, before it closes the dialog.
        Return Sub(f As Form)
                   For Each pg In CType(f, frmView).Viewer1.Document.Pages
                       lstPages.Add(String.Join(vbLf, pg.Lines))
                   Next
                   ' Setting DialogResult closes the modal preview. The tests pass Yes to print
                   ' and Cancel to close without printing.
                   f.DialogResult = enmResult
               End Sub
    End Function

    '--- マスター参照 (frmMASTER_GET) で CD の行を選んで ＯＫ
    Private Function fncPick(ByVal lngCD As Long) As Action(Of Form)
        Return Sub(f As Form)
                   ' Takes the first DataGridView placed directly on the lookup form.
                   Dim grd As DataGridView = f.Controls.OfType(Of DataGridView).First
                   For Each row As DataGridViewRow In grd.Rows
                       ' Moves the current cell to each row whose CD matches, so the last matching
                       ' row wins. If no row matches, the current cell stays where the dialog put
                       ' it.
                       If CLng(row.Cells("CD").Value) = lngCD Then grd.CurrentCell = row.Cells("CD")
                   Next
                   ' OK is pressed only after the current cell has been moved, so the chosen row
                   ' is the one the lookup returns.
                   fncButton(f, "ＯＫ").PerformClick()
               End Sub
    End Function

    '--- パスワード画面 (cls共通.mFrmPassWord) に入れて ＯＫ
    Private Function fncPassword(ByVal strPass As String) As Action(Of Form)
        Return Sub(f As Form)
                   ' Fills the first TextBox inside the first Panel of the password form.
                   f.Controls.OfType(Of Panel).First.Controls.OfType(Of TextBox).First.Text = strPass
                   fncButton(f, "ＯＫ").PerformClick()
               End Sub
    End Function

    Private Function fncButton(ByVal f As Form, ByVal strText As String) As Button
        ' Searches only the buttons inside the form's first FlowLayoutPanel. First throws
        ' InvalidOperationException when no button carries strText.
        Return f.Controls.OfType(Of FlowLayoutPanel).First.Controls.OfType(Of Button).First(Function(b) b.Text = strText)
    End Function

    '--- 明細行 (伝票 intDENP の頁の最後の行) の欄 : 行, コード, 名称, 数量, 原単価, 原価金額, 売単価, 売価金額
    Private Function fncDetail(ByVal lstPages As List(Of String), ByVal intDENP As Integer) As String()
        ' Finds the page for a slip by its "伝票番号:" header text. Each slip prints on its own page,
        ' so the page's last line is its last detail row.
        Dim strPage As String = lstPages.First(Function(s) s.Contains("伝票番号:" & intDENP))
        ' Splits the last line on spaces and drops empty entries. This gives index 0 row, 1 code,
        ' 2 name, 3 quantity, 4 cost unit, 5 cost amount, 6 sell unit and 7 sell amount.
        Return strPage.Split(CChar(vbLf)).Last.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    Private Sub subRaise(ByVal ctl As Control, ByVal strOn As String)
        ' Calls the control's protected On… method that takes an EventArgs, found by reflection,
        ' so the form's handlers run as if the user had clicked or committed a choice.
        ctl.GetType.GetMethod(strOn, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, New Type() {GetType(EventArgs)}, Nothing) _
           .Invoke(ctl, New Object() {EventArgs.Empty})
        ' subPump then lets pending UI work run before the test asserts on the result.
        Call subPump(50)
    End Sub

    '*** F9: この端末の印刷対象 (DENPR = 1) をプレビュー、印刷 (Yes) で印刷済に。区分 3/4 の数量は組み直す。
    '    F4: 全端末のモニター (rptMonitor に gdtbMonitor)
    <Fact>
    Public Sub Print_F9PrintsThisTerminalsSlipsAndResetsFlags_F4MonitorListsAllTerminals()
        Call subSeed()
        ' Flagged for printing but belongs to terminal 2. The monitor must list it, and F9 on this
        ' terminal must skip it.
        Call subSlip(1, 2, 6002, 1, 100, 300, 150, 450)         ' 他端末
        Call subSlip(3, 1, 6003, 1, 300, -1200, 450, 0)         ' 値引: 数量 = 1200 / 300
        Call subSlip(4, 1, 6004, 1, 100, 0, 200, -800)          ' 売変: 数量 = 800 / 200
        Call subSlip(1, 1, 6005, 0, 100, 300, 150, 450)         ' 印刷済
        ' The slips above are written straight to the tables before the form opens.
        Dim frm As frmH0302NS = fncOpenMain()
        Try
            '--- 画面から伝票印刷ありで１枚
            Call subType(frm.txtSiire, "10")
            frm.chkPrint.Checked = True
            frm.txtDenp.Text = "6001"
            Call subPress(frm.txtDenp, Keys.Enter)
            Call subTypeCell(frm.mrsMeisai, 0, "JAN", "4901234567894")
            Call subTypeCell(frm.mrsMeisai, 0, "KOSU", "3")
            Call subKey(frm, F実行)
            Assert.Equal(1D, fncDec("SELECT DENPR FROM SITZT WHERE KAISYA = 1 AND DENP = 6001"))

            '--- F4 モニター (閉じる): 全端末の印刷対象、フラグはそのまま
            Dim lstMonitor As New List(Of String)
            ' The viewer handler is queued before F4 so it can read and close the preview that the
            ' key opens.
            gqueForm.Enqueue(fncView(lstMonitor, DialogResult.Cancel))
            Call subKey(frm, Fモニター)
            Dim strMonitor As String = String.Join(vbLf, lstMonitor)
            ' The monitor covers both terminals: 6001, 6003 and 6004 from this one and 6002 from
            ' terminal 2. It leaves out 6005, whose DENPR is 0.
            For Each intDENP As Integer In {6001, 6002, 6003, 6004}
                Assert.Contains("伝票番号:" & intDENP, strMonitor)
            Next
            Assert.DoesNotContain("伝票番号:6005", strMonitor)
            ' Closing with Cancel keeps all four flags, 6001 to 6004, set to 1.
            Assert.Equal(4D, fncDec("SELECT COUNT(*) FROM SITZT WHERE KAISYA = 1 AND DENPR = 1"))

            '--- F9 伝票印刷 (印刷): この端末の分だけ、伝票ごとに頁
            Dim lstPrint As New List(Of String)
            ' Answering Yes in the preview is what prints and clears the flags.
            gqueForm.Enqueue(fncView(lstPrint, DialogResult.Yes))
            Call subKey(frm, F印刷)
            ' Three pages, one for each of this terminal's flagged slips: 6001, 6003 and 6004.
            Assert.Equal(3, lstPrint.Count)
            Assert.DoesNotContain("伝票番号:6002", String.Join(vbLf, lstPrint))
            Assert.Equal("3", fncDetail(lstPrint, 6001)(3))
            ' Picks the quantity, cost amount and sell amount columns. For KUBN 3 the quantity is
            ' 1200 / 300 = 4, the cost amount stays at its stored -1200, and the sell amount is 4
            ' × 450 = 1,800 even though UKEIN was stored as 0.
            Assert.Equal({"4", "-1,200", "1,800"}, fncDetail(lstPrint, 6003).Where(Function(s, i) i = 3 Or i = 5 Or i = 7))
            ' For KUBN 4 the quantity is 800 / 200 = 4, the cost amount is 4 × 100 = 400 against a
            ' stored DKEIN of 0, and the sell amount keeps its stored -800.
            Assert.Equal({"4", "400", "-800"}, fncDetail(lstPrint, 6004).Where(Function(s, i) i = 3 Or i = 5 Or i = 7))
            Assert.Empty(glstMsg)

            '--- 印刷したこの端末の分だけ印刷済
            Assert.Equal(6002D, fncDec("SELECT DENP FROM SITZT WHERE KAISYA = 1 AND DENPR = 1"))
        Finally
            frm.Close()
        End Try
    End Sub

    '*** F4: 画面から入れた新規伝票は入力順の SEQ を取り、モニターでは伝票ごとに明細がまとまる
    <Fact>
    Public Sub F4_MonitorKeepsEachNewSlipsLinesTogetherInInputOrder()
        Call subSeed()
        Dim frm As frmH0302NS = fncOpenMain()
        Try
            ' 6012 is entered before 6011, so slip number order and input order disagree, and only
            ' input order yields 6012 first.
            For Each strDenp As String In {"6012", "6011"}
                Call subType(frm.txtSiire, "10")
                frm.chkPrint.Checked = True
                frm.txtDenp.Text = strDenp
                Call subPress(frm.txtDenp, Keys.Enter)
                ' Each slip gets two detail rows, which gives the monitor more than one line per
                ' slip to keep together.
                For intRow As Integer = 0 To 1
                    Call subTypeCell(frm.mrsMeisai, intRow, "JAN", "4901234567894")
                    Call subTypeCell(frm.mrsMeisai, intRow, "KOSU", "1")
                Next
                Call subKey(frm, F実行)
            Next
            Dim lstMonitor As New List(Of String)
            gqueForm.Enqueue(fncView(lstMonitor, DialogResult.Cancel))
            Call subKey(frm, Fモニター)
            ' Each header must appear exactly once and in input order. If the slips' lines were
            ' interleaved across pages, the list of matches would repeat a number or change order.
            Assert.Equal({"6012", "6011"}, Text.RegularExpressions.Regex.Matches(String.Join(vbLf, lstMonitor), "伝票番号:(\d+)") _
                .Cast(Of Text.RegularExpressions.Match).Select(Function(m) m.Groups(1).Value))
        Finally
            frm.Close()
        End Try
    End Sub

    '*** Shift+F3: 問い合わせて (No は何もしない) この端末の印刷フラグを消す。F9 で対象がなければその旨
    <Fact>
    Public Sub PrintFlags_ShiftF3AsksThenResets_F9WithNoneSaysSo()
        Call subSeed()
        Call subSlip(1, 1, 6011, 1, 100, 300, 150, 450)
        Call subSlip(1, 2, 6012, 1, 100, 300, 150, 450)
        Dim frm As frmH0302NS = fncOpenMain()
        Try
            ' The queued No answers the confirmation that F印刷ｸﾘｱ shows, so no flag changes.
            gqueMsgAnswer.Enqueue(DialogResult.No)
            Call subKey(frm, F印刷ｸﾘｱ)
            Assert.Equal(2D, fncDec("SELECT COUNT(*) FROM SITZT WHERE KAISYA = 1 AND DENPR = 1"))

            gqueMsgAnswer.Enqueue(DialogResult.Yes)
            Call subKey(frm, F印刷ｸﾘｱ)
            ' glstMsg records the confirmation prompts too, so the second press brings the count
            ' to two.
            Assert.Equal(2, glstMsg.Count)
            Assert.Contains("印刷対象外に変更します", glstMsg(1))
            ' Only this terminal's flags are cleared, which leaves terminal 2's slip 6012.
            Assert.Equal(6012D, fncDec("SELECT DENP FROM SITZT WHERE KAISYA = 1 AND DENPR = 1"))

            ' With nothing left flagged for this terminal, F9 reports that there is nothing to
            ' print instead of opening a preview.
            Call subKey(frm, F印刷)
            Assert.Equal("印刷する伝票はありません。", glstMsg.Last)
        Finally
            frm.Close()
        End Try
    End Sub

    '*** マスター参照 (Home / ダブルクリック / 項目名クリック) とコンボ: コードと名称が入る
    <Fact>
    Public Sub Lookups_HomeDoubleClickAndCombosFillCodeAndName()
        Call subSeed()
        ' Deletes before inserting so the store and 帳合 rows exist exactly once. Supplier 20 points
        ' to 帳合 5 through CYOUAI, which is what lets the supplier lookup also fill the 帳合 fields.
        fncSQL("DELETE FROM TENPO WHERE KAISYA = 1 AND CD = 2; DELETE FROM TYOUAI WHERE KAISYA = 1; " & _
               "INSERT INTO TENPO (KAISYA, CD, NM) VALUES (1, 2, '駅前店'); " & _
               "INSERT INTO TYOUAI (KAISYA, CD, NM) VALUES (1, 5, '中央帳合'); " & _
               "INSERT INTO SIIRE (KAISYA, CD, NM, CYOUAI) VALUES (1, 20, '鈴木物産', 5); " & _
               "INSERT INTO TANTO (KAISYA, CD, NM) VALUES (1, 2, '佐藤')")
        Dim frm As frmH0302NS = fncOpenMain()
        Try
            '--- Home
            gqueForm.Enqueue(fncPick(2))
            Call subPress(frm.txtTenpo, Keys.Home)
            Assert.Equal({"2", "駅前店"}, {frm.txtTenpo.Text, frm.lblTenpoNM.Text})
            gqueForm.Enqueue(fncPick(20))
            Call subPress(frm.txtSiire, Keys.Home)
            ' Picking supplier 20 also fills 帳合 5 and its name from the supplier's CYOUAI.
            Assert.Equal({"20", "鈴木物産", "5", "中央帳合"}, {frm.txtSiire.Text, frm.lblSiireNM.Text, frm.txtTyouai.Text, frm.lblTyouaiNM.Text})
            gqueForm.Enqueue(fncPick(2))
            Call subPress(frm.txtTanto, Keys.Home)
            Assert.Equal({"2", "佐藤"}, {frm.txtTanto.Text, frm.lblTantoNM.Text})

            '--- ダブルクリック / 項目名クリック
            gqueForm.Enqueue(fncPick(1))
            Call subRaise(frm.txtTenpo, "OnDoubleClick")
            Assert.Equal({"1", "本店"}, {frm.txtTenpo.Text, frm.lblTenpoNM.Text})
            gqueForm.Enqueue(fncPick(10))
            Call subRaise(frm.lblSiireCD, "OnClick")
            Assert.Equal({"10", "山田商事"}, {frm.txtSiire.Text, frm.lblSiireNM.Text})
            gqueForm.Enqueue(fncPick(1))
            Call subRaise(frm.txtTanto, "OnDoubleClick")
            Assert.Equal({"1", "担当者"}, {frm.txtTanto.Text, frm.lblTantoNM.Text})

            '--- コンボ (選んだ行のコードと名称)
            frm.cboTenpo.SelectedIndex = 1
            Call subRaise(frm.cboTenpo, "OnSelectionChangeCommitted")
            frm.cboSiire.SelectedIndex = 1
            Call subRaise(frm.cboSiire, "OnSelectionChangeCommitted")
            frm.cboTanto.SelectedIndex = 1
            Call subRaise(frm.cboTanto, "OnSelectionChangeCommitted")
            frm.cboTyouai.SelectedIndex = 0
            Call subRaise(frm.cboTyouai, "OnSelectionChangeCommitted")
            Assert.Equal({"2", "駅前店", "20", "鈴木物産", "2", "佐藤", "5", "中央帳合"}, _
                         {frm.txtTenpo.Text, frm.lblTenpoNM.Text, frm.txtSiire.Text, frm.lblSiireNM.Text, _
                          frm.txtTanto.Text, frm.lblTantoNM.Text, frm.txtTyouai.Text, frm.lblTyouaiNM.Text})
            Assert.Empty(glstMsg)
        Finally
            frm.Close()
            ' Removes the store and 帳合 rows added by this test even when an assertion fails.
            fncSQL("DELETE FROM TENPO WHERE KAISYA = 1 AND CD = 2; DELETE FROM TYOUAI WHERE KAISYA = 1")
        End Try
    End Sub

    '*** Shift+F1: 担当者を選び、パスワード (TANTO.PASSWORD) が合えばヘッダーの担当者が替わる。違えば断る
    <Fact>
    Public Sub StaffChange_ShiftF1ChecksPassword()
        Call subSeed()
        ' Staff 2 is given password 1234 for the check.
        fncSQL("INSERT INTO TANTO (KAISYA, CD, NM, PASSWORD) VALUES (1, 2, '佐藤', 1234)")
        Dim frm As frmH0302NS = fncOpenMain()
        Try
            '--- 違うパスワード: メッセージ、もう一度参照 (取消)、担当者はそのまま
            gqueForm.Enqueue(fncPick(2))
            ' The queue order matches the dialog order: the staff lookup opens first, then the
            ' password prompt.
            gqueForm.Enqueue(fncPassword("9999"))
            Call subKey(frm, F担当)
            Assert.Equal({"パスワードが違います。担当者入力できません"}, glstMsg)
            ' After the rejection the logged-in staff stays at the seed value 1.
            Assert.Equal(1L, glngIni担当者)

            '--- 合うパスワード
            gqueForm.Enqueue(fncPick(2))
            gqueForm.Enqueue(fncPassword("1234"))
            Call subKey(frm, F担当)
            ' Header slot 8 shows the staff code padded to five digits, and slot 9 shows the name.
            Assert.Equal({"00002", "佐藤"}, {frm.CntHP.mcntHP_NAME(8), frm.CntHP.mcntHP_NAME(9)})
            Assert.Equal(2L, glngIni担当者)
            ' The earlier rejection is still the only message, which shows that a successful
            ' change adds none.
            Assert.Single(glstMsg)
        Finally
            frm.Close()
        End Try
    End Sub

    '*** カレンダー (ダブルクリック / 項目名クリック) で選んだ日付が入る。F3 で画面クリア、F1 で閉じる
    <Fact>
    Public Sub Calendar_F3Clears_F1Closes()
        Call subSeed()
        Dim frm As frmH0302NS = fncOpenMain()
        Try
            ' Factory for a dialog handler that sets the calendar to the given date and closes it
            ' with OK.
            Dim actDate = Function(dt As Date) New Action(Of Form)(Sub(f As Form)
                                                                      f.Controls.OfType(Of MonthCalendar).First.SetDate(dt)
                                                                      f.DialogResult = DialogResult.OK
                                                                  End Sub)
            gqueForm.Enqueue(actDate(New Date(2024, 5, 10)))
            Call subRaise(frm.txtSDate, "OnDoubleClick")
            Assert.Equal("2024/05/10", frm.txtSDate.Text)
            gqueForm.Enqueue(actDate(New Date(2024, 5, 9)))
            ' Clicking the slip date label opens the calendar for txtDDate, not for the label.
            Call subRaise(frm.lblDDate, "OnClick")
            Assert.Equal("2024/05/09", frm.txtDDate.Text)

            '--- F3: 入力を捨てて初期画面
            Call subType(frm.txtSiire, "10")
            frm.txtDenp.Text = "7001"
            Call subPress(frm.txtDenp, Keys.Enter)
            Call subTypeCell(frm.mrsMeisai, 0, "JAN", "4901234567894")
            ' F中止 drops the half-entered slip and resets the processing date to today, replacing
            ' the 2024/05/10 picked above.
            Call subKey(frm, F中止)
            Assert.Equal({"", "", ""}, {frm.txtSiire.Text, frm.lblSiireNM.Text, frm.txtDenp.Text})
            Assert.Equal(Format(Today, "yyyy/MM/dd"), frm.txtSDate.Text)
            Assert.Equal(0, frm.mrsMeisai.RowCount)

            '--- F1: 閉じる
            Call subKey(frm, F終了)
            ' Accepts either outcome, because closing may dispose the form or only hide it.
            Assert.True(frm.IsDisposed OrElse Not frm.Visible)
            Assert.Empty(glstMsg)
        Finally
            ' Skips Close when F終了 has already disposed the form.
            If Not frm.IsDisposed Then frm.Close()
        End Try
    End Sub

End Class
