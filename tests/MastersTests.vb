Imports Oracle.DataAccess.Client
Imports Xunit

'--- マスタークラス (common/Masters) を PostgreSQL で。各テストは自分だけの会社コードで行を作り、消す
Public Class MastersTests
    Implements IDisposable

    ''' <summary>
    ''' Tables that Dispose clears by company code. Each one is cleared whether or not the test
    ''' wrote to it, so a test that adds inserts into any of these tables needs no cleanup of its
    ''' own.
    ''' </summary>
    Private Shared ReadOnly sTABLE() As String = {"SYOHN", "SIIRE", "TANTO", "BUMON", "SETMF", "SYSTM", "SNAME", "EOSCD"}

    ''' <summary>
    ''' Each test gets its own open connection, because xUnit builds a new instance of the class for
    ''' every test. The master classes under test are handed this same connection through mcnnMate.
    ''' </summary>
    Private mcnn As New OracleConnection(CommDBTests.C_CONNECT)
    ''' <summary>
    ''' Random.Next excludes its upper bound, so the code lies between 100000 and 1999999999. A
    ''' fresh random company keeps tests from seeing each other's rows.
    ''' </summary>
    Private mintKaisya As Integer = New Random().Next(100000, 2000000000)

    Public Sub New()
        mcnn.Open()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each strTable As String In sTABLE
            ' Runs before the connection is closed, because psbExec needs it open. Every row this
            ' test inserted carries mintKaisya, so deleting by KAISYA removes them all.
            Call psbExec("DELETE FROM " & strTable & " WHERE KAISYA = :KAISYA")
        Next
        mcnn.Close()
    End Sub

    Private Sub psbExec(ByVal strSQL As String)
        Using cmd As New OracleCommand(strSQL, mcnn)
            ' Every statement passed in uses :KAISYA exactly once, so this single bound value
            ' fills it.
            cmd.Parameters.Add(":KAISYA", mintKaisya)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    <Fact>
    Public Sub Staff_FoundFillsNamePasswordLevel_MissingClearsThem()
        Call psbExec("INSERT INTO TANTO (KAISYA, CD, NM, PASSWORD, LEVEL) VALUES (:KAISYA, 12345, '山田', 777, 3)")
        Dim objTanto As New clsTANTO.mclsTANTO
        objTanto.mcnnMate = mcnn
        objTanto.mintKAISYA = mintKaisya
        objTanto.mlngCD = 12345
        Assert.True(objTanto.fncTANTO_Check())
        Assert.Equal("山田", objTanto.mstrTANTO_Name)
        Assert.Equal(777, objTanto.mintPassWord)
        Assert.Equal(3, objTanto.mintLevel)

        ' Code 99 has no row for this company. The check must return False and also reset the
        ' fields the previous call filled, so stale name and password don't survive a miss.
        objTanto.mlngCD = 99
        Assert.False(objTanto.fncTANTO_Check)
        Assert.Equal(0, objTanto.mintPassWord)
        Assert.Equal("", objTanto.mstrTANTO_Name)
    End Sub

    <Fact>
    Public Sub Product_ReadsTheStoreRow_OrStore0UnderTheLock()
        ' The store 0 row carries every value. The store 5 row has only a name and a nonzero
        ' DELDATE, so the assertions show which row was read.
        Call psbExec("INSERT INTO SYOHN (KAISYA, TENPO, CD, NM, SIIRE, BUMON, SIRTAX, DKIN, UKINS) VALUES (:KAISYA, 0, 4901234567894, '本部', 7, 3, 9, 100, 330)")
        Call psbExec("INSERT INTO SYOHN (KAISYA, TENPO, CD, NM, DELDATE) VALUES (:KAISYA, 5, 4901234567894, '店5', 20240101)")
        Dim objSYOHN As New clsSYOHN.mclsSYOHN
        objSYOHN.mcnnMate = mcnn

        With objSYOHN.mudtSYOHN(0)
            .mintKAISYA = mintKaisya
            .mintTENPO = 5
            .mlngCD = 4901234567894
        End With
        ' With the store lock off, the requested store's own row is returned as it stands,
        ' deletion date included.
        Assert.True(objSYOHN.fnc商品_get())
        Assert.Equal("店5", objSYOHN.mudtSYOHN(0).mstrNM)
        Assert.Equal(20240101, objSYOHN.mudtSYOHN(0).mintDELDATE)

        ' With the lock set to 1, the store 0 row is read instead. TENPO in the record still shows
        ' the requested 5, while DELDATE is 0 because it comes from the store 0 row.
        objSYOHN.mintSyohnTenpoLock = 1
        Assert.True(objSYOHN.fnc商品_get)
        With objSYOHN.mudtSYOHN(0)
            Assert.Equal("本部", .mstrNM)
            Assert.Equal(0, .mintDELDATE)
            Assert.Equal(7, .mintSIIRE)
            Assert.Equal(9, .mintSIRTAX)
            Assert.Equal(100D, .mdecDKIN)
            Assert.Equal(330D, .mdecUKINS)
            Assert.Equal(5, .mintTENPO)
        End With

        ' スカラーキー: 店舗ロックで店舗 0、削除済み・無しは False
        objSYOHN.mintKaisya = mintKaisya
        ' The scalar-key check reads mintKaisya, mintTenpo and mlngCd, not the mudtSYOHN(0) record
        ' used by fnc商品_get.
        objSYOHN.mintTenpo = 5
        objSYOHN.mlngCd = 4901234567894
        Assert.True(objSYOHN.fncSyohn_Check())
        objSYOHN.mintSyohnTenpoLock = 0
        ' Lock off means the store 5 row is used, and its DELDATE of 20240101 makes the check
        ' fail.
        Assert.False(objSYOHN.fncSyohn_Check())

        ' The record is cleared first so that only the company and the unknown code 1 are set for
        ' this miss.
        objSYOHN.sub商品_Clear_All()
        objSYOHN.mudtSYOHN(0).mintKAISYA = mintKaisya
        objSYOHN.mudtSYOHN(0).mlngCD = 1
        Assert.False(objSYOHN.fnc商品_get())
    End Sub

    <Fact>
    Public Sub SupplierDepartmentSystemEos_FoundAndMissing()
        Call psbExec("INSERT INTO SIIRE (KAISYA, CD, NM, SOUGAKU, TAXKUBN, TAXCOMP, HAKUBN, HAHOU, DKEI_COMP, UKEI_COMP, CYOUAI) VALUES (:KAISYA, 10, '問屋', 1, 2, 1, 3, 4, 1, 2, 20)")
        Call psbExec("INSERT INTO BUMON (KAISYA, CD, NM, SIRTAX, IKUBN) VALUES (:KAISYA, 3, '食品', 1, 2)")
        Call psbExec("INSERT INTO SYSTM (KAISYA, SIRLOCK, HASU, SIDENGYO) VALUES (:KAISYA, 20240131, 1, 50)")
        Call psbExec("INSERT INTO EOSCD (KAISYA, TENPO, SIIRE, EOSCD, JAN) VALUES (:KAISYA, 0, 10, 555, 4901234567894)")

        Dim objSiire As New clsSIIRE.mclsSIIRE
        objSiire.mcnnMate = mcnn
        ' A one-element array is allocated here, and BUMON uses ReDim below. SYSTM instead gets
        ' its slot from subシステム_Clear_All before index 0 is written.
        objSiire.mudtSIIRE = New clsSIIRE.mclsSIIRE.Data(0) {}
        objSiire.mudtSIIRE(0).mintKAISYA = mintKaisya
        objSiire.mudtSIIRE(0).mintCD = 10
        Assert.True(objSiire.fnc仕入先_get())
        With objSiire.mudtSIIRE(0)
            Assert.Equal("問屋", .mstrNM)
            Assert.Equal(1, .mintSOUGAKU)
            Assert.Equal(2, .mintTAXKUBN)
            Assert.Equal(4, .mintHAHOU)
            Assert.Equal(2, .mintUKEI_COMP)
            Assert.Equal(20, .mintCYOUAI)
        End With
        objSiire.mudtSIIRE(0).mintCD = 11
        Assert.False(objSiire.fnc仕入先_get())

        Dim objBumon As New clsBUMON.mclsBUMON
        objBumon.mcnnMate = mcnn
        ReDim objBumon.mudtBUMON(0)
        objBumon.mudtBUMON(0).mintKAISYA = mintKaisya
        objBumon.mudtBUMON(0).mintCD = 3
        Assert.True(objBumon.fnc部門_get)
        Assert.Equal("食品", objBumon.mudtBUMON(0).mstrNM)
        Assert.Equal(2, objBumon.mudtBUMON(0).mintIKUBN)
        objBumon.mudtBUMON(0).mintCD = 4
        Assert.False(objBumon.fnc部門_get())

        Dim objSYSTM As New clsSYSTM.mclsSYSTM
        objSYSTM.mcnnMate = mcnn
        objSYSTM.subシステム_Clear_All()
        objSYSTM.mudtSYSTM(0).mintKAISYA = mintKaisya
        Assert.True(objSYSTM.fncシステム_get())
        Assert.Equal(20240131, objSYSTM.mudtSYSTM(0).mintSIRLOCK)
        Assert.Equal(1, objSYSTM.mudtSYSTM(0).mintHASU)
        Assert.Equal(50, objSYSTM.mudtSYSTM(0).mintSIDENGYO)
        ' The SYSTM lookup is keyed only by company, so moving to a company with no row must give
        ' False.
        objSYSTM.mudtSYSTM(0).mintKAISYA = mintKaisya + 1
        Assert.False(objSYSTM.fncシステム_get())

        Dim objEos As New clsEOSCD.mclsEOSCD
        objEos.mcnnMate = mcnn
        objEos.mudtEOSCD = New clsEOSCD.mclsEOSCD.Data(0) {}
        With objEos.mudtEOSCD(0)
            .mintKAISYA = mintKaisya
            .mintTENPO = 0
            .mintSIIRE = 10
            .mlngEOSCD = 555
        End With
        ' The EOS lookup matches store, supplier and EOS code, and returns the JAN from the row.
        Assert.True(objEos.fnc仕入単品_get())
        Assert.Equal(4901234567894L, objEos.mudtEOSCD(0).mlngJAN)
        objEos.mudtEOSCD(0).mlngEOSCD = 556
        Assert.False(objEos.fnc仕入単品_get())
    End Sub

    <Fact>
    Public Sub SetMaster_ReturnsTheCount_ComponentsFromIndex1InLineOrder()
        ' The GYO 2 row is inserted before GYO 1. The asserts then show that fncGetAll orders by
        ' GYO, not by insert order.
        Call psbExec("INSERT INTO SETMF (KAISYA, TENPO, CD, GYO, JAN, KOSU, DKIN, UKINS) VALUES (:KAISYA, 0, 2200000000019, 2, 4901234567894, 3, 50, 110)")
        Call psbExec("INSERT INTO SETMF (KAISYA, TENPO, CD, GYO, JAN, KOSU, DKIN, UKINS) VALUES (:KAISYA, 0, 2200000000019, 1, 2212345000005, 2, 150, 330)")
        Dim objSETMF As New clsSETMF.mclsSETMF
        objSETMF.mcnnMate = mcnn
        objSETMF.mintKaisya = mintKaisya
        objSETMF.mintTenpo = 0
        objSETMF.mlngCd = 2200000000019

        ' The return value is the row count. Rows fill mudtSETMF from index 1, so index 1 holds
        ' GYO 1 (JAN 2212345000005) and index 2 holds GYO 2.
        Assert.Equal(2, objSETMF.fncGetAll)
        Assert.Equal(2212345000005L, objSETMF.mudtSETMF(1).mlngJAN)
        Assert.Equal(1, objSETMF.mudtSETMF(1).mintGYO)
        Assert.Equal(2D, objSETMF.mudtSETMF(1).mdecKOSU)
        Assert.Equal(150D, objSETMF.mudtSETMF(1).mdecDKIN)
        Assert.Equal(4901234567894L, objSETMF.mudtSETMF(2).mlngJAN)

        objSETMF.mintTenpo = 5
        ' Store 5 has no SETMF rows, and the expected 0 shows there is no fallback to store 0
        ' here, unlike SYOHN under the lock.
        Assert.Equal(0, objSETMF.fncGetAll())
    End Sub

    <Fact>
    Public Sub Options_MissingRowKeepsKeyAndDefault_FoundRowGivesValues()
        ' Only SUB 179 exists, so the first lookup with SUB 23 is a miss.
        Call psbExec("INSERT INTO SNAME (KAISYA, MAIN, SUB, VALUE1, VALUE2) VALUES (:KAISYA, 999, 179, 1, 0)")
        Dim objSNAME As New clsSNAME.mclsSNAME
        objSNAME.mcnnMate = mcnn
        objSNAME.mudtSNAME(0).mintKAISYA = mintKaisya
        objSNAME.mudtSNAME(0).mintMAIN = 999
        objSNAME.mudtSNAME(0).mlngSUB = 23

        ' Caller pattern: the option stays on unless a row is found whose VALUE1 is above 0.
        Dim blnUse As Boolean = True
        If objSNAME.fncその他名_get() Then
            If 0 < objSNAME.mudtSNAME(0).mdecVALUE1 Then blnUse = False
        End If
        Assert.True(blnUse)
        ' A miss must leave the key fields as set, so the record can be reused for the next
        ' lookup.
        Assert.Equal(mintKaisya, objSNAME.mudtSNAME(0).mintKAISYA)
        Assert.Equal(999, objSNAME.mudtSNAME(0).mintMAIN)

        objSNAME.mudtSNAME(0).mlngSUB = 179
        Assert.True(objSNAME.fncその他名_get())
        ' VALUE1 of 1 converts to True and VALUE2 of 0 to False.
        Assert.True(CBool(objSNAME.mudtSNAME(0).mdecVALUE1))
        Assert.False(CBool(objSNAME.mudtSNAME(0).mdecVALUE2))
    End Sub

    <Fact>
    Public Sub JanCheckDigit_IsAppended()
        Dim objJAN As New cls共通.mClsＪＡＮ管理
        ' EAN-13 weighting applied to 490123456789: odd digits 4+0+2+4+6+8 = 24, even digits
        ' (9+1+3+5+7+9)×3 = 102, total 126, so the check digit is 10−6 = 4.
        objJAN.mlngInJAN = 490123456789
        objJAN.fncＪＡＮ_Chk_Add()
        Assert.Equal(4901234567894L, objJAN.mlngOutJAN)

        ' PadRight gives "1234500000", so the input is 221234500000. The sums are 11 + 8×3 = 35,
        ' so the check digit is 5.
        objJAN.mlngInJAN = CType("22" & "12345".PadRight(10, "0"c), Long)
        objJAN.fncＪＡＮ_Chk_Add()
        Assert.Equal(2212345000005L, objJAN.mlngOutJAN)

        ' The sums are 2 + 2×3 = 8, so the check digit is 2.
        objJAN.mlngInJAN = 220000000000
        objJAN.fncＪＡＮ_Chk_Add()
        Assert.Equal(2200000000002L, objJAN.mlngOutJAN)
    End Sub

End Class
