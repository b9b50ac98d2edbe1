Namespace cls共通

    '*****************************************************************************************************
    'NAME           : mFrmPassWord
    'FUNCTION       : 担当者のパスワード入力。入力した数字を mintPassWord に返す (キャンセル・空は 0)。
    '                 画面は使い回されるので、表示のたびに入力を消す。
    '*****************************************************************************************************
    Public Class mFrmPassWord
        Inherits Form

        ''' <summary>
        ''' 0 is returned for Cancel, for an empty box and for non-numeric input alike.
        ''' </summary>
        Public mintPassWord As Integer

        Private txtPass As TextBox
        Private WithEvents btnOK As Button
        Private btnCancel As Button

        Public Sub New()
            ' Because the OK button carries DialogResult.OK, the form closes after btnOK_Click has
            ' stored the number, so the value is ready when ShowDialog returns.
            btnOK = fncNewButton("ＯＫ", DialogResult.OK)
            btnCancel = fncNewButton("キャンセル", DialogResult.Cancel)
            txtPass = fncNewPassWord(Me, btnOK, btnCancel)
        End Sub

        Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
            MyBase.OnVisibleChanged(e)
            ' Runs only when the form becomes visible; hiding it leaves mintPassWord for the
            ' caller to read.
            If Not Me.Visible Then Exit Sub
            ' The form is reused, so without this reset the previous entry would be returned after
            ' a Cancel.
            mintPassWord = 0
            txtPass.Text = ""
            txtPass.Focus()
        End Sub

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            ' TryParse writes 0 on failure, so "12a" gives 0 and "0042" gives 42.
            Integer.TryParse(txtPass.Text.Trim, mintPassWord)
        End Sub

    End Class

End Namespace
