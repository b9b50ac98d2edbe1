'*****************************************************************************************************
'NAME           : frmView.vb
'FUNCTION       : 印刷プレビュー : Viewer1 に帳票を表示、「印刷」は DialogResult.Yes で閉じる
'                 (modH0302NS.fncPrint が既定インスタンス frmView で使う)
'*****************************************************************************************************
Public Class frmView
    Inherits Form

    Friend WithEvents Viewer1 As GrapeCity.ActiveReports.Viewer.Win.Viewer
    Friend WithEvents pnlButton As Panel
    Friend WithEvents btnPrint As Button
    Friend WithEvents btnClose As Button

    Public Sub New()
        ' Docking works from the last added control to the first. The bottom panel is added after
        ' the viewer, so it takes the bottom strip first and the viewer fills the rest.
        Viewer1 = New GrapeCity.ActiveReports.Viewer.Win.Viewer With {.Dock = DockStyle.Fill}
        pnlButton = New Panel With {.Dock = DockStyle.Bottom, .Height = 44}
        ' Each button carries a DialogResult, so a click closes the modal form without a handler.
        ' The caller reads Yes as the print choice.
        btnPrint = New Button With {.Text = "印刷", .Size = New Size(100, 32), .Location = New Point(8, 6), .DialogResult = DialogResult.Yes}
        btnClose = New Button With {.Text = "閉じる", .Size = New Size(100, 32), .Location = New Point(116, 6), .DialogResult = DialogResult.Cancel}

        pnlButton.Controls.Add(btnPrint)
        pnlButton.Controls.Add(btnClose)
        Me.Controls.Add(Viewer1)
        Me.Controls.Add(pnlButton)

        Me.Text = "印刷プレビュー"
        Me.Size = New Size(1200, 800)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.CancelButton = btnClose
    End Sub

End Class
