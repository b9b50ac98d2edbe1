'*****************************************************************************************************
'NAME           : frmH0302NS_設定.vb
'FUNCTION       : 画面項目の設定 (gudt項目Data0302(2..13) を編集。ＯＫで書き戻して DialogResult.Yes)
'                 呼出側が Yes で XML へ保存・再読込する。取消では配列を変えない。
'*****************************************************************************************************
Public Class frmH0302NS_設定
    Inherits System.Windows.Forms.Form

    Private mudt項目() As 項目                  '編集する画面項目配列 (gudt項目Data0302 / 0301)
    ''' <summary>
    ''' Upper limit for the 区分 row's 初期値. For example, the parameterless constructor passes 5, so
    ''' the accepted values are 0 through 5.
    ''' </summary>
    Private mintKUBUN_Max As Integer            '区分(2) 初期値の上限 (コンボの最終Index)
    ''' <summary>
    ''' Edit buffer bound to the grid. Its No column holds the array index, which is how each row
    ''' finds its element again when written back.
    ''' </summary>
    Private mdtb項目 As New DataTable

    Friend WithEvents dgv項目 As New DataGridView
    Friend WithEvents btnOK As New Button
    Friend WithEvents btnCancel As New Button

    Public Sub New()
        ' The parameterless constructor edits gudt項目Data0302 with a 区分 limit of 5. The Friend
        ' overload lets another screen reuse the dialog with its own array, limit and title.
        Me.New(gudt項目Data0302, 5, "F0302MT仕入伝票入力 画面項目設定")
    End Sub

    Friend Sub New(ByVal udt項目() As 項目, ByVal intKUBUN_Max As Integer, ByVal strTitle As String)
        ' Arrays are reference types, so this field and the caller's variable point at the same
        ' array, and the write-back in btnOK_Click changes the caller's data directly.
        mudt項目 = udt項目
        mintKUBUN_Max = intKUBUN_Max

        ' Rows.Add in the Load handler passes values by position, so its argument order must
        ' follow this column order.
        With mdtb項目.Columns
            .Add("No", GetType(Integer))
            .Add("項目名", GetType(String))
            .Add("レベル", GetType(Integer))
            .Add("初期化", GetType(Integer))
            .Add("順番", GetType(Integer))
            .Add("TabStop", GetType(Integer))
            .Add("ﾌｫｰｶｽ", GetType(Integer))
            .Add("初期値", GetType(String))
            .Add("ガイド", GetType(String))
        End With
        ' No is the only link back to the array index, so it is kept read-only.
        mdtb項目.Columns("No").ReadOnly = True

        With dgv項目
            .Location = New Point(8, 8)
            .Size = New Size(784, 360)
            ' Rows map one-to-one to array elements from index 2 upward, so the grid allows no
            ' rows to be added or removed.
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .RowHeadersVisible = False
            .DataSource = mdtb項目
        End With
        With btnOK
            .Text = "ＯＫ"
            .Location = New Point(600, 378)
        End With
        With btnCancel
            .Text = "取消"
            .Location = New Point(700, 378)
            ' Only Cancel carries a DialogResult. OK has none, so its handler can keep the dialog
            ' open when a check fails.
            .DialogResult = DialogResult.Cancel
        End With

        With Me
            .Text = strTitle
            .FormBorderStyle = FormBorderStyle.FixedDialog
            .MaximizeBox = False
            .MinimizeBox = False
            .ShowInTaskbar = False
            .StartPosition = FormStartPosition.CenterParent
            .ClientSize = New Size(800, 412)
            .Controls.AddRange(New Control() {dgv項目, btnOK, btnCancel})
            .CancelButton = btnCancel
        End With
    End Sub

    '--- 配列の内容を一覧へ
    Private Sub frm設定_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Elements 0 and 1 are never listed. For example, an array with UBound 13 gives 12 rows
        ' numbered 2 to 13.
        For intI As Integer = 2 To UBound(mudt項目)
            With mudt項目(intI)
                mdtb項目.Rows.Add(intI, .strName, .intLevel, .intInit, .intIndex, .intTabStop, .intFocus, .strNewSet, .strMemo1)
            End With
        Next
        ' Set here because the grid builds its columns from the bound table, and the ガイド column
        ' must exist first.
        dgv項目.Columns("ガイド").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
    End Sub

    ''' <summary>
    ''' Raised when typed text cannot go into an Integer column such as レベル. This handler replaces
    ''' the grid's default error dialog.
    ''' </summary>
    Private Sub dgv項目_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles dgv項目.DataError
        MessageBox.Show("数字を入力してください。", "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

    '--- 検査して配列へ書き戻す
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Dim intNo As Integer
        Dim strNewSet As String
        Dim blnWork As Boolean

        ' Commits the cell being edited so its text is in the DataTable before the checks read it.
        dgv項目.EndEdit()

        ' The first pass only validates. Nothing is written back until every row passes, so a
        ' rejected entry leaves the array unchanged.
        For Each dr As DataRow In mdtb項目.Rows
            intNo = CInt(dr("No"))
            strNewSet = dr("初期値").ToString.Trim
            Select Case intNo
                Case KeyCtrl.区分
                    ' fncCheck_CInt turns blank or non-numeric text into 0, so an empty 初期値 passes
                    ' as 0. With a limit of 5, "7" is rejected.
                    If fncCheck_CInt(strNewSet) < 0 OrElse mintKUBUN_Max < fncCheck_CInt(strNewSet) Then
                        Call subShowErr(dr, "区分の初期値は 0～" & mintKUBUN_Max & " です。")
                        Exit Sub
                    End If
                    ' Stores the normalised number, so " 03" becomes "3".
                    dr("初期値") = fncCheck_CInt(strNewSet).ToString
                Case KeyCtrl.委託仕入, KeyCtrl.特売仕入, KeyCtrl.伝票印刷
                    ' Accepts "True" or "False" in any letter case, or any numeric text. Anything
                    ' else keeps the dialog open.
                    If Not Boolean.TryParse(strNewSet, blnWork) AndAlso Not IsNumeric(strNewSet) Then
                        Call subShowErr(dr, "チェック項目の初期値は True か False です。")
                        Exit Sub
                    End If
            End Select
        Next

        ' The second pass copies every row back to the element named by its No, whether or not the
        ' row was edited.
        For Each dr As DataRow In mdtb項目.Rows
            With mudt項目(CInt(dr("No")))
                ' Commas are stripped from the free-text fields, so "A,B" is stored as "AB".
                .strName = dr("項目名").ToString.Replace(",", "")
                ' Numeric cells go through fncCheck_CInt, so an empty (DBNull) cell becomes 0.
                .intLevel = fncCheck_CInt(dr("レベル").ToString)
                .intInit = fncCheck_CInt(dr("初期化").ToString)
                .intIndex = fncCheck_CInt(dr("順番").ToString)
                .intTabStop = fncCheck_CInt(dr("TabStop").ToString)
                .intFocus = fncCheck_CInt(dr("ﾌｫｰｶｽ").ToString)
                .strNewSet = dr("初期値").ToString.Replace(",", "").Trim
                .strMemo1 = dr("ガイド").ToString.Replace(",", "")
                ' strMemo2 is not shown in the grid. Only a Nothing value is replaced, and any
                ' existing text is kept.
                If .strMemo2 Is Nothing Then .strMemo2 = ""
            End With
        Next

        ' Setting DialogResult on a modal form closes it.
        Me.DialogResult = DialogResult.Yes
    End Sub

    Private Sub subShowErr(ByVal dr As DataRow, ByVal strMsg As String)
        MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ' Finds the grid row from the DataRow's position in the table, then puts the cursor on its
        ' 初期値 cell for correction.
        dgv項目.CurrentCell = dgv項目.Rows(mdtb項目.Rows.IndexOf(dr)).Cells("初期値")
    End Sub

End Class
