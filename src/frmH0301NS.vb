' Declares the controls and state of a Windows Forms input form: a combo box and label, a MultiRow
' grid, two Template_F0301 fields, an XML settings path and several flags. The constructor calls
' InitializeComponent, and Dispose releases the component container before the base form.
Imports cntFkeyPanel
Imports cntHaedPanel
Imports GrapeCity.Win.MultiRow
Imports clsSITZ
Imports clsHACY
Imports System.Xml.Serialization
Imports cntFkeyPanel86
Imports cntHaedPanel86

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmH0301NS
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cboTyouai As System.Windows.Forms.ComboBox
    Friend WithEvents lblTyouaiNM As System.Windows.Forms.Label
    Friend WithEvents mrsMeisai As GrapeCity.Win.MultiRow.GcMultiRow
    Friend WithEvents Template_F03011 As Template_F0301
    Friend WithEvents Template_F03012 As Template_F0301

#Region "✩Variant"

    Private Const C_FILE_MyXML As String = "\INI\H0301MT_仕入入力.xml"        'UPD 2018/07/03

    ''' <summary>
    ''' VB sizes arrays by upper bound, so this holds C_MAX_Fkey + 1 flags, indices 0 through
    ''' C_MAX_Fkey.
    ''' </summary>
    Dim mblnFkeyUse(C_MAX_Fkey) As Boolean      'Fキー状態(ON:表示 OFF:非表示)
    Dim mblnChk_Cancel As Boolean
    Dim mblnERR_On As Boolean

    Dim mblnFlgUpKey As Boolean
    Dim mctrlKey(C_MAX_項目0301) As Control

    Dim mXml画面定義 As XmlData

    'START UPD 2020/10/05
    Dim mblnAction未入荷 As Boolean = False   '未入荷アラートダイアログ表示制御フラグ
    Dim mdecOldTax As Decimal = 0             '税率（前々行データ）
    'END UPD 2020/10/05

#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only on an explicit Dispose, not from a finalizer, and the
        ' Nothing check skips a container that was never created.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
