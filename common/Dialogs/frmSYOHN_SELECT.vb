Namespace frmSYOHN_SELECT

    '*****************************************************************************************************
    'NAME           : mFrmSYOHN_SELECT
    'FUNCTION       : 商品検索 (店舗の商品を名称の一部で探し、選んだ商品を mudtOutSYOHN に返す)
    '                 mintSiire_Type > 0 のときは仕入先 mintSiire_CD の商品だけ
    '*****************************************************************************************************
    Public Class mFrmSYOHN_SELECT
        Inherits Form

        '--- 選んだ商品
        Public Structure OutSYOHN
            ''' <summary>
            ''' Filled from the grid's CD and NM cells in subPick.
            ''' </summary>
            Public lngCD As Long
            Public strNM As String
        End Structure

        '--- 入力
        Public CommDB As clsCommDB.mclsCommDB
        Public mintInKaisya As Integer
        Public mintInTENPO As Integer
        ''' <summary>
        ''' Applied to the grid in OnLoad, so it must be set before the form is shown.
        ''' </summary>
        Public mblnMultiSelect As Boolean
        Public mbln初期表示 As Boolean                     ' True: 開いたときに一覧を出す
        Public mblnTaxMode As Boolean                       ' True: 税込の単価も出す
        Public mintSyohnTenpoLock As Integer                ' 1: 商品は店舗 0 に登録
        Public mintSiire_Type As Integer                    ' >0: 仕入先で絞る
        Public mintSiire_CD As Integer
        Public mstrSiire As String = ""                     ' 仕入先の見出し
        Public mstrSiire_NM As String = ""

        '--- 出力
        Public mblnOutFlag As Boolean
        ''' <summary>
        ''' Starts as an empty array, so callers can read Length even when nothing was picked.
        ''' </summary>
        Public mudtOutSYOHN() As OutSYOHN = New OutSYOHN() {}

        Private grdList As DataGridView
        Private txtNM As TextBox
        Private lblSiire As Label
        Private WithEvents btnSearch As Button

        Public Sub New()
            Me.Text = "商品検索"
            Me.StartPosition = FormStartPosition.CenterParent
            Me.Size = New Size(700, 500)

            ' The grid is added before the top panel and the button bar so that those docked
            ' panels take their edges first and the filled grid gets what is left.
            grdList = fncNewGrid(Me)

            Dim pnl As New Panel
            pnl.Dock = DockStyle.Top
            pnl.Height = 60
            txtNM = fncNewField(pnl, "商品名", 6, 200)
            btnSearch = fncNewButton("検索")
            btnSearch.SetBounds(310, 5, 80, 24)
            lblSiire = New Label
            lblSiire.SetBounds(8, 36, 400, 20)
            pnl.Controls.AddRange(New Control() {btnSearch, lblSiire})
            Me.Controls.Add(pnl)
            ' Enter in the name box runs a search.
            Me.AcceptButton = btnSearch

            ' Adds the OK and Cancel bar and sends OK, a double-click on a row and Enter in the
            ' grid to subPick.
            Call subWirePick(Me, grdList, AddressOf subPick)
        End Sub

        '*****************************************************************************************************
        'NAME           : fncGetList
        'FUNCTION       : 店舗 (ロック時は 0) の生きている商品を、名称の一部 strNM (空は全部) で返す
        '                 列: CD, NM, BUMON, SIIRE, DKIN, UKIN (+ DKINS, UKINS)
        '*****************************************************************************************************
        Public Function fncGetList(ByVal strNM As String) As DataTable
            ' The two tax-included columns are added only in tax mode; the header list in subList
            ' assumes this column order.
            Dim strSQL As String = "SELECT CD, NM, BUMON, SIIRE, DKIN, UKIN" & If(mblnTaxMode, ", DKINS, UKINS", "") & _
                                   " FROM SYOHN WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND DELDATE = 0"
            ' Names and values alternate as fncFill expects; with the lock set, store 0 is
            ' searched instead of mintInTENPO.
            Dim lstPrm As New List(Of Object) From {":KAISYA", mintInKaisya, ":TENPO", If(mintSyohnTenpoLock = 1, 0, mintInTENPO)}
            If 0 < mintSiire_Type Then
                strSQL &= " AND SIIRE = :SIIRE"
                lstPrm.AddRange(New Object() {":SIIRE", mintSiire_CD})
            End If
            ' An empty name adds no filter, so every live product of the store is listed; subList
            ' passes the text already trimmed.
            If strNM <> "" Then
                strSQL &= " AND NM LIKE :NM"
                ' The text is wrapped in % to match anywhere in the name, so "茶" finds every name
                ' containing it; a % or _ that the user types also acts as a wildcard.
                lstPrm.AddRange(New Object() {":NM", "%" & strNM & "%"})
            End If
            strSQL &= " ORDER BY CD"
            Return fncFill(CommDB.mcnnMate, strSQL, lstPrm.ToArray)
        End Function

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            mblnOutFlag = False
            grdList.MultiSelect = mblnMultiSelect
            ' The supplier line is shown only when the list is filtered by supplier.
            If 0 < mintSiire_Type Then lblSiire.Text = mstrSiire & " " & mintSiire_CD.ToString & " " & mstrSiire_NM
            ' Without this flag the grid stays empty until the first search.
            If mbln初期表示 Then Call subList()
        End Sub

        Private Sub subList()
            Try
                grdList.DataSource = fncGetList(txtNM.Text.Trim)
                ' Eight headers cover the tax mode; without it the grid has six columns and the
                ' loop, bounded by the grid, leaves the last two headers unused.
                Dim strHead() As String = {"コード", "商品名", "部門", "仕入先", "原価", "売価", "原価(税込)", "売価(税込)"}
                For i As Integer = 0 To grdList.Columns.Count - 1
                    grdList.Columns(i).HeaderText = strHead(i)
                Next
                ' Moves focus to the grid so Enter or the arrow keys act on the results.
                grdList.Focus()
            Catch ex As Exception
                MessageBox.Show(ex.Message, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub

        Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSearch.Click
            Call subList()
        End Sub

        '--- 選択 (選ばれた行を一覧の順に返す)
        Private Sub subPick()
            ' With nothing selected the form stays open, because the OK button has no DialogResult
            ' of its own.
            If grdList.SelectedRows.Count = 0 Then Exit Sub
            Dim lst As New List(Of OutSYOHN)
            ' Rows is walked instead of SelectedRows because SelectedRows follows the order of
            ' selection rather than the order of the list.
            For Each row As DataGridViewRow In grdList.Rows
                If Not row.Selected Then Continue For
                Dim udt As OutSYOHN
                ' Cells are read by column name, so this relies on the CD and NM columns that
                ' fncGetList selects.
                udt.lngCD = CLng(row.Cells("CD").Value)
                udt.strNM = row.Cells("NM").Value.ToString
                lst.Add(udt)
            Next
            mudtOutSYOHN = lst.ToArray
            mblnOutFlag = True
            Me.DialogResult = DialogResult.OK
        End Sub

    End Class

End Namespace
