'*****************************************************************************************************
'NAME           : rptMonitor.vb
'FUNCTION       : 仕入モニター : gdtbMonitor (fncMakePrintSQL blnMonitor=True) を SEQ 順に一覧
'                 伝票ごとにヘッダ(SEQ・入力日・時刻・区分・店舗・仕入先・伝票・担当・合計)と明細行
'*****************************************************************************************************
Public Class rptMonitor
    Inherits GrapeCity.ActiveReports.SectionReport

    Public Sub New()
        mstrTitle = "仕入モニター"
        mstrGroupKeys = New String() {"SEQ", "S_DATE", "KUBN", "DDATE", "DENP"}
        mblnNewPagePerGroup = False
        mintLinesPerPage = 36

        '--- ヘッダ
        Call subAddHeader("SEQ", "SEQ", "0")
        Call subAddHeader("S_DATE", "入力日", "0000/00/00")
        Call subAddHeader("KOSTIME", "時刻", "00:00:00")
        Call subAddHeader("KUBN", "区分", "0")
        Call subAddHeader("TENPO_NM", "店舗")
        Call subAddHeader("SIIRE", "仕入先", "0")
        Call subAddHeader("SIIRE_NM", "")
        Call subAddHeader("DDATE", "伝票日付", "0000/00/00", True)
        Call subAddHeader("DENP", "伝票番号", "0")
        Call subAddHeader("TANTO_NM", "担当")
        Call subAddHeader("MAKER", "メーカー", "0")
        Call subAddHeader("ITAK", "委託", "0")
        Call subAddHeader("TAXKUBN", "税区分", "0")
        Call subAddHeader("CYOUAI", "調整", "0")
        Call subAddHeader("DELDATE", "削除日", "0")
        Call subAddHeader("SORYO", "送料", "#,##0", True)
        Call subAddHeader("TDKEIN", "原価合計", "#,##0")
        Call subAddHeader("NEBIKI", "値引", "#,##0")
        Call subAddHeader("MEMO", "メモ")

        '--- 明細
        Call subAddDetail("GYO", "行", 3, "0")
        Call subAddDetail("CD", "コード", 13, "0")
        Call subAddDetail("NM", "商品名／部門名", 30)
        Call subAddDetail("KOSU", "数量", 9, "#,##0.##")
        Call subAddDetail("DKINN", "原単価", 11, "#,##0.00")
        Call subAddDetail("DKEIN", "原価金額", 12, "#,##0")
        Call subAddDetail("UKINN", "売単価", 11, "#,##0.00")
        Call subAddDetail("UKEIN", "売価金額", 12, "#,##0")
    End Sub

    '--- FLG_NM 0 は部門行(JAN=0) : 部門コード・部門名、1 は商品行 : JAN・商品名
    Protected Overrides Function fncText(ByVal dr As DataRow, ByVal strColumn As String, ByVal strFormat As String) As String
        Select Case strColumn
            Case "CD"
                Return MyBase.fncText(dr, If(CInt(dr("FLG_NM")) = 0, "BUMON", "JAN"), strFormat)
            Case "NM"
                Return MyBase.fncText(dr, If(CInt(dr("FLG_NM")) = 0, "BUMON_NM", "JAN_NM"), strFormat)
        End Select
        Return MyBase.fncText(dr, strColumn, strFormat)
    End Function

End Class
