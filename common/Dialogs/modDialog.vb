Imports Oracle.DataAccess.Client

'*****************************************************************************************************
'NAME           : modDialog
'FUNCTION       : Dialogs の画面が共通で使う部品 (SQL 実行・一覧・ボタン欄)
'*****************************************************************************************************
Friend Module modDialog

    '--- SQL を実行して DataTable を返す (prm は ":名前", 値, ":名前", 値 ... の順)
    Friend Function fncFill(ByVal cnn As OracleConnection, ByVal strSQL As String, ByVal ParamArray prm() As Object) As DataTable
        Dim dtb As New DataTable
        ' A closed connection is opened here and left open; the caller keeps ownership of it.
        If cnn.State <> ConnectionState.Open Then cnn.Open()
        Using cmd As OracleCommand = fncCommand(cnn, strSQL, prm)
            Using da As New OracleDataAdapter(cmd)
                ' The adapter builds the columns from the SELECT list, so callers address the
                ' result by those column names.
                da.Fill(dtb)
            End Using
        End Using
        Return dtb
    End Function

    '--- 更新系の SQL を実行して件数を返す
    Friend Function fncExec(ByVal cnn As OracleConnection, ByVal strSQL As String, ByVal ParamArray prm() As Object) As Integer
        If cnn.State <> ConnectionState.Open Then cnn.Open()
        Using cmd As OracleCommand = fncCommand(cnn, strSQL, prm)
            ' Returns the number of rows affected, which fncSaveSyohn uses to choose between
            ' UPDATE and INSERT.
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    Private Function fncCommand(ByVal cnn As OracleConnection, ByVal strSQL As String, ByVal prm() As Object) As OracleCommand
        Dim cmd As New OracleCommand(strSQL, cnn)
        ' Names come from the even slots and values from the odd slots; with 6 items i runs 0, 2,
        ' 4, an empty array adds nothing, and a trailing unpaired item is skipped.
        For i As Integer = 0 To prm.Length - 2 Step 2
            cmd.Parameters.Add(CStr(prm(i)), prm(i + 1))
        Next
        Return cmd
    End Function

    '--- 条件 (値が 0 以外のときだけ) を WHERE に足す
    Friend Sub subAddCond(ByRef strSQL As String, ByVal lstPrm As List(Of Object), ByVal strCol As String, ByVal objValue As Object)
        ' The value must convert to Decimal; a zero means no filter, so no condition or parameter
        ' is added.
        If CDec(objValue) = 0 Then Exit Sub
        ' The name is built from the number of pairs already in the list, so when the list holds 4
        ' items the new parameter is :P2.
        Dim strName As String = ":P" & (lstPrm.Count \ 2).ToString
        strSQL &= " AND " & strCol & " = " & strName
        lstPrm.Add(strName)
        lstPrm.Add(objValue)
    End Sub

    '--- 商品マスタ (SYOHN) の１行を書く (あれば更新、無ければ追加。メーカーは追加のときだけ)
    Friend Function fncSaveSyohn(ByVal cnn As OracleConnection, ByVal intKaisya As Integer, ByVal intTenpo As Integer, ByVal lngCD As Long, _
                                 ByVal strNM As String, ByVal intBUMON As Integer, ByVal intSIIRE As Integer, ByVal intMAKER As Integer, _
                                 ByVal decDKIN As Decimal, ByVal decDKINS As Decimal, ByVal decUKIN As Decimal, ByVal decUKINS As Decimal) As Boolean
        Dim prm() As Object = {":KAISYA", intKaisya, ":TENPO", intTenpo, ":CD", lngCD, ":NM", strNM, ":BUMON", intBUMON, _
                               ":SIIRE", intSIIRE, ":MAKER", intMAKER, ":DKIN", decDKIN, ":DKINS", decDKINS, _
                               ":UKIN", decUKIN, ":UKINS", decUKINS}
        Dim strSet As String = "NM = :NM, BUMON = :BUMON, SIIRE = :SIIRE, DKIN = :DKIN, DKINS = :DKINS," & _
                               " UKIN = :UKIN, UKINS = :UKINS, DELDATE = 0"
        ' UPDATE is tried first; any updated row counts as success. MAKER is not in the SET list,
        ' so an existing product keeps its maker, and DELDATE = 0 brings a deleted row back to
        ' life.
        If fncExec(cnn, "UPDATE SYOHN SET " & strSet & " WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND CD = :CD", prm) > 0 Then Return True
        ' INSERT runs only when no row matched, writes SIRTAX as the literal 9, and succeeds only
        ' if exactly one row was added.
        Return fncExec(cnn, "INSERT INTO SYOHN (KAISYA, TENPO, CD, NM, BUMON, SIIRE, MAKER, SIRTAX, DKIN, DKINS, UKIN, UKINS, DELDATE)" & _
                            " VALUES (:KAISYA, :TENPO, :CD, :NM, :BUMON, :SIIRE, :MAKER, 9, :DKIN, :DKINS, :UKIN, :UKINS, 0)", prm) = 1
    End Function

    '--- 一覧 (読取専用・行選択) を作って frm に置く (先に置いた物ほど後から詰める)
    Friend Function fncNewGrid(ByVal frm As Form) As DataGridView
        Dim grd As New DataGridView
        With grd
            .Dock = DockStyle.Fill
            .ReadOnly = True
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .RowHeadersVisible = False
            .MultiSelect = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            ' Columns size to their contents, so long names widen the grid instead of being cut
            ' off.
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        End With
        ' Added at once, so the caller must add later docked panels after this call for them to
        ' claim their edges first.
        frm.Controls.Add(grd)
        Return grd
    End Function

    '--- 一覧から選ぶ: ＯＫ・キャンセルのボタンを置き、ＯＫ、ダブルクリック、Enter で subPick
    Friend Sub subWirePick(ByVal frm As Form, ByVal grd As DataGridView, ByVal subPick As Action)
        ' OK has no DialogResult, so the form closes only if subPick sets one; if subPick exits
        ' early, the form stays open.
        Dim btnOK As Button = fncNewButton("ＯＫ")
        Dim btnCancel As Button = fncNewButton("キャンセル", DialogResult.Cancel)
        fncNewButtons(frm, btnCancel, btnOK)
        frm.CancelButton = btnCancel
        AddHandler btnOK.Click, Sub(sender As Object, e As EventArgs) subPick()
        AddHandler grd.CellDoubleClick, Sub(sender As Object, e As DataGridViewCellEventArgs)
                                            ' RowIndex is -1 for a double-click on a column
                                            ' header, which is ignored.
                                            If e.RowIndex >= 0 Then subPick()
                                        End Sub
        AddHandler grd.KeyDown, Sub(sender As Object, e As KeyEventArgs)
                                    If e.KeyCode = Keys.Enter Then
                                        ' Handled stops the grid's own Enter handling, which would
                                        ' otherwise move the selection down a row before the pick.
                                        e.Handled = True
                                        subPick()
                                    End If
                                End Sub
    End Sub

    '--- パスワード入力の画面 (伏字の入力欄、ＯＫ・キャンセル) を frm に作り、入力欄を返す
    Friend Function fncNewPassWord(ByVal frm As Form, ByVal btnOK As Button, ByVal btnCancel As Button) As TextBox
        frm.Text = "パスワード入力"
        frm.StartPosition = FormStartPosition.CenterParent
        frm.FormBorderStyle = FormBorderStyle.FixedDialog
        frm.Size = New Size(300, 130)
        Dim pnl As New Panel
        pnl.Dock = DockStyle.Fill
        ' The field sits 12 pixels from the top with the default width of 120.
        Dim txtPass As TextBox = fncNewField(pnl, "パスワード", 12)
        txtPass.PasswordChar = "*"c
        frm.Controls.Add(pnl)
        ' Buttons flow right to left, so the first one passed (Cancel) ends up at the right edge
        ' and OK sits to its left.
        fncNewButtons(frm, btnCancel, btnOK)
        frm.AcceptButton = btnOK
        frm.CancelButton = btnCancel
        Return txtPass
    End Function

    '--- 下のボタン欄
    Friend Function fncNewButtons(ByVal frm As Form, ByVal ParamArray btn() As Button) As FlowLayoutPanel
        Dim pnl As New FlowLayoutPanel
        pnl.Dock = DockStyle.Bottom
        pnl.Height = 36
        pnl.FlowDirection = FlowDirection.RightToLeft
        For Each b As Button In btn
            pnl.Controls.Add(b)
        Next
        frm.Controls.Add(pnl)
        Return pnl
    End Function

    '--- ボタンを作る
    Friend Function fncNewButton(ByVal strText As String, Optional ByVal enmResult As DialogResult = DialogResult.None) As Button
        Dim btn As New Button
        btn.Text = strText
        btn.Width = 90
        ' With the default None, clicking the button does not close the form; the caller's handler
        ' decides.
        btn.DialogResult = enmResult
        Return btn
    End Function

    '--- ラベルと入力欄を１行分 (pnl の上から順に) 置く
    Friend Function fncNewField(ByVal pnl As Control, ByVal strCaption As String, ByVal intTop As Integer, Optional ByVal intWidth As Integer = 120) As TextBox
        Dim lbl As New Label
        lbl.Text = strCaption
        ' The label is 3 pixels lower than the 22-pixel box so the texts line up; captions start
        ' at x 8 and fields at x 100.
        lbl.SetBounds(8, intTop + 3, 90, 20)
        Dim txt As New TextBox
        txt.SetBounds(100, intTop, intWidth, 22)
        pnl.Controls.Add(lbl)
        pnl.Controls.Add(txt)
        Return txt
    End Function

    '--- 数字に直す (空・不正は 0)
    Friend Function fncVal(ByVal strText As String) As Decimal
        Dim dec As Decimal
        ' Parsed with the current culture's number rules, so " 1,200 " gives 1200 where the comma
        ' is the thousands separator; blank or non-numeric text gives 0.
        If Decimal.TryParse(strText.Trim, dec) Then Return dec
        Return 0
    End Function

End Module
