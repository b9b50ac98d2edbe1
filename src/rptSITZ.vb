'*****************************************************************************************************
'NAME           : rptSITZ.vb
'FUNCTION       : 仕入伝票(横) : gdtbPrint (fncMakePrintSQL / fncMakeNowSQL) を伝票ごとに印刷
'                 伝票ヘッダ(店舗・仕入先・伝票日付・伝票番号・担当・メモ)と明細行
'*****************************************************************************************************
Public Class rptSITZ
    Inherits GrapeCity.ActiveReports.SectionReport

    ''' <summary>
    ''' subAddヘッダ is a virtual call here, so a subclass's override builds the header. With
    ''' mblnNewPagePerGroup True, every change in KUBN, TENPO, DDATE, DENP or SIIRE_NM starts a new
    ''' page.
    ''' </summary>
    Public Sub New()
        mstrTitle = "仕入伝票"
        mstrGroupKeys = New String() {"KUBN", "TENPO", "DDATE", "DENP", "SIIRE_NM"}
        mblnNewPagePerGroup = True
        mintLinesPerPage = 36

        Call subAddヘッダ()

        '--- 明細
        Call subAddDetail("GYO", "行", 3, "0")
        ' Widths are half-width columns, and full-width characters count 2, so the 30-column name
        ' column holds 15 kanji before it is cut.
        Call subAddDetail("CD", "コード", 13, "0")
        Call subAddDetail("NM", "商品名／部門名", 30)
        ' With "#,##0.##" decimals appear only when present: 12.5 prints as 12.5 and 3 prints as
        ' 3.
        Call subAddDetail("KOSU", "数量", 9, "#,##0.##")
        Call subAddDetail("DKINN", "原単価", 11, "#,##0.00")
        Call subAddDetail("DKEIN", "原価金額", 12, "#,##0")
        Call subAddDetail("UKINN", "売単価", 11, "#,##0.00")
        Call subAddDetail("UKEIN", "売価金額", 12, "#,##0")
    End Sub

    '--- ヘッダ (rptMonitor は自分のヘッダに替える)
    Protected Overridable Sub subAddヘッダ()
        ' DDATE and MEMO start new lines, so the header is three lines: 区分 to 仕入先, then 伝票日付 to
        ' 担当, then メモ alone.
        Call subAddHeader("KUBN_NM", "区分")
        Call subAddHeader("TENPO_NM", "店舗")
        Call subAddHeader("SIIRE_NM", "仕入先")
        Call subAddHeader("DDATE", "伝票日付", "0000/00/00", True)
        Call subAddHeader("DENP", "伝票番号", "0")
        Call subAddHeader("TANTO_NM", "担当")
        Call subAddHeader("MEMO", "メモ", "", True)
    End Sub

    '--- FLG_NM 0 は部門行(JAN=0) : 部門コード・部門名、1 は商品行 : JAN・商品名
    Protected Overrides Function fncText(ByVal dr As DataRow, ByVal strColumn As String, ByVal strFormat As String) As String
        Select Case strColumn
            Case "CD"
                ' Only FLG_NM 0 reads the department columns; any other value reads JAN, and the
                ' caller's format is still applied to whichever column is chosen.
                Return MyBase.fncText(dr, If(CInt(dr("FLG_NM")) = 0, "BUMON", "JAN"), strFormat)
            Case "NM"
                Return MyBase.fncText(dr, If(CInt(dr("FLG_NM")) = 0, "BUMON_NM", "JAN_NM"), strFormat)
            Case "KUBN_NM"
                ' Codes not listed are printed as the bare number, so KUBN 5 shows "5" with no
                ' name.
                Select Case CInt(dr("KUBN"))
                    Case 1 : Return "01 仕入"
                    Case 2 : Return "02 返品"
                    Case 3 : Return "03 値引"
                    Case 4 : Return "04 売変"
                    Case 11 : Return "11 現金仕入"
                    Case 12 : Return "12 現金返品"
                    Case Else : Return CInt(dr("KUBN")).ToString
                End Select
        End Select
        ' Every other column, including the CD and NM fallbacks above, goes to the base lookup: a
        ' null gives "", and a formatted number is converted to Decimal first.
        Return MyBase.fncText(dr, strColumn, strFormat)
    End Function

End Class
