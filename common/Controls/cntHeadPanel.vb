'*****************************************************************************
'   cntHeadPanel      画面ヘッダーパネル（メーカー共通コントロール）
'   written from the callers: mcntHP_NAME(0..9)
'   0=画面タイトル 1=プログラムID 2=バージョン 3=店舗見出し 4=店舗番号
'   5=端末見出し 6=端末番号 7=担当者見出し 8=担当者コード 9=担当者名
'   The lower-left area is left free (the forms draw their own labels there).
'*****************************************************************************
Namespace cntHaedPanel

    Public Class cntHeadPanel
        Inherits UserControl

        ''' <summary>
        ''' Callers fill these by the indexes listed in the header and then call mcntHP_Disp.
        ''' </summary>
        Public mcntHP_NAME(9) As String

        Private mlblTitle As Label
        Private mlblPGM As Label
        Private mlblTenpo As Label
        Private mlblTanmatu As Label
        Private mlblTanto As Label

        Public Sub New()
            Me.Size = New Size(1012, 96)
            Me.TabStop = False

            mlblTitle = fncNewLabel(300, 8, 412, 34, ContentAlignment.MiddleCenter)
            ' The title uses the panel's font family at 18 points bold. The other labels keep the
            ' inherited font.
            mlblTitle.Font = New Font(Me.Font.FontFamily, 18.0!, FontStyle.Bold)
            mlblPGM = fncNewLabel(8, 8, 280, 22, ContentAlignment.MiddleLeft)
            mlblTenpo = fncNewLabel(720, 8, 284, 22, ContentAlignment.MiddleLeft)
            mlblTanmatu = fncNewLabel(720, 34, 284, 22, ContentAlignment.MiddleLeft)
            mlblTanto = fncNewLabel(720, 60, 284, 22, ContentAlignment.MiddleLeft)

            Call mcntHP_Init()
        End Sub

        Private Function fncNewLabel(ByVal intX As Integer, ByVal intY As Integer, ByVal intW As Integer, ByVal intH As Integer,
                                     ByVal enmAlign As ContentAlignment) As Label
            Dim lbl As New Label()
            lbl.Location = New Point(intX, intY)
            lbl.Size = New Size(intW, intH)
            lbl.TextAlign = enmAlign
            ' Each label is added to the panel here, so the constructor only keeps the references.
            Me.Controls.Add(lbl)
            Return lbl
        End Function

        '*** 全項目クリア
        Public Sub mcntHP_Init()
            Dim intI As Integer
            For intI = 0 To 9
                mcntHP_NAME(intI) = ""
            Next
            Call mcntHP_Disp()
        End Sub

        '*** mcntHP_NAME から表示
        Public Sub mcntHP_Disp()
            mlblTitle.Text = mcntHP_NAME(0)
            ' Trim removes the two spaces when the program ID or the version is empty. The other
            ' labels are not trimmed, so empty items leave spaces between the parts.
            mlblPGM.Text = (mcntHP_NAME(1) & "  " & mcntHP_NAME(2)).Trim()
            mlblTenpo.Text = mcntHP_NAME(3) & " " & mcntHP_NAME(4)
            mlblTanmatu.Text = mcntHP_NAME(5) & " " & mcntHP_NAME(6)
            mlblTanto.Text = mcntHP_NAME(7) & " " & mcntHP_NAME(8) & " " & mcntHP_NAME(9)
            ' Refresh repaints immediately instead of waiting for the next paint message.
            Me.Refresh()
        End Sub

    End Class

End Namespace
