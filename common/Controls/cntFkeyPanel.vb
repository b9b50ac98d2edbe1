'*****************************************************************************
'   cntFkeyPanel      ファンクションキーパネル（メーカー共通コントロール）
'   written from the callers: F1-F12 buttons, Shift page (slots 13-24),
'   message line and progress bar. Slot 0 is a master flag with no button.
'*****************************************************************************
Namespace cntFkeyPanel

    Public Class cntFkeyPanel
        Inherits UserControl

        '--- スロット 0..24 の使用可否・表示名・色
        Public mcntFPintF_FUNC(24) As Boolean
        ''' <summary>
        ''' Each array is declared with upper bound 24, so it has 25 entries, 0 to 24. Page 1
        ''' buttons use slots 1-12 and page 2 buttons use slots 13-24.
        ''' </summary>
        Public mcntFPstrL_NAME(24) As String
        Public mcntFPstrB_NAME(24) As String
        Public mcntFPcolBColor(24) As Color
        Public mcntFPcolFColor(24) As Color
        '--- メッセージ / プログレスバー (0)=最大値 (1)=現在値
        Public mcntFPstrMsg As String = ""
        ''' <summary>
        ''' Setting these changes nothing on screen until cntsubFP_Disp(6) is called.
        ''' </summary>
        Public mcntFPintPbar(1) As Integer

        ''' <summary>
        ''' cntFkey_Down carries a slot from 1 to 24, and only for an enabled slot. cntFkey_Mouse
        ''' carries True on enter or press and False on leave, with the slot.
        ''' </summary>
        Public Event cntFkey_Down(ByVal e As Integer)
        Public Event cntFkey_Mouse(ByVal e As Boolean, ByVal intI As Integer)

        ''' <summary>
        ''' Index 0 stays Nothing. Each button's Tag holds its position 1..12, not its slot.
        ''' </summary>
        Private mbtnKey(12) As Button           '1..12
        Private mlblMsg As Label
        Private mpgbBar As ProgressBar
        ''' <summary>
        ''' fncSlot also uses this to decide which slot a button click reports.
        ''' </summary>
        Private mintPage As Integer = 1         '1=通常 2=Shift

        Public Sub New()
            Dim intI As Integer
            Dim intX As Integer = 4

            Me.Size = New Size(1012, 100)
            Me.TabStop = False

            mlblMsg = New Label()
            mlblMsg.Location = New Point(4, 4)
            mlblMsg.Size = New Size(700, 26)
            mlblMsg.BorderStyle = BorderStyle.Fixed3D
            mlblMsg.TextAlign = ContentAlignment.MiddleLeft
            mlblMsg.BackColor = Color.White
            Me.Controls.Add(mlblMsg)

            mpgbBar = New ProgressBar()
            mpgbBar.Location = New Point(712, 6)
            mpgbBar.Size = New Size(294, 22)
            mpgbBar.Visible = False
            Me.Controls.Add(mpgbBar)

            For intI = 1 To 12
                mbtnKey(intI) = New Button()
                With mbtnKey(intI)
                    .Location = New Point(intX, 36)
                    .Size = New Size(78, 60)
                    .TabStop = False
                    .Tag = intI
                    .UseVisualStyleBackColor = False
                End With
                AddHandler mbtnKey(intI).Click, AddressOf Button_Click
                AddHandler mbtnKey(intI).MouseEnter, AddressOf Button_MouseEnter
                ' MouseDown reuses the enter handler, so pressing a button reports it as hovered
                ' again.
                AddHandler mbtnKey(intI).MouseDown, AddressOf Button_MouseEnter
                AddHandler mbtnKey(intI).MouseLeave, AddressOf Button_MouseLeave
                Me.Controls.Add(mbtnKey(intI))
                ' Buttons are 78 wide on an 82 step, with 12 extra after every fourth button. So
                ' button 1 is at x 4, button 5 at 344, and button 12 at 930, ending at 1008 inside
                ' the 1012-wide panel.
                intX += 82
                If intI Mod 4 = 0 Then intX += 12   '4 個ずつ区切る
            Next

            ' This runs the full reset, so the panel starts with every button blank and disabled
            ' and the progress bar hidden.
            Call mcntFP_Init()
        End Sub

        '*** 全スロットの初期化（使用不可・表示名なし・既定色）
        Public Sub mcntFP_Init()
            Dim intI As Integer
            For intI = 0 To 24
                mcntFPintF_FUNC(intI) = False
                mcntFPstrL_NAME(intI) = ""
                mcntFPstrB_NAME(intI) = ""
                mcntFPcolBColor(intI) = SystemColors.Control
                mcntFPcolFColor(intI) = Color.Black
            Next
            mcntFPstrMsg = ""
            mcntFPintPbar(0) = 0
            mcntFPintPbar(1) = 0
            ' The page returns to 1 before redrawing, so a reset while the Shift page is shown
            ' switches back.
            mintPage = 1
            Call cntsubFP_Disp(1)
            Call cntsubFP_Disp(5)
            Call cntsubFP_Disp(6)
        End Sub

        '*** 表示 1=通常ページ 2=Shift ページ 5=メッセージ 6=プログレスバー
        Public Sub cntsubFP_Disp(ByVal intNo As Integer)
            Select Case intNo
                ' Writing the public arrays alone changes nothing on screen, so callers call this
                ' afterwards. Numbers other than 1, 2, 5 and 6 do nothing.
                Case 1, 2
                    mintPage = intNo
                    Dim intI As Integer
                    For intI = 1 To 12
                        Dim intSlot As Integer = fncSlot(intI)
                        With mbtnKey(intI)
                            .Text = mcntFPstrL_NAME(intSlot) & vbCrLf & mcntFPstrB_NAME(intSlot)
                            .BackColor = mcntFPcolBColor(intSlot)
                            .ForeColor = mcntFPcolFColor(intSlot)
                            ' A button whose slot flag is False is disabled, and subFkey_Raise
                            ' checks the same flag for key presses.
                            .Enabled = mcntFPintF_FUNC(intSlot)
                        End With
                    Next
                Case 5
                    mlblMsg.Text = mcntFPstrMsg
                Case 6
                    ' A maximum of 0 or less hides the bar.
                    If mcntFPintPbar(0) <= 0 Then
                        mpgbBar.Value = 0
                        mpgbBar.Visible = False
                    Else
                        mpgbBar.Maximum = mcntFPintPbar(0)
                        ' Maximum is set before Value, and Value is clamped, because ProgressBar
                        ' throws when Value is outside Minimum..Maximum. For example, maximum 50
                        ' with current 70 shows 50, and current -3 shows 0.
                        mpgbBar.Value = Math.Max(0, Math.Min(mcntFPintPbar(1), mcntFPintPbar(0)))
                        mpgbBar.Visible = True
                    End If
                    ' Refresh repaints at once, so progress shows during a long loop that does not
                    ' pump messages.
                    mpgbBar.Refresh()
            End Select
        End Sub

        '*** ボタン位置 n (1..12) へフォーカス
        Public Sub cntsubFP_Focus(ByVal intNo As Integer)
            If intNo < 1 OrElse intNo > 12 Then Exit Sub
            mbtnKey(intNo).Focus()
        End Sub

        '*** フォームの KeyDown から (1..24)。Shift 押下中は +12
        Public Sub cntFkey_Down_Chk(ByVal intKey As Integer)
            Dim intSlot As Integer = intKey
            ' The real Shift state decides, not the page on screen: Shift+F3 reports slot 15 even
            ' while page 1 is shown. Keys 13..24 pass through unchanged.
            If intSlot <= 12 AndAlso fncShiftDown() Then intSlot += 12
            Call subFkey_Raise(intSlot)
        End Sub

        '*** Shift キーの状態
        Protected Overridable Function fncShiftDown() As Boolean
            Return (Control.ModifierKeys And Keys.Shift) = Keys.Shift
        End Function

        Private Sub subFkey_Raise(ByVal intSlot As Integer)
            ' Slot 0, out-of-range values and disabled slots never raise cntFkey_Down.
            If intSlot < 1 OrElse intSlot > 24 Then Exit Sub
            If Not mcntFPintF_FUNC(intSlot) Then Exit Sub
            RaiseEvent cntFkey_Down(intSlot)
        End Sub

        '--- 表示中ページのボタン位置 → スロット
        Private Function fncSlot(ByVal intPos As Integer) As Integer
            ' On page 2, position 5 maps to slot 17.
            If mintPage = 2 Then Return intPos + 12
            Return intPos
        End Function

        Private Sub Button_Click(ByVal sender As Object, ByVal e As EventArgs)
            Call subFkey_Raise(fncSlot(CInt(CType(sender, Button).Tag)))
        End Sub

        Private Sub Button_MouseEnter(ByVal sender As Object, ByVal e As EventArgs)
            ' This is raised whether or not the slot is enabled.
            RaiseEvent cntFkey_Mouse(True, fncSlot(CInt(CType(sender, Button).Tag)))
        End Sub

        Private Sub Button_MouseLeave(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent cntFkey_Mouse(False, fncSlot(CInt(CType(sender, Button).Tag)))
        End Sub

    End Class

End Namespace
