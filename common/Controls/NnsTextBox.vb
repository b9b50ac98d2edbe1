'*****************************************************************************
'   NnsTextBox        入力用テキストボックス（メーカー共通コントロール）
'   written from the callers (frmH0301NS / frmH0302NS designers and forms):
'   key filtering by mode, exit check on leave (Validating), default value,
'   display format, Enter = next control, select all on focus.
'*****************************************************************************
Imports System.ComponentModel
Imports System.Globalization

Namespace NnsTextBox

    Public Class NnsTextBox
        Inherits TextBox

        '--- 入力モード（旧名/新名の両方を持つ）
        Public Enum USE_MODE
            ''' <summary>
            ''' Ascii, DateType and Hiragana share the values 0, 1 and 2 with NUMERIC, DATE_TYPE and
            ''' TEXT, so each pair is one mode. blnIsNumeric and blnIsDate compare against the new
            ''' names and so match the old ones too.
            ''' </summary>
            Ascii = 0
            DateType = 1
            Hiragana = 2
            NUMERIC = 0
            DATE_TYPE = 1
            TEXT = 2
        End Enum

        '--- 文字変換モード（無変換のみ）
        Public Enum CHAR_MODE
            ''' <summary>
            ''' NoMuhen and NONE are both 0, the only value this enum holds.
            ''' </summary>
            NoMuhen = 0
            NONE = 0
        End Enum

        ''' <summary>全インスタンスの終了チェックのスイッチ（False の間はチェックしない）</summary>
        Public Shared NnsExitCheckSh As Boolean = True

        ''' <summary>
        ''' With these defaults (numeric mode, no decimals, range 0 to 999999999), a fresh box
        ''' accepts non-negative whole numbers of up to nine digits.
        ''' </summary>
        Private menmMode As USE_MODE = USE_MODE.NUMERIC
        Private menmCharMode As CHAR_MODE = CHAR_MODE.NONE
        Private mintDecimal As Integer = 0
        Private mstrDefault As String = ""
        Private mblnErrValue As Boolean = False
        Private mblnExitCheck As Boolean = True
        Private mstrFormat As String = ""
        ''' <summary>
        ''' Only TEXT mode checks this limit, and it counts bytes through fncByteCount rather than
        ''' characters.
        ''' </summary>
        Private mintMaxByte As Integer = 32767
        Private mdecMaxValue As Decimal = 999999999D
        Private mdecMinValue As Decimal = 0D
        ''' <summary>
        ''' subShowMsg shows this text whenever fncExitCheck fails, whether the cause is the parse,
        ''' the range, the decimals or the byte count.
        ''' </summary>
        Private mstrMsg As String = ""
        Private mblnNextFocus As Boolean = True
        ''' <summary>
        ''' When this is not empty, OnKeyPress drops any typed character missing from it, in every
        ''' mode and before the mode's own filter.
        ''' </summary>
        Private mstrOnlyChar As String = ""
        Private mblnSelAll As Boolean = True
        ''' <summary>
        ''' This only gates typing "-" in numeric mode. A negative value must still be at least
        ''' NnsMinValue in fncExitCheck.
        ''' </summary>
        Private mblnMinus As Boolean = False

        ''' <summary>
        ''' OnEnter sets this when a mouse button is down, and the next OnMouseUp clears it.
        ''' </summary>
        Private mblnMouseSel As Boolean = False     'フォーカス直後のクリックで全選択を残す

#Region "Property"
        Public Property NnsMode() As USE_MODE
            Get
                Return menmMode
            End Get
            Set(ByVal value As USE_MODE)
                menmMode = value
            End Set
        End Property

        Public Property NnsCharMode() As CHAR_MODE
            Get
                Return menmCharMode
            End Get
            Set(ByVal value As CHAR_MODE)
                menmCharMode = value
            End Set
        End Property

        Public Property NnsDecimal() As Integer
            Get
                Return mintDecimal
            End Get
            Set(ByVal value As Integer)
                mintDecimal = value
            End Set
        End Property

        Public Property NnsDefault() As String
            Get
                Return mstrDefault
            End Get
            Set(ByVal value As String)
                mstrDefault = value
            End Set
        End Property

        ''' <summary>
        ''' Hidden from the designer. OnValidating sets it from the result of the last check so the
        ''' form can query it afterwards.
        ''' </summary>
        <Browsable(False)>
        Public Property NnsErrValue() As Boolean
            Get
                Return mblnErrValue
            End Get
            Set(ByVal value As Boolean)
                mblnErrValue = value
            End Set
        End Property

        ''' <summary>
        ''' OnValidating checks only when this, the shared NnsExitCheckSh and Not ReadOnly all allow
        ''' it.
        ''' </summary>
        Public Property NnsExitCheck() As Boolean
            Get
                Return mblnExitCheck
            End Get
            Set(ByVal value As Boolean)
                mblnExitCheck = value
            End Set
        End Property

        Public Property NnsFormat() As String
            Get
                Return mstrFormat
            End Get
            Set(ByVal value As String)
                mstrFormat = value
            End Set
        End Property

        Public Property NnsMaxByte() As Integer
            Get
                Return mintMaxByte
            End Get
            Set(ByVal value As Integer)
                mintMaxByte = value
            End Set
        End Property

        Public Property NnsMaxValue() As Decimal
            Get
                Return mdecMaxValue
            End Get
            Set(ByVal value As Decimal)
                mdecMaxValue = value
            End Set
        End Property

        Public Property NnsMinValue() As Decimal
            Get
                Return mdecMinValue
            End Get
            Set(ByVal value As Decimal)
                mdecMinValue = value
            End Set
        End Property

        Public Property NnsMsg() As String
            Get
                Return mstrMsg
            End Get
            Set(ByVal value As String)
                mstrMsg = value
            End Set
        End Property

        Public Property NnsNextFocus() As Boolean
            Get
                Return mblnNextFocus
            End Get
            Set(ByVal value As Boolean)
                mblnNextFocus = value
            End Set
        End Property

        Public Property NnsOnlyChar() As String
            Get
                Return mstrOnlyChar
            End Get
            Set(ByVal value As String)
                mstrOnlyChar = value
            End Set
        End Property

        Public Property NnsSelAll() As Boolean
            Get
                Return mblnSelAll
            End Get
            Set(ByVal value As Boolean)
                mblnSelAll = value
            End Set
        End Property

        Public Property Nnsﾏｲﾅｽ() As Boolean
            Get
                Return mblnMinus
            End Get
            Set(ByVal value As Boolean)
                mblnMinus = value
            End Set
        End Property
#End Region

        '--- 数値入力か（Ascii/NUMERIC）
        Private ReadOnly Property blnIsNumeric() As Boolean
            Get
                Return menmMode = USE_MODE.NUMERIC
            End Get
        End Property

        '--- 日付入力か（DateType/DATE_TYPE）
        Private ReadOnly Property blnIsDate() As Boolean
            Get
                Return menmMode = USE_MODE.DATE_TYPE
            End Get
        End Property

#Region "Key / Focus"
        '*** 入力文字の制限
        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            ' The base call runs first, so a KeyPress handler can mark the key handled and skip
            ' the filter below.
            MyBase.OnKeyPress(e)
            If e.Handled Then Exit Sub
            ' Control characters such as BackSpace and Ctrl+V (code 22) always pass, and pasted
            ' text is not checked character by character here, so fncExitCheck parses the whole
            ' text again on leave.
            If AscW(e.KeyChar) < 32 Then Exit Sub  '制御文字（BackSpace 等）

            If mstrOnlyChar <> "" AndAlso mstrOnlyChar.IndexOf(e.KeyChar) < 0 Then
                e.Handled = True
                Exit Sub
            End If

            ' Only the characters are filtered, not their count or position. "1-2" or "1..2" can
            ' be typed and is then rejected by the parse in fncExitCheck. TEXT mode has no filter
            ' beyond NnsOnlyChar.
            If blnIsNumeric OrElse blnIsDate Then
                Select Case e.KeyChar
                    ' Digits fall through with Handled left False.
                    Case "0"c To "9"c
                    Case "-"c
                        If Not (blnIsNumeric AndAlso mblnMinus) Then e.Handled = True
                    Case "."c
                        ' With NnsDecimal 0 the point is refused, which matches the rounding check
                        ' in fncExitCheck that would reject any fraction.
                        If Not (blnIsNumeric AndAlso mintDecimal > 0) Then e.Handled = True
                    Case "/"c
                        If Not blnIsDate Then e.Handled = True
                    Case Else
                        e.Handled = True
                End Select
            End If
        End Sub

        '*** Enter で次のコントロールへ（Home 等は触らない）
        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.Handled Then Exit Sub
            ' Modifiers must be None, so Shift+Enter and Ctrl+Enter keep their normal behaviour.
            If e.KeyCode = Keys.Enter AndAlso mblnNextFocus AndAlso e.Modifiers = Keys.None Then
                e.Handled = True
                ' SuppressKeyPress stops the Enter character from reaching OnKeyPress and the
                ' native control, so a single-line TextBox does not beep.
                e.SuppressKeyPress = True
                Dim objCtl As Control = Me.FindForm()
                ' When the control is not on a form, its parent's tab order is used instead.
                If objCtl Is Nothing Then objCtl = Me.Parent
                If objCtl IsNot Nothing Then
                    ' The arguments mean forward, tab stops only, nested containers and wrap
                    ' around. Moving focus raises Validating, so if fncExitCheck fails the move is
                    ' cancelled and the caret stays here.
                    Call objCtl.SelectNextControl(Me, True, True, True, True)
                End If
            End If
        End Sub

        '*** フォーカス取得時に全選択
        Protected Overrides Sub OnEnter(ByVal e As EventArgs)
            MyBase.OnEnter(e)
            If mblnSelAll Then
                Me.SelectAll()
                ' When the box is entered by a mouse click, the click's mouse-up would place the
                ' caret and undo the selection. This flag lets OnMouseUp select all once more.
                ' Keyboard entry leaves it False.
                mblnMouseSel = (Control.MouseButtons <> MouseButtons.None)
            End If
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            If mblnMouseSel Then
                mblnMouseSel = False
                ' The flag is cleared first, so later clicks inside the box place the caret
                ' normally.
                Me.SelectAll()
            End If
        End Sub
#End Region

#Region "Exit check"
        '*** 終了チェック（フォーカスが外れる時）。失敗時は Cancel でフォーカスを残す
        Protected Overrides Sub OnValidating(ByVal e As CancelEventArgs)
            ' A ReadOnly box is never checked and keeps its previous NnsErrValue.
            If NnsExitCheckSh AndAlso mblnExitCheck AndAlso Not Me.ReadOnly Then
                If fncExitCheck() Then
                    mblnErrValue = False
                Else
                    mblnErrValue = True
                    ' Cancel keeps focus in this box. MyBase.OnValidating runs afterwards, so
                    ' Validating subscribers already see Cancel as True.
                    e.Cancel = True
                    ' The message box appears even when NnsMsg is empty.
                    Call subShowMsg(mstrMsg)
                End If
            End If
            MyBase.OnValidating(e)
        End Sub

        '*** エラーメッセージの表示
        Protected Overridable Sub subShowMsg(ByVal strMsg As String)
            ' This is Overridable, so a derived control can show the error in its own way.
            MessageBox.Show(strMsg, "入力エラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Sub

        '*** 内容のチェックと書式の適用。正しければ True
        Private Function fncExitCheck() As Boolean
            ' The trimmed copy is used for the blank test and for parsing. TEXT mode counts the
            ' bytes of the untrimmed Text.
            Dim strText As String = Me.Text.Trim()

            If strText = "" Then
                ' A blank or whitespace-only box is replaced by NnsDefault, and the default then
                ' goes through the same checks. With an empty default, a blank box is accepted.
                If Me.Text <> mstrDefault Then Me.Text = mstrDefault
                strText = mstrDefault.Trim()
                If strText = "" Then Return True
            End If

            If blnIsNumeric Then
                Dim decVal As Decimal
                ' Commas are removed first, so a value already shown with thousands separators
                ' passes again. NumberStyles.Number also accepts a trailing sign, so "12-" parses
                ' as -12.
                If Not Decimal.TryParse(strText.Replace(",", ""), NumberStyles.Number, CultureInfo.InvariantCulture, decVal) Then Return False
                If decVal < mdecMinValue OrElse decVal > mdecMaxValue Then Return False
                ' This rejects more fraction digits than NnsDecimal allows. With NnsDecimal 1,
                ' 12.34 rounds to 12.3, differs from itself and fails, while 12.30 rounds to 12.3,
                ' is equal and passes. A negative NnsDecimal counts as 0.
                If Decimal.Round(decVal, Math.Max(mintDecimal, 0)) <> decVal Then Return False
                If mstrFormat <> "" Then
                    ' The text is rewritten only after every check passes. With "#,##0", 1234
                    ' becomes 1,234 where the culture groups with commas.
                    Me.Text = Format(decVal, mstrFormat)
                End If
                Return True

            ElseIf blnIsDate Then
                Dim dtmVal As DateTime
                Dim strNum As String = strText.Replace("/", "")
                ' Text containing "/" goes through the invariant culture's general date parser.
                ' Text without it must be exactly eight digits in yyyyMMdd order.
                If strText.Contains("/") Then
                    If Not DateTime.TryParse(strText, CultureInfo.InvariantCulture, DateTimeStyles.None, dtmVal) Then Return False
                Else
                    If Not DateTime.TryParseExact(strNum, "yyyyMMdd", CultureInfo.InvariantCulture, DateTimeStyles.None, dtmVal) Then Return False
                End If
                ' The date is compared as an eight-digit yyyyMMdd number, so NnsMinValue and
                ' NnsMaxValue must be given in that form. The defaults 0 and 999999999 let any
                ' date pass.
                Dim decVal As Decimal = CDec(dtmVal.ToString("yyyyMMdd"))
                If decVal < mdecMinValue OrElse decVal > mdecMaxValue Then Return False
                If mstrFormat <> "" Then
                    ' Any non-empty NnsFormat produces this fixed layout, whatever its content. In
                    ' a custom pattern, "/" becomes the current culture's date separator.
                    Me.Text = dtmVal.ToString("yyyy/MM/dd")
                End If
                Return True

            Else
                ' TEXT mode only enforces the byte limit and applies no formatting.
                Return fncByteCount(Me.Text) <= mintMaxByte
            End If
        End Function

        '*** Shift-JIS のバイト数（無い時は UTF-8）
        Private Shared Function fncByteCount(ByVal strText As String) As Integer
            Dim objEnc As System.Text.Encoding
            Try
                ' Where GetEncoding(932) throws, UTF-8 is used instead. UTF-8 counts a Japanese
                ' character as 3 bytes rather than 2, so the same NnsMaxByte fits fewer
                ' characters.
                objEnc = System.Text.Encoding.GetEncoding(932)
            Catch ex As Exception
                objEnc = System.Text.Encoding.UTF8
            End Try
            Return objEnc.GetByteCount(strText)
        End Function
#End Region

    End Class

End Namespace
