Imports System.IO
Imports System.Reflection
Imports GrapeCity.Win.MultiRow
Imports Oracle.DataAccess.Client

'******************************************************************************
' 画面を動かすテストの土台: 設定ファイルを書き、frmH0302NS を開き、
' 開いたモーダル画面 (メッセージボックス、ダイアログ) に順に応答する。
'******************************************************************************
Public Module FormHarness

    ''' <summary>Texts of the message boxes seen, in order.</summary>
    Public glstMsg As New List(Of String)
    ''' <summary>Answers to the next message boxes; Yes when empty.</summary>
    Public gqueMsgAnswer As New Queue(Of DialogResult)
    ''' <summary>What to do with the next modal forms that are not message boxes; Cancel when empty.</summary>
    Public gqueForm As New Queue(Of Action(Of Form))

    ''' <summary>
    ''' Created once by fncOpenMain and never stopped, so it keeps polling every 50 ms for the rest
    ''' of the run; WithEvents ties its Tick to mtmrAnswer_Tick.
    ''' </summary>
    Private WithEvents mtmrAnswer As Timer
    ''' <summary>
    ''' Forms already answered; an entry leaves the list when that form closes, so each showing of a
    ''' modal form is handled once.
    ''' </summary>
    Private mlstSeen As New List(Of Form)

    '--- モーダル画面への応答
    Private Sub mtmrAnswer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mtmrAnswer.Tick
        ' Open forms are copied into a list so that closing or opening forms while handling one
        ' cannot disturb the loop; reversing puts the most recently opened form, normally the
        ' topmost modal one, first.
        Dim lstForm As List(Of Form) = Application.OpenForms.Cast(Of Form).ToList
        lstForm.Reverse()
        For Each frm As Form In lstForm
            ' Only modal, visible forms not yet handled are answered; the main form opened with
            ' Show is not modal and is always skipped.
            If frm.Modal AndAlso frm.Visible AndAlso Not mlstSeen.Contains(frm) Then
                mlstSeen.Add(frm)
                ' A form shown again (default instances, gFrmMs_Get) is answered again once it has closed.
                AddHandler frm.FormClosed, Sub() mlstSeen.Remove(frm)
                ' A form counts as a message box when its type has a private instance field named
                ' msgbox_text; that text is logged to glstMsg in the order the boxes appear.
                Dim fld As FieldInfo = frm.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                If fld IsNot Nothing Then
                    glstMsg.Add(CStr(fld.GetValue(frm)))
                    ' Setting DialogResult on a modal form closes it; answers are taken in queue
                    ' order, e.g. after enqueueing No, the first box gets No and the second gets
                    ' Yes.
                    frm.DialogResult = If(gqueMsgAnswer.Count > 0, gqueMsgAnswer.Dequeue(), DialogResult.Yes)
                ElseIf gqueForm.Count > 0 Then
                    ' Run outside the Tick (Mono fires no Tick while one runs), so the modal forms
                    ' the action opens are answered too.
                    Dim act As Action(Of Form) = gqueForm.Dequeue()
                    ' The action is dequeued now, so the next Tick cannot hand it to another form,
                    ' but it runs later on the form's message loop, after this Tick has returned.
                    frm.BeginInvoke(Sub() act(frm))
                Else
                    ' A dialog with no queued action is cancelled, so a test does not stall on an
                    ' unexpected window.
                    frm.DialogResult = DialogResult.Cancel
                End If
                ' At most one form is handled per Tick; the next one waits 50 ms, giving this one
                ' time to close.
                Exit For
            End If
        Next
    End Sub

    '--- DB に SQL を流す
    Public Function fncSQL(ByVal strSQL As String) As Object
        ' Each call opens and closes its own connection; ExecuteScalar returns the first column of
        ' the first row, which is what fncDec and the COUNT(*) checks rely on.
        Using cnn As New OracleConnection(CommDBTests.C_CONNECT)
            cnn.Open()
            Using cmd As New OracleCommand(strSQL, cnn)
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    Public Function fncDec(ByVal strSQL As String) As Decimal
        ' Meant for single-value queries such as COUNT(*) or one column of one row.
        Return CDec(fncSQL(strSQL))
    End Function

    '--- 会社 1 の伝票を消し、テスト用のマスターを入れる
    '    店舗 1 本店, 担当 1, 仕入先 10, 部門 1/2, 商品 4901234567894 (部門 1, 原価 100, 売価 150),
    '    セット商品 4900000000013 (4901234567894 × 2 と 4909999999996 × 1)
    Public Sub subSeed()
        ' Company 1 slips and masters are cleared first so every test starts from the same rows;
        ' staff 1, whom fncOpenMain logs in as, is kept, and the two SETMF lines point at the two
        ' ordinary products.
        fncSQL("DELETE FROM SITZT WHERE KAISYA = 1; DELETE FROM SITZM WHERE KAISYA = 1; " & _
               "DELETE FROM HACYT WHERE KAISYA = 1; DELETE FROM HACYM WHERE KAISYA = 1; " & _
               "DELETE FROM SIIRE WHERE KAISYA = 1; DELETE FROM BUMON WHERE KAISYA = 1; " & _
               "DELETE FROM SYOHN WHERE KAISYA = 1; DELETE FROM SETMF WHERE KAISYA = 1; " & _
               "DELETE FROM TANTO WHERE KAISYA = 1 AND CD <> 1; DELETE FROM SNAME WHERE KAISYA = 1; " & _
               "INSERT INTO SIIRE (KAISYA, CD, NM) VALUES (1, 10, '山田商事'); " & _
               "INSERT INTO BUMON (KAISYA, CD, NM) VALUES (1, 1, '食品'), (1, 2, '雑貨'); " & _
               "INSERT INTO SYOHN (KAISYA, TENPO, CD, NM, BUMON, SIIRE, DKIN, UKIN) VALUES " & _
               " (1, 1, 4901234567894, 'りんごジュース', 1, 10, 100, 150), (1, 1, 4909999999996, 'コップ', 2, 10, 50, 80)," & _
               " (1, 1, 4900000000013, 'ギフトセット', 1, 10, 250, 400); " & _
               "UPDATE SYOHN SET SETKUB = 1 WHERE KAISYA = 1 AND CD = 4900000000013; " & _
               "INSERT INTO SETMF (KAISYA, TENPO, CD, GYO, JAN, KOSU, DKIN, UKIN) VALUES " & _
               " (1, 1, 4900000000013, 1, 4901234567894, 2, 100, 150), (1, 1, 4900000000013, 2, 4909999999996, 1, 50, 80)")
    End Sub

    '--- 設定ファイル (INI\共通設定.xml) を書いて frmH0302NS を開く
    Public Function fncOpenMain(Optional ByVal intChangePass As Integer = 0) As frmH0302NS
        ' Company, store, terminal and staff are all 1 and the connection is the test database;
        ' the slip change and delete passwords both take intChangePass, 0 unless a test passes
        ' one.
        Dim objCommDB As New clsCommDB.mclsCommDB
        objCommDB.mstrPATH = Application.StartupPath
        With objCommDB.Xml初期設定
            .Xml会社 = 1
            .Xml店舗 = 1
            .Xml端末 = 1
            .Xml担当者 = 1
            .Xmlオラクル = CommDBTests.C_CONNECT
            .Xml伝票変更Pass = intChangePass
            .Xml伝票削除Pass = intChangePass
        End With
        ' Called after every value is set and before the form is constructed, so the form starts
        ' with these settings.
        objCommDB.psb共通終了()

        ' The log and both queues are shared module state; clearing them here keeps leftovers from
        ' an earlier test from answering this test's dialogs.
        glstMsg.Clear()
        gqueMsgAnswer.Clear()
        gqueForm.Clear()
        ' The timer is created and started only on the first call; later calls reuse it.
        If mtmrAnswer Is Nothing Then
            mtmrAnswer = New Timer With {.Interval = 50}
            mtmrAnswer.Start()
        End If

        Dim frm As New frmH0302NS
        frm.Show()
        frm.Activate()
        ' 500 ms of pumping lets the form finish loading, and any startup dialogs be answered,
        ' before the test drives it.
        Call subPump(500)
        Return frm
    End Function

    '--- 画面のイベントを流す
    Public Sub subPump(Optional ByVal intMS As Integer = 100)
        ' Pumps the message queue about every 5 ms until at least intMS has passed, so timer ticks
        ' and BeginInvoke calls run on this thread; e.g. 50 gives roughly ten DoEvents rounds.
        Dim sw As Stopwatch = Stopwatch.StartNew
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop While sw.ElapsedMilliseconds < intMS
    End Sub

    '--- テキストボックスに入力して次へ (Validating / Validated が走る)
    Public Sub subType(ByVal txt As Control, ByVal strText As String)
        ' Focus comes first so that SelectNextControl moves focus away from this control, which
        ' raises its Validating and Validated.
        txt.Focus()
        txt.Text = strText
        ' Forward, tab stops only, nested children included, wrapping at the end.
        txt.FindForm.SelectNextControl(txt, True, True, True, True)
        Call subPump(50)
    End Sub

    '--- キーを押す (KeyDown)
    Public Sub subPress(ByVal ctl As Control, ByVal enmKey As Keys)
        ctl.Focus()
        ' OnKeyDown is protected, so it is reached through reflection; only KeyDown is raised,
        ' with no KeyPress, KeyUp or message-loop preprocessing.
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctl, New Object() {New KeyEventArgs(enmKey)})
        Call subPump(50)
    End Sub

    '--- 文字にならないキー (F キー等) を押す: WM_KEYDOWN / WM_KEYUP をメッセージの列に置き、メッセージループに渡させる
    Public Sub subSendKey(ByVal ctl As Control, ByVal enmKey As Keys)
        ' The platform layer's four-parameter PostMessage is found by reflection; its second
        ' parameter is an enum, so the message number is converted with Enum.ToObject.
        Dim mtd As MethodInfo = GetType(Control).Assembly.GetType("System.Windows.Forms.XplatUI").GetMethods(BindingFlags.NonPublic Or BindingFlags.Static).First(Function(m) m.Name = "PostMessage" AndAlso m.GetParameters.Length = 4)
        ' &H100 then &H101, key down and key up, are posted to the control's handle; no character
        ' message is sent, so nothing is typed.
        For Each intMsg As Integer In {&H100, &H101}
            mtd.Invoke(Nothing, New Object() {ctl.Handle, [Enum].ToObject(mtd.GetParameters(1).ParameterType, intMsg), New IntPtr(enmKey), IntPtr.Zero})
        Next
        ' Posted messages are handled only while the loop runs, hence the pump.
        Call subPump(100)
    End Sub

    '--- 明細のセルに打ち込んで Enter (CellValidating が走る)
    Public Sub subTypeCell(ByVal mrs As GcMultiRow, ByVal intRow As Integer, ByVal strCell As String, ByVal strText As String)
        mrs.Focus()
        ' The pump after moving the current cell gives the grid time to open its editing control
        ' before keys are sent.
        mrs.CurrentCellPosition = New CellPosition(intRow, strCell)
        Call subPump(20)
        ' The trailing vbCr is sent as Enter, which commits the cell and runs CellValidating.
        Call subTypeKeys(mrs, strText & vbCr)
    End Sub

    '--- 打鍵: メッセージループと同じく、ctl の中のフォーカスのあるコントロールへ WM_KEYDOWN を
    '    PreProcessControlMessage (ショートカット、Enter) に通してから WndProc へ、続いて WM_CHAR, WM_KEYUP
    '    ("+" はテンキーの +、vbCr は Enter)
    Public Sub subTypeKeys(ByVal ctl As Control, ByVal strKeys As String)
        ' WndProc is protected and is called through reflection for messages that preprocessing
        ' does not consume.
        Dim mtdWndProc As MethodInfo = GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance)
        For Each chrKey As Char In strKeys
            ' The focused control is looked up again for each character, because Enter or a
            ' handled key can move focus to another cell or control.
            Dim ctlFocus As Control = fncFocused(ctl)
            ' "+" becomes the numpad Add key code; other characters use their char code as the key
            ' code, which matches for digits, Enter (13) and BackSpace (8).
            Dim intKey As Integer = If(chrKey = "+"c, CInt(Keys.Add), AscW(chrKey))
            Dim blnDone As Boolean = False
            For Each intMsg As Integer In {&H100, &H102, &H101}     'WM_KEYDOWN, WM_CHAR, WM_KEYUP
                If intMsg = &H102 AndAlso blnDone Then Continue For  '処理されたキーは文字にならない
                Dim msg As Message = Message.Create(ctlFocus.Handle, intMsg, New IntPtr(If(intMsg = &H102, AscW(chrKey), intKey)), IntPtr.Zero)
                ' A key down consumed by PreProcessControlMessage, such as Enter taken as a dialog
                ' key, is not passed to WndProc and also suppresses the character message.
                blnDone = ctlFocus.PreProcessControlMessage(msg) = PreProcessControlState.MessageProcessed
                If Not blnDone Then mtdWndProc.Invoke(ctlFocus, New Object() {msg})
            Next
            Call subPump(20)
        Next
        Call subPump(30)
    End Sub

    Private Function fncFocused(ByVal ctl As Control) As Control
        ' Returns ctl when it has focus itself, else the first focused descendant, or Nothing when
        ' nothing inside ctl is focused.
        If ctl.Focused Then Return ctl
        Return fncAll(ctl).FirstOrDefault(Function(c) c.Focused)
    End Function

    '--- 子孫のコントロールを親から順に
    Public Function fncAll(ByVal ctl As Control) As List(Of Control)
        ' Depth-first, parent before children: for a panel holding a text box, the list is the
        ' panel, the text box, then the next sibling.
        Dim lst As New List(Of Control)
        For Each c As Control In ctl.Controls
            lst.Add(c)
            lst.AddRange(fncAll(c))
        Next
        Return lst
    End Function

    '--- 明細のチェックボックスを Space で押す
    Public Sub subTick(ByVal mrs As GcMultiRow, ByVal intRow As Integer, ByVal strCell As String)
        mrs.Focus()
        mrs.CurrentCellPosition = New CellPosition(intRow, strCell)
        Call subPump(20)
        ' ProcessCmdKey is called directly with an empty Message and Space, as the grid would get
        ' on a Space key press, toggling the check box in the current cell.
        GetType(GcMultiRow).GetMethod("ProcessCmdKey", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(mrs, New Object() {New Message, Keys.Space})
        Call subPump(50)
    End Sub

    '--- F キーを押す (13..24 は Shift+F1..F12、キーボードの F13..F24 と同じ)
    Public Sub subKey(ByVal frm As Form, ByVal intKey As Integer)
        ' The F-key panel named CntFP is searched for among all nested controls; First throws when
        ' the form has none.
        Dim cntFP As cntFkeyPanel.cntFkeyPanel = frm.Controls.Find("CntFP", True).OfType(Of cntFkeyPanel.cntFkeyPanel).First
        cntFP.cntFkey_Down_Chk(intKey)
        Call subPump(50)
    End Sub

End Module
