Imports System.Reflection
Imports GrapeCity.Win.MultiRow
Imports Xunit

'--- frmH0301NS (ＥＯＳ仕入伝票入力): frmH0302NS の F5 で開き、開いた画面を gqueForm の中で動かす
Public Class EosFormTests

    Private Const C_HDATE As Integer = 20240401         '発注日
    ''' <summary>
    ''' Failure caught inside the queued callback. It is kept here so that subOpen0301 can throw it
    ''' on the test's own path once the screen has closed.
    ''' </summary>
    Private mex As Exception

    '--- 発注伝票 (店舗 1, 仕入先 10, 区分 1): 行 1 りんごジュース 10 個, 行 2 コップ 5 個
    Private Sub subSeedOrder(ByVal intDenp As Integer, Optional ByVal intS_DATE As Integer = C_HDATE)
        fncSQL("INSERT INTO HACYT (KAISYA, S_DATE, TENPO, KUBN, SIIRE, DENP, TANTO) VALUES (1, " & intS_DATE & ", 1, 1, 10, " & intDenp & ", 1); " & _
               "INSERT INTO HACYM (KAISYA, S_DATE, TENPO, KUBN, SIIRE, DENP, GYO, TANTO, BUMON, JAN, DKIN, DKINS, UKIN, UKINS, KOSU, NDATE, MEMO1) VALUES " & _
               " (1, " & intS_DATE & ", 1, 1, 10, " & intDenp & ", 1, 1, 1, 4901234567894, 100, 110, 150, 165, 10, 20240405, '至急')," & _
               " (1, " & intS_DATE & ", 1, 1, 10, " & intDenp & ", 2, 1, 2, 4909999999996, 50, 55, 80, 88, 5, 20240405, ' ')")
    End Sub

    '--- 次に開く frmH0301NS を act で動かす (失敗は mex に取り、画面は必ず閉じる)
    Private Sub subOn0301(ByVal act As Action(Of frmH0301NS))
        ' Clears any failure left by an earlier visit, so a stale exception cannot fail this one.
        mex = Nothing
        ' The action waits in gqueForm until a form opens, so it has to be queued before the key
        ' that opens frmH0301NS.
        gqueForm.Enqueue(Sub(f As Form)
                             Try
                                 Call subPump(200)
                                 act(CType(f, frmH0301NS))
                             Catch ex As Exception
                                 ' Caught instead of thrown, so that Finally can still close the
                                 ' screen and subOpen0301 can report the failure afterwards.
                                 mex = ex
                             Finally
                                 ' If act did not close the screen itself, setting DialogResult
                                 ' closes it, so the key call in subOpen0301 returns instead of
                                 ' waiting.
                                 If f.Visible Then f.DialogResult = DialogResult.Cancel
                             End Try
                         End Sub)
    End Sub

    '--- F5 で frmH0301NS を開き、閉じるまで待つ
    Private Sub subOpen0301(ByVal frm As frmH0302NS)
        ' Function key 5 opens frmH0301NS. By the time this call returns, the queued action has
        ' run and the screen is closed.
        Call subKey(frm, 5)
        ' Wraps the failure so the message names the screen, and keeps the caught exception as
        ' InnerException.
        If mex IsNot Nothing Then Throw New Exception("frmH0301NS: " & mex.Message, mex)
    End Sub


    '--- 一覧ダイアログで strCol = objValue の行を選んで ＯＫ
    Private Sub subPickRow(ByVal dlg As Form, ByVal strCol As String, ByVal objValue As Object)
        ' Takes the dialog's first grid. CDec on both sides lets an Integer argument match the
        ' cell whatever numeric type it holds, for example 20240402 against S_DATE.
        Dim grd As DataGridView = fncAll(dlg).OfType(Of DataGridView).First
        For Each row As DataGridViewRow In grd.Rows
            ' The loop does not stop at the first match, so if several rows match, the last one
            ' becomes current.
            If CDec(row.Cells(strCol).Value) = CDec(objValue) Then grd.CurrentCell = row.Cells(strCol)
        Next
        fncAll(dlg).OfType(Of Button).First(Function(b) b.Text = "ＯＫ").PerformClick()
    End Sub

    <Fact>
    Public Sub Receive_OrderByNumber_F12SavesSlipAndReceivedQty()
        Call subSeed()
        Call subSeedOrder(7001)
        Dim frm As frmH0302NS = fncOpenMain()
        Try
            Call subOn0301(Sub(f)
                               f.txtH_Denp.Text = "7001"
                               Call subPress(f.txtH_Denp, Keys.Enter)
                               Assert.Equal(2, f.mrsMeisai.RowCount)
                               Assert.Equal(10D, CDec(f.mrsMeisai(0, "KOSU").Value))
                               Assert.Equal("りんごジュース", f.mrsMeisai(0, "JAN_NM").Value)
                               f.mrsMeisai.Focus()
                               f.mrsMeisai.CurrentCellPosition = New CellPosition(0, "TEISEI")
                               Call subTypeKeys(f.mrsMeisai, "6")
                               '打った数字が編集欄に見える (中の TextBox が上下ボタンの下に隠れない)
                               Dim txtEdit As TextBoxBase = f.mrsMeisai.EditingControl.Controls.OfType(Of TextBoxBase).First
                               Assert.Equal("6", txtEdit.Text)
                               Assert.True(f.mrsMeisai.EditingControl.Controls.Cast(Of Control).All(Function(c) c Is txtEdit OrElse c.Left >= txtEdit.Right))
                               Call subTypeKeys(f.mrsMeisai, vbCr)
                               Call subTick(f.mrsMeisai, 1, "chkDelete")
                               Assert.Equal(1, CInt(f.mrsMeisai(1, "chkDelete").Value))
                               Call subType(f.txtDenp, "8001")
                               ' F実行 saves slip 8001. No recorded message means the save passed
                               ' every check.
                               Call subKey(f, F実行)
                               Assert.Empty(glstMsg)

                               '残りを受ける: 開いている数 (発注 - 入荷済) が出る
                               f.txtH_Denp.Text = "7001"
                               Call subPress(f.txtH_Denp, Keys.Enter)
                               Assert.Equal(4D, CDec(f.mrsMeisai(0, "KOSU").Value))
                               Assert.StartsWith("発注数:10", f.mrsMeisai(0, "KOSU").ToolTipText)
                               Assert.Equal(5D, CDec(f.mrsMeisai(1, "TEISEI").Value))
                               ' Slip 8002 takes the rest: 4 + 5 = 9 units.
                               Call subType(f.txtDenp, "8002")
                               Call subKey(f, F実行)
                               Assert.Empty(glstMsg)
                               Call subKey(f, F終了)
                               Assert.False(f.Visible)
                           End Sub)
            Call subOpen0301(frm)
            Assert.Equal(1D, fncDec("SELECT COUNT(*) FROM SITZT WHERE KAISYA = 1 AND DENP = 8001 AND DELDATE = 0"))
            Assert.Equal(6D, fncDec("SELECT SUM(KOSU) FROM SITZM WHERE KAISYA = 1 AND DENP = 8001 AND DELDATE = 0"))
            Assert.Equal(600D, fncDec("SELECT TDKEIN FROM SITZT WHERE KAISYA = 1 AND DENP = 8001 AND DELDATE = 0"))
            Assert.Equal(7001D, fncDec("SELECT HDENP FROM SITZM WHERE KAISYA = 1 AND DENP = 8001 AND GYO = 1"))
            Assert.Equal(9D, fncDec("SELECT SUM(KOSU) FROM SITZM WHERE KAISYA = 1 AND DENP = 8002 AND DELDATE = 0"))
            Assert.Equal(10D, fncDec("SELECT SIKOSU FROM HACYM WHERE KAISYA = 1 AND DENP = 7001 AND GYO = 1"))
            Assert.Equal(8002D, fncDec("SELECT SIDENP FROM HACYM WHERE KAISYA = 1 AND DENP = 7001 AND GYO = 1"))
            Assert.Equal(fncDec("SELECT to_char(current_date, 'YYYYMMDD')::int"), fncDec("SELECT SIENDDATE FROM HACYM WHERE KAISYA = 1 AND DENP = 7001 AND GYO = 1"))
            Assert.Equal(5D, fncDec("SELECT SIKOSU FROM HACYM WHERE KAISYA = 1 AND DENP = 7001 AND GYO = 2"))
        Finally
            frm.Close()
        End Try
    End Sub

    '--- 発注伝票の検索 (F11): 無い伝票・別の発注日にもある番号・全て入荷済は断られ、F11 で選べば読める
    <Fact>
    Public Sub Receive_Refusals_AndF11OrderSearch()
        Call subSeed()
        Call subSeedOrder(7002)
        ' The same order number 7002 placed on a second order date, for the duplicate refusal
        ' below.
        Call subSeedOrder(7002, 20240402)
        Call subSeedOrder(7006)
        ' Order 7006 is marked fully received (SIKOSU = KOSU), and slip 9002 is written for today
        ' so that saving under that number is refused.
        fncSQL("UPDATE HACYM SET SIKOSU = KOSU, SIDENP = 8060 + GYO WHERE KAISYA = 1 AND DENP = 7006; " & _
               "INSERT INTO SITZT (KAISYA, S_DATE, TENPO, KUBN, SIIRE, DDATE, DENP, SEQ) VALUES " & _
               " (1, to_char(current_date, 'YYYYMMDD')::int, 1, 1, 10, 20240405, 9002, 1)")
        Dim frm As frmH0302NS = fncOpenMain()
        Try
            Call subOn0301(Sub(f)
                               ' Number 7999 has no order behind it, so the screen refuses it.
                               f.txtH_Denp.Text = "7999"
                               Call subPress(f.txtH_Denp, Keys.Enter)
                               Assert.StartsWith("この発注伝票はありません。", glstMsg.Last)
                               ' 7002 matches two order dates, so nothing is loaded and the grid
                               ' stays empty.
                               f.txtH_Denp.Text = "7002"
                               Call subPress(f.txtH_Denp, Keys.Enter)
                               Assert.StartsWith("この発注伝票番号は複数あります。", glstMsg.Last)
                               Assert.Equal(0, f.mrsMeisai.RowCount)

                               ' F検索 opens the search dialog set for orders (gintInDenpNo 33, as
                               ' in DialogsTests). Picking the 20240402 row loads that one of the
                               ' two 7002 orders.
                               gqueForm.Enqueue(Sub(d)
                                                    Assert.Equal(33, CType(d, frmDENP_GET.mFrmDENP_GET).gintInDenpNo)
                                                    Call subPickRow(d, "S_DATE", 20240402)
                                                End Sub)
                               Call subKey(f, F検索)
                               Assert.Equal(2, f.mrsMeisai.RowCount)
                               ' Once an order is loaded, the order number box is locked and the
                               ' delivery date shows 2024/04/05.
                               Assert.Equal("2024/04/05", f.txtDDate.Text)
                               Assert.False(f.txtH_Denp.Enabled)
                               ' 9002 already exists for today, so F実行 is refused and nothing is
                               ' received on 7002.
                               Call subType(f.txtDenp, "9002")
                               Call subKey(f, F実行)
                               Assert.StartsWith("既にこの伝票はあります。", glstMsg.Last)
                               ' F中止 drops the loaded order and empties the grid.
                               Call subKey(f, F中止)
                               Assert.Equal(0, f.mrsMeisai.RowCount)

                               f.txtH_Denp.Text = "7006"
                               Call subPress(f.txtH_Denp, Keys.Enter)
                               Assert.Equal("全て仕入完了となっています", glstMsg.Last)
                               Assert.Equal(1, CInt(f.mrsMeisai(0, "chkDelete").Value))
                               Call subKey(f, F中止)
                               Call subKey(f, F終了)
                           End Sub)
            Call subOpen0301(frm)
            ' Exactly four messages were recorded: no such order, duplicate number, slip exists
            ' and all received. Order 7002 shows no received quantity.
            Assert.Equal(4, glstMsg.Count)
            Assert.Equal(0D, fncDec("SELECT SUM(SIKOSU) FROM HACYM WHERE KAISYA = 1 AND DENP = 7002"))
        Finally
            frm.Close()
        End Try
    End Sub

    '--- F9 未入荷: 店舗・仕入先の未入荷の発注行を選んで明細に足し、F12 で仕入と入荷済数に
    <Fact>
    Public Sub F9_NotYetReceived_PickedLinesSaved()
        Call subSeed()
        Call subSeedOrder(7004)
        Call subSeedOrder(7005, 20240402)
        fncSQL("UPDATE HACYM SET SIKOSU = 4 WHERE KAISYA = 1 AND DENP = 7005 AND GYO = 2")
        Dim frm As frmH0302NS = fncOpenMain()
        Try
            Call subOn0301(Sub(f)
                               ' Key 9 (未入荷) needs a supplier first, so without one it only gives
                               ' a message.
                               Call subKey(f, 9)
                               Assert.StartsWith("仕入先の入力がありません", glstMsg.Last)
                               Call subType(f.txtSiire, "10")
                               gqueForm.Enqueue(Sub(d)
                                                    Dim dtb As DataTable = CType(CType(d, frm未入荷選択).dgvHACY.DataSource, DataTable)
                                                    Assert.Equal(4, dtb.Rows.Count)
                                                    For Each dr As DataRow In dtb.Rows
                                                        dr("選択") = (CInt(dr("DENP")) = 7004 AndAlso CInt(dr("GYO")) = 1) OrElse _
                                                                     (CInt(dr("DENP")) = 7005 AndAlso CInt(dr("GYO")) = 2)
                                                    Next
                                                    CType(d, frm未入荷選択).btnOK.PerformClick()
                                                End Sub)
                               Call subKey(f, 9)
                               Assert.Equal(2, f.mrsMeisai.RowCount)
                               Assert.Equal(1D, CDec(f.mrsMeisai(1, "TEISEI").Value))
                               Call subType(f.txtDenp, "8004")
                               Call subKey(f, F実行)
                               Call subKey(f, F終了)
                           End Sub)
            Call subOpen0301(frm)
            Assert.Equal(1, glstMsg.Count)
            Assert.Equal(2D, fncDec("SELECT COUNT(*) FROM SITZM WHERE KAISYA = 1 AND DENP = 8004 AND DELDATE = 0"))
            Assert.Equal(10D, fncDec("SELECT SIKOSU FROM HACYM WHERE KAISYA = 1 AND DENP = 7004 AND GYO = 1"))
            Assert.Equal(0D, fncDec("SELECT SIKOSU FROM HACYM WHERE KAISYA = 1 AND DENP = 7004 AND GYO = 2"))
            Assert.Equal(5D, fncDec("SELECT SIKOSU FROM HACYM WHERE KAISYA = 1 AND DENP = 7005 AND GYO = 2"))
            Assert.Equal(8004D, fncDec("SELECT SIDENP FROM HACYM WHERE KAISYA = 1 AND DENP = 7005 AND GYO = 2"))
            Assert.NotEqual(0D, fncDec("SELECT SIENDDATE FROM HACYM WHERE KAISYA = 1 AND DENP = 7005 AND GYO = 2"))
        Finally
            frm.Close()
        End Try
    End Sub

    '--- 変更: 全て入荷した発注を F7・F11 で選ぶと、作った仕入伝票が出て、直して F12
    <Fact>
    Public Sub Change_F7F11_SlipFromOrderShownAndUpdated()
        Call subSeed()
        Call subSeedOrder(7003)
        Dim frm As frmH0302NS = fncOpenMain()
        Try
            Call subOn0301(Sub(f)
                               f.txtH_Denp.Text = "7003"
                               Call subPress(f.txtH_Denp, Keys.Enter)
                               Call subType(f.txtDenp, "8003")
                               Call subKey(f, F実行)
                               Assert.Empty(glstMsg)

                               ' F変更 switches to change mode. Picking order 7003 in the search
                               ' dialog then brings back slip 8003, made from it, with a notice,
                               ' instead of the order itself.
                               Call subKey(f, F変更)
                               gqueForm.Enqueue(Sub(d) subPickRow(d, "DENP", 7003))
                               Call subKey(f, F検索)
                               Assert.Equal("既に仕入登録されたデータです。", glstMsg.Last)
                               Assert.Equal("8003", f.txtDenp.Text)
                               Assert.Equal(2, f.mrsMeisai.RowCount)
                               Assert.Equal(10D, CDec(f.mrsMeisai(0, "TEISEI").Value))
                               Call subTypeCell(f.mrsMeisai, 0, "TEISEI", "8")
                               Call subKey(f, F実行)
                               Assert.Equal("伝票番号 : 8003 を変更登録しました。", f.CntFP.mcntFPstrMsg)
                               Call subKey(f, F終了)
                           End Sub)
            Call subOpen0301(frm)
            Assert.Equal(1, glstMsg.Count)
            Assert.Equal(1D, fncDec("SELECT COUNT(*) FROM SITZT WHERE KAISYA = 1 AND DENP = 8003 AND DELDATE = 0"))
            Assert.Equal(13D, fncDec("SELECT SUM(KOSU) FROM SITZM WHERE KAISYA = 1 AND DENP = 8003 AND DELDATE = 0"))
            Assert.Equal(800D, fncDec("SELECT DKEIN FROM SITZM WHERE KAISYA = 1 AND DENP = 8003 AND DELDATE = 0 AND GYO = 1"))
        Finally
            frm.Close()
        End Try
    End Sub

    '--- Shift+F1 担当者一覧, Shift+F3 印刷済に, Shift+F5 画面項目設定 (XML に保存して画面へ), F3 取消
    <Fact>
    Public Sub ShiftKeys_StaffPrintFlagSettings_F3Clear()
        Call subSeed()
        Call subSeedOrder(7007)
        ' Staff 2 has password 0 and staff 3 has password 123. Slip 9001 is written with DENPR 1
        ' so that Shift+F3 has something to clear.
        fncSQL("INSERT INTO TANTO (KAISYA, CD, NM, PASSWORD) VALUES (1, 2, '鈴木', 0), (1, 3, '佐藤', 123); " & _
               "INSERT INTO SITZT (KAISYA, S_DATE, TENPO, KUBN, SIIRE, DDATE, DENP, SEQ, TNMTNO, DENPR) VALUES (1, 20240401, 1, 1, 10, 20240401, 9001, 1, 1, 1)")
        ' The screen settings XML is read first and written back in Finally, since F設定 below saves
        ' into it.
        Dim strXml As String = IO.Path.Combine(Application.StartupPath, "INI", "H0301MT_仕入入力.xml")
        Dim strOld As String = IO.File.ReadAllText(strXml)
        Dim frm As frmH0302NS = fncOpenMain()
        Try
            Call subOn0301(Sub(f)
                               gqueForm.Enqueue(Sub(d) subPickRow(d, "CD", 2))
                               ' Key 13 is Shift+F1 (12 + 1, as in ControlsTests). Staff 2, whose
                               ' password is 0, is picked with only the list dialog queued, and
                               ' the header shows 00002 and 鈴木.
                               Call subKey(f, 13)
                               Assert.Equal("00002", f.CntHP.mcntHP_NAME(8))
                               Assert.Equal("鈴木", f.CntHP.mcntHP_NAME(9))
                               ' Staff 3 has a password, so a second dialog is queued for it.
                               ' Entering 999 instead of 123 is refused, and 鈴木 stays as the
                               ' staff.
                               gqueForm.Enqueue(Sub(d) subPickRow(d, "CD", 3))
                               gqueForm.Enqueue(Sub(d)
                                                    fncAll(d).OfType(Of TextBox).First.Text = "999"
                                                    fncAll(d).OfType(Of Button).First(Function(b) b.Text = "ＯＫ").PerformClick()
                                                End Sub)
                               Call subKey(f, 13)
                               Assert.StartsWith("パスワードが違います。", glstMsg.Last)
                               Assert.Equal("鈴木", f.CntHP.mcntHP_NAME(9))

                               ' Shift+F3 asks first (the recorded message) and then clears the
                               ' print flag, which is checked on slip 9001 after the screen
                               ' closes.
                               Call subKey(f, F印刷ｸﾘｱ)
                               Assert.StartsWith("伝票印刷対象となっているデータを", glstMsg.Last)
                               Assert.Equal(" 伝票印刷対象データを対象外に変更しました", f.CntFP.mcntFPstrMsg)

                               ' F設定 opens the item grid. Renaming item No 9 to メモ : shows at once
                               ' on lblBiko and is saved to the XML.
                               gqueForm.Enqueue(Sub(d)
                                                    Dim dtb As DataTable = CType(CType(d, frmH0301NS_設定).dgv項目.DataSource, DataTable)
                                                    dtb.Select("No = 9")(0)("項目名") = "メモ :"
                                                    CType(d, frmH0301NS_設定).btnOK.PerformClick()
                                                End Sub)
                               Call subKey(f, F設定)
                               Assert.Equal("メモ :", f.lblBiko.Text)

                               ' Loading 7007 and pressing F中止 must empty the grid and unlock and
                               ' clear the order number box.
                               f.txtH_Denp.Text = "7007"
                               Call subPress(f.txtH_Denp, Keys.Enter)
                               Assert.Equal(2, f.mrsMeisai.RowCount)
                               Call subKey(f, F中止)
                               Assert.Equal(0, f.mrsMeisai.RowCount)
                               Assert.True(f.txtH_Denp.Enabled)
                               Assert.Equal("", f.txtH_Denp.Text)
                               Call subKey(f, F終了)
                           End Sub)
            Call subOpen0301(frm)
            Assert.Contains("メモ :", IO.File.ReadAllText(strXml, Text.Encoding.Default))
            Assert.Equal(0D, fncDec("SELECT DENPR FROM SITZT WHERE KAISYA = 1 AND DENP = 9001"))
            ' No slip other than 9001 exists, so none of these keys saved a slip.
            Assert.Equal(0D, fncDec("SELECT COUNT(*) FROM SITZT WHERE KAISYA = 1 AND DENP <> 9001"))
        Finally
            frm.Close()
            IO.File.WriteAllText(strXml, strOld)
        End Try
    End Sub

    '--- 明細にフォーカスがある時の F12 / F3 / F1 (KeyPreview のフォームが先に受け、同じキーが明細にも届く)
    <Fact>
    Public Sub FKeys_FromGrid_SaveClearAndReturn()
        Call subSeed()
        Call subSeedOrder(7009)
        Call subSeedOrder(7010)
        Dim exKey As Exception = Nothing
        ' Exceptions from WinForms event handlers reach Application.ThreadException and not the
        ' test. Keeping them here lets the test fail on them once the screen has closed.
        Dim hdlKey As New Threading.ThreadExceptionEventHandler(Sub(o, ev) exKey = ev.Exception)
        AddHandler Application.ThreadException, hdlKey
        Dim frm As frmH0302NS = fncOpenMain()
        Try
            Call subOn0301(Sub(f)
                               For Each enmKey As Keys In {Keys.F12, Keys.F3}
                                   f.txtH_Denp.Text = If(enmKey = Keys.F12, "7009", "7010")
                                   Call subPress(f.txtH_Denp, Keys.Enter)
                                   Call subType(f.txtDenp, "8009")
                                   f.mrsMeisai.Focus()
                                   f.mrsMeisai.CurrentCellPosition = New CellPosition(1, "chkDelete")
                                   Call subSendKey(f.mrsMeisai, enmKey)
                                   ' Each key must leave the screen open with the grid emptied,
                                   ' whether the slip was saved or cleared.
                                   Assert.True(f.Visible)
                                   Assert.Equal(0, f.mrsMeisai.RowCount)
                               Next
                               ' F1 from the grid closes the screen, which the check on visible
                               ' frmH0301NS forms confirms.
                               Call subSendKey(f.mrsMeisai, Keys.F1)
                           End Sub)
            Call subOpen0301(frm)
            Assert.Null(exKey)
            Assert.Empty(glstMsg)
            Assert.False(Application.OpenForms.OfType(Of frmH0301NS).Any(Function(f) f.Visible))
            Assert.Equal(15D, fncDec("SELECT SUM(KOSU) FROM SITZM WHERE KAISYA = 1 AND DENP = 8009 AND DELDATE = 0"))
            Assert.Equal(0D, fncDec("SELECT SUM(SIKOSU) FROM HACYM WHERE KAISYA = 1 AND DENP = 7010"))
            ' The main screen must still answer keys after the second screen has closed.
            Call subKey(frm, F中止)
            Assert.True(frm.Visible)
        Finally
            RemoveHandler Application.ThreadException, hdlKey
            frm.Close()
        End Try
    End Sub

    '--- F1 で戻った主画面はそのまま使え、もう一度 F5 で開いた画面でも受け入れられる
    <Fact>
    Public Sub F1_BackToMain_MainSavesAndReentryWorks()
        Call subSeed()
        Call subSeedOrder(7008)
        Dim frm As frmH0302NS = fncOpenMain()
        Try
            ' Opens frmH0301NS and leaves it at once with F1, before the main screen does any
            ' work.
            Call subOn0301(Sub(f) subKey(f, F終了))
            Call subOpen0301(frm)

            ' The main screen enters slip 5001 by hand, 3 units of JAN 4901234567894. Its DKEIN,
            ' checked below, is 3 × 100 = 300.
            Call subType(frm.txtSiire, "10")
            frm.txtDenp.Text = "5001"
            Call subPress(frm.txtDenp, Keys.Enter)
            Call subTypeCell(frm.mrsMeisai, 0, "JAN", "4901234567894")
            Call subTypeCell(frm.mrsMeisai, 0, "KOSU", "3")
            Call subKey(frm, F実行)

            ' A second F5 visit must still receive order 7008, here as slip 8008 with all 15
            ' units.
            Call subOn0301(Sub(f)
                               f.txtH_Denp.Text = "7008"
                               Call subPress(f.txtH_Denp, Keys.Enter)
                               Call subType(f.txtDenp, "8008")
                               Call subKey(f, F実行)
                               Call subKey(f, F終了)
                           End Sub)
            Call subOpen0301(frm)

            ' A later hand entry, 2 units of JAN 4909999999996, gives DKEIN 2 × 50 = 100 on slip
            ' 5002.
            Call subType(frm.txtSiire, "10")
            frm.txtDenp.Text = "5002"
            Call subPress(frm.txtDenp, Keys.Enter)
            Call subTypeCell(frm.mrsMeisai, 0, "JAN", "4909999999996")
            Call subTypeCell(frm.mrsMeisai, 0, "KOSU", "2")
            Call subKey(frm, F実行)

            Assert.Empty(glstMsg)
            ' One assert covers each of the three saves: both hand slips and the slip from the
            ' order, with no message recorded on the way.
            Assert.Equal(300D, fncDec("SELECT DKEIN FROM SITZM WHERE KAISYA = 1 AND DENP = 5001 AND DELDATE = 0"))
            Assert.Equal(15D, fncDec("SELECT SUM(KOSU) FROM SITZM WHERE KAISYA = 1 AND DENP = 8008 AND DELDATE = 0"))
            Assert.Equal(100D, fncDec("SELECT DKEIN FROM SITZM WHERE KAISYA = 1 AND DENP = 5002 AND DELDATE = 0"))
            Assert.Equal(1D, fncDec("SELECT COUNT(*) FROM SITZT WHERE KAISYA = 1 AND DENP = 5002 AND DELDATE = 0"))
        Finally
            frm.Close()
        End Try
    End Sub

End Class
