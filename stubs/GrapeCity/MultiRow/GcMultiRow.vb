'*****************************************************************************************************
' Stand-in for GrapeCity MultiRow (GcMultiRow), written from the callers (frmH0301NS, frmH0302NS,
' modH0302NS.fnc表示MrsGrid). Not GrapeCity's code. Built on the framework's DataGridView, which
' here only shows the cells: the current cell, the editor and the events are kept by this class.
'   - Setting Template makes one column per template row cell (header text from the template's
'     ColumnHeaders(0) cells) and rebuilds the rows (RowCount kept, values blank).
'   - Each row has its own copies of the template cells: grid(row, "NAME") / Rows(r).Cells(i).
'   - A selectable NumericUpDownCell is edited while it is current (unless ReadOnly): the editor
'     is a NumericUpDownEditingControl laid over the cell; EditingControlShowing is raised before
'     CellEnter.
'   - Leaving an edited cell (moves, registered keys such as Enter, clicks, focus leaving the
'     grid) raises CellValidating first; e.Cancel keeps the cell. Otherwise the editor's number is
'     stored in the cell (EndEdit does the same from inside the handler).
'   - Up/Down arrows move a row, Left/Right a cell (when not editing); rows and cells with
'     Selectable = False are skipped. A click on a CheckBoxCell raises CellContentClick (the caller
'     toggles the value).
'*****************************************************************************************************
Imports System.Globalization

Namespace GrapeCity.Win.MultiRow

    Public Class GcMultiRow
        Inherits DataGridView

        Private mtmpTemplate As Template
        Private mlstRows As New List(Of Row)
        Private mlstColumnHeaders As New List(Of ColumnHeaderSection)
        Private mobjAlternating As New CellStyle
        Private mobjShortcut As New ShortcutKeyManager
        ''' <summary>
        ''' The edit mode is only stored. This stub opens the NumericUpDown editor as soon as such a
        ''' cell becomes current (subBeginEdit). MultiRow's EditOnKeystrokeOrShortcutKey starts
        ''' editing only on a keystroke or the edit shortcut key.
        ''' </summary>
        Private menmEditMode As EditMode = EditMode.EditOnKeystrokeOrShortcutKey
        Private mblnReadOnly As Boolean = False
        Private mblnAllowResize As Boolean = False
        Private mblnAllowZoom As Boolean = False

        Private mintRow As Integer = -1                 '現在セル
        Private mintCol As Integer = -1
        Private mnudEdit As New NumericUpDownEditingControl
        Private mcelEdit As Cell                        '編集中のセル (無ければ Nothing)
        Private mblnValidating As Boolean = False
        Friend mblnMoving As Boolean = False

        Public Shadows Event CellEnter As EventHandler(Of CellEventArgs)
        Public Shadows Event CellLeave As EventHandler(Of CellEventArgs)
        Public Shadows Event CellContentClick As EventHandler(Of CellEventArgs)
        Public Shadows Event CellValidating As EventHandler(Of CellValidatingEventArgs)
        Public Shadows Event EditingControlShowing As EventHandler(Of EditingControlShowingEventArgs)

        Public Sub New()
            MyBase.New()
            MyBase.ReadOnly = True
            MyBase.AllowUserToAddRows = False
            MyBase.AllowUserToDeleteRows = False
            MyBase.AllowUserToResizeColumns = False
            MyBase.AllowUserToResizeRows = False
            MyBase.AllowUserToOrderColumns = False
            MyBase.RowHeadersVisible = False
            MyBase.MultiSelect = False
            MyBase.SelectionMode = DataGridViewSelectionMode.CellSelect
            MyBase.StandardTab = True
            MyBase.EnableHeadersVisualStyles = False
            MyBase.ColumnHeadersDefaultCellStyle.BackColor = Color.FromArgb(0, 0, 128)
            MyBase.ColumnHeadersDefaultCellStyle.ForeColor = Color.White
            MyBase.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            mobjAlternating.mobjChanged = AddressOf subShowAlternating
            mnudEdit.mgrdOwner = Me
            mnudEdit.Visible = False
            mnudEdit.TextAlign = HorizontalAlignment.Right
            Me.Controls.Add(mnudEdit)
        End Sub

#Region "Properties"
        Public Property Template As Template
            Get
                Return mtmpTemplate
            End Get
            Set(value As Template)
                mtmpTemplate = value
                Call subBuild()
            End Set
        End Property

        Public Shadows Property RowCount As Integer
            Get
                Return mlstRows.Count
            End Get
            Set(value As Integer)
                Call subSetRowCount(value)
            End Set
        End Property

        Public Shadows ReadOnly Property Rows As List(Of Row)
            Get
                Return mlstRows
            End Get
        End Property

        Public ReadOnly Property ColumnHeaders As List(Of ColumnHeaderSection)
            Get
                Return mlstColumnHeaders
            End Get
        End Property

        Default Public Shadows ReadOnly Property Item(rowIndex As Integer, cellName As String) As Cell
            Get
                Return mlstRows(rowIndex).Cells(fncCellIndex(cellName))
            End Get
        End Property

        Public Shadows ReadOnly Property CurrentCell As Cell
            Get
                If mintRow < 0 Then Return Nothing
                Return mlstRows(mintRow).Cells(mintCol)
            End Get
        End Property

        Public Shadows ReadOnly Property CurrentRow As Row
            Get
                If mintRow < 0 Then Return Nothing
                Return mlstRows(mintRow)
            End Get
        End Property

        Public Property CurrentCellPosition As CellPosition
            Get
                If mintRow < 0 Then Return New CellPosition(-1, "")
                Return New CellPosition(mintRow, mlstRows(mintRow).Cells(mintCol).Name)
            End Get
            Set(value As CellPosition)
                Call fncMoveTo(value.RowIndex, fncCellIndex(value.CellName), False)
            End Set
        End Property

        Public Shadows ReadOnly Property EditingControl As Control
            Get
                If mcelEdit Is Nothing Then Return Nothing
                Return mnudEdit
            End Get
        End Property

        Public Shadows Property [ReadOnly] As Boolean
            Get
                Return mblnReadOnly
            End Get
            Set(value As Boolean)
                mblnReadOnly = value
                Call subCloseEditor()
                If Not value AndAlso mintRow >= 0 Then Call subBeginEdit(Me.ContainsFocus)
            End Set
        End Property

        Public Shadows ReadOnly Property AlternatingRowsDefaultCellStyle As CellStyle
            Get
                Return mobjAlternating
            End Get
        End Property

        Public ReadOnly Property ShortcutKeyManager As ShortcutKeyManager
            Get
                Return mobjShortcut
            End Get
        End Property

        Public Shadows Property EditMode As EditMode
            Get
                Return menmEditMode
            End Get
            Set(value As EditMode)
                menmEditMode = value
            End Set
        End Property

        Public Property AllowUserToResize As Boolean
            Get
                Return mblnAllowResize
            End Get
            Set(value As Boolean)
                mblnAllowResize = value
                MyBase.AllowUserToResizeColumns = value
            End Set
        End Property

        Public Property AllowUserToZoom As Boolean
            Get
                ' AllowUserToZoom is only stored here and nothing zooms, unlike MultiRow, where
                ' True lets the user zoom the grid.
                Return mblnAllowZoom
            End Get
            Set(value As Boolean)
                mblnAllowZoom = value
            End Set
        End Property
#End Region

#Region "Methods"
        ' 編集中の値をセルへ確定する
        Public Shadows Function EndEdit() As Boolean
            Call subCommit()
            Return True
        End Function

#End Region

#Region "Build"
        ''' <summary>
        ''' A MultiRow template can lay its cells out freely over several lines and header sections.
        ''' This stub ignores cell positions: each row cell becomes one column in a single line, and
        ''' no header section after the first is ever attached.
        ''' </summary>
        Private Sub subBuild()
            Dim intRows As Integer = mlstRows.Count
            Dim dgvColumn As DataGridViewColumn
            Dim intI As Integer

            Call subSetRowCount(0)
            MyBase.Columns.Clear()
            mlstColumnHeaders = New List(Of ColumnHeaderSection)
            If mtmpTemplate Is Nothing Then Exit Sub

            For Each objCell As Cell In mtmpTemplate.Row.Cells
                dgvColumn = objCell.fncNewColumn()
                dgvColumn.Name = objCell.Name
                dgvColumn.Width = objCell.Width
                dgvColumn.SortMode = DataGridViewColumnSortMode.NotSortable
                MyBase.Columns.Add(dgvColumn)
            Next
            mlstColumnHeaders.AddRange(mtmpTemplate.ColumnHeaders)
            If mlstColumnHeaders.Count > 0 Then
                For intI = 0 To Math.Min(mlstColumnHeaders(0).Cells.Count, MyBase.Columns.Count) - 1
                    mlstColumnHeaders(0).Cells(intI).subAttachHeader(MyBase.Columns(intI))
                Next
            End If
            Call subSetRowCount(intRows)
        End Sub

        Private Sub subSetRowCount(intCount As Integer)
            Dim objRow As Row
            Dim intI As Integer

            If intCount < 0 Then intCount = 0
            If mintRow >= intCount Then
                Call subCloseEditor()
                mintRow = -1
                mintCol = -1
            End If
            If intCount = 0 Then
                mlstRows.Clear()
                MyBase.Rows.Clear()
            End If
            Do While mlstRows.Count > intCount
                mlstRows.RemoveAt(mlstRows.Count - 1)
                MyBase.Rows.RemoveAt(MyBase.Rows.Count - 1)
            Loop
            If mtmpTemplate Is Nothing Then Exit Sub
            Do While mlstRows.Count < intCount
                MyBase.Rows.Add()
                objRow = New Row
                objRow.mintIndex = mlstRows.Count
                For intI = 0 To mtmpTemplate.Row.Cells.Count - 1
                    objRow.Cells.Add(mtmpTemplate.Row.Cells(intI).fncClone())
                    objRow.Cells(intI).subAttach(MyBase.Rows(objRow.mintIndex).Cells(intI))
                Next
                mlstRows.Add(objRow)
            Loop
            Call subPlaceEditor()
        End Sub

        ''' <summary>
        ''' Only the background colour of the alternating style reaches the grid; its ForeColor is
        ''' never applied, unlike MultiRow, which applies the whole alternating style to alternate
        ''' rows.
        ''' </summary>
        Private Sub subShowAlternating()
            MyBase.AlternatingRowsDefaultCellStyle.BackColor = mobjAlternating.fncShownBackColor()
        End Sub

        Private Function fncCellIndex(strName As String) As Integer
            If mtmpTemplate IsNot Nothing Then
                For intI As Integer = 0 To mtmpTemplate.Row.Cells.Count - 1
                    If mtmpTemplate.Row.Cells(intI).Name = strName Then Return intI
                Next
            End If
            Throw New ArgumentException("No cell named " & strName)
        End Function
#End Region

#Region "Current cell and editing"
        Private Function fncSelectable(intRow As Integer, intCol As Integer) As Boolean
            Return mlstRows(intRow).Selectable AndAlso mlstRows(intRow).Cells(intCol).Selectable
        End Function

        ' 現在セルを移す。編集中のセルは先に検証する (取消なら False)
        Friend Function fncMoveTo(intRow As Integer, intCol As Integer, blnClick As Boolean, Optional blnValidated As Boolean = False) As Boolean
            Dim blnFocus As Boolean

            If intRow = mintRow AndAlso intCol = mintCol Then Return True
            If Not blnValidated AndAlso Not fncValidateEdit() Then Return False
            If mintRow >= 0 AndAlso mintRow < mlstRows.Count Then
                RaiseEvent CellLeave(Me, New CellEventArgs(mintRow, mlstRows(mintRow).Cells(mintCol).Name))
            End If
            blnFocus = blnClick OrElse Me.ContainsFocus
            Call subCloseEditor()
            If intRow < 0 OrElse intRow >= mlstRows.Count Then
                mintRow = -1
                mintCol = -1
                Return True
            End If

            mintRow = intRow
            mintCol = intCol
            mblnMoving = True
            Try
                MyBase.CurrentCell = MyBase.Rows(intRow).Cells(intCol)
                If blnFocus AndAlso Not Me.Focused Then Me.Focus()
            Finally
                mblnMoving = False
            End Try
            Call subBeginEdit(blnFocus)
            RaiseEvent CellEnter(Me, New CellEventArgs(intRow, mlstRows(intRow).Cells(intCol).Name))
            Return True
        End Function

        ' 編集中のセルの CellValidating。取消されなければ値を確定する
        Friend Function fncValidateEdit() As Boolean
            Dim e As CellValidatingEventArgs

            If mcelEdit Is Nothing OrElse mblnValidating Then Return True
            e = New CellValidatingEventArgs(mintRow, mcelEdit.Name, fncEditValue().ToString(CultureInfo.CurrentCulture))
            mblnValidating = True
            Try
                RaiseEvent CellValidating(Me, e)
            Finally
                mblnValidating = False
            End Try
            If e.Cancel Then Return False
            Call subCommit()
            Return True
        End Function

        ' 編集コントロールの文字を数値にする (空白は 0、範囲と小数桁に合わせる)
        Private Function fncEditValue() As Decimal
            Dim objCell As NumericUpDownCell = CType(mcelEdit, NumericUpDownCell)
            Dim strText As String = mnudEdit.Text.Replace(",", "").Trim
            Dim decValue As Decimal

            If strText = "" Then
                decValue = 0D
            ElseIf Not Decimal.TryParse(strText, NumberStyles.Number, CultureInfo.CurrentCulture, decValue) Then
                decValue = mnudEdit.Value
            End If
            decValue = Math.Round(decValue, objCell.DecimalPlaces)
            If decValue < objCell.Minimum Then decValue = objCell.Minimum
            If decValue > objCell.Maximum Then decValue = objCell.Maximum
            Return decValue
        End Function

        Private Sub subCommit()
            If mcelEdit Is Nothing Then Exit Sub
            mcelEdit.Value = fncEditValue()
        End Sub

        Private Sub subBeginEdit(blnFocus As Boolean)
            Dim objCell As NumericUpDownCell
            Dim decValue As Decimal

            If mblnReadOnly OrElse mintRow < 0 Then Exit Sub
            objCell = TryCast(mlstRows(mintRow).Cells(mintCol), NumericUpDownCell)
            If objCell Is Nothing Then Exit Sub

            decValue = 0D
            If objCell.Value IsNot Nothing AndAlso Not IsDBNull(objCell.Value) Then decValue = CDec(objCell.Value)
            With mnudEdit
                .DecimalPlaces = objCell.DecimalPlaces
                .ThousandsSeparator = objCell.ThousandsSeparator
                .Minimum = objCell.Minimum
                .Maximum = objCell.Maximum
                .Value = Math.Min(Math.Max(decValue, objCell.Minimum), objCell.Maximum)
                ' 前のセルで打たれた文字が残らないよう、表示も書き直す
                .Text = .Value.ToString(If(objCell.ThousandsSeparator, "N", "F") & objCell.DecimalPlaces.ToString, CultureInfo.CurrentCulture)
                .Select(0, .Text.Length)                        '打てば置き換わるよう全体を選ぶ
            End With
            mcelEdit = objCell
            Call subPlaceEditor()
            mnudEdit.Visible = True
            RaiseEvent EditingControlShowing(Me, New EditingControlShowingEventArgs(mnudEdit))
            If blnFocus Then
                mblnMoving = True
                Try
                    mnudEdit.Focus()
                Finally
                    mblnMoving = False
                End Try
            End If
        End Sub

        ' 編集コントロールを閉じる (検証はしない)
        Private Sub subCloseEditor()
            If mcelEdit Is Nothing Then Exit Sub
            mblnMoving = True
            Try
                If mnudEdit.ContainsFocus Then Me.Focus()
                mnudEdit.Visible = False
            Finally
                mblnMoving = False
            End Try
            mcelEdit = Nothing
        End Sub

        Private Sub subPlaceEditor()
            Dim rctCell As Rectangle
            If mcelEdit Is Nothing OrElse mintRow < 0 Then Exit Sub
            rctCell = MyBase.GetCellDisplayRectangle(mintCol, mintRow, False)
            mnudEdit.SetBounds(rctCell.X, rctCell.Y, rctCell.Width, rctCell.Height)
        End Sub

        ' SelectionActions とキー操作の移動先
        Friend Sub subMove(enmKind As clsMove.enmMove, blnClick As Boolean)
            Dim intRow As Integer = -1
            Dim intCol As Integer = -1
            Dim intR As Integer
            Dim intC As Integer

            If mlstRows.Count = 0 OrElse MyBase.Columns.Count = 0 Then Exit Sub
            If mintRow < 0 AndAlso enmKind <> clsMove.enmMove.LastRow Then enmKind = clsMove.enmMove.FirstCell

            Select Case enmKind
                Case clsMove.enmMove.FirstCell
                    Call subFindForward(0, -1, intRow, intCol)
                Case clsMove.enmMove.NextCell
                    ' 次のセルは検証の後で探す (検証が行のセルの選択可否を変える: 商品行は部門へ行かない)
                    If Not fncValidateEdit() Then Exit Sub
                    ' 最後のセルなら移らず、検証と確定だけ行う
                    Call subFindForward(mintRow, mintCol, intRow, intCol)
                    If intRow < 0 Then Exit Sub
                Case clsMove.enmMove.PreviousCell
                    For intC = mintCol - 1 To 0 Step -1
                        If fncSelectable(mintRow, intC) Then
                            intRow = mintRow
                            intCol = intC
                            Exit For
                        End If
                    Next
                Case clsMove.enmMove.NextRow
                    For intR = mintRow + 1 To mlstRows.Count - 1
                        intCol = fncColumnInRow(intR, mintCol)
                        If intCol >= 0 Then
                            intRow = intR
                            Exit For
                        End If
                    Next
                Case clsMove.enmMove.PreviousRow
                    For intR = mintRow - 1 To 0 Step -1
                        intCol = fncColumnInRow(intR, mintCol)
                        If intCol >= 0 Then
                            intRow = intR
                            Exit For
                        End If
                    Next
                Case clsMove.enmMove.LastRow
                    For intR = mlstRows.Count - 1 To 0 Step -1
                        intCol = fncColumnInRow(intR, Math.Max(mintCol, 0))
                        If intCol >= 0 Then
                            intRow = intR
                            Exit For
                        End If
                    Next
            End Select
            If intRow < 0 OrElse intCol < 0 Then Exit Sub
            Call fncMoveTo(intRow, intCol, blnClick, enmKind = clsMove.enmMove.NextCell)
        End Sub

        ' (intRow, intCol) の次の選択可能セル (行を折り返す)
        Private Sub subFindForward(intRow As Integer, intCol As Integer, ByRef intOutRow As Integer, ByRef intOutCol As Integer)
            Dim intR As Integer
            Dim intC As Integer
            intOutRow = -1
            intOutCol = -1
            For intR = Math.Max(intRow, 0) To mlstRows.Count - 1
                For intC = If(intR = intRow, intCol + 1, 0) To MyBase.Columns.Count - 1
                    If fncSelectable(intR, intC) Then
                        intOutRow = intR
                        intOutCol = intC
                        Exit Sub
                    End If
                Next
            Next
        End Sub

        ' 行 intRow で使う列: 同じ列が選択可能ならそれ、無ければ先頭の選択可能セル (-1 は無し)
        Private Function fncColumnInRow(intRow As Integer, intCol As Integer) As Integer
            If Not mlstRows(intRow).Selectable Then Return -1
            If intCol >= 0 AndAlso fncSelectable(intRow, intCol) Then Return intCol
            For intC As Integer = 0 To MyBase.Columns.Count - 1
                If fncSelectable(intRow, intC) Then Return intC
            Next
            Return -1
        End Function
#End Region

#Region "Keys, mouse, focus"
        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
            If mobjShortcut.mdicKeys.ContainsKey(keyData) Then
                mobjShortcut.mdicKeys(keyData).Execute(Me)
                Return True
            End If
            Select Case keyData
                Case Keys.Up
                    Call subMove(clsMove.enmMove.PreviousRow, False)
                    Return True
                Case Keys.Down
                    Call subMove(clsMove.enmMove.NextRow, False)
                    Return True
                Case Keys.Left, Keys.Right
                    If mcelEdit Is Nothing Then
                        Call subMove(If(keyData = Keys.Left, clsMove.enmMove.PreviousCell, clsMove.enmMove.NextCell), False)
                        Return True
                    End If
                Case Keys.Space
                    If mcelEdit Is Nothing AndAlso TypeOf CurrentCell Is CheckBoxCell AndAlso Not mblnReadOnly Then
                        RaiseEvent CellContentClick(Me, New CellEventArgs(mintRow, CurrentCell.Name))
                        Return True
                    End If
            End Select
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function

        ' DataGridView 自身のセル移動はさせない
        Protected Overrides Function ProcessDataGridViewKey(e As KeyEventArgs) As Boolean
            Return True
        End Function

        Protected Overrides Function ProcessDialogKey(keyData As Keys) As Boolean
            If (keyData And Keys.KeyCode) = Keys.Enter Then Return True
            Return MyBase.ProcessDialogKey(keyData)
        End Function

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            Dim objHit As HitTestInfo = MyBase.HitTest(e.X, e.Y)
            Dim intRow As Integer = objHit.RowIndex
            Dim intCol As Integer = objHit.ColumnIndex

            If objHit.Type <> DataGridViewHitTestType.Cell OrElse intRow >= mlstRows.Count Then
                MyBase.OnMouseDown(e)
                Exit Sub
            End If
            If fncSelectable(intRow, intCol) Then
                If Not fncMoveTo(intRow, intCol, True) Then Exit Sub
            End If
            ' Unlike MultiRow, where a click on a check box cell flips its value, this stub leaves
            ' the value as it is and only raises CellContentClick.
            If TypeOf mlstRows(intRow).Cells(intCol) Is CheckBoxCell AndAlso Not mblnReadOnly Then
                RaiseEvent CellContentClick(Me, New CellEventArgs(intRow, mlstRows(intRow).Cells(intCol).Name))
            End If
        End Sub

        ' 編集中ならフォーカスは編集コントロールのまま
        Public Shadows Function Focus() As Boolean
            If mcelEdit IsNot Nothing Then
                Call subFocusEditor()
                Return True
            End If
            Return MyBase.Focus()
        End Function

        ' 外からフォーカスが入った時、現在セルが無ければ先頭セルへ
        Protected Overrides Sub OnEnter(e As EventArgs)
            MyBase.OnEnter(e)
            If Not mblnMoving AndAlso mintRow < 0 Then Call subMove(clsMove.enmMove.FirstCell, True)
        End Sub

        ' グリッド自身がフォーカスを受けたら編集コントロールへ渡す
        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            If Not mblnMoving AndAlso mcelEdit IsNot Nothing Then
                Me.BeginInvoke(New MethodInvoker(Sub() If Me.Focused Then subFocusEditor()))
            End If
        End Sub

        Private Sub subFocusEditor()
            If mcelEdit IsNot Nothing AndAlso Not mnudEdit.ContainsFocus Then
                mblnMoving = True
                Try
                    mnudEdit.Focus()
                Finally
                    mblnMoving = False
                End Try
            End If
        End Sub

        Protected Overrides Sub OnScroll(e As ScrollEventArgs)
            MyBase.OnScroll(e)
            Call subPlaceEditor()
        End Sub

        Protected Overrides Sub OnSizeChanged(e As EventArgs)
            MyBase.OnSizeChanged(e)
            Call subPlaceEditor()
        End Sub
#End Region

    End Class

End Namespace
