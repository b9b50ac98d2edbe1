' Designer-side half of a Windows Forms form: it declares the controls (a check box, a panel, date
' and header labels, a button, and a GcMultiRow grid with a Template_F0302 field), some private
' flags and saved key state, and the Dispose override. Declaring the controls Friend WithEvents
' lets handlers in the other half of the partial class attach with Handles.
Imports GrapeCity.Win.MultiRow

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmH0302NS
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents chk原価変更 As System.Windows.Forms.CheckBox
    Friend WithEvents pnl原価Date As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lbl原価DateEnd As System.Windows.Forms.Label
    Friend WithEvents lbl原価DateStart As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnDateIn As System.Windows.Forms.Button
    Friend WithEvents mrsMeisai As GrapeCity.Win.MultiRow.GcMultiRow
    Friend WithEvents Template_F03021 As H0302NS.Template_F0302
    Friend WithEvents lblHDenp As System.Windows.Forms.Label
    Friend WithEvents lblHDenpNM As System.Windows.Forms.Label

#Region "宣言セクション"

    '-- ↓定数↓ --
    '画面XML定義保持ファイル(パス + ファイル名)

    '-- ↓変数↓ --
    '画面項目のFアンクションキーの使用状況

    Private mblnChk_Cancel As Boolean
    Private mblnERR_On As Boolean            '警告抑止フラグ
    Private mblnFlgUpKey As Boolean          'Upキー移動中フラグ


    Private mXml画面定義 As XmlData

    '*******************************************************************
    Private mIniCnnState As ConnectionState
    '読込時のキー値
    Private mudtReadKey As clsSITZ.ClsSITZ.Data_Key

    Private mdecOldTax As Decimal     '複数税率対応　旧消費税（消費税登録時に使用）

#End Region

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is released only on an explicit Dispose, not from the finalizer path, and
        ' only if the designer created one.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs in every case, so the Form's own resources are freed even when
        ' components is Nothing.
        MyBase.Dispose(disposing)
    End Sub

End Class
