Namespace FrmPassWard

    '*****************************************************************************************************
    'NAME           : frmPassW
    'FUNCTION       : 伝票の変更・削除のパスワード入力
    '                 共通設定 (INI\共通設定.xml) の XmlSuperPassWord と同じ数字のときだけ DialogResult.Yes、
    '                 違うときは No、キャンセルは Cancel。パスワード未設定 (0) なら何も通さない。
    '*****************************************************************************************************
    Public Class frmPassW
        Inherits Form

        ''' <summary>
        ''' mstrPATH is copied into a new settings object on every fncCheck call, so a caller that
        ''' keeps the settings elsewhere must set it before the user presses OK.
        ''' </summary>
        Public mstrPATH As String = Application.StartupPath     ' 共通設定の置き場所 (INI の親)

        Private txtPass As TextBox
        Private WithEvents btnOK As Button
        Private btnCancel As Button

        Public Sub New()
            ' btnOK gets no DialogResult of its own; btnOK_Click sets Yes or No, so the dialog
            ' closes after a single attempt whatever the outcome.
            btnOK = fncNewButton("ＯＫ")
            btnCancel = fncNewButton("キャンセル", DialogResult.Cancel)
            txtPass = fncNewPassWord(Me, btnOK, btnCancel)
        End Sub

        '*****************************************************************************************************
        'NAME           : fncCheck
        'FUNCTION       : 入力が共通設定のパスワードと同じなら True
        '*****************************************************************************************************
        Public Function fncCheck(ByVal strInput As String) As Boolean
            ' The settings are read again on each check rather than cached, so a password changed
            ' in the settings file takes effect at the next OK.
            Dim objCommDB As New clsCommDB.mclsCommDB
            objCommDB.mstrPATH = mstrPATH
            ' If the settings cannot be read, the input is refused outright.
            If Not objCommDB.pfc共通開始(Nothing) Then Return False
            Dim intPass As Integer = objCommDB.Xml初期設定.XmlSuperPassWord
            Dim intInput As Integer
            ' The comparison is numeric after trimming, so with a stored 1234 both " 1234 " and
            ' "01234" pass, while "12a4" or an empty box fail.
            If intPass = 0 OrElse Not Integer.TryParse(strInput.Trim, intInput) Then Return False
            Return intInput = intPass
        End Function

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            If fncCheck(txtPass.Text) Then
                Me.DialogResult = DialogResult.Yes
            Else
                MessageBox.Show("パスワードが違います。", "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' No lets the caller tell a wrong password from Cancel.
                Me.DialogResult = DialogResult.No
            End If
        End Sub

    End Class

End Namespace
