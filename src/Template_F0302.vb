'*****************************************************************************************************
'NAME           : Template_F0302
'FUNCTION       : F0302MT仕入伝票入力 の明細 (MultiRow テンプレート)
'                 JAN / BUMON / KOSU / DKIN / UKIN を入力し、chkDelete で行を取消す。
'                 見出し ColumnHeader_* は 区分 により画面が書き換える (白／黄の文字、背景は濃色)
'*****************************************************************************************************
Public Class Template_F0302
    Inherits GrapeCity.Win.MultiRow.Template

    ''' <summary>
    ''' Entered by the user, unlike the F0301 template where the product code is display-only.
    ''' </summary>
    Friend JAN As New GrapeCity.Win.MultiRow.NumericUpDownCell
    Friend JAN_NM As New GrapeCity.Win.MultiRow.TextBoxCell
    Friend BUMON As New GrapeCity.Win.MultiRow.NumericUpDownCell
    Friend BUMON_NM As New GrapeCity.Win.MultiRow.TextBoxCell
    Friend KOSU As New GrapeCity.Win.MultiRow.NumericUpDownCell
    Friend TAX As New GrapeCity.Win.MultiRow.TextBoxCell
    Friend DKIN As New GrapeCity.Win.MultiRow.NumericUpDownCell
    Friend DKEI As New GrapeCity.Win.MultiRow.NumericUpDownCell
    Friend UKIN As New GrapeCity.Win.MultiRow.NumericUpDownCell
    Friend UKEI As New GrapeCity.Win.MultiRow.NumericUpDownCell
    ''' <summary>
    ''' A display-only text column, disabled below.
    ''' </summary>
    Friend EOS As New GrapeCity.Win.MultiRow.TextBoxCell
    ''' <summary>
    ''' Checking it marks the row for removal.
    ''' </summary>
    Friend chkDelete As New GrapeCity.Win.MultiRow.CheckBoxCell

    Friend ColumnHeader_JAN As New GrapeCity.Win.MultiRow.ColumnHeaderCell
    Friend ColumnHeader_JAN_NM As New GrapeCity.Win.MultiRow.ColumnHeaderCell
    Friend ColumnHeader_BUMON As New GrapeCity.Win.MultiRow.ColumnHeaderCell
    Friend ColumnHeader_BUMON_NM As New GrapeCity.Win.MultiRow.ColumnHeaderCell
    Friend ColumnHeader_KOSU As New GrapeCity.Win.MultiRow.ColumnHeaderCell
    Friend ColumnHeader_TAX As New GrapeCity.Win.MultiRow.ColumnHeaderCell
    Friend ColumnHeader_DKIN As New GrapeCity.Win.MultiRow.ColumnHeaderCell
    Friend ColumnHeader_DKEI As New GrapeCity.Win.MultiRow.ColumnHeaderCell
    Friend ColumnHeader_UKIN As New GrapeCity.Win.MultiRow.ColumnHeaderCell
    Friend ColumnHeader_UKEI As New GrapeCity.Win.MultiRow.ColumnHeaderCell
    Friend ColumnHeader_EOS As New GrapeCity.Win.MultiRow.ColumnHeaderCell
    Friend ColumnHeader_chkDelete As New GrapeCity.Win.MultiRow.ColumnHeaderCell

    Public Sub New()
        '--- 列 (セル名・幅・見出し)。Cells(0) = JAN の背景色がエラー行 (Orange) の目印 ---
        Call subAddColumn(JAN, "JAN", 110, ColumnHeader_JAN, "商品コード*")
        Call subAddColumn(JAN_NM, "JAN_NM", 180, ColumnHeader_JAN_NM, "商品名称")
        Call subAddColumn(BUMON, "BUMON", 50, ColumnHeader_BUMON, "部門*")
        Call subAddColumn(BUMON_NM, "BUMON_NM", 80, ColumnHeader_BUMON_NM, "部門名称")
        Call subAddColumn(KOSU, "KOSU", 60, ColumnHeader_KOSU, "数量")
        Call subAddColumn(TAX, "TAX", 50, ColumnHeader_TAX, "税")
        Call subAddColumn(DKIN, "DKIN", 80, ColumnHeader_DKIN, "原単価")
        Call subAddColumn(DKEI, "DKEI", 85, ColumnHeader_DKEI, "原価金額")
        Call subAddColumn(UKIN, "UKIN", 80, ColumnHeader_UKIN, "売単価")
        Call subAddColumn(UKEI, "UKEI", 85, ColumnHeader_UKEI, "売価金額")
        Call subAddColumn(EOS, "EOS", 80, ColumnHeader_EOS, "EOS")
        Call subAddColumn(chkDelete, "chkDelete", 35, ColumnHeader_chkDelete, "削除")

        '--- 数値の桁 (KOSU の小数桁は gbln数量小数桁 で画面が 2 にする) ---
        With JAN
            ' A Decimal literal of 13 nines, the widest product code accepted.
            .Maximum = 9999999999999D
        End With
        With BUMON
            ' Up to five digits; the screen can still disable it on product rows.
            .Maximum = 99999
        End With
        ' The one quantity column here, accepting negatives down to -99999.
        With KOSU
            .Minimum = -99999
            .Maximum = 99999
            .ThousandsSeparator = True
        End With
        With DKIN
            .Minimum = -9999999
            .Maximum = 9999999
            ' The unit cost keeps two decimal places.
            .DecimalPlaces = 2
            .ThousandsSeparator = True
        End With
        ' Amounts and the retail price are whole numbers, limited to nine digits either way.
        For Each objCell As GrapeCity.Win.MultiRow.NumericUpDownCell In {DKEI, UKIN, UKEI}
            objCell.Minimum = -999999999
            objCell.Maximum = 999999999
            objCell.ThousandsSeparator = True
        Next

        '--- 入力できるセル (BUMON は商品の行で画面が不可にする) ---
        For Each objCell As GrapeCity.Win.MultiRow.Cell In {JAN_NM, BUMON_NM, TAX, DKEI, UKEI, EOS}
            objCell.Selectable = False
        Next
    End Sub
End Class
