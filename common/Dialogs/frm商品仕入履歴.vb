Namespace Frm商品仕入履歴

    '*****************************************************************************************************
    'NAME           : mFrm商品仕入履歴
    'FUNCTION       : 商品の仕入履歴 (店舗 intTenpo・JAN lngJAN の生きている仕入伝票明細を新しい順に)
    '*****************************************************************************************************
    Public Class mFrm商品仕入履歴
        Inherits Form

        Public CommDB As clsCommDB.mclsCommDB
        ''' <summary>
        ''' Filters both the history and the product-name lookup, except that the lock sends the
        ''' name lookup to store 0.
        ''' </summary>
        Public intTenpo As Integer
        Public lngJAN As Long
        Public intSyohnTenpoLock As Integer                 ' 1: 商品名は店舗 0 の商品マスタから
        Public intSyoriTenpo As Integer
        Public intMyTenpo As Integer

        Private grdList As DataGridView
        Private lblSyohn As Label

        Public Sub New()
            Me.Text = "商品仕入履歴"
            Me.StartPosition = FormStartPosition.CenterParent
            Me.Size = New Size(700, 450)
            ' The grid is added before the label and the button bar so that the docked label and
            ' bar take their edges first.
            grdList = fncNewGrid(Me)
            lblSyohn = New Label
            lblSyohn.Dock = DockStyle.Top
            lblSyohn.Height = 24
            Me.Controls.Add(lblSyohn)
            Dim btnClose As Button = fncNewButton("閉じる", DialogResult.Cancel)
            fncNewButtons(Me, btnClose)
            Me.CancelButton = btnClose
        End Sub

        '*****************************************************************************************************
        'NAME           : fncGetList
        'FUNCTION       : 仕入履歴 (列: S_DATE, DDATE, KUBN, DENP, SIIRE, SIIRE_NM, KOSU, DKIN, UKIN, DKEI)
        '*****************************************************************************************************
        Public Function fncGetList() As DataTable
            ' Each detail row is joined to its header on all eight key columns, and both must be
            ' live; the supplier join is a LEFT JOIN, so a missing supplier still shows the row
            ' with an empty name. Rows run newest document date first, then by processing date and
            ' document number, and by line order within one document.
            Dim strSQL As String = _
                "SELECT T.S_DATE, T.DDATE, T.KUBN, T.DENP, T.SIIRE, S.NM AS SIIRE_NM, M.KOSU, M.DKIN, M.UKIN, M.DKEI" & _
                " FROM SITZM M" & _
                " JOIN SITZT T ON T.KAISYA = M.KAISYA AND T.S_DATE = M.S_DATE AND T.TENPO = M.TENPO AND T.KUBN = M.KUBN" & _
                "  AND T.SIIRE = M.SIIRE AND T.DDATE = M.DDATE AND T.DENP = M.DENP AND T.SEQ = M.SEQ" & _
                " LEFT JOIN SIIRE S ON S.KAISYA = T.KAISYA AND S.CD = T.SIIRE" & _
                " WHERE M.KAISYA = :KAISYA AND M.TENPO = :TENPO AND M.JAN = :JAN AND M.DELDATE = 0 AND T.DELDATE = 0" & _
                " ORDER BY T.DDATE DESC, T.S_DATE DESC, T.DENP DESC, M.GYO"
            ' The JAN is matched against the detail JAN column within the company from the
            ' settings.
            Return fncFill(CommDB.mcnnMate, strSQL, ":KAISYA", CommDB.Xml初期設定.Xml会社, ":TENPO", intTenpo, ":JAN", lngJAN)
        End Function

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            Try
                ' The product name is looked up with the JAN as the product code.
                Dim dtbNM As DataTable = fncFill(CommDB.mcnnMate, "SELECT NM FROM SYOHN WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND CD = :CD", _
                                                 ":KAISYA", CommDB.Xml初期設定.Xml会社, ":TENPO", If(intSyohnTenpoLock = 1, 0, intTenpo), ":CD", lngJAN)
                ' A product missing from the master leaves the name blank, and the history still
                ' loads.
                lblSyohn.Text = "店舗 " & intTenpo.ToString & "  JAN " & lngJAN.ToString & "  " & _
                                If(dtbNM.Rows.Count > 0, dtbNM.Rows(0)("NM").ToString.TrimEnd, "")
                grdList.DataSource = fncGetList()
                Dim strHead() As String = {"処理日付", "伝票日付", "区分", "伝票番号", "仕入先", "仕入先名", "数量", "原価", "売価", "原価金額"}
                ' Ten headers for the ten selected columns, bounded by the header list.
                For i As Integer = 0 To strHead.Length - 1
                    grdList.Columns(i).HeaderText = strHead(i)
                Next
            Catch ex As Exception
                MessageBox.Show(ex.Message, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub

    End Class

End Namespace
