'*****************************************************************************************************
'NAME           : rptMonitor.vb
'FUNCTION       : 仕入モニター : gdtbMonitor (fncMakePrintSQL blnMonitor=True) を SEQ 順に一覧
'                 伝票ごとにヘッダ(SEQ・入力日・時刻・区分・店舗・仕入先・伝票・担当・合計)と明細行
'*****************************************************************************************************
Public Class rptMonitor
    Inherits rptSITZ

    '--- 明細の列と商品／部門の表示は rptSITZ と同じ
    Public Sub New()
        ' The base constructor runs first: it calls the subAddヘッダ override below and adds the
        ' detail columns. The assignments after it then replace the title, the group keys and the
        ' paging, so only the 36 lines per page carries over.
        MyBase.New()
        mstrTitle = "仕入モニター"
        ' Putting SEQ and S_DATE first makes each monitor entry start a new header block, even
        ' when its KUBN, DDATE and DENP match the previous row.
        mstrGroupKeys = New String() {"SEQ", "S_DATE", "KUBN", "DDATE", "DENP"}
        mblnNewPagePerGroup = False
    End Sub

    ''' <summary>
    ''' The only line breaks are before DDATE and SORYO, so the header has three lines: SEQ to
    ''' SIIRE_NM, DDATE to DELDATE, then SORYO to MEMO.
    ''' </summary>
    Protected Overrides Sub subAddヘッダ()
        Call subAddHeader("SEQ", "SEQ", "0")
        Call subAddHeader("S_DATE", "入力日", "0000/00/00")
        Call subAddHeader("KOSTIME", "時刻", "00:00:00")
        Call subAddHeader("KUBN", "区分", "0")
        Call subAddHeader("TENPO_NM", "店舗")
        Call subAddHeader("SIIRE", "仕入先", "0")
        ' An empty caption appends the name after the supplier code with one space, for example
        ' 仕入先:123 name.
        Call subAddHeader("SIIRE_NM", "")
        Call subAddHeader("DDATE", "伝票日付", "0000/00/00", True)
        Call subAddHeader("DENP", "伝票番号", "0")
        Call subAddHeader("TANTO_NM", "担当")
        Call subAddHeader("MAKER", "メーカー", "0")
        Call subAddHeader("ITAK", "委託", "0")
        Call subAddHeader("TAXKUBN", "税区分", "0")
        Call subAddHeader("CYOUAI", "帳合", "0")
        Call subAddHeader("DELDATE", "削除日", "0")
        Call subAddHeader("SORYO", "送料", "#,##0", True)
        Call subAddHeader("TDKEIN", "原価合計", "#,##0")
        Call subAddHeader("NEBIKI", "値引", "#,##0")
        Call subAddHeader("MEMO", "メモ")
    End Sub

End Class
