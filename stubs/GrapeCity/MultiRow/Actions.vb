'*****************************************************************************************************
' Stand-in for GrapeCity MultiRow (SelectionActions, ShortcutKeyManager, editing control), written
' from the callers (frmH0301NS, frmH0302NS). Not GrapeCity's code.
'   SelectionActions.X.Execute(grid)   moves the current cell; the edited cell is validated first
'   ShortcutKeyManager.Register(action, key)   the key runs the action inside the grid
'*****************************************************************************************************
Imports System.ComponentModel

Namespace GrapeCity.Win.MultiRow

    Public Interface IAction
        Sub Execute(target As GcMultiRow)
    End Interface

    ''' <summary>
    ''' MultiRow's SelectionActions offers many more movement actions; this stub exposes only these
    ''' four, and each one calls the grid's own subMove.
    ''' </summary>
    Public NotInheritable Class SelectionActions
        Public Shared ReadOnly MoveToNextCell As IAction = New clsMove(clsMove.enmMove.NextCell)
        Public Shared ReadOnly MoveToFirstCell As IAction = New clsMove(clsMove.enmMove.FirstCell)
        Public Shared ReadOnly MoveToLastRow As IAction = New clsMove(clsMove.enmMove.LastRow)
        Public Shared ReadOnly MoveToPreviousRow As IAction = New clsMove(clsMove.enmMove.PreviousRow)

        Private Sub New()
        End Sub
    End Class

    Friend Class clsMove
        Implements IAction

        Friend Enum enmMove
            NextCell
            FirstCell
            LastRow
            PreviousRow
            NextRow
            PreviousCell
        End Enum

        Private menmMove As enmMove

        Friend Sub New(enmKind As enmMove)
            menmMove = enmKind
        End Sub

        Public Sub Execute(target As GcMultiRow) Implements IAction.Execute
            Call target.subMove(menmMove, False)
        End Sub
    End Class

    Public Class ShortcutKeyManager
        Friend mdicKeys As New Dictionary(Of Keys, IAction)

        Public Sub Register(action As IAction, key As Keys)
            mdicKeys(key) = action
        End Sub
    End Class

    '-----------------------------------------------------------------------------------------------
    ' 数値セルの編集コントロール (グリッドの上に重ねて表示する NumericUpDown)
    '-----------------------------------------------------------------------------------------------
    Public Class NumericUpDownEditingControl
        Inherits NumericUpDown

        Friend mgrdOwner As GcMultiRow

        ' Mono の NumericUpDown は中の TextBox のダブルクリックを自分の DoubleClick にしないので渡す
        ' (.NET は自分で渡している)。また中の TextBox (Fill) が先に並べられて上下ボタンの下まで広がり、
        ' 右寄せの数字がボタンに隠れるので、TextBox を子の先頭にしてボタンの後に並べさせる
        Public Sub New()
            If Type.GetType("Mono.Runtime") Is Nothing Then Exit Sub
            For Each ctlChild As Control In Me.Controls
                If TypeOf ctlChild Is TextBoxBase Then
                    AddHandler ctlChild.DoubleClick, Sub(sender, e) Me.OnDoubleClick(e)
                    Me.Controls.SetChildIndex(ctlChild, 0)
                End If
            Next
        End Sub

        ' フォーカスがグリッドの外へ出る時も検証し、取消ならフォーカスを残す
        Protected Overrides Sub OnValidating(e As CancelEventArgs)
            ' グリッド自身へ移る時 (Me.ActiveControl = グリッド 等) は検証しない
            If mgrdOwner IsNot Nothing AndAlso Not mgrdOwner.mblnMoving AndAlso Not mgrdOwner.Focused AndAlso
               Not (mgrdOwner.FindForm() IsNot Nothing AndAlso mgrdOwner.FindForm().ActiveControl Is mgrdOwner) Then
                If Not mgrdOwner.fncValidateEdit() Then e.Cancel = True
            End If
            MyBase.OnValidating(e)
        End Sub
    End Class

End Namespace
