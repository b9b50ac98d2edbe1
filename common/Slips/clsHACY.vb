Imports Oracle.DataAccess.Client

Namespace clsHACY

    '*****************************************************************************************************
    'NAME           : ClsHACY
    'FUNCTION       : 発注伝票 (ヘッダ HACYT ＋ 明細 HACYM) の読込と入荷 (仕入) 済数の更新
    '                 キーの S_DATE / TENPO / SIIRE は 0 = 全て。読んだ行の実際のキーを mudtKey へ返す
    '*****************************************************************************************************
    Public Class ClsHACY

        '--- 発注伝票キー
        Public Structure Data_Key
            ''' <summary>
            ''' intKAISYA is filled from the row that was read, but the queries bind mintKaisya for
            ''' KAISYA, not this field.
            ''' </summary>
            Public intKAISYA As Integer
            Public intS_DATE As Integer
            Public intTENPO As Integer
            Public intKUBN As Integer
            Public intSIIRE As Integer
            Public intDENP As Integer
        End Structure

        '--- 発注明細１行
        Public Structure Data_M
            ''' <summary>
            ''' This record is 1-based in mudtM. fncData_M never sets intchkDelete, so after a read
            ''' it is always 0.
            ''' </summary>
            Public intGYO As Integer
            Public lngTANTO As Long
            Public intMAKER As Integer
            Public intBUMON As Integer
            Public lngJAN As Long
            Public intHAHOU As Integer
            Public intITAK As Integer
            Public intTAXKUBN As Integer
            Public decDKIN As Decimal
            Public decDKINS As Decimal
            Public decUKIN As Decimal
            Public decUKINS As Decimal
            Public decKOSU As Decimal
            Public decSIKOSU As Decimal
            Public intNDATE As Integer
            Public intSIDATE As Integer
            Public intSIDENP As Integer
            Public intSIENDDATE As Integer
            Public intchkDelete As Integer
            Public strMEMO1 As String
        End Structure

        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB

        ''' <summary>
        ''' Bound as KAISYA in every query and update of this class.
        ''' </summary>
        Public mintKaisya As Integer
        Public mstrPGMID As String = ""
        ''' <summary>
        ''' Written to KOSTANTO on each updated row.
        ''' </summary>
        Public mlngTANTO As Long

        ''' <summary>
        ''' mintM_udt_Max is set by the caller and limits which rows FncHACYU_Update_Syori writes.
        ''' FncHACYU_DATA_Get does not set it.
        ''' </summary>
        Public mintM_udt_Max As Integer
        ''' <summary>
        ''' Set by FncHACYU_DATA_Get to the number of rows read into mudtM(1..n).
        ''' </summary>
        Public mintM_Raed_Max As Integer

        Public mudtKey As Data_Key
        Public mudtM() As Data_M

        '--- 明細の検索条件 (M は HACYM、T は HACYT)
        Private Const C_FROM As String = _
            " FROM HACYM M JOIN HACYT T ON T.KAISYA = M.KAISYA AND T.S_DATE = M.S_DATE AND T.TENPO = M.TENPO" & _
            "  AND T.KUBN = M.KUBN AND T.SIIRE = M.SIIRE AND T.DENP = M.DENP AND T.DELDATE = 0" & _
            " WHERE M.KAISYA = :KAISYA AND M.KUBN = :KUBN AND M.DENP = :DENP AND M.DELDATE = 0" & _
            "  AND (:S_DATE = 0 OR M.S_DATE = :S_DATE) AND (:TENPO = 0 OR M.TENPO = :TENPO)" & _
            "  AND (:SIIRE = 0 OR M.SIIRE = :SIIRE) "

        ''' <summary>
        ''' Logs under mstrPGMID, with "ClsHACY." added before the function name. It does nothing
        ''' when mobjcommDB is Nothing.
        ''' </summary>
        Private Sub subErrLog(ByVal strFnc As String, ByVal ex As Exception)
            If mobjcommDB IsNot Nothing Then Call mobjcommDB.psbログ出力ERR_LOG(mstrPGMID, "ClsHACY." & strFnc & vbCrLf & ex.Message, Nothing)
        End Sub

        ''' <summary>
        ''' Binds all six key values. In the UPDATE they are compared with plain equality, so a
        ''' wildcard 0 left in S_DATE, TENPO or SIIRE matches no row. The read should run first so
        ''' that mudtKey holds the real values.
        ''' </summary>
        Private Sub subAddKey(ByVal cmd As OracleCommand)
            With cmd.Parameters
                .Add(":KAISYA", mintKaisya)
                .Add(":S_DATE", mudtKey.intS_DATE)
                .Add(":TENPO", mudtKey.intTENPO)
                .Add(":KUBN", mudtKey.intKUBN)
                .Add(":SIIRE", mudtKey.intSIIRE)
                .Add(":DENP", mudtKey.intDENP)
            End With
        End Sub

        '*****************************************************************************************************
        'NAME           : fncData_M
        'FUNCTION       : 発注明細 (HACYM) 1 行の列 (fncCol(列名)) から Data_M を作る
        '*****************************************************************************************************
        Public Shared Function fncData_M(ByVal fncCol As Func(Of String, Object)) As Data_M
            ' Every column is fetched through a name-to-Object function, so any row source can be
            ' used. Each value is converted implicitly, and a NULL or unconvertible column throws.
            Dim udtM As New Data_M
            With udtM
                .intGYO = fncCol("GYO")
                .lngTANTO = fncCol("TANTO")
                .intMAKER = fncCol("MAKER")
                .intBUMON = fncCol("BUMON")
                .lngJAN = fncCol("JAN")
                .intHAHOU = fncCol("HAHOU")
                .intITAK = fncCol("ITAK")
                .intTAXKUBN = fncCol("TAXKUBN")
                .decDKIN = fncCol("DKIN")
                .decDKINS = fncCol("DKINS")
                .decUKIN = fncCol("UKIN")
                .decUKINS = fncCol("UKINS")
                .decKOSU = fncCol("KOSU")
                .decSIKOSU = fncCol("SIKOSU")
                .intNDATE = fncCol("NDATE")
                .intSIDATE = fncCol("SIDATE")
                .intSIDENP = fncCol("SIDENP")
                .intSIENDDATE = fncCol("SIENDDATE")
                .strMEMO1 = fncCol("MEMO1")
            End With
            Return udtM
        End Function

        '*****************************************************************************************************
        'NAME           : FncHACYU_DATA_Get
        'FUNCTION       : mudtKey の発注明細 (intGYO = 0 なら全行) を mudtM(1..mintM_Raed_Max) へ。
        '                 最初の行のキーを mudtKey へ返す。0 件でも True (False はエラー)
        '*****************************************************************************************************
        Public Function FncHACYU_DATA_Get(ByVal intGYO As Integer) As Boolean
            Try
                Dim lstM As New List(Of Data_M)
                Dim udtKey As Data_Key = mudtKey
                ' With wildcards, rows from several dates, stores or suppliers sharing KUBN and
                ' DENP all land in mudtM. The S_DATE DESC order makes the newest row first, and
                ' that row supplies the key.
                Using cmd As New OracleCommand("SELECT M.*" & C_FROM & " AND (:GYO = 0 OR M.GYO = :GYO)" & _
                                               " ORDER BY M.S_DATE DESC, M.TENPO, M.SIIRE, M.GYO", mcnnMate)
                    Call subAddKey(cmd)
                    ' A value of 0 returns every line; any other value returns only that line.
                    cmd.Parameters.Add(":GYO", intGYO)
                    Using dr As OracleDataReader = cmd.ExecuteReader()
                        Do While dr.Read()
                            ' Only the first row's key is captured, so later rows from other slips
                            ' do not change it.
                            If lstM.Count = 0 Then
                                udtKey.intKAISYA = dr("KAISYA")
                                udtKey.intS_DATE = dr("S_DATE")
                                udtKey.intTENPO = dr("TENPO")
                                udtKey.intKUBN = dr("KUBN")
                                udtKey.intSIIRE = dr("SIIRE")
                                udtKey.intDENP = dr("DENP")
                            End If
                            ' The lambda reads from the reader's current row and is used
                            ' immediately, before the next Read moves the reader on.
                            lstM.Add(fncData_M(Function(strCol) dr(strCol)))
                        Loop
                    End Using
                End Using
                ' udtKey started as a copy of mudtKey. When no row is found or an error occurs,
                ' mudtKey is left unchanged.
                mudtKey = udtKey
                mintM_Raed_Max = lstM.Count
                ' The upper bound is Count+5. For example, 3 rows give mudtM(0..8): the rows sit
                ' in 1..3, while 0 and 4..8 are empty default slots.
                ReDim mudtM(mintM_Raed_Max + 5)
                lstM.CopyTo(mudtM, 1)
                Return True
            Catch ex As Exception
                Call subErrLog("FncHACYU_DATA_Get", ex)
                Return False
            End Try
        End Function

        '*****************************************************************************************************
        'NAME           : FncHACYU_Check
        'FUNCTION       : mudtKey の発注明細の行数 (負 = エラー)。blnLock は呼び出し側が False を渡すだけ (使わない)
        '*****************************************************************************************************
        Public Function FncHACYU_Check(ByVal blnLock As Boolean) As Integer
            Try
                Using cmd As New OracleCommand("SELECT COUNT(*)" & C_FROM, mcnnMate)
                    Call subAddKey(cmd)
                    ' Counts the non-deleted detail rows whose header is also not deleted. On
                    ' error the method returns -1.
                    Return CInt(cmd.ExecuteScalar())
                End Using
            Catch ex As Exception
                Call subErrLog("FncHACYU_Check", ex)
                Return -1
            End Try
        End Function

        '*****************************************************************************************************
        'NAME           : FncHACYU_Update_Syori
        'FUNCTION       : mudtKey の発注明細 mudtM(1..mintM_udt_Max) の入荷済数・仕入日・仕入伝票・完了日を更新
        '*****************************************************************************************************
        Public Function FncHACYU_Update_Syori() As Boolean
            Dim trn As OracleTransaction = Nothing
            Try
                trn = mcnnMate.BeginTransaction()
                ' The loop uses mintM_udt_Max, not mintM_Raed_Max, so the caller decides how many
                ' of the loaded rows are written.
                For i As Integer = 1 To mintM_udt_Max
                    Using cmd As New OracleCommand( _
                        "UPDATE HACYM SET SIKOSU = :SIKOSU, SIDATE = :SIDATE, SIDENP = :SIDENP, SIENDDATE = :SIENDDATE," & _
                        " KOSTANTO = :KOSTANTO, PGMID = :PGMID, KOSDATE = :KOSDATE, KOSTIME = :KOSTIME" & _
                        " WHERE KAISYA = :KAISYA AND S_DATE = :S_DATE AND TENPO = :TENPO AND KUBN = :KUBN" & _
                        "  AND SIIRE = :SIIRE AND DENP = :DENP AND GYO = :GYO", mcnnMate, trn)
                        With mudtM(i)
                            cmd.Parameters.Add(":SIKOSU", .decSIKOSU)
                            cmd.Parameters.Add(":SIDATE", .intSIDATE)
                            cmd.Parameters.Add(":SIDENP", .intSIDENP)
                            cmd.Parameters.Add(":SIENDDATE", .intSIENDDATE)
                            ' The line is identified by GYO together with the key from mudtKey;
                            ' the other key columns of the row are not used.
                            cmd.Parameters.Add(":GYO", .intGYO)
                        End With
                        cmd.Parameters.Add(":KOSTANTO", mlngTANTO)
                        cmd.Parameters.Add(":PGMID", mstrPGMID)
                        ' The date and time are stored as integers, for example 20:05:09 becomes
                        ' 205009.
                        cmd.Parameters.Add(":KOSDATE", CInt(Now.ToString("yyyyMMdd")))
                        cmd.Parameters.Add(":KOSTIME", CInt(Now.ToString("HHmmss")))
                        Call subAddKey(cmd)
                        ' A row that matches nothing is not treated as an error, because the
                        ' affected-row count is not checked.
                        cmd.ExecuteNonQuery()
                    End Using
                Next
                ' All lines are committed together. Any exception rolls back every line and
                ' returns False.
                trn.Commit()
                Return True
            Catch ex As Exception
                If trn IsNot Nothing Then trn.Rollback()
                Call subErrLog("FncHACYU_Update_Syori", ex)
                Return False
            End Try
        End Function

    End Class

End Namespace
