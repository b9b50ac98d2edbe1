'*****************************************************************************************************
'NAME           : frmDateIn.vb
'FUNCTION       : 原価変更の期間入力 (gstr原価DateStart / gstr原価DateEnd  "yyyy/MM/dd")
'                 My.Forms.frmDateIn で使い回すので、表示の度に期間を読み込む。取消は期間を変えない。
'*****************************************************************************************************
Public Class frmDateIn
    Inherits System.Windows.Forms.Form

    Friend WithEvents dtpStart As New DateTimePicker
    Friend WithEvents dtpEnd As New DateTimePicker
    ''' <summary>
    ''' Has no DialogResult of its own, so the dialog closes only when btnOK_Click sets one after
    ''' the date check passes.
    ''' </summary>
    Friend WithEvents btnOK As New Button
    Friend WithEvents btnCancel As New Button

    Public Sub New()
        Dim lblStart As New Label
        Dim lblEnd As New Label

        With lblStart
            .Text = "開始日付"
            .Location = New Point(12, 18)
            .AutoSize = True
        End With
        With lblEnd
            .Text = "終了日付"
            .Location = New Point(12, 52)
            .AutoSize = True
        End With
        With dtpStart
            .Format = DateTimePickerFormat.Custom
            .CustomFormat = "yyyy/MM/dd"
            .Location = New Point(90, 14)
            .Width = 130
        End With
        With dtpEnd
            .Format = DateTimePickerFormat.Custom
            .CustomFormat = "yyyy/MM/dd"
            .Location = New Point(90, 48)
            .Width = 130
        End With
        With btnOK
            .Text = "OK"
            .Location = New Point(40, 86)
        End With
        With btnCancel
            .Text = "取消"
            .Location = New Point(130, 86)
            ' Closes the dialog without touching gstr原価DateStart or gstr原価DateEnd.
            .DialogResult = DialogResult.Cancel
        End With

        With Me
            .Text = "原価変更期間"
            .FormBorderStyle = FormBorderStyle.FixedDialog
            .MaximizeBox = False
            .MinimizeBox = False
            .ShowInTaskbar = False
            .StartPosition = FormStartPosition.CenterParent
            .ClientSize = New Size(240, 124)
            .Controls.AddRange(New Control() {lblStart, dtpStart, lblEnd, dtpEnd, btnOK, btnCancel})
            ' Enter triggers OK, and Esc triggers 取消.
            .AcceptButton = btnOK
            .CancelButton = btnCancel
        End With
    End Sub

    '--- 表示の度に期間を読込
    Private Sub frmDateIn_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        ' VisibleChanged also fires when the dialog hides, and that case is ignored.
        If Not Me.Visible Then Exit Sub

        ' A missing or invalid stored date falls back to today.
        dtpStart.Value = If(IsDate(gstr原価DateStart), CDate(gstr原価DateStart), Today)
        dtpEnd.Value = If(IsDate(gstr原価DateEnd), CDate(gstr原価DateEnd), Today)
        dtpStart.Focus()
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        ' Only the date parts are compared, so equal days pass. A start after the end keeps the
        ' dialog open.
        If dtpStart.Value.Date > dtpEnd.Value.Date Then
            MessageBox.Show("開始日付が終了日付より後になっています。", "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            dtpStart.Focus()
            Exit Sub
        End If

        gstr原価DateStart = Format(dtpStart.Value, "yyyy/MM/dd")
        gstr原価DateEnd = Format(dtpEnd.Value, "yyyy/MM/dd")
        ' Setting DialogResult on a modal form closes it and returns OK to the caller.
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
