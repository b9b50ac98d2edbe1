Imports Oracle.DataAccess.Client

Namespace frmDENP_GET

    '*****************************************************************************************************
    'NAME           : mFrmDENP_GET
    'FUNCTION       : 伝票検索 (37:仕入伝票 SITZT / 33:発注伝票 HACYT) の一覧から１件選ぶ
    '                 条件の 0 は「指定なし」、伝票日付は 0 と 99999999 が「指定なし」。画面は使い回される。
    '*****************************************************************************************************
    Public Class mFrmDENP_GET
        Inherits Form

        '--- 入力
        Public mcnnMate As OracleConnection
        Public gobjCommDB As clsCommDB.mclsCommDB
        Public gintInMode As Integer                        ' 1 のみ (一覧から選ぶ)
        ''' <summary>
        ''' Any value other than 33 reads SITZT.
        ''' </summary>
        Public gintInDenpNo As Integer                      ' 37:仕入伝票 33:発注伝票
        Public gintInIKaisya As Integer
        Public gintIn区分 As Integer
        Public gintIn処理日付 As Integer
        Public gintIn伝票日付 As Integer
        Public gintIn店舗 As Integer
        ''' <summary>
        ''' This is a Long, unlike the other conditions, and it is passed to subAddCond the same
        ''' way.
        ''' </summary>
        Public glngIn担当者 As Long
        Public gintIn伝票番号 As Integer
        Public gintIn仕入先 As Integer

        '--- 出力
        Public gblnOutFlag As Boolean
        ''' <summary>
        ''' Only subPick writes these outputs, and only gblnOutFlag is cleared on each show. Callers
        ''' should therefore read them only while the flag is True.
        ''' </summary>
        Public gintOut区分 As Integer
        Public gintOut処理日付 As Integer
        Public gintOut伝票日付 As Integer
        Public gintOut店舗 As Integer
        Public gintOut伝票番号 As Integer
        Public gintOut仕入先 As Integer
        Public gintOut連番 As Integer

        Private grdList As DataGridView

        Public Sub New()
            Me.Text = "伝票検索"
            Me.StartPosition = FormStartPosition.CenterParent
            Me.Size = New Size(640, 480)

            grdList = fncNewGrid(Me)
            Call subWirePick(Me, grdList, AddressOf subPick)
        End Sub

        '*****************************************************************************************************
        'NAME           : fncGetList
        'FUNCTION       : 条件に合う生きている伝票 (DELDATE = 0) を新しい順に返す
        '                 列: KUBN, S_DATE, DDATE, TENPO, DENP, SIIRE, SIIRE_NM, SEQ, TANTO
        '*****************************************************************************************************
        Public Function fncGetList() As DataTable
            Dim strSQL As String
            If gintInDenpNo = 33 Then
                ' 発注伝票には伝票日付・連番が無いので、発注日・0 を返す
                strSQL = "SELECT T.KUBN, T.S_DATE, T.S_DATE AS DDATE, T.TENPO, T.DENP, T.SIIRE, S.NM AS SIIRE_NM, 0 AS SEQ, T.TANTO" & _
                         " FROM HACYT T LEFT JOIN SIIRE S ON S.KAISYA = T.KAISYA AND S.CD = T.SIIRE" & _
                         " WHERE T.KAISYA = :KAISYA AND T.DELDATE = 0"
            Else
                ' Both branches return the same nine columns in the same order. OnVisibleChanged
                ' relies on this when it sets headers by position, and subPick reads the columns
                ' by name.
                strSQL = "SELECT T.KUBN, T.S_DATE, T.DDATE, T.TENPO, T.DENP, T.SIIRE, S.NM AS SIIRE_NM, T.SEQ, T.TANTO" & _
                         " FROM SITZT T LEFT JOIN SIIRE S ON S.KAISYA = T.KAISYA AND S.CD = T.SIIRE" & _
                         " WHERE T.KAISYA = :KAISYA AND T.DELDATE = 0"
            End If
            ' Parameters travel as a flat list of name and value pairs, which fncFill receives as
            ' an array.
            Dim lstPrm As New List(Of Object) From {":KAISYA", gintInIKaisya}
            Call subAddCond(strSQL, lstPrm, "T.KUBN", gintIn区分)
            Call subAddCond(strSQL, lstPrm, "T.S_DATE", gintIn処理日付)
            ' The HACYT query never gets a DDATE condition, and values of 99999999 or more are
            ' stopped here. A value of 0 still goes to subAddCond like the other conditions.
            If gintInDenpNo <> 33 AndAlso gintIn伝票日付 < 99999999 Then
                Call subAddCond(strSQL, lstPrm, "T.DDATE", gintIn伝票日付)
            End If
            Call subAddCond(strSQL, lstPrm, "T.TENPO", gintIn店舗)
            Call subAddCond(strSQL, lstPrm, "T.TANTO", glngIn担当者)
            Call subAddCond(strSQL, lstPrm, "T.DENP", gintIn伝票番号)
            Call subAddCond(strSQL, lstPrm, "T.SIIRE", gintIn仕入先)
            ' The newest processing date comes first, and within one date the highest document
            ' number comes first.
            strSQL &= " ORDER BY T.S_DATE DESC, T.DENP DESC"
            Return fncFill(mcnnMate, strSQL, lstPrm.ToArray)
        End Function

        '--- 表示のたびに出力を消して一覧を読み直す
        Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
            MyBase.OnVisibleChanged(e)
            ' Hiding also raises this event, but only showing reloads the list.
            If Not Me.Visible Then Exit Sub
            ' This is cleared each time the reused form is shown, so closing without a pick does
            ' not return the previous choice.
            gblnOutFlag = False
            Me.Text = If(gintInDenpNo = 33, "発注伝票検索", "仕入伝票検索")
            Try
                grdList.DataSource = fncGetList()
                Dim strHead() As String = {"区分", "処理日付", "伝票日付", "店舗", "伝票番号", "仕入先", "仕入先名", "連番", "担当者"}
                For i As Integer = 0 To strHead.Length - 1
                    ' Headers are set by position, so they must follow the column order of the
                    ' SELECT in fncGetList.
                    grdList.Columns(i).HeaderText = strHead(i)
                Next
                grdList.Focus()
            Catch ex As Exception
                ' On a query error the message is shown and the grid keeps whatever it held
                ' before.
                MessageBox.Show(ex.Message, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub

        '--- 選択
        Private Sub subPick()
            ' Nothing is chosen when there is no current row, for example when the list is empty.
            If grdList.CurrentRow Is Nothing Then Exit Sub
            ' The grid is bound to a DataTable, so each row's bound item is a DataRowView.
            Dim drv As DataRowView = CType(grdList.CurrentRow.DataBoundItem, DataRowView)
            gintOut区分 = CInt(drv("KUBN"))
            gintOut処理日付 = CInt(drv("S_DATE"))
            gintOut伝票日付 = CInt(drv("DDATE"))
            gintOut店舗 = CInt(drv("TENPO"))
            gintOut伝票番号 = CInt(drv("DENP"))
            gintOut仕入先 = CInt(drv("SIIRE"))
            gintOut連番 = CInt(drv("SEQ"))
            gblnOutFlag = True
            ' On a form shown with ShowDialog, setting DialogResult closes it and returns OK to
            ' the caller. SIIRE_NM and TANTO are displayed but not returned.
            Me.DialogResult = DialogResult.OK
        End Sub

    End Class

End Namespace
