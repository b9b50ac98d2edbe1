Imports System.Reflection
Imports GrapeCity.Win.MultiRow
Imports Xunit

'--- frmH0302NS (仕入入力) の新規・変更・削除を画面から動かす
Public Class MainSlipTests

    Private Const C_JAN As String = "4901234567894"      ' りんごジュース 部門 1 原価 100
    Private Const C_CUP As String = "4909999999996"      ' コップ 部門 2 原価 50
    ''' <summary>
    ''' One set costs 2 × 100 + 50 = 250.
    ''' </summary>
    Private Const C_SET As String = "4900000000013"      ' ギフトセット (JAN×2, コップ×1)

    '--- 新規伝票: 仕入先 10、伝票番号 (空欄なら採番)、明細 (JAN, 数量) を入れて F12
    Private Sub subNewSlip(ByVal frm As frmH0302NS, ByVal strDenp As String, ByVal ParamArray strLine() As String)
        ' strLine holds JAN and quantity pairs. An odd count makes strLine(i + 1) run past the
        ' end.
        Call subType(frm.txtSiire, "10")
        frm.txtDenp.Text = strDenp
        Call subPress(frm.txtDenp, Keys.Enter)
        For i As Integer = 0 To strLine.Length - 1 Step 2
            ' i \ 2 maps each pair to a row: (C_JAN, "3", C_CUP, "1") fills rows 0 and 1.
            Call subTypeCell(frm.mrsMeisai, i \ 2, "JAN", strLine(i))
            Call subTypeCell(frm.mrsMeisai, i \ 2, "KOSU", strLine(i + 1))
        Next
        Call subKey(frm, F実行)
    End Sub

    '--- F11 の伝票検索 (frmDENP_GET) で伝票番号 intDenp の行を選んで ＯＫ
    Private Sub subPickSlip(ByVal intDenp As Integer)
        ' Queued before F検索 so the handler can drive the slip search dialog that the key opens.
        gqueForm.Enqueue(Sub(f As Form)
                             Dim grd As DataGridView = f.Controls.OfType(Of DataGridView).First
                             For Each row As DataGridViewRow In grd.Rows
                                 ' Compares DENP as an Integer. When several rows match, the last
                                 ' one becomes current.
                                 If CInt(row.Cells("DENP").Value) = intDenp Then grd.CurrentCell = row.Cells(0)
                             Next
                             Dim btn As Button = fncAll(f).OfType(Of Button).First(Function(b) b.Text = "ＯＫ")
                             btn.PerformClick()
                         End Sub)
    End Sub

    '--- パスワード画面 (frmPassW) に入れて ＯＫ (違うときのメッセージに応答できるよう、押すのは応答の後)
    Private Sub subAnswerPass(ByVal strPass As String)
        gqueForm.Enqueue(Sub(f As Form)
                             fncAll(f).OfType(Of TextBox).First.Text = strPass
                             ' AddressOf evaluates the button lookup now, while BeginInvoke posts
                             ' the click to run after this handler returns.
                             f.BeginInvoke(New Action(AddressOf fncAll(f).OfType(Of Button).First(Function(b) b.Text = "ＯＫ").PerformClick))
                         End Sub)
    End Sub

    '--- 共通設定のスーパーパスワード
    Private Sub subSetSuperPass(ByVal intPass As Integer)
        ' The super password is set in the shared settings object between pfc共通開始 and psb共通終了.
        Dim objCommDB As New clsCommDB.mclsCommDB
        objCommDB.mstrPATH = Application.StartupPath
        objCommDB.pfc共通開始(Nothing)
        objCommDB.Xml初期設定.XmlSuperPassWord = intPass
        objCommDB.psb共通終了()
    End Sub


    '--- 伝票 5001 の 1 行目を発注 7001 の 1 行目 (発注 10、入荷済 3) から入荷したことにする
    Private Sub subLinkOrder()
        ' This must run after slip 5001 is saved, because the UPDATE links the detail row that the
        ' save created. The order line starts with 10 ordered and 3 received.
        fncSQL("INSERT INTO HACYT (KAISYA, S_DATE, TENPO, KUBN, SIIRE, DENP) VALUES (1, 20240101, 1, 1, 10, 7001); " & _
               "INSERT INTO HACYM (KAISYA, S_DATE, TENPO, KUBN, SIIRE, DENP, GYO, JAN, KOSU, SIKOSU) VALUES (1, 20240101, 1, 1, 10, 7001, 1, " & C_JAN & ", 10, 3); " & _
               "UPDATE SITZM SET HSDATE = 20240101, HDENP = 7001, HGYO = 1 WHERE KAISYA = 1 AND DENP = 5001 AND GYO = 1")
    End Sub

    Private Function fncLive(ByVal intDenp As Integer, ByVal strWhere As String) As Decimal
        ' Counts only live detail rows, those with DELDATE = 0. strWhere is appended as raw SQL.
        Return fncDec("SELECT COUNT(*) FROM SITZM WHERE KAISYA = 1 AND DENP = " & intDenp & " AND DELDATE = 0 AND " & strWhere)
    End Function

    '*** 1. 新規: 商品行・部門行・セット商品、採番、F12 で保存して次の伝票へ
    <Fact>
    Public Sub NewSlip_F12SavesLinesAndClears()
        Call subSeed()
        Dim frm As frmH0302NS = fncOpenMain()
        Try
            Call subType(frm.txtSiire, "10")
            Assert.Equal("山田商事", frm.lblSiireNM.Text)
            ' A blank slip number is assigned a number when Enter is pressed.
            frm.txtDenp.Text = ""
            Call subPress(frm.txtDenp, Keys.Enter)
            Dim intDenp As Integer = CInt(frm.txtDenp.Text)
            Assert.True(intDenp > 0)
            '商品行
            Call subTypeCell(frm.mrsMeisai, 0, "JAN", C_JAN)
            Assert.Equal("りんごジュース", frm.mrsMeisai(0, "JAN_NM").Value)
            Call subTypeCell(frm.mrsMeisai, 0, "KOSU", "3")
            Assert.Equal(300D, CDec(frm.mrsMeisai(0, "DKEI").Value))
            '部門行 (JAN 0 → 部門へ)
            Call subTypeCell(frm.mrsMeisai, 1, "JAN", "0")
            Call subTypeCell(frm.mrsMeisai, 1, "BUMON", "2")
            Assert.Equal("雑貨", frm.mrsMeisai(1, "BUMON_NM").Value)
            Assert.Equal("外税", frm.mrsMeisai(1, "TAX").Value)
            Call subTypeCell(frm.mrsMeisai, 1, "KOSU", "1")
            Call subTypeCell(frm.mrsMeisai, 1, "DKIN", "500")
            'セット商品
            Call subTypeCell(frm.mrsMeisai, 2, "JAN", C_SET)
            Call subTypeCell(frm.mrsMeisai, 2, "KOSU", "2")
            ' The total is 3 × 100 + 500 + 2 sets × 250 = 1,300.
            Assert.Equal("1,300", frm.lblTDkei.Text)
            '値引を消して、その欄のまま F12
            frm.txtNEBIK.Focus()
            Call subTypeKeys(frm.txtNEBIK, ControlChars.Back)
            Assert.Equal("", frm.txtNEBIK.Text)
            ' F12 is sent to the emptied discount box while it still has focus, so the save must
            ' accept a blank discount.
            Call subSendKey(frm.txtNEBIK, Keys.F12)

            Assert.Empty(glstMsg)
            Assert.Equal(1D, fncDec("SELECT COUNT(*) FROM SITZT WHERE KAISYA = 1 AND DENP = " & intDenp & " AND TDKEIN = 1300"))
            Assert.Equal(1D, fncLive(intDenp, "GYO = 1 AND BGYO = 0 AND JAN = " & C_JAN & " AND KOSU = 3 AND DKEIN = 300"))
            Assert.Equal(1D, fncLive(intDenp, "GYO = 2 AND BGYO = 0 AND JAN = 0 AND BUMON = 2 AND DKEIN = 500"))
            ' The set is saved as a parent row with BGYO 0 and one row per component, all under
            ' GYO 3.
            Assert.Equal(1D, fncLive(intDenp, "GYO = 3 AND BGYO = 0 AND JAN = " & C_SET & " AND KOSU = 2"))
            'セットの構成品 (親行 3、セット行 1・2、数量 × 2)
            Assert.Equal(1D, fncLive(intDenp, "GYO = 3 AND BGYO = 1 AND JAN = " & C_JAN & " AND KOSU = 4"))
            Assert.Equal(1D, fncLive(intDenp, "GYO = 3 AND BGYO = 2 AND JAN = " & C_CUP & " AND KOSU = 2"))
            '次の伝票へ
            Assert.Equal("", frm.txtDenp.Text)
            Assert.Equal(0, frm.mrsMeisai.RowCount)
            ' After saving, the form is ready for a new slip with the supplier editable again.
            Assert.True(frm.txtSiire.Enabled)
        Finally
            frm.Close()
        End Try
    End Sub

    '*** 新規の拒否: 既存の伝票番号、ロック日以前の日付、必須項目の空欄
    <Fact>
    Public Sub NewSlip_RefusesExistingNumberLockedDateAndBlankField()
        Call subSeed()
        Dim frm As frmH0302NS = fncOpenMain()
        Try
            ' Saves 5001 first so the next entry with that number counts as a duplicate.
            Call subNewSlip(frm, "5001", C_JAN, "1")
            Assert.Empty(glstMsg)

            '既存の伝票番号
            Call subType(frm.txtSiire, "10")
            frm.txtDenp.Text = "5001"
            Call subPress(frm.txtDenp, Keys.Enter)
            Assert.Equal("既にこの伝票はあります。 処理を中止します。", glstMsg.Last)
            Assert.Equal(0, frm.mrsMeisai.RowCount)

            'ロック日 (SYSTM.SIRLOCK 2000/01/01) 以前の処理日
            Call subType(frm.txtSDate, "1999/12/31")
            Assert.Equal("仕入ロック日 2000/01/01 以前は入力出来ません", glstMsg.Last)

            '必須項目 (仕入先) の空欄
            frm.txtSDate.Text = Today.ToString("yyyy/MM/dd")
            frm.txtSiire.Text = ""
            frm.txtDenp.Text = "5002"
            Call subPress(frm.txtDenp, Keys.Enter)
            Assert.EndsWith("の入力がありません", glstMsg.Last)
            Assert.Equal(0, frm.mrsMeisai.RowCount)
            ' The refusal comes before any header is written.
            Assert.Equal(0D, fncDec("SELECT COUNT(*) FROM SITZT WHERE KAISYA = 1 AND DENP = 5002"))
        Finally
            frm.Close()
        End Try
    End Sub

    '*** 2. 変更 (パスワードあり): F11 で呼び出し、行の変更・追加・削除、F12。発注の入荷数も動く
    <Fact>
    Public Sub ChangeSlip_F11EditF12SavesAndUpdatesOrder()
        Call subSeed()
        Dim frm As frmH0302NS = fncOpenMain(1)
        Try
            ' F変更 and F削除 check the answered password against this super password.
            Call subSetSuperPass(1234)
            Call subNewSlip(frm, "5001", C_JAN, "3", C_CUP, "1")
            Assert.Empty(glstMsg)
            ' The link to the order line is made after the slip exists.
            Call subLinkOrder()

            ' The password answer and slip pick are queued before the keys whose dialogs they
            ' answer.
            Call subAnswerPass("1234")
            Call subKey(frm, F変更)
            Call subPickSlip(5001)
            Call subKey(frm, F検索)
            ' Two saved lines come back as three rows, and the one-line slip in the delete test
            ' comes back as two.
            Assert.Equal(3, frm.mrsMeisai.RowCount)
            Assert.Equal("りんごジュース", frm.mrsMeisai(0, "JAN_NM").Value)
            ' The loaded row shows the order number linked by subLinkOrder.
            Assert.Equal("7001", frm.lblHDenp.Text)

            Call subTypeCell(frm.mrsMeisai, 0, "KOSU", "5")     '変更
            Call subTick(frm.mrsMeisai, 1, "chkDelete")         '削除
            Call subTypeCell(frm.mrsMeisai, 2, "JAN", C_SET)    '追加
            Call subTypeCell(frm.mrsMeisai, 2, "KOSU", "1")
            Call subKey(frm, F実行)

            Assert.Empty(glstMsg)
            Assert.Equal(1D, fncLive(5001, "BGYO = 0 AND JAN = " & C_JAN & " AND KOSU = 5 AND HDENP = 7001"))
            Assert.Equal(0D, fncLive(5001, "BGYO = 0 AND JAN = " & C_CUP))
            Assert.Equal(1D, fncLive(5001, "BGYO = 0 AND JAN = " & C_SET & " AND KOSU = 1"))
            ' Two live component rows belong to the newly added set.
            Assert.Equal(2D, fncLive(5001, "BGYO > 0"))
            ' 5 × 100 for the changed line plus 1 set × 250 gives 750, since the cup line was
            ' deleted.
            Assert.Equal(1D, fncDec("SELECT COUNT(*) FROM SITZT WHERE KAISYA = 1 AND DENP = 5001 AND DELDATE = 0 AND TDKEIN = 750"))
            '入荷数 3 + (5 - 3)
            Assert.Equal(5D, fncDec("SELECT SIKOSU FROM HACYM WHERE KAISYA = 1 AND DENP = 7001 AND GYO = 1"))
            ' The order line also records slip 5001 as the slip that received it.
            Assert.Equal(5001D, fncDec("SELECT SIDENP FROM HACYM WHERE KAISYA = 1 AND DENP = 7001 AND GYO = 1"))
        Finally
            frm.Close()
        End Try
    End Sub

    '*** 変更 (見出変更あり、SNAME 312): マスターに無い行があれば保存されず、発注の入荷数も動かない
    <Fact>
    Public Sub ChangeSlip_LineNotInMaster_NeitherSlipNorOrderChange()
        Call subSeed()
        fncSQL("INSERT INTO SNAME (KAISYA, MAIN, SUB, VALUE1) VALUES (1, 999, 312, 1)")
        Dim frm As frmH0302NS = fncOpenMain()
        Try
            Call subNewSlip(frm, "5001", C_JAN, "3", C_CUP, "1")
            Call subLinkOrder()
            ' Retiring the cup's product record after the slip is saved makes row 2 fail the
            ' master check when the slip is saved again.
            fncSQL("UPDATE SYOHN SET DELDATE = 20240101 WHERE KAISYA = 1 AND CD = " & C_CUP)
            Call subKey(frm, F変更)
            Call subPickSlip(5001)
            Call subKey(frm, F検索)
            Call subTypeCell(frm.mrsMeisai, 0, "KOSU", "6")
            Call subKey(frm, F実行)

            Assert.Equal("2 行目の 商品コード 又は 部門コードが マスターに在りません。", glstMsg.First)
            ' The slip keeps its quantity of 3 because the change to 6 is not saved.
            Assert.Equal(1D, fncLive(5001, "JAN = " & C_JAN & " AND KOSU = 3"))
            ' The received quantity stays at 3, so the order is left as it was.
            Assert.Equal(3D, fncDec("SELECT SIKOSU FROM HACYM WHERE KAISYA = 1 AND DENP = 7001 AND GYO = 1"))
        Finally
            frm.Close()
        End Try
    End Sub

    '*** 3. 削除 (パスワードあり): F11 で呼び出し、F12 で論理削除。発注の入荷数も戻る
    <Fact>
    Public Sub DeleteSlip_F11F12MarksDeleted()
        Call subSeed()
        Dim frm As frmH0302NS = fncOpenMain(1)
        Try
            Call subSetSuperPass(1234)
            Call subNewSlip(frm, "5001", C_JAN, "3")
            Assert.Empty(glstMsg)
            Call subLinkOrder()

            Call subAnswerPass("1234")
            Call subKey(frm, F削除)
            Call subPickSlip(5001)
            Call subKey(frm, F検索)
            ' One saved line loads as two rows.
            Assert.Equal(2, frm.mrsMeisai.RowCount)
            Call subKey(frm, F実行)

            Assert.Empty(glstMsg)
            Dim strToday As String = Today.ToString("yyyyMMdd")
            ' Deleting stamps today's date into DELDATE instead of removing the header.
            Assert.Equal(1D, fncDec("SELECT COUNT(*) FROM SITZT WHERE KAISYA = 1 AND DENP = 5001 AND DELDATE = " & strToday))
            ' "1 = 1" passes no extra filter, so the count covers every live line of the slip.
            Assert.Equal(0D, fncLive(5001, "1 = 1"))
            '入荷数 3 - 3
            Assert.Equal(0D, fncDec("SELECT SIKOSU FROM HACYM WHERE KAISYA = 1 AND DENP = 7001 AND GYO = 1"))
        Finally
            frm.Close()
        End Try
    End Sub

    '*** 変更・削除の拒否: パスワード違いでは変更モードにならない
    <Fact>
    Public Sub ChangeMode_RefusesWrongPassword()
        Call subSeed()
        Dim frm As frmH0302NS = fncOpenMain(1)
        Try
            Call subSetSuperPass(1234)
            ' Answers with "9" against the super password 1234.
            Call subAnswerPass("9")
            Call subKey(frm, F変更)
            Assert.Equal("パスワードが違います。", glstMsg.Last)
            ' The mode label stays at new entry, so a wrong password never switches the mode.
            Assert.Equal(gstr新規処理, frm.lbl処理区分.Text)
        Finally
            frm.Close()
        End Try
    End Sub

End Class
