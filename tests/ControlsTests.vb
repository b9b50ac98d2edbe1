Imports System.ComponentModel
Imports Xunit

'*** NnsTextBox / cntFkeyPanel のテスト
Public Class ControlsTests

    '--- メッセージを表示せず記録するテスト用サブクラス
    Private Class TestNnsTextBox
        Inherits NnsTextBox.NnsTextBox
        Public mstrShown As String = Nothing
        ''' <summary>
        ''' Records the text instead of showing it, so a test can check which message the box would
        ''' have shown and whether it showed one at all.
        ''' </summary>
        Protected Overrides Sub subShowMsg(ByVal strMsg As String)
            mstrShown = strMsg
        End Sub
        ''' <summary>
        ''' Runs the box's leave check through OnValidating and returns its Cancel flag. True means
        ''' the input was refused and focus would have stayed in the box.
        ''' </summary>
        Public Function fncLeave() As Boolean
            Dim e As New CancelEventArgs()
            Me.OnValidating(e)
            Return e.Cancel
        End Function
    End Class

    '--- Shift の状態を与えるテスト用サブクラス
    Private Class TestFkeyPanel
        Inherits cntFkeyPanel.cntFkeyPanel
        Public mblnShift As Boolean = False
        ''' <summary>
        ''' Lets a test set the Shift state instead of reading the keyboard.
        ''' </summary>
        Protected Overrides Function fncShiftDown() As Boolean
            Return mblnShift
        End Function
    End Class

    ''' <summary>
    ''' A numeric box that accepts 0 to 999999 and falls back to "0" when it is left empty.
    ''' </summary>
    Private Function fncNumBox() As TestNnsTextBox
        Dim txt As New TestNnsTextBox()
        txt.NnsMode = NnsTextBox.NnsTextBox.USE_MODE.NUMERIC
        txt.NnsMinValue = 0D
        txt.NnsMaxValue = 999999D
        txt.NnsDefault = "0"
        txt.NnsMsg = "入力の値が正しくありません"
        Return txt
    End Function

    <Fact>
    Public Sub ExitCheck_RefusesOutOfRange_AndSwitchSkipsIt()
        Dim txt As TestNnsTextBox = fncNumBox()
        ' 1000000 is one past NnsMaxValue, so leaving is cancelled, NnsErrValue is set and the
        ' NnsMsg text is shown.
        txt.Text = "1000000"
        Assert.True(txt.fncLeave())
        Assert.True(txt.NnsErrValue)
        Assert.Equal("入力の値が正しくありません", txt.mstrShown)

        ' NnsExitCheckSh is Shared, so switching it off skips the check for every box. Finally
        ' turns it back on so that later tests see it on.
        NnsTextBox.NnsTextBox.NnsExitCheckSh = False
        Try
            txt.mstrShown = Nothing
            Assert.False(txt.fncLeave())
            Assert.Null(txt.mstrShown)
        Finally
            NnsTextBox.NnsTextBox.NnsExitCheckSh = True
        End Try

        ' Empty text is not an error: the box takes NnsDefault instead.
        txt.Text = ""
        Assert.False(txt.fncLeave())
        Assert.False(txt.NnsErrValue)
        Assert.Equal("0", txt.Text)
    End Sub

    <Fact>
    Public Sub ExitCheck_DateAndAmountFormats()
        Dim txt As New TestNnsTextBox()
        txt.NnsMode = NnsTextBox.NnsTextBox.USE_MODE.DateType
        txt.NnsMinValue = 1D
        txt.NnsMaxValue = 99999999D
        txt.NnsFormat = "0000/00/00"
        txt.Text = "20240105"
        Assert.False(txt.fncLeave())
        Assert.Equal("2024/01/05", txt.Text)
        ' 20240231 lies inside the numeric range but is no real date, since February has no 31st,
        ' so it is refused.
        txt.Text = "20240231"
        Assert.True(txt.fncLeave())

        Dim txtAmt As TestNnsTextBox = fncNumBox()
        txtAmt.NnsMinValue = -999999999D
        txtAmt.NnsMaxValue = 999999999D
        txtAmt.NnsFormat = "###,###,##0"
        ' A negative amount within the range keeps its sign when grouped: -1234567 gives
        ' -1,234,567.
        txtAmt.Text = "-1234567"
        Assert.False(txtAmt.fncLeave())
        Assert.Equal("-1,234,567", txtAmt.Text)
    End Sub

    <Fact>
    Public Sub ExitCheck_TextByteLimit()
        Dim txt As New TestNnsTextBox()
        txt.NnsMode = NnsTextBox.NnsTextBox.USE_MODE.TEXT
        ' The limit counts bytes, not characters. Four half-width kana pass a 4-byte limit, while
        ' three full-width kana fail, so each full-width character counts as more than one byte.
        txt.NnsMaxByte = 4
        txt.Text = "ｱｲｳｴ"
        Assert.False(txt.fncLeave())
        txt.Text = "あいう"
        Assert.True(txt.fncLeave())
    End Sub

    <Fact>
    Public Sub FkeyDown_ShiftAddsTwelve_DisabledRaisesNothing()
        Dim cnt As New TestFkeyPanel()
        Dim lstSlot As New List(Of Integer)
        AddHandler cnt.cntFkey_Down, Sub(intSlot As Integer) lstSlot.Add(intSlot)
        cnt.mcntFP_Init()
        cnt.mcntFPintF_FUNC(3) = True
        cnt.mcntFPintF_FUNC(15) = True

        ' Only slots set True in mcntFPintF_FUNC raise the event, and Shift adds 12 to the key. F3
        ' gives 3 and Shift+F3 gives 15, while Shift+F5 (17) and F1 raise nothing, so the handler
        ' sees just 3 and 15.
        cnt.cntFkey_Down_Chk(3)
        cnt.mblnShift = True
        cnt.cntFkey_Down_Chk(3)
        cnt.cntFkey_Down_Chk(5)         'Shift+F5 = 17 は使用不可
        cnt.mblnShift = False
        cnt.cntFkey_Down_Chk(1)         'F1 は使用不可

        Assert.Equal(New Integer() {3, 15}, lstSlot.ToArray())
    End Sub

End Class
