Imports Oracle.DataAccess.Client

Namespace frmMASTER_GET

    '*****************************************************************************************************
    'NAME           : mfrmMASTER_GET
    'FUNCTION       : マスター参照 (店舗・部門・仕入先・担当者の一覧から１件選ぶ)
    '                 一覧の行をダブルクリック / Enter / ＯＫ で選択。画面は使い回される。
    '*****************************************************************************************************
    Public Class mfrmMASTER_GET
        Inherits Form

        '--- 入力
        Public mcnnMate As OracleConnection
        Public mobjCmn As clsCommDB.mclsCommDB
        Public mintInKaisya As Integer
        ''' <summary>
        ''' fncTableName knows only these four numbers, so any other value makes fncGetList throw.
        ''' </summary>
        Public mintInMaster As Integer                      ' 3:店舗 5:部門 8:仕入先 14:担当者
        Public mblnInCond1_Flag As Boolean                  ' 条件１ (コードの範囲) あり
        Public mstrInCond1_Name As String = ""
        Public mlngInCond1_From As Long
        ''' <summary>
        ''' These are both inclusive BETWEEN bounds. btnSearch_Click overwrites them with the edited
        ''' values, and the reused form keeps those values for the next show.
        ''' </summary>
        Public mlngInCond1_To As Long
        Public mblnInCond2_Flag As Boolean                  ' 条件２ (呼び出し側は使わない)
        Public mstrInCond2_Name As String = ""
        Public mlngInCond2_From As Long
        Public mlngInCond2_To As Long

        '--- 一覧の表示順 (Ver2.0 以降の設定。この画面の一覧はコード順)
        Public intDispSort_03 As Integer
        Public intDispSort_04 As Integer
        Public intDispSort_05 As Integer
        Public intDispSort_06 As Integer
        Public intDispSort_07 As Integer
        Public intDispSort_08 As Integer
        Public intDispSort_09 As Integer
        Public intDispSort_10 As Integer
        Public intDispSort_14 As Integer
        Public intDispSort_22 As Integer
        Public intDispSort_23 As Integer
        Public intDispSort_1303 As Integer
        Public intDispSort_1306 As Integer
        Public intDispSort_1308 As Integer

        '--- 出力
        Public mblnOutFlag As Boolean
        ''' <summary>
        ''' These are cleared on each show and set only by subPick, so they hold a choice only while
        ''' mblnOutFlag is True.
        ''' </summary>
        Public mlngOutCD As Long
        Public mstrOutNM As String = ""

        Private grdList As DataGridView
        Private pnlCond As Panel
        Private lblCond1 As Label
        Private txtFrom1 As TextBox
        Private txtTo1 As TextBox
        Private WithEvents btnSearch As Button

        Public Sub New()
            Me.Text = "マスター参照"
            Me.StartPosition = FormStartPosition.CenterParent
            Me.Size = New Size(420, 500)
            ' KeyPreview lets form-level key events see keys before the focused grid or text box
            ' does.
            Me.KeyPreview = True

            grdList = fncNewGrid(Me)

            pnlCond = New Panel
            ' OnVisibleChanged hides this panel when no code range is used.
            pnlCond.Dock = DockStyle.Top
            pnlCond.Height = 34
            lblCond1 = New Label
            lblCond1.SetBounds(8, 9, 90, 20)
            txtFrom1 = New TextBox
            txtFrom1.SetBounds(100, 6, 80, 22)
            txtTo1 = New TextBox
            txtTo1.SetBounds(200, 6, 80, 22)
            Dim lblTo As New Label
            lblTo.Text = "～"
            lblTo.SetBounds(183, 9, 16, 20)
            btnSearch = fncNewButton("検索")
            btnSearch.SetBounds(290, 5, 80, 24)
            pnlCond.Controls.AddRange(New Control() {lblCond1, txtFrom1, lblTo, txtTo1, btnSearch})
            Me.Controls.Add(pnlCond)

            Call subWirePick(Me, grdList, AddressOf subPick)
        End Sub

        '*****************************************************************************************************
        'NAME           : fncGetList
        'FUNCTION       : mintInMaster の生きている (DELDATE = 0) マスターを会社・コード範囲 (条件１) で読み、CD・NM をコード順に返す
        '*****************************************************************************************************
        Public Function fncGetList() As DataTable
            ' The table name is joined into the SQL rather than bound, and it can only be one of
            ' the fixed names from fncTableName. The company and the range go in as parameters.
            Dim strSQL As String = "SELECT CD, NM FROM " & fncTableName(mintInMaster) & " WHERE KAISYA = :KAISYA AND DELDATE = 0"
            Dim lstPrm As New List(Of Object) From {":KAISYA", mintInKaisya}
            If mblnInCond1_Flag Then
                ' BETWEEN includes both ends: 100 to 199 returns codes 100 and 199. A From greater
                ' than To returns no rows.
                strSQL &= " AND CD BETWEEN :CD_FROM AND :CD_TO"
                lstPrm.AddRange(New Object() {":CD_FROM", mlngInCond1_From, ":CD_TO", mlngInCond1_To})
            End If
            strSQL &= " ORDER BY CD"
            Return fncFill(mcnnMate, strSQL, lstPrm.ToArray)
        End Function

        '--- マスター番号 → テーブル名
        Private Shared Function fncTableName(ByVal intMaster As Integer) As String
            Select Case intMaster
                Case 3 : Return "TENPO"
                Case 5 : Return "BUMON"
                Case 8 : Return "SIIRE"
                Case 14 : Return "TANTO"
            End Select
            ' subList's Catch handles this, so an unknown master number shows this message instead
            ' of a list.
            Throw New ArgumentException("mintInMaster=" & intMaster.ToString)
        End Function

        Private Shared Function fncTitle(ByVal intMaster As Integer) As String
            Select Case intMaster
                Case 3 : Return "店舗"
                Case 5 : Return "部門"
                Case 8 : Return "仕入先"
                Case 14 : Return "担当者"
            End Select
            ' An unknown number gives an empty prefix, so the title reads just マスター参照.
            Return ""
        End Function

        '--- 表示のたびに出力を消して一覧を読み直す
        Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
            MyBase.OnVisibleChanged(e)
            If Not Me.Visible Then Exit Sub
            mblnOutFlag = False
            mlngOutCD = 0
            mstrOutNM = ""
            Me.Text = fncTitle(mintInMaster) & "マスター参照"
            ' The range panel is shown only when condition 1 is on, so only then can
            ' btnSearch_Click change the range.
            pnlCond.Visible = mblnInCond1_Flag
            lblCond1.Text = mstrInCond1_Name
            txtFrom1.Text = mlngInCond1_From.ToString
            txtTo1.Text = mlngInCond1_To.ToString
            Call subList()
        End Sub

        Private Sub subList()
            Try
                grdList.DataSource = fncGetList()
                ' Columns are addressed by name, matching the CD and NM columns of the query.
                grdList.Columns("CD").HeaderText = "コード"
                grdList.Columns("NM").HeaderText = "名称"
                grdList.Focus()
            Catch ex As Exception
                MessageBox.Show(ex.Message, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub

        Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSearch.Click
            ' The edited range is written back into the public input fields before the query, so
            ' the caller sees the new range afterwards.
            mlngInCond1_From = CLng(fncVal(txtFrom1.Text))
            mlngInCond1_To = CLng(fncVal(txtTo1.Text))
            Call subList()
        End Sub

        '--- 選択
        Private Sub subPick()
            If grdList.CurrentRow Is Nothing Then Exit Sub
            Dim drv As DataRowView = CType(grdList.CurrentRow.DataBoundItem, DataRowView)
            ' CD is converted to Long, and a DBNull name becomes an empty string.
            mlngOutCD = CLng(drv("CD"))
            mstrOutNM = drv("NM").ToString
            mblnOutFlag = True
            ' This ends a ShowDialog call with OK.
            Me.DialogResult = DialogResult.OK
        End Sub

    End Class

End Namespace
