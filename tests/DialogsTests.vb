Imports Xunit

'*****************************************************************************************************
' Dialogs (common/Dialogs): the query part of each dialog, against the local database.
' Rows are written under company 907 and removed before each test.
'*****************************************************************************************************
Public Class DialogsTests
    Implements IDisposable

    Private Const C_KAISYA As Integer = 907
    Private mobjCommDB As New clsCommDB.mclsCommDB

    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test opens its own connection and starts
    ''' with no company-907 rows. Dispose closes that connection again.
    ''' </summary>
    Public Sub New()
        mobjCommDB.Xml初期設定.Xml会社 = C_KAISYA
        mobjCommDB.Xml初期設定.Xmlオラクル = CommDBTests.C_CONNECT
        Assert.True(mobjCommDB.pfcDBOpen())
        Call subClean()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Call subClean()
        mobjCommDB.mcnnMate.Close()
    End Sub

    ''' <summary>
    ''' Runs both before and after each test, so rows left by a run that stopped halfway cannot
    ''' reach the next test.
    ''' </summary>
    Private Sub subClean()
        For Each strTable As String In {"TENPO", "TANTO", "SYOHN", "SITZT", "SITZM", "HACYT"}
            Call subSQL("DELETE FROM " & strTable & " WHERE KAISYA = " & C_KAISYA)
        Next
    End Sub

    Private Sub subSQL(ByVal strSQL As String)
        Using cmd As New Oracle.DataAccess.Client.OracleCommand(strSQL, mobjCommDB.mcnnMate)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Joins one column's values in row order, for example "12,10", so a single assert checks both
    ''' which rows came back and in what order.
    ''' </summary>
    Private Shared Function fncCol(ByVal dtb As DataTable, ByVal strCol As String) As String
        Return String.Join(",", dtb.Rows.Cast(Of DataRow).Select(Function(r) r(strCol).ToString))
    End Function

    '--- slip header: S_DATE, DDATE, KUBN, DENP, DELDATE (store 1, supplier 5, SEQ 1)
    Private Sub subSlip(ByVal intS_DATE As Integer, ByVal intDDATE As Integer, ByVal intKUBN As Integer, ByVal intDENP As Integer, ByVal intDELDATE As Integer)
        ' String.Format fills the values in VALUES order, which differs from the parameter order:
        ' {3} is DDATE and {4} is DENP.
        Call subSQL(String.Format("INSERT INTO SITZT (KAISYA, S_DATE, TENPO, KUBN, SIIRE, DDATE, DENP, SEQ, DELDATE) VALUES ({0}, {1}, 1, {2}, 5, {3}, {4}, 1, {5})", _
                                  C_KAISYA, intS_DATE, intKUBN, intDDATE, intDENP, intDELDATE))
    End Sub

    <Fact>
    Public Sub SlipSearch_PurchaseOrOrder_LiveOnly_AnyDate()
        Call subSlip(20240101, 20240102, 1, 10, 0)
        ' Slip 11 matches slip 10 in every key, but its nonzero DELDATE keeps it out of every list
        ' below.
        Call subSlip(20240101, 20240102, 1, 11, 20240105)       ' deleted
        Call subSlip(20240201, 20240203, 2, 12, 0)
        ' An order header in HACYT. With gintInDenpNo 37 the list comes from the slips, so this
        ' row shows up only when 33 is set further down.
        Call subSQL("INSERT INTO HACYT (KAISYA, S_DATE, TENPO, KUBN, SIIRE, DENP) VALUES (" & C_KAISYA & ", 20240110, 1, 1, 5, 20)")
        Dim frm As New frmDENP_GET.mFrmDENP_GET
        With frm
            .mcnnMate = mobjCommDB.mcnnMate
            .gintInDenpNo = 37
            .gintInIKaisya = C_KAISYA
            .gintIn区分 = 1
            .gintIn伝票日付 = 99999999
            .gintIn店舗 = 1
            .gintIn仕入先 = 5
        End With
        ' With kind 1 and slip date 99999999, only live slip 10 comes back, so 99999999 does not
        ' filter by date.
        Assert.Equal("10", fncCol(frm.fncGetList(), "DENP"))
        frm.gintIn区分 = 0
        ' Kind 0 takes both kinds. Slip 12, dated in February, comes before slip 10, dated in
        ' January.
        Assert.Equal("12,10", fncCol(frm.fncGetList(), "DENP"))     ' newest first
        ' The slip date filters on DDATE, and only slip 12 has 20240203.
        frm.gintIn伝票日付 = 20240203
        Assert.Equal("12", fncCol(frm.fncGetList(), "DENP"))
        frm.gintIn伝票日付 = 0
        ' With the slip date set to 0, the processing date filters on S_DATE. Of 10 and 11, which
        ' both have 20240101, only live slip 10 remains.
        frm.gintIn処理日付 = 20240101
        Assert.Equal("10", fncCol(frm.fncGetList(), "DENP"))
        ' Number 33 makes the list read orders from HACYT instead, and order 20 is found under
        ' kind 1 with no date filter.
        frm.gintInDenpNo = 33
        frm.gintIn処理日付 = 0
        frm.gintIn区分 = 1
        Assert.Equal("20", fncCol(frm.fncGetList(), "DENP"))
    End Sub

    <Fact>
    Public Sub ProductSearch_StoreLock_AndSupplier()
        ' Four products: 11 and 12 are shared (store 0), 13 is deleted by DELDATE, and 14 belongs
        ' only to store 2.
        Call subSQL("INSERT INTO SYOHN (KAISYA, TENPO, CD, NM, SIIRE, DELDATE) VALUES (" & C_KAISYA & ", 0, 11, 'りんご', 5, 0), (" & C_KAISYA & ", 0, 12, 'みかん', 6, 0)," & _
                    " (" & C_KAISYA & ", 0, 13, '古い', 5, 20240101), (" & C_KAISYA & ", 2, 14, '店の品', 5, 0)")
        Dim frm As New frmSYOHN_SELECT.mFrmSYOHN_SELECT
        frm.CommDB = mobjCommDB
        frm.mintInKaisya = C_KAISYA
        frm.mintInTENPO = 2
        frm.mintSyohnTenpoLock = 1
        ' With the store lock on, only the store-0 products 11 and 12 are listed, even though the
        ' form's store is 2.
        Assert.Equal("11,12", fncCol(frm.fncGetList(""), "CD"))
        ' Filtering by supplier 5 leaves 11, since 12 has supplier 6.
        frm.mintSiire_Type = 1
        frm.mintSiire_CD = 5
        Assert.Equal("11", fncCol(frm.fncGetList(""), "CD"))
        ' With the lock off, store 2's own product 14 appears, and the search text 店 leaves only
        ' it.
        frm.mintSyohnTenpoLock = 0
        Assert.Equal("14", fncCol(frm.fncGetList("店"), "CD"))
    End Sub

    <Fact>
    Public Sub ProductSave_QuickToAllStores_AndMasterEntryUpdates()
        Dim dtbTenpo As New DataTable
        dtbTenpo.Columns.Add("CD", GetType(Integer))
        dtbTenpo.Rows.Add(1)
        dtbTenpo.Rows.Add(2)
        Dim frmQ As New FrmSyohn_Quick.frmQuickSyohn
        frmQ.CommDB = mobjCommDB
        frmQ.glngInCD = 4900000000002
        ' gblnInAllTenpo with a store table holding 1 and 2 saves the new product for both stores.
        ' The master entry form reads it back below.
        frmQ.gblnInAllTenpo = True
        frmQ.gdtbTENPO = dtbTenpo
        Assert.True(frmQ.fncSave("新商品", 3, 5, 100, 110, 150, 165))
        Assert.True(frmQ.gblnOutFlag)
        Dim frmM As New H1210NS.FrmH1210NS(mobjCommDB, "H0302NS")
        frmM.gintInTenpo = 2
        Assert.Equal("新商品", fncCol(frmM.fncGetSyohn(4900000000002), "NM"))
        ' The rename is made under store 2, so only that store's row changes: store 1 still reads
        ' 新商品.
        Assert.True(frmM.fncSave(4900000000002, "改名", 3, 5, 100, 110, 160, 176))
        Assert.Equal("改名", fncCol(frmM.fncGetSyohn(4900000000002), "NM"))
        frmM.gintInTenpo = 1
        Assert.Equal("新商品", fncCol(frmM.fncGetSyohn(4900000000002), "NM"))
    End Sub

End Class
