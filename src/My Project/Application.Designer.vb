'------------------------------------------------------------------------------
' NAME     : Application.Designer.vb
' FUNCTION : アプリケーションの開始 (MyType WindowsForms: 起動フォーム frmH0302NS)
'------------------------------------------------------------------------------
Namespace My

    Partial Friend Class MyApplication

        '--- 起動フォームの作成
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.H0302NS.frmH0302NS
        End Sub

    End Class

End Namespace
