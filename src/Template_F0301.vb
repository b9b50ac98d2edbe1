'*****************************************************************************************************
'NAME           : Template_F0301
'FUNCTION       : F0301MTＥＯＳ仕入伝票入力 の明細 (MultiRow テンプレート)
'                 発注明細を受ける行: 仕入数(TEISEI)を訂正し、原単価(DKIN)は gblnEnableDKIN の時だけ入力。
'                 列ヘッダー 0～3 は 商品コード / 商品名称 / 部門 / 部門名称 (subSet_MrsPropaty が書き換える)
'*****************************************************************************************************
Public Class Template_F0301
    Inherits GrapeCity.Win.MultiRow.Template

    ''' <summary>
    ''' Holds a product code of up to 13 digits, limited by the maximum below.
    ''' </summary>
    Friend JAN As New GrapeCity.Win.MultiRow.NumericUpDownCell
    Friend JAN_NM As New GrapeCity.Win.MultiRow.TextBoxCell
    Friend BUMON As New GrapeCity.Win.MultiRow.NumericUpDownCell
    Friend BUMON_NM As New GrapeCity.Win.MultiRow.TextBoxCell
    Friend KOSU As New GrapeCity.Win.MultiRow.NumericUpDownCell
    ''' <summary>
    ''' Aside from chkDelete, this is the only cell left selectable by the loop at the end of New.
    ''' </summary>
    Friend TEISEI As New GrapeCity.Win.MultiRow.NumericUpDownCell
    Friend TAX As New GrapeCity.Win.MultiRow.TextBoxCell
    ''' <summary>
    ''' Disabled by the loop below; the screen re-enables it when gblnEnableDKIN is set.
    ''' </summary>
    Friend DKIN As New GrapeCity.Win.MultiRow.NumericUpDownCell
    Friend DKEI As New GrapeCity.Win.MultiRow.NumericUpDownCell
    Friend UKIN As New GrapeCity.Win.MultiRow.NumericUpDownCell
    Friend UKEI As New GrapeCity.Win.MultiRow.NumericUpDownCell
    Friend MEMO1 As New GrapeCity.Win.MultiRow.TextBoxCell
    ''' <summary>
    ''' The second cell left selectable, so the user can exclude a row.
    ''' </summary>
    Friend chkDelete As New GrapeCity.Win.MultiRow.CheckBoxCell

    ''' <summary>
    ''' Each header cell is passed to subAddColumn together with the value cell of the same name.
    ''' </summary>
    Friend ColumnHeader_JAN As New GrapeCity.Win.MultiRow.ColumnHeaderCell
    Friend ColumnHeader_JAN_NM As New GrapeCity.Win.MultiRow.ColumnHeaderCell
    Friend ColumnHeader_BUMON As New GrapeCity.Win.MultiRow.ColumnHeaderCell
    Friend ColumnHeader_BUMON_NM As New GrapeCity.Win.MultiRow.ColumnHeaderCell
    Friend ColumnHeader_KOSU As New GrapeCity.Win.MultiRow.ColumnHeaderCell
    Friend ColumnHeader_TEISEI As New GrapeCity.Win.MultiRow.ColumnHeaderCell
    Friend ColumnHeader_TAX As New GrapeCity.Win.MultiRow.ColumnHeaderCell
    Friend ColumnHeader_DKIN As New GrapeCity.Win.MultiRow.ColumnHeaderCell
    Friend ColumnHeader_DKEI As New GrapeCity.Win.MultiRow.ColumnHeaderCell
    Friend ColumnHeader_UKIN As New GrapeCity.Win.MultiRow.ColumnHeaderCell
    Friend ColumnHeader_UKEI As New GrapeCity.Win.MultiRow.ColumnHeaderCell
    Friend ColumnHeader_MEMO1 As New GrapeCity.Win.MultiRow.ColumnHeaderCell
    Friend ColumnHeader_chkDelete As New GrapeCity.Win.MultiRow.ColumnHeaderCell

    Public Sub New()
        '--- 列 (セル名・幅・見出し) ---
        Call subAddColumn(JAN, "JAN", 110, ColumnHeader_JAN, "商品コード*")
        Call subAddColumn(JAN_NM, "JAN_NM", 170, ColumnHeader_JAN_NM, "商品名称")
        Call subAddColumn(BUMON, "BUMON", 50, ColumnHeader_BUMON, "部門*")
        Call subAddColumn(BUMON_NM, "BUMON_NM", 80, ColumnHeader_BUMON_NM, "部門名称")
        Call subAddColumn(KOSU, "KOSU", 60, ColumnHeader_KOSU, "発注数")
        Call subAddColumn(TEISEI, "TEISEI", 60, ColumnHeader_TEISEI, "仕入数")
        Call subAddColumn(TAX, "TAX", 50, ColumnHeader_TAX, "税")
        Call subAddColumn(DKIN, "DKIN", 75, ColumnHeader_DKIN, "原単価")
        Call subAddColumn(DKEI, "DKEI", 80, ColumnHeader_DKEI, "原価金額")
        Call subAddColumn(UKIN, "UKIN", 70, ColumnHeader_UKIN, "売単価")
        Call subAddColumn(UKEI, "UKEI", 80, ColumnHeader_UKEI, "売価金額")
        Call subAddColumn(MEMO1, "MEMO1", 60, ColumnHeader_MEMO1, "メモ")
        Call subAddColumn(chkDelete, "chkDelete", 35, ColumnHeader_chkDelete, "除く")

        '--- 数値の桁 (KOSU / TEISEI の小数桁は gbln数量小数桁 で画面が 2 にする) ---
        With JAN
            ' A Decimal literal of 13 nines, the widest code this cell accepts.
            .Maximum = 9999999999999D
        End With
        With BUMON
            ' Department numbers run up to five digits.
            .Maximum = 99999
        End With
        ' Ordered and received quantities share the same range, and negatives are accepted down to
        ' -99999.
        For Each objCell As GrapeCity.Win.MultiRow.NumericUpDownCell In {KOSU, TEISEI}
            objCell.Minimum = -99999
            objCell.Maximum = 99999
            objCell.ThousandsSeparator = True
        Next
        With DKIN
            .Minimum = -9999999
            .Maximum = 9999999
            ' Two decimal places let the unit cost hold amounts down to the cent.
            .DecimalPlaces = 2
            .ThousandsSeparator = True
        End With
        ' The cost, retail price and line totals are whole numbers here, limited to nine digits
        ' either way.
        For Each objCell As GrapeCity.Win.MultiRow.NumericUpDownCell In {DKEI, UKIN, UKEI}
            objCell.Minimum = -999999999
            objCell.Maximum = 999999999
            objCell.ThousandsSeparator = True
        Next

        '--- 入力できるセル: TEISEI と chkDelete (DKIN は gblnEnableDKIN の時に画面が可にする) ---
        For Each objCell As GrapeCity.Win.MultiRow.Cell In Me.Row.Cells
            objCell.Selectable = False
        Next
        ' Re-enabled after the loop; placed before it, this setting would be overwritten.
        TEISEI.Selectable = True
        chkDelete.Selectable = True
    End Sub
End Class
