Namespace H1210NS

    '*****************************************************************************************************
    'NAME           : FrmH1210NS
    'FUNCTION       : 商品マスタ登録 (店舗 gintInTenpo・JAN glngInJan の商品を表示し、登録・修正する)
    '                 商品の店舗ロック (その他名 999-40 = 1) のときは店舗 0 の商品
    '*****************************************************************************************************
    Public Class FrmH1210NS
        Inherits Form

        ''' <summary>
        ''' fncTenpo uses this store unless the store lock setting is on.
        ''' </summary>
        Public gintInTenpo As Integer
        ''' <summary>
        ''' A value of 0 or less opens an empty form. Above 0, OnLoad shows the value and reads the
        ''' item.
        ''' </summary>
        Public glngInJan As Long

        Private mobjCommDB As clsCommDB.mclsCommDB

        Private txtJAN As TextBox
        Private txtNM As TextBox
        Private txtBUMON As TextBox
        Private txtSIIRE As TextBox
        Private txtDKIN As TextBox
        Private txtDKINS As TextBox
        Private txtUKIN As TextBox
        Private txtUKINS As TextBox
        Private WithEvents btnRead As Button
        Private WithEvents btnSave As Button

        ''' <summary>
        ''' The panel holds eight label and text pairs 28 pixels apart, with the read button beside
        ''' the JAN field. The close button is the CancelButton, so Esc closes the form.
        ''' </summary>
        Public Sub New(ByVal objCommDB As clsCommDB.mclsCommDB, ByVal strPGMID As String)
            mobjCommDB = objCommDB
            Me.Text = "商品マスタ登録"
            Me.StartPosition = FormStartPosition.CenterParent
            Me.Size = New Size(360, 330)
            Dim pnl As New Panel
            pnl.Dock = DockStyle.Fill
            txtJAN = fncNewField(pnl, "ＪＡＮ", 8, 140)
            txtNM = fncNewField(pnl, "商品名", 36, 220)
            txtBUMON = fncNewField(pnl, "部門", 64, 80)
            txtSIIRE = fncNewField(pnl, "仕入先", 92, 80)
            txtDKIN = fncNewField(pnl, "原価", 120, 100)
            txtDKINS = fncNewField(pnl, "原価(税込)", 148, 100)
            txtUKIN = fncNewField(pnl, "売価", 176, 100)
            txtUKINS = fncNewField(pnl, "売価(税込)", 204, 100)
            btnRead = fncNewButton("読込")
            btnRead.SetBounds(250, 7, 70, 24)
            pnl.Controls.Add(btnRead)
            Me.Controls.Add(pnl)
            btnSave = fncNewButton("登録")
            Dim btnClose As Button = fncNewButton("閉じる", DialogResult.Cancel)
            fncNewButtons(Me, btnClose, btnSave)
            Me.CancelButton = btnClose
        End Sub

        '--- 商品を置く店舗 (店舗ロックなら 0)
        Private Function fncTenpo() As Integer
            ' This is read afresh on every call, so fncGetSyohn and fncSave each query SNAME
            ' before touching SYOHN.
            Dim dtb As DataTable = fncFill(mobjCommDB.mcnnMate, "SELECT VALUE1 FROM SNAME WHERE KAISYA = :KAISYA AND MAIN = 999 AND SUB = 40", _
                                           ":KAISYA", mobjCommDB.Xml初期設定.Xml会社)
            ' Only a row whose VALUE1 equals 1 switches to store 0. No row, or any other value,
            ' keeps gintInTenpo.
            If dtb.Rows.Count > 0 AndAlso CDec(dtb.Rows(0)(0)) = 1 Then Return 0
            Return gintInTenpo
        End Function

        '*****************************************************************************************************
        'NAME           : fncGetSyohn
        'FUNCTION       : 商品マスタの１行 (無ければ 0 行) 列: NM, BUMON, SIIRE, DKIN, DKINS, UKIN, UKINS, DELDATE
        '*****************************************************************************************************
        Public Function fncGetSyohn(ByVal lngJAN As Long) As DataTable
            ' Column order matters: subRead copies columns 0-6 by position into its text boxes in
            ' this order, and DELDATE (column 7) is not displayed. No row means the JAN is not
            ' registered for that store.
            Return fncFill(mobjCommDB.mcnnMate, "SELECT NM, BUMON, SIIRE, DKIN, DKINS, UKIN, UKINS, DELDATE FROM SYOHN" & _
                           " WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND CD = :CD", _
                           ":KAISYA", mobjCommDB.Xml初期設定.Xml会社, ":TENPO", fncTenpo(), ":CD", lngJAN)
        End Function

        '*****************************************************************************************************
        'NAME           : fncSave
        'FUNCTION       : 商品マスタの１行を登録・修正する
        '*****************************************************************************************************
        Public Function fncSave(ByVal lngJAN As Long, ByVal strNM As String, ByVal intBUMON As Integer, ByVal intSIIRE As Integer, _
                                ByVal decDKIN As Decimal, ByVal decDKINS As Decimal, ByVal decUKIN As Decimal, ByVal decUKINS As Decimal) As Boolean
            ' The store comes from fncTenpo, so saving follows the same lock rule as reading.
            Return fncSaveSyohn(mobjCommDB.mcnnMate, mobjCommDB.Xml初期設定.Xml会社, fncTenpo(), lngJAN, strNM, intBUMON, intSIIRE, 0, _
                                decDKIN, decDKINS, decUKIN, decUKINS)
        End Function

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            txtJAN.Text = If(glngInJan > 0, glngInJan.ToString, "")
            If glngInJan > 0 Then Call subRead()
        End Sub

        Private Sub subRead()
            Try
                ' An unregistered JAN returns no rows, so every field except JAN is cleared, ready
                ' for a new entry.
                Dim dtb As DataTable = fncGetSyohn(CLng(fncVal(txtJAN.Text)))
                Dim txt() As TextBox = {txtNM, txtBUMON, txtSIIRE, txtDKIN, txtDKINS, txtUKIN, txtUKINS}
                For i As Integer = 0 To txt.Length - 1
                    ' TrimEnd removes trailing blanks from stored values, and a DBNull column
                    ' becomes an empty string through ToString.
                    txt(i).Text = If(dtb.Rows.Count > 0, dtb.Rows(0)(i).ToString.TrimEnd, "")
                Next
            Catch ex As Exception
                MessageBox.Show(ex.Message, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub

        Private Sub btnRead_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRead.Click
            Call subRead()
        End Sub

        Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
            ' Only the JAN and the name are required. The other fields are converted through
            ' fncVal exactly as typed.
            If fncVal(txtJAN.Text) <= 0 OrElse txtNM.Text.Trim = "" Then
                MessageBox.Show("ＪＡＮと商品名を入力してください。", "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            Try
                If fncSave(CLng(fncVal(txtJAN.Text)), txtNM.Text.Trim, CInt(fncVal(txtBUMON.Text)), CInt(fncVal(txtSIIRE.Text)), _
                           fncVal(txtDKIN.Text), fncVal(txtDKINS.Text), fncVal(txtUKIN.Text), fncVal(txtUKINS.Text)) Then
                    ' The confirmation appears only when fncSave returns True. A False result
                    ' shows nothing.
                    MessageBox.Show("登録しました。", "確認", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                ' Database and conversion errors, such as a CInt overflow, are reported, and the
                ' form stays open.
                MessageBox.Show(ex.Message, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub

    End Class

End Namespace
