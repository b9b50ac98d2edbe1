Imports Oracle.DataAccess.Client
Imports Xunit

'*****************************************************************************************************
' 仕入伝票 (clsSITZ)・発注 (clsHACY)・原価変更 (clsDKIN_UPDATE) を、フォームの呼び方で DB に対して試す。
' 会社 901 の行だけを使い、各テストの始めに消す。
'*****************************************************************************************************
Public Class SlipsTests
    Implements IDisposable

    ''' <summary>
    ''' All tests share this fixed company, so the constructor clears its rows before inserting.
    ''' That way leftovers from an earlier run cannot change counts such as FncSITZ_Check_SEQ.
    ''' </summary>
    Private Const C_KAISYA As Integer = 901
    Private ReadOnly mobjCommDB As New clsCommDB.mclsCommDB
    ''' <summary>
    ''' The tests and the slip classes work through the connection held by the CommDB object
    ''' (fncNewSlip hands both to the slip), so commits and transactions act on one session.
    ''' </summary>
    Private ReadOnly mcnn As OracleConnection = mobjCommDB.mcnnMate

    Public Sub New()
        ' The company and connect string must be set before pfcDBOpen, which the constructor
        ' asserts succeeds.
        mobjCommDB.Xml初期設定.Xml会社 = C_KAISYA
        mobjCommDB.Xml初期設定.Xmlオラクル = CommDBTests.C_CONNECT
        Assert.True(mobjCommDB.pfcDBOpen())
        Call subClear()
        Call subExec("INSERT INTO BUMON (KAISYA, CD, NM) VALUES (" & C_KAISYA & ", 10, 'BUMON10')")
        Call subExec("INSERT INTO SYOHN (KAISYA, TENPO, CD, NM, BUMON) VALUES (" & C_KAISYA & ", 1, 4900000000001, 'SET', 10)")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Call subClear()
        mcnn.Close()
    End Sub

    Private Sub subClear()
        ' Covers the slip and order tables the tests write, plus the two masters the constructor
        ' seeds.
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
        obj.mobjcommDB = mobjCommDB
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
            ' The array is sized beyond the three lines used. mintM_udt_Max = 3 tells the class
            ' how many of indices 1..3 hold lines, and index 0 is left unused.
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
            ' With ReDim mudtMB(2) the length is 3, so the max is 2, matching the 1-based fill.
            .mintMB_udt_Max = .mudtMB.Length - 1
            .mudtT.strMEMO = "memo"
            .mudtT.intDENPR = 1
            .mudtT.decTDKEIN = 300
        End With
        Return obj
    End Function

    <Fact>
    Public Sub DeleteNoCommit_ThenInsertNonCommit_IsOneTransaction()
        Dim obj As clsSITZ.ClsSITZ = fncNewSlip(1004)
        Assert.True(obj.FncSITZ_Insert_Syori())
        ' Data_Key is copied here so the original dates and DENP can be restored for the lookups
        ' after the re-insert.
        Dim udtRead As clsSITZ.ClsSITZ.Data_Key = obj.mudtKey
        ' Passing False leaves the delete uncommitted. The following non-committing insert then
        ' joins the same transaction, and the single Commit on mtrnOracle saves both together.
        Assert.True(obj.FncSITZ_Delete_Syori(False))
        obj.mudtKey.intDDATE = 20240111
        ' The insert is given SEQ 500, which must end up in mudtKey.intSEQ.
        Assert.True(obj.FncSITZ_Insert_NonCmmit(500))
        obj.mtrnOracle.Commit()
        Assert.Equal(500, obj.mudtKey.intSEQ)
        obj.mudtKey = udtRead
        ' Zero dates act as wildcards, so the slip is found by DENP and the other keys even though
        ' DDATE changed to 20240111.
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
        ' A second slip with the same DENP but another processing date makes the wildcard count
        ' differ from the exact one.
        obj = fncNewSlip(1005)
        obj.mudtKey.intS_DATE = 20240201
        Assert.True(obj.FncSITZ_Insert_Syori())
        Dim intSEQ As Integer = obj.mudtKey.intSEQ
        Assert.Equal(1, obj.FncSITZ_Check_SEQ())
        obj.mudtKey.intS_DATE = 0
        ' With S_DATE zeroed, both slips for DENP 1005 are counted.
        Assert.Equal(2, obj.FncSITZ_Check_SEQ())

        '--- 発注から: intDDATE は発注明細の SIDATE (= 仕入の処理日付)
        obj.mudtKey.intS_DATE = 20231201
        obj.mudtKey.intDDATE = 20240201
        ' Here intDDATE is matched against the processing date, so S_DATE 20231201 plays no part.
        ' 20240201 matches one slip, and 0 matches both.
        Assert.Equal(1, obj.FncSITZ_Check_SEQ_SDATE())
        obj.mudtKey.intDDATE = 0
        Assert.Equal(2, obj.FncSITZ_Check_SEQ_SDATE())
        Assert.True(obj.FncSITZ_SEQ_Get_SDATE)
        ' The lookup must return the slip with processing date 20240201, and the same SEQ that its
        ' insert produced.
        Assert.Equal(20240201, obj.mudtKey.intS_DATE)
        Assert.Equal(intSEQ, obj.mudtKey.intSEQ)
    End Sub

    <Fact>
    Public Sub Order_ReadWithWildcards_ThenReceivedQuantityUpdated()
        Call subExec("INSERT INTO HACYT (KAISYA, S_DATE, TENPO, KUBN, SIIRE, DENP) VALUES (" & C_KAISYA & ", 20240101, 2, 1, 300, 77)")
        Call subExec("INSERT INTO HACYM (KAISYA, S_DATE, TENPO, KUBN, SIIRE, DENP, GYO, JAN, KOSU, NDATE, MEMO1)" & _
                     " VALUES (" & C_KAISYA & ", 20240101, 2, 1, 300, 77, 1, 4900000000001, 10, 20240103, 'm1')," & _
                     "        (" & C_KAISYA & ", 20240101, 2, 1, 300, 77, 2, 4900000000002, 4, 20240103, 'm2')")
        Dim obj As New clsHACY.ClsHACY
        obj.mcnnMate = mcnn
        obj.mintKaisya = C_KAISYA
        obj.mudtKey.intKAISYA = C_KAISYA
        obj.mudtKey.intKUBN = 1
        obj.mudtKey.intDENP = 77
        ' Argument 0 reads every line of the order. Zero S_DATE, TENPO and SIIRE act as wildcards
        ' and are filled back from the header row.
        Assert.True(obj.FncHACYU_DATA_Get(0))
        Assert.Equal(2, obj.mintM_Raed_Max)
        Assert.Equal(20240101, obj.mudtKey.intS_DATE)
        Assert.Equal(2, obj.mudtKey.intTENPO)
        Assert.Equal(300, obj.mudtKey.intSIIRE)
        Assert.Equal("m1", obj.mudtM(1).strMEMO1)
        Assert.Equal(2, obj.FncHACYU_Check(False))

        '--- 仕入の変更と同じ: GYO を指定して１行、入荷済数を足して更新
        obj.mudtKey.intS_DATE = 20240101 : obj.mudtKey.intTENPO = 0 : obj.mudtKey.intSIIRE = 0
        ' Argument 2 reads only GYO 2, placed in mudtM(1), so mintM_Raed_Max becomes 1.
        Assert.True(obj.FncHACYU_DATA_Get(2))
        Assert.Equal(1, obj.mintM_Raed_Max)
        Assert.Equal(4D, obj.mudtM(1).decKOSU)
        With obj.mudtM(1)
            .decSIKOSU += 4
            .intSIDATE = 20240105
            .intSIDENP = 1008
            ' Received 4 ≥ ordered 4, so the line is closed with the receipt date 20240105.
            If .decKOSU <= .decSIKOSU Then .intSIENDDATE = .intSIDATE
        End With
        ' Only the one line read is written back.
        obj.mintM_udt_Max = 1
        obj.mlngTANTO = 55
        Assert.True(obj.FncHACYU_Update_Syori())
        Assert.True(obj.FncHACYU_DATA_Get(2))
        Assert.Equal(4D, obj.mudtM(1).decSIKOSU)
        Assert.Equal(1008, obj.mudtM(1).intSIDENP)
        Assert.Equal(20240105, obj.mudtM(1).intSIENDDATE)
        ' GYO 1 was not part of the update, so its SIKOSU must be unchanged.
        Assert.Equal(0D, fncScalar("SELECT SIKOSU FROM HACYM WHERE KAISYA = " & C_KAISYA & " AND GYO = 1"))
    End Sub

End Class
