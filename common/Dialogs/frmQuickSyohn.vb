Namespace FrmSyohn_Quick

    '*****************************************************************************************************
    'NAME           : frmQuickSyohn
    'FUNCTION       : 未登録商品の簡易登録 (コード glngInCD の商品を、名称・部門・仕入先・単価を入れて登録)
    '                 店舗ロック時は店舗 0、全店登録 (gblnInAllTenpo) なら gdtbTENPO の全店、他は gintInTenpo
    '*****************************************************************************************************
    Public Class frmQuickSyohn
        Inherits Form

        '--- 入力
        Public gintInTenpo As Integer
        Public glngInTanto As Long
        ''' <summary>
        ''' Only mintCD of this structure is read here, to prefill the supplier box on load.
        ''' </summary>
        Public gudtInSiire As clsSIIRE.mclsSIIRE.Data
        Public glngInCD As Long
        Public gintInMaker As Integer
        Public gstrInPGMID As String = ""
        Public gintIn端数処理 As Integer
        Public gblnInAllTenpo As Boolean
        Public gintInKinkyu As Integer
        ''' <summary>
        ''' The four prices are shown as given and saved as typed; none is derived from another.
        ''' </summary>
        Public gdecInDKIN As Decimal
        Public gdecInDKINS As Decimal
        Public gdecInUKIN As Decimal
        Public gdecInUKINS As Decimal
        ''' <summary>
        ''' A value of 1 takes priority over gblnInAllTenpo in fncSave, and only store 0 is written.
        ''' </summary>
        Public gintInSyohnTenpoLock As Integer
        ''' <summary>
        ''' CommDB must be set before the form is shown: fncSave uses its connection and company
        ''' code, and the double-click lookup uses the company code.
        ''' </summary>
        Public CommDB As clsCommDB.mclsCommDB
        ''' <summary>
        ''' The code tables need CD and NM columns for fncNM; if a table is Nothing, its name label
        ''' stays blank.
        ''' </summary>
        Public gdtbBUMON As DataTable
        Public gdtbSIIRE As DataTable
        ''' <summary>
        ''' Read only when gblnInAllTenpo is set; each row's CD becomes one store to write.
        ''' </summary>
        Public gdtbTENPO As DataTable
        ''' <summary>
        ''' If this is Nothing, double-clicking a code box does nothing.
        ''' </summary>
        Public gFrmMs_Get As frmMASTER_GET.mfrmMASTER_GET

        '--- 出力
        Public gblnOutFlag As Boolean

        Private lblCD As Label
        Private txtNM As TextBox
        Private WithEvents txtBUMON As TextBox
        Private WithEvents txtSIIRE As TextBox
        Private lblBUMON As Label
        Private lblSIIRE As Label
        Private txtDKIN As TextBox
        Private txtDKINS As TextBox
        Private txtUKIN As TextBox
        Private txtUKINS As TextBox
        Private WithEvents btnSave As Button

        Public Sub New()
            Me.Text = "商品簡易登録"
            Me.StartPosition = FormStartPosition.Manual
            Me.Size = New Size(420, 320)
            Dim pnl As New Panel
            pnl.Dock = DockStyle.Fill
            lblCD = New Label
            lblCD.SetBounds(8, 8, 380, 20)
            txtNM = fncNewField(pnl, "商品名", 36, 250)
            txtBUMON = fncNewField(pnl, "部門", 64, 80)
            txtSIIRE = fncNewField(pnl, "仕入先", 92, 80)
            lblBUMON = New Label
            ' The name labels sit at x 190, just right of the 80-wide code boxes that begin at x
            ' 100.
            lblBUMON.SetBounds(190, 67, 200, 20)
            lblSIIRE = New Label
            lblSIIRE.SetBounds(190, 95, 200, 20)
            txtDKIN = fncNewField(pnl, "原価", 120, 100)
            txtDKINS = fncNewField(pnl, "原価(税込)", 148, 100)
            txtUKIN = fncNewField(pnl, "売価", 176, 100)
            txtUKINS = fncNewField(pnl, "売価(税込)", 204, 100)
            pnl.Controls.AddRange(New Control() {lblCD, lblBUMON, lblSIIRE})
            Me.Controls.Add(pnl)
            btnSave = fncNewButton("登録")
            Dim btnCancel As Button = fncNewButton("キャンセル", DialogResult.Cancel)
            fncNewButtons(Me, btnCancel, btnSave)
            Me.CancelButton = btnCancel
        End Sub

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            ' Cleared on every load, so a form that is shown again reports success only for the
            ' current showing.
            gblnOutFlag = False
            lblCD.Text = "コード " & glngInCD.ToString & "  (" & gintInTenpo.ToString & ")"
            ' Assigning the supplier code raises TextChanged, which fills lblSIIRE at once; the
            ' department box starts empty, so lblBUMON stays blank until something is typed.
            txtSIIRE.Text = gudtInSiire.mintCD.ToString
            txtDKIN.Text = gdecInDKIN.ToString
            txtDKINS.Text = gdecInDKINS.ToString
            txtUKIN.Text = gdecInUKIN.ToString
            txtUKINS.Text = gdecInUKINS.ToString
        End Sub

        '--- コード表の名称 (無ければ "未登録")
        Private Shared Function fncNM(ByVal dtb As DataTable, ByVal strCD As String) As String
            ' A missing table gives a blank label, while a table without the code gives "未登録".
            If dtb Is Nothing Then Return ""
            For Each row As DataRow In dtb.Rows
                ' Codes are compared as text, so for a row whose CD is 12, "12" matches but "012"
                ' shows "未登録".
                If row("CD").ToString = strCD.Trim Then Return row("NM").ToString.TrimEnd
            Next
            Return "未登録"
        End Function

        Private Sub txtBUMON_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtBUMON.TextChanged
            lblBUMON.Text = fncNM(gdtbBUMON, txtBUMON.Text)
        End Sub

        Private Sub txtSIIRE_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtSIIRE.TextChanged
            lblSIIRE.Text = fncNM(gdtbSIIRE, txtSIIRE.Text)
        End Sub

        '--- ダブルクリックでマスター参照 (5:部門 8:仕入先)
        Private Sub txtCode_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles txtBUMON.DoubleClick, txtSIIRE.DoubleClick
            If gFrmMs_Get Is Nothing Then Exit Sub
            With gFrmMs_Get
                .mblnInCond1_Flag = False
                .mblnInCond2_Flag = False
                ' The sender alone decides the master: 5 for the department box and 8 for the
                ' supplier box.
                .mintInMaster = If(sender Is txtBUMON, 5, 8)
                .mintInKaisya = CommDB.Xml初期設定.Xml会社
                .ShowDialog()
                ' Writing the chosen code into the box raises TextChanged, which updates the name
                ' label next to it.
                If .mblnOutFlag Then CType(sender, TextBox).Text = .mlngOutCD.ToString
            End With
        End Sub

        '*****************************************************************************************************
        'NAME           : fncSave
        'FUNCTION       : 商品を登録する店舗ごとに SYOHN を書く。書けたら gblnOutFlag = True
        '*****************************************************************************************************
        Public Function fncSave(ByVal strNM As String, ByVal intBUMON As Integer, ByVal intSIIRE As Integer, _
                                ByVal decDKIN As Decimal, ByVal decDKINS As Decimal, ByVal decUKIN As Decimal, ByVal decUKINS As Decimal) As Boolean
            Dim lstTenpo As New List(Of Integer)
            ' The lock is tested first, so a locked setup writes only store 0 even when all stores
            ' were requested.
            If gintInSyohnTenpoLock = 1 Then
                lstTenpo.Add(0)
            ElseIf gblnInAllTenpo AndAlso gdtbTENPO IsNot Nothing Then
                For Each row As DataRow In gdtbTENPO.Rows
                    lstTenpo.Add(CInt(row("CD")))
                Next
            Else
                lstTenpo.Add(gintInTenpo)
            End If
            For Each intTenpo As Integer In lstTenpo
                ' The loop stops at the first store whose write returns False; rows already
                ' written for earlier stores remain as written.
                If Not fncSaveSyohn(CommDB.mcnnMate, CommDB.Xml初期設定.Xml会社, intTenpo, glngInCD, strNM, intBUMON, intSIIRE, gintInMaker, _
                                    decDKIN, decDKINS, decUKIN, decUKINS) Then Return False
            Next
            ' Set only after every store in the list was written.
            gblnOutFlag = True
            Return True
        End Function

        Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
            ' A department is required and must be above 0; the supplier may be blank or 0. fncVal
            ' turns non-numbers into 0, so "abc" in the department box is refused here.
            If txtNM.Text.Trim = "" OrElse fncVal(txtBUMON.Text) <= 0 Then
                MessageBox.Show("商品名と部門を入力してください。", "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            Try
                ' CInt rounds half to even, so "12.5" becomes 12 and "13.5" becomes 14.
                If fncSave(txtNM.Text.Trim, CInt(fncVal(txtBUMON.Text)), CInt(fncVal(txtSIIRE.Text)), _
                           fncVal(txtDKIN.Text), fncVal(txtDKINS.Text), fncVal(txtUKIN.Text), fncVal(txtUKINS.Text)) Then
                    ' The form closes only on success; when fncSave returns False it stays open
                    ' without a message, while a thrown error is shown by the Catch below.
                    Me.DialogResult = DialogResult.OK
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub

    End Class

End Namespace
