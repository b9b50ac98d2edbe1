'*****************************************************************************************************
' Stand-in for GrapeCity MultiRow (cells, sections, template, styles), written from the callers
' (frmH0301NS, frmH0302NS, modH0302NS and the templates Template_F0301 / Template_F0302).
' Not GrapeCity's code. A Template holds one row of cells (Row.Cells) and one column-header
' section (ColumnHeaders(0).Cells, header cell i over row cell i). GcMultiRow turns each row cell
' into a DataGridView column and gives every grid row its own copies of the template cells.
'*****************************************************************************************************
Imports System.ComponentModel

Namespace GrapeCity.Win.MultiRow

    Public Enum EditMode
        EditOnKeystrokeOrShortcutKey
    End Enum

    Public Enum GradientStyle
        None
        Horizontal
        Vertical
    End Enum

    Public Enum GradientDirection
        Center
    End Enum

    '-----------------------------------------------------------------------------------------------
    ' CellStyle : 色だけ (グラデーションは先頭色の単色で表示する)
    '-----------------------------------------------------------------------------------------------
    Public Class CellStyle
        Private mclrBack As Color = Color.Empty
        Private mclrFore As Color = Color.Empty
        Private mclrDisabledBack As Color = Color.Empty
        Private mclrGradient As Color()
        Private menmGradientStyle As GradientStyle = GradientStyle.None
        Private menmGradientDirection As GradientDirection = GradientDirection.Center

        ' 値が変わった時に持ち主が表示へ反映する
        Friend mobjChanged As Action

        Public Property BackColor As Color
            Get
                Return mclrBack
            End Get
            Set(value As Color)
                mclrBack = value
                Call subChanged()
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Return mclrFore
            End Get
            Set(value As Color)
                mclrFore = value
                Call subChanged()
            End Set
        End Property

        ''' <summary>
        ''' DisabledBackColor is only stored in this stub: setting it refreshes nothing, and no cell
        ''' is ever painted with it, unlike MultiRow, which uses it as the background of a disabled
        ''' cell.
        ''' </summary>
        Public Property DisabledBackColor As Color
            Get
                Return mclrDisabledBack
            End Get
            Set(value As Color)
                mclrDisabledBack = value
            End Set
        End Property

        Public Property GradientColors As Color()
            Get
                Return mclrGradient
            End Get
            Set(value As Color())
                mclrGradient = value
                Call subChanged()
            End Set
        End Property

        Public Property GradientStyle As GradientStyle
            Get
                Return menmGradientStyle
            End Get
            Set(value As GradientStyle)
                menmGradientStyle = value
                Call subChanged()
            End Set
        End Property

        ''' <summary>
        ''' The direction is only stored; since this stub paints no gradient, it has no effect on
        ''' what is shown.
        ''' </summary>
        Public Property GradientDirection As GradientDirection
            Get
                Return menmGradientDirection
            End Get
            Set(value As GradientDirection)
                menmGradientDirection = value
            End Set
        End Property

        ' 表示する背景色: グラデーション指定が有れば先頭色、無ければ BackColor
        Friend Function fncShownBackColor() As Color
            If menmGradientStyle <> GradientStyle.None AndAlso mclrGradient IsNot Nothing AndAlso mclrGradient.Length > 0 Then
                Return mclrGradient(0)
            End If
            Return mclrBack
        End Function

        Friend Function fncClone() As CellStyle
            Dim objStyle As CellStyle = CType(Me.MemberwiseClone(), CellStyle)
            objStyle.mobjChanged = Nothing
            Return objStyle
        End Function

        Private Sub subChanged()
            If mobjChanged IsNot Nothing Then mobjChanged.Invoke()
        End Sub
    End Class

    '-----------------------------------------------------------------------------------------------
    ' Cell : 値・スタイル・ツールチップ・選択可否。グリッドの行に付くと DataGridView のセルへ表示する
    '-----------------------------------------------------------------------------------------------
    Public MustInherit Class Cell
        Private mstrName As String = ""
        Private mobjValue As Object
        Private mstrToolTipText As String = ""
        Private mobjStyle As New CellStyle
        Private mblnSelectable As Boolean = True

        ' 列幅 (テンプレートが決める)
        Public Width As Integer = 80

        Friend mdgvCell As DataGridViewCell           '行のセル
        Friend mdgvColumn As DataGridViewColumn       '列ヘッダーのセル

        Public Sub New()
            mobjStyle.mobjChanged = AddressOf subShowStyle
        End Sub

        Public Property Name As String
            Get
                Return mstrName
            End Get
            Set(value As String)
                mstrName = value
            End Set
        End Property

        Public Property Value As Object
            Get
                Return mobjValue
            End Get
            Set(value As Object)
                mobjValue = value
                If mdgvCell IsNot Nothing Then mdgvCell.Value = fncShownValue(value)
                If mdgvColumn IsNot Nothing Then mdgvColumn.HeaderText = If(value Is Nothing, "", value.ToString)
            End Set
        End Property

        Public Property ToolTipText As String
            Get
                Return mstrToolTipText
            End Get
            Set(value As String)
                mstrToolTipText = value
                If mdgvCell IsNot Nothing Then mdgvCell.ToolTipText = value
            End Set
        End Property

        Public ReadOnly Property Style As CellStyle
            Get
                Return mobjStyle
            End Get
        End Property

        Public Property Selectable As Boolean
            Get
                Return mblnSelectable
            End Get
            Set(value As Boolean)
                mblnSelectable = value
            End Set
        End Property

        ' グリッドのセルに置く表示値
        Friend Overridable Function fncShownValue(objValue As Object) As Object
            Return objValue
        End Function

        ' この種類のセルの列
        Friend Overridable Function fncNewColumn() As DataGridViewColumn
            Return New DataGridViewTextBoxColumn
        End Function

        ' 行用の写し (値・スタイル・選択可否も写す)
        Friend Function fncClone() As Cell
            Dim objCell As Cell = CType(Me.MemberwiseClone(), Cell)
            objCell.mobjStyle = mobjStyle.fncClone()
            objCell.mobjStyle.mobjChanged = AddressOf objCell.subShowStyle
            objCell.mdgvCell = Nothing
            objCell.mdgvColumn = Nothing
            Return objCell
        End Function

        ' 行のセルへ付ける
        Friend Sub subAttach(dgvCell As DataGridViewCell)
            mdgvCell = dgvCell
            dgvCell.Value = fncShownValue(mobjValue)
            dgvCell.ToolTipText = mstrToolTipText
            Call subShowStyle()
        End Sub

        ' 列ヘッダーへ付ける
        Friend Sub subAttachHeader(dgvColumn As DataGridViewColumn)
            mdgvColumn = dgvColumn
            dgvColumn.HeaderText = If(mobjValue Is Nothing, "", mobjValue.ToString)
            Call subShowStyle()
        End Sub

        Private Sub subShowStyle()
            Dim dgvStyle As DataGridViewCellStyle = Nothing
            If mdgvCell IsNot Nothing Then dgvStyle = mdgvCell.Style
            If mdgvColumn IsNot Nothing Then dgvStyle = mdgvColumn.HeaderCell.Style
            If dgvStyle Is Nothing Then Exit Sub
            dgvStyle.BackColor = mobjStyle.fncShownBackColor()
            dgvStyle.ForeColor = mobjStyle.ForeColor
        End Sub
    End Class

    Public Class TextBoxCell
        Inherits Cell
    End Class

    Public Class ColumnHeaderCell
        Inherits Cell
    End Class

    ' チェックボックス: 値は 0 / 1。クリックで CellContentClick を起こすだけで、値は呼出側が切替える
    Public Class CheckBoxCell
        Inherits Cell

        Friend Overrides Function fncShownValue(objValue As Object) As Object
            If objValue Is Nothing OrElse IsDBNull(objValue) Then Return False
            Return CDec(objValue) <> 0
        End Function

        Friend Overrides Function fncNewColumn() As DataGridViewColumn
            Return New DataGridViewCheckBoxColumn
        End Function
    End Class

    ' 数値セル: 編集は NumericUpDownEditingControl
    Public Class NumericUpDownCell
        Inherits Cell

        Public DecimalPlaces As Integer = 0
        Public Minimum As Decimal = 0D
        Public Maximum As Decimal = 100D
        Public ThousandsSeparator As Boolean = False

        Friend Overrides Function fncNewColumn() As DataGridViewColumn
            Dim dgvColumn As New DataGridViewTextBoxColumn
            dgvColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            dgvColumn.DefaultCellStyle.Format = If(ThousandsSeparator, "#,##0", "0") &
                If(DecimalPlaces > 0, "." & New String("0"c, DecimalPlaces), "")
            Return dgvColumn
        End Function
    End Class

    '-----------------------------------------------------------------------------------------------
    ' Section / Row / ColumnHeaderSection
    '-----------------------------------------------------------------------------------------------
    Public Class Section
        Private mlstCells As New List(Of Cell)
        Private mblnSelectable As Boolean = True
        Friend mintIndex As Integer = -1

        Public ReadOnly Property Cells As List(Of Cell)
            Get
                Return mlstCells
            End Get
        End Property

        Public Property Selectable As Boolean
            Get
                Return mblnSelectable
            End Get
            Set(value As Boolean)
                mblnSelectable = value
            End Set
        End Property

        Public ReadOnly Property Index As Integer
            Get
                Return mintIndex
            End Get
        End Property
    End Class

    Public Class Row
        Inherits Section
    End Class

    Public Class ColumnHeaderSection
        Inherits Section
    End Class

    '-----------------------------------------------------------------------------------------------
    ' Template : 行のセル (Row.Cells) と列ヘッダー (ColumnHeaders(0).Cells)
    '-----------------------------------------------------------------------------------------------
    Public Class Template
        Inherits Component

        Private mobjRow As New Section
        Private mlstColumnHeaders As New List(Of ColumnHeaderSection) From {New ColumnHeaderSection}

        Public ReadOnly Property Row As Section
            Get
                Return mobjRow
            End Get
        End Property

        Public ReadOnly Property ColumnHeaders As List(Of ColumnHeaderSection)
            Get
                Return mlstColumnHeaders
            End Get
        End Property

        ' 列を1つ加える (行のセルとその上の見出しセル)
        Protected Sub subAddColumn(celRow As Cell, strName As String, intWidth As Integer,
                                   celHeader As Cell, strCaption As String)
            celRow.Name = strName
            celRow.Width = intWidth
            celHeader.Name = "ColumnHeader_" & strName
            celHeader.Value = strCaption
            mobjRow.Cells.Add(celRow)
            mlstColumnHeaders(0).Cells.Add(celHeader)
        End Sub
    End Class

    '-----------------------------------------------------------------------------------------------
    ' 位置とイベント引数
    '-----------------------------------------------------------------------------------------------
    Public Structure CellPosition
        Private mintRowIndex As Integer
        Private mstrCellName As String

        Public Sub New(rowIndex As Integer, cellName As String)
            mintRowIndex = rowIndex
            mstrCellName = cellName
        End Sub

        Public ReadOnly Property RowIndex As Integer
            Get
                Return mintRowIndex
            End Get
        End Property

        Public ReadOnly Property CellName As String
            Get
                Return mstrCellName
            End Get
        End Property
    End Structure

    Public Class CellEventArgs
        Inherits EventArgs

        Public ReadOnly RowIndex As Integer
        Public ReadOnly CellName As String

        Public Sub New(intRow As Integer, strName As String)
            RowIndex = intRow
            CellName = strName
        End Sub
    End Class

    Public Class CellValidatingEventArgs
        Inherits CancelEventArgs

        Public ReadOnly RowIndex As Integer
        Public ReadOnly CellName As String
        Public ReadOnly FormattedValue As Object

        Public Sub New(intRow As Integer, strName As String, objFormatted As Object)
            RowIndex = intRow
            CellName = strName
            FormattedValue = objFormatted
        End Sub
    End Class

    Public Class EditingControlShowingEventArgs
        Inherits EventArgs

        Public ReadOnly Control As Control

        Public Sub New(ctlEdit As Control)
            Control = ctlEdit
        End Sub
    End Class

End Namespace
