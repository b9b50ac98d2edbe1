Partial Class frmH0302NS
    Inherits System.Windows.Forms.Form

#Region "コントロール"
    ''' <summary>
    ''' Both panel fields use custom control types; WithEvents lets methods in any part of
    ''' frmH0302NS handle their events through Handles clauses, and reassigning a field moves those
    ''' handlers to the new instance.
    ''' </summary>
    Friend WithEvents CntFP As cntFkeyPanel.cntFkeyPanel
    Friend WithEvents CntHP As cntHaedPanel.cntHeadPanel
    ''' <summary>
    ''' Every field here is Friend, so other code in the same assembly can reach these controls
    ''' directly; each stays Nothing until assigned, and using one earlier throws
    ''' NullReferenceException.
    ''' </summary>
    Friend WithEvents lbl処理区分 As System.Windows.Forms.Label
    Friend WithEvents pnlKey As System.Windows.Forms.Panel
    Friend WithEvents lblTenpoCD As System.Windows.Forms.Label
    Friend WithEvents lblTenpoNM As System.Windows.Forms.Label
    Friend WithEvents lblTantoCD As System.Windows.Forms.Label
    Friend WithEvents lblSiireCD As System.Windows.Forms.Label
    Friend WithEvents lblTantoNM As System.Windows.Forms.Label
    Friend WithEvents lblSiireNM As System.Windows.Forms.Label
    Friend WithEvents lblDDate As System.Windows.Forms.Label
    Friend WithEvents lblSDate As System.Windows.Forms.Label
    Friend WithEvents lblBiko As System.Windows.Forms.Label
    ''' <summary>
    ''' The NnsTextBox fields share one custom type, while the labels, panels, combo boxes and check
    ''' boxes are standard Windows Forms controls.
    ''' </summary>
    Friend WithEvents txtBiko As NnsTextBox.NnsTextBox
    Friend WithEvents lblDenp As System.Windows.Forms.Label
    Friend WithEvents txtSDate As NnsTextBox.NnsTextBox
    Friend WithEvents txtDenp As NnsTextBox.NnsTextBox
    Friend WithEvents txtDDate As NnsTextBox.NnsTextBox
    Friend WithEvents lblSOUGAKU As System.Windows.Forms.Label
    Friend WithEvents lbl区分 As System.Windows.Forms.Label
    ''' <summary>
    ''' txtTenpo, txtTanto, txtSiire and txtTyouai each have a ComboBox field with the same suffix,
    ''' giving two controls per such item.
    ''' </summary>
    Friend WithEvents txtTenpo As NnsTextBox.NnsTextBox
    Friend WithEvents txtTanto As NnsTextBox.NnsTextBox
    Friend WithEvents txtSiire As NnsTextBox.NnsTextBox
    Friend WithEvents chkItaku As System.Windows.Forms.CheckBox
    Friend WithEvents chkPrint As System.Windows.Forms.CheckBox
    Friend WithEvents lblKOSU As System.Windows.Forms.Label
    Friend WithEvents lblDKEI As System.Windows.Forms.Label
    Friend WithEvents lblUKEI As System.Windows.Forms.Label
    Friend WithEvents lblTotal As System.Windows.Forms.Label
    Friend WithEvents lblTAX As System.Windows.Forms.Label
    Friend WithEvents txtTAX As NnsTextBox.NnsTextBox
    Friend WithEvents lblUNSOU As System.Windows.Forms.Label
    Friend WithEvents txtUnsou As NnsTextBox.NnsTextBox
    ''' <summary>
    ''' Declared as a Label despite its ibi prefix, so only Label members are available on it.
    ''' </summary>
    Friend WithEvents ibiNEBIK As System.Windows.Forms.Label
    Friend WithEvents txtNEBIK As NnsTextBox.NnsTextBox
    Friend WithEvents cboKUBUN As System.Windows.Forms.ComboBox
    Friend WithEvents pnlTAIL As System.Windows.Forms.Panel
    ''' <summary>
    ''' These labels share suffixes with lblKOSU, lblUKEI and lblDKEI.
    ''' </summary>
    Friend WithEvents lblTkosu As System.Windows.Forms.Label
    Friend WithEvents lblTUkei As System.Windows.Forms.Label
    Friend WithEvents lblTDkei As System.Windows.Forms.Label
    Friend WithEvents cboTenpo As System.Windows.Forms.ComboBox
    Friend WithEvents cboTanto As System.Windows.Forms.ComboBox
    Friend WithEvents cboSiire As System.Windows.Forms.ComboBox
    Friend WithEvents txtGoukei As NnsTextBox.NnsTextBox
    Friend WithEvents lblPrinter As System.Windows.Forms.Label
    Friend WithEvents lblPrnTitle As System.Windows.Forms.Label
    ''' <summary>
    ''' A third CheckBox beside chkItaku and chkPrint; as a WithEvents CheckBox it can take Handles
    ''' clauses on events such as CheckedChanged.
    ''' </summary>
    Friend WithEvents chkTOKUBAI As System.Windows.Forms.CheckBox
    Friend WithEvents txtTyouai As NnsTextBox.NnsTextBox
    Friend WithEvents lblTyouaiCD As System.Windows.Forms.Label
    Friend WithEvents lblTyouaiNM As System.Windows.Forms.Label
    Friend WithEvents cboTyouai As System.Windows.Forms.ComboBox
#End Region
End Class
