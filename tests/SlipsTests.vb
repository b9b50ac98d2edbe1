Imports Oracle.DataAccess.Client
Imports Xunit

'*****************************************************************************************************
' 仕入伝票 (clsSITZ)・発注 (clsHACY)・原価変更 (clsDKIN_UPDATE) を、フォームの呼び方で DB に対して試す。
' 会社 901 の行だけを使い、各テストの始めに消す。
'*****************************************************************************************************
Public Class SlipsTests
    Implements IDisposable

    Private Const C_KAISYA As Integer = 901
    Private ReadOnly mcnn As New OracleConnection(CommDBTests.C_CONNECT)

    Public Sub New()
        mcnn.Open()
        Call subClear()
        Call subExec("INSERT INTO BUMON (KAISYA, CD, NM) VALUES (901, 10, 'BUMON10')")
        Call subExec("INSERT INTO SYOHN (KAISYA, TENPO, CD, NM, BUMON) VALUES (901, 1, 4900000000001, 'SET', 10)")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Call subClear()
        mcnn.Close()
    End Sub

    Private Sub subClear()
        For Each strTable As String In New String() {"SITZT", "SITZM", "HACYT", "HACYM", "BUMON", "SYOHN"}
            Call subExec("DELETE FROM " & strTable & " WHERE KAISYA = " & C_KAISYA)
        Next
    End Sub

    Private Sub subExec(ByVal strSQL As String)
        Using cmd As New OracleCommand(strSQL, mcnn)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Function fncScalar(ByVal strSQL As String) As Decimal
        Using cmd As New OracleCommand(strSQL, mcnn)
            Return CDec(cmd.ExecuteScalar())
        End Using
    End Function

    '--- 画面から保存するときと同じ設定の仕入伝票 (行1: セット 2バラ, 行2: 未登録商品, 行3: 削除行)
    Private Function fncNewSlip(ByVal intDENP As Integer, Optional ByVal intTNMTNO As Integer = 1) As clsSITZ.ClsSITZ
        Dim obj As New clsSITZ.ClsSITZ
        obj.mcnnMate = mcnn
        With obj
            .mintKaisya = C_KAISYA
            .mintTNMTNO = intTNMTNO
            .mlngTANTO = 55
            .mstrPGMID = "H0302NS"
            .mudtKey.intS_DATE = 20240105
            .mudtKey.intTENPO = 1
            .mudtKey.intKUBN = 1
            .mudtKey.intSIIRE = 300
            .mudtKey.intDDATE = 20240104
            .mudtKey.intDENP = intDENP
            .mudtKey.intCYOUAI = 7
            ReDim .mudtM(3 + 5)
            .mudtM(1).intLine = 1 : .mudtM(1).intMKUBN = 1 : .mudtM(1).lngJAN = 4900000000001 : .mudtM(1).intBUMON = 10
            .mudtM(1).decKOSU = 3 : .mudtM(1).decDKINN = 100 : .mudtM(1).decDKEIN = 300 : .mudtM(1).intTOKUBAI = 1
            .mudtM(2).intLine = 2 : .mudtM(2).lngJAN = 4900000000999 : .mudtM(2).intBUMON = 10 : .mudtM(2).decKOSU = 1
            .mudtM(3).intLine = 3 : .mudtM(3).lngJAN = 4900000000001 : .mudtM(3).intchkDelete = 1
            .mintM_udt_Max = 3
            ReDim .mudtMB(2)
            For i As Integer = 1 To 2
                .mudtMB(i).intLine = 1 : .mudtMB(i).intBGYO = i : .mudtMB(i).lngJAN = 4900000000100 + i : .mudtMB(i).decKOSU = 3 * i
            Next
            .mintMB_udt_Max = .mudtMB.Length - 1
            .mudtT.strMEMO = "memo"
            .mudtT.intDENPR = 1
            .mudtT.decTDKEIN = 300
        End With
        Return obj
    End Function

    <Fact>
    Public Sub Insert_ThenReadBack_WithSetLines()
        Dim obj As clsSITZ.ClsSITZ = fncNewSlip(1001)
        Assert.True(obj.FncSITZ_Insert_Syori())
        Assert.Equal(1, obj.mudtKey.intSEQ)
        Assert.Equal(2D, fncScalar("SELECT COUNT(*) FROM SITZM WHERE KAISYA = 901 AND BGYO > 0 AND GYO = 1"))

        '--- 変更の読込と同じ: 件数 → SEQ (日付 0 = 全て) → データ
        obj = fncNewSlip(1001)
        obj.mudtKey.intS_DATE = 0 : obj.mudtKey.intDDATE = 0
        Assert.Equal(1, obj.FncSITZ_Check_SEQ())
        Assert.True(obj.FncSITZ_SEQ_Get)
        Assert.True(obj.FncSITZ_DATA_Get())
        Assert.Equal(20240105, obj.mudtKey.intS_DATE)
        Assert.Equal(20240104, obj.mudtKey.intDDATE)
        Assert.Equal(7, obj.mudtKey.intCYOUAI)
        Assert.Equal(2, obj.mintM_Raed_Max)
        Assert.True(obj.mudtM.Length <= obj.mintM_Raed_Max + 6)
        Assert.Equal(2, obj.mudtT.intGYO)
        Assert.Equal("memo", obj.mudtT.strMEMO)
        Assert.Equal(1, obj.mudtT.intDENPR)
        Assert.Equal(55L, obj.mudtT.lngTANTO)
        With obj.mudtM(1)
            Assert.Equal(4900000000001L, .lngJAN)
            Assert.Equal(3D, .decKOSU)
            Assert.Equal(300D, .decDKEIN)
            Assert.Equal(1, .intTOKUBAI)
            Assert.Equal(55L, .lngTANTO)
            Assert.Equal(0, .intERR)
        End With
        Assert.Equal(99999999, obj.mudtM(2).intERR)     '商品マスターに無い
    End Sub

    <Fact>
    Public Sub Update_ChangesLinesAndKeyInPlace()
        Dim obj As clsSITZ.ClsSITZ = fncNewSlip(1002)
        Assert.True(obj.FncSITZ_Insert_Syori())
        Assert.True(obj.FncSITZ_DATA_Get())
        obj.mudtM(1).decKOSU = 5
        obj.mudtM(2).intchkDelete = 1
        obj.mintM_udt_Max = 2
        obj.mintMB_udt_Max = 0
        obj.mudtT.strMEMO = "changed"
        obj.mudtKey.intDDATE = 20240110
        Assert.True(obj.FncSITZ_Update_Syori())

        Assert.True(obj.FncSITZ_DATA_Get())
        Assert.Equal(1, obj.mudtKey.intSEQ)
        Assert.Equal(1, obj.mintM_Raed_Max)
        Assert.Equal(5D, obj.mudtM(1).decKOSU)
        Assert.Equal("changed", obj.mudtT.strMEMO)
        Assert.Equal(0D, fncScalar("SELECT COUNT(*) FROM SITZT WHERE KAISYA = 901 AND DDATE = 20240104"))
        Assert.Equal(0D, fncScalar("SELECT COUNT(*) FROM SITZM WHERE KAISYA = 901 AND BGYO > 0"))
    End Sub

    <Fact>
    Public Sub Delete_IsLogical()
        Dim obj As clsSITZ.ClsSITZ = fncNewSlip(1003)
        Assert.True(obj.FncSITZ_Insert_Syori())
        Assert.True(obj.FncSITZ_Delete_Syori())
        Assert.Equal(0, obj.FncSITZ_Check_SEQ())
        Assert.False(obj.FncSITZ_DATA_Get())
        Assert.Equal(0D, fncScalar("SELECT COUNT(*) FROM SITZM WHERE KAISYA = 901 AND DELDATE = 0"))
        Assert.Equal(CDec(Now.ToString("yyyyMMdd")), fncScalar("SELECT DELDATE FROM SITZT WHERE KAISYA = 901"))
        '--- 同じ伝票をもう一度: SEQ は削除分も数えて次の番号
        obj = fncNewSlip(1003)
        Assert.True(obj.FncSITZ_Insert_Syori())
        Assert.Equal(2, obj.mudtKey.intSEQ)
    End Sub

    <Fact>
    Public Sub DeleteNoCommit_ThenInsertNonCommit_IsOneTransaction()
        Dim obj As clsSITZ.ClsSITZ = fncNewSlip(1004)
        Assert.True(obj.FncSITZ_Insert_Syori())
        Dim udtRead As clsSITZ.ClsSITZ.Data_Key = obj.mudtKey
        Assert.True(obj.FncSITZ_Delete_Syori(False))
        obj.mudtKey.intDDATE = 20240111
        Assert.True(obj.FncSITZ_Insert_NonCmmit(500))
        obj.mtrnOracle.Commit()
        Assert.Equal(500, obj.mudtKey.intSEQ)
        obj.mudtKey = udtRead
        obj.mudtKey.intS_DATE = 0 : obj.mudtKey.intDDATE = 0
        Assert.Equal(1, obj.FncSITZ_Check_SEQ())
        Assert.True(obj.FncSITZ_SEQ_Get)
        Assert.Equal(500, obj.mudtKey.intSEQ)
        Assert.Equal(20240111, obj.mudtKey.intDDATE)
    End Sub

    <Fact>
    Public Sub CheckSeq_CountsWithDateWildcards_AndSDateVariantFindsLatest()
        Dim obj As clsSITZ.ClsSITZ = fncNewSlip(1005)
        Assert.True(obj.FncSITZ_Insert_Syori())
        obj = fncNewSlip(1005)
        obj.mudtKey.intS_DATE = 20240201
        Assert.True(obj.FncSITZ_Insert_Syori())
        Assert.Equal(1, obj.FncSITZ_Check_SEQ())
        obj.mudtKey.intS_DATE = 0
        Assert.Equal(2, obj.FncSITZ_Check_SEQ())

        '--- 発注から: intDDATE は発注明細の SIDATE (= 仕入の処理日付)
        obj.mudtKey.intS_DATE = 20231201
        obj.mudtKey.intDDATE = 20240201
        Assert.Equal(1, obj.FncSITZ_Check_SEQ_SDATE())
        obj.mudtKey.intDDATE = 0
        Assert.Equal(2, obj.FncSITZ_Check_SEQ_SDATE())
        Assert.True(obj.FncSITZ_SEQ_Get_SDATE)
        Assert.Equal(20240201, obj.mudtKey.intS_DATE)
        Assert.Equal(1, obj.mudtKey.intSEQ)
    End Sub

    <Fact>
    Public Sub PrintFlag_ResetOnlyForTheTerminal()
        Assert.True(fncNewSlip(1006, 7).FncSITZ_Insert_Syori())
        Assert.True(fncNewSlip(1007, 8).FncSITZ_Insert_Syori())
        Dim obj As New clsSITZ.ClsSITZ
        obj.mcnnMate = mcnn
        obj.mintKaisya = C_KAISYA
        Dim strSQL As String = "SELECT NVL(A.KOSU, 0) AS KOSU, NVL(F.NM, ' ') AS BUMON_NM FROM SITZM A, SITZT G, BUMON F" & _
            " WHERE A.KAISYA = G.KAISYA AND A.S_DATE = G.S_DATE AND A.TENPO = G.TENPO AND A.KUBN = G.KUBN" & _
            " AND A.SIIRE = G.SIIRE AND A.SEQ = G.SEQ AND A.DDATE = G.DDATE AND A.DENP = G.DENP AND A.BGYO = 0" & _
            " AND G.KAISYA = 901 AND G.DENPR = 1 AND G.DELDATE = 0 AND G.TNMTNO = 7" & _
            " AND A.KAISYA = F.KAISYA(+) AND A.BUMON = F.CD(+) ORDER BY A.GYO"
        Dim dtb As New DataTable
        Assert.Equal(2, obj.FncSQL_DataTable_EXEC(strSQL, dtb))
        Assert.Equal(2, obj.FncSQL_DataTable_EXEC(strSQL, dtb))     '読み直しは足さない
        Assert.Equal(2, dtb.Rows.Count)
        Assert.Equal(3D, CDec(dtb.Rows(0)("KOSU")))

        Assert.True(obj.FncSITZ_Update_DENPR(7))
        Assert.Equal(0, obj.FncSQL_DataTable_EXEC(strSQL, dtb))
        Assert.Equal(1D, fncScalar("SELECT DENPR FROM SITZT WHERE KAISYA = 901 AND TNMTNO = 8"))
        Assert.True(obj.FncSQL_DataTable_EXEC("SELECT NOSUCH FROM SITZT", dtb) < 0)
    End Sub

    <Fact>
    Public Sub Order_ReadWithWildcards_ThenReceivedQuantityUpdated()
        Call subExec("INSERT INTO HACYT (KAISYA, S_DATE, TENPO, KUBN, SIIRE, DENP) VALUES (901, 20240101, 2, 1, 300, 77)")
        Call subExec("INSERT INTO HACYM (KAISYA, S_DATE, TENPO, KUBN, SIIRE, DENP, GYO, JAN, KOSU, NDATE, MEMO1)" & _
                     " VALUES (901, 20240101, 2, 1, 300, 77, 1, 4900000000001, 10, 20240103, 'm1')," & _
                     "        (901, 20240101, 2, 1, 300, 77, 2, 4900000000002, 4, 20240103, 'm2')")
        Dim obj As New clsHACY.ClsHACY
        obj.mcnnMate = mcnn
        obj.mintKaisya = C_KAISYA
        obj.mudtKey.intKAISYA = C_KAISYA
        obj.mudtKey.intKUBN = 1
        obj.mudtKey.intDENP = 77
        Assert.True(obj.FncHACYU_DATA_Get(0))
        Assert.Equal(2, obj.mintM_Raed_Max)
        Assert.Equal(20240101, obj.mudtKey.intS_DATE)
        Assert.Equal(2, obj.mudtKey.intTENPO)
        Assert.Equal(300, obj.mudtKey.intSIIRE)
        Assert.Equal("m1", obj.mudtM(1).strMEMO1)
        Assert.Equal(2, obj.FncHACYU_Check(False))

        '--- 仕入の変更と同じ: GYO を指定して１行、入荷済数を足して更新
        obj.mudtKey.intS_DATE = 20240101 : obj.mudtKey.intTENPO = 0 : obj.mudtKey.intSIIRE = 0
        Assert.True(obj.FncHACYU_DATA_Get(2))
        Assert.Equal(1, obj.mintM_Raed_Max)
        Assert.Equal(4D, obj.mudtM(1).decKOSU)
        With obj.mudtM(1)
            .decSIKOSU += 4
            .intSIDATE = 20240105
            .intSIDENP = 1008
            If .decKOSU <= .decSIKOSU Then .intSIENDDATE = .intSIDATE
        End With
        obj.mintM_udt_Max = 1
        obj.mlngTANTO = 55
        Assert.True(obj.FncHACYU_Update_Syori())
        Assert.True(obj.FncHACYU_DATA_Get(2))
        Assert.Equal(4D, obj.mudtM(1).decSIKOSU)
        Assert.Equal(1008, obj.mudtM(1).intSIDENP)
        Assert.Equal(20240105, obj.mudtM(1).intSIENDDATE)
        Assert.Equal(0D, fncScalar("SELECT SIKOSU FROM HACYM WHERE KAISYA = 901 AND GYO = 1"))
    End Sub

End Class
