Imports Oracle.DataAccess.Client

Namespace clsSITZ

    '*****************************************************************************************************
    'NAME           : ClsSITZ
    'FUNCTION       : 仕入伝票 (ヘッダ SITZT ＋ 明細 SITZM)
    '                 SEQ     : 新規は採番 (SEQMF 999) した番号、FncSITZ_Insert_NonCmmit は渡された番号
    '                 DELDATE : 削除は論理削除 (DELDATE = 削除日)。読込は DELDATE = 0 のみ
    '                 DENPR   : 1 = 未印刷 (印刷対象)。FncSITZ_Update_DENPR で 0 に戻す
    '                 明細    : mudtM(1..mintM_udt_Max) は BGYO = 0 / mudtMB(1..mintMB_udt_Max) はバラ行
    '*****************************************************************************************************
    Public Class ClsSITZ

        '--- 伝票キー
        Public Structure Data_Key
            ''' <summary>
            ''' Never used as a bind value: every KAISYA parameter and column comes from mintKaisya.
            ''' Insert, update and read copy mintKaisya back into mudtKey.intKAISYA, so after any of
            ''' them this field equals mintKaisya.
            ''' </summary>
            Public intKAISYA As Integer
            Public intS_DATE As Integer
            Public intTENPO As Integer
            Public intKUBN As Integer
            Public intSIIRE As Integer
            Public intDDATE As Integer
            Public intDENP As Integer
            ''' <summary>
            ''' A value of 0 in mudtReadKey means no slip has been read or registered yet, and
            ''' FncSITZ_Update_Syori then falls back to mudtKey. The insert methods and the SEQ
            ''' lookups write this field back into mudtKey.
            ''' </summary>
            Public intSEQ As Integer
            ''' <summary>
            ''' Written into both tables through fncKeyCols but left out of C_WHERE_KEY, so it never
            ''' selects a row. FncSITZ_DATA_Get refreshes it from the header.
            ''' </summary>
            Public intCYOUAI As Integer
        End Structure

        '--- 明細１行
        Public Structure Data_M
            Public intLine As Integer
            Public intMKUBN As Integer
            Public intGYO As Integer
            Public intBGYO As Integer
            Public lngTANTO As Long
            Public intMAKER As Integer
            Public intBUMON As Integer
            Public lngJAN As Long
            Public intTOKUBAI As Integer
            Public intHAHOU As Integer
            Public intITAK As Integer
            Public intTAXKUBN As Integer
            Public intZKOSIN As Integer
            ''' <summary>
            ''' A value of 1 makes fncInsertLines skip the row. No SITZM row is written and the row
            ''' is left out of the header GYO count. Only mudtM rows are checked; mudtMB rows are
            ''' always written.
            ''' </summary>
            Public intchkDelete As Integer
            ''' <summary>
            ''' Filled only on read. It is 99999999 when the line's product or department is missing
            ''' from its master table, otherwise 0. It is never written back.
            ''' </summary>
            Public intERR As Integer
            Public intKIKAKCD6 As Integer
            Public intNFLAG As Integer
            Public intNDATE As Integer
            Public intHSDate As Integer
            Public intHDenp As Integer
            Public intHGyo As Integer
            Public decKOSU As Decimal
            Public decDKIN As Decimal
            Public decDKINS As Decimal
            Public decDKINN As Decimal
            Public decUKIN As Decimal
            Public decUKINS As Decimal
            Public decUKINN As Decimal
            Public decDKEI As Decimal
            Public decDKEIS As Decimal
            Public decDKEIN As Decimal
            Public decUKEI As Decimal
            Public decUKEIS As Decimal
            Public decUKEIN As Decimal
            Public decKKEI As Decimal
            Public decKKEIS As Decimal
            Public decKKEIN As Decimal
            Public decPKEIN As Decimal
            ''' <summary>
            ''' These four fields, like intKIKAKCD6, are neither read nor written by this class.
            ''' </summary>
            Public lngJan_Old As Long
            Public decZKOSU_Old As Decimal
            Public decZDKEI_Old As Decimal
            Public decZUKEI_Old As Decimal
        End Structure

        '--- ヘッダ (合計)
        Public Structure Data_T
            ''' <summary>
            ''' On read this takes the stored GYO. On write the header GYO is the number of mudtM
            ''' rows actually written, not this field.
            ''' </summary>
            Public intGYO As Integer
            ''' <summary>
            ''' Filled on read only. Writes store mlngTANTO in the header's TANTO column.
            ''' </summary>
            Public lngTANTO As Long
            Public decTKOSU As Decimal
            Public decTDKEI As Decimal
            Public decTDKEIS As Decimal
            Public decTDKEIN As Decimal
            Public decTUKEI As Decimal
            Public decTUKEIS As Decimal
            Public decTUKEIN As Decimal
            Public decSZEI_TAISYO_D As Decimal
            Public decSZEI_TAISYO_U As Decimal
            Public decSZEI_TAISYO_K As Decimal
            Public decUZEI_TAISYO_D As Decimal
            Public decUZEI_TAISYO_U As Decimal
            Public decHZEI_TAISYO_D As Decimal
            Public decHZEI_TAISYO_U As Decimal
            Public decNEBIKI As Decimal
            Public decSORYO As Decimal
            Public decTAXKIN As Decimal
            Public decTAXKKIN As Decimal
            Public intITAK As Integer
            Public decSKEI As Decimal
            Public lngTEGATA As Long
            Public intTEDATE As Integer
            Public decTESURYO As Decimal
            Public lngZAN As Long
            Public decTKKEI As Decimal
            Public decTKKEIS As Decimal
            Public decTKKEIN As Decimal
            Public decTPKEIN As Decimal
            ''' <summary>
            ''' A Nothing or empty memo is stored as a single space, so a read after such a write
            ''' returns " ", not "".
            ''' </summary>
            Public strMEMO As String
            ''' <summary>
            ''' Written as given on insert and update. FncSITZ_Update_DENPR resets 1 to 0 for all of
            ''' a terminal's slips.
            ''' </summary>
            Public intDENPR As Integer
        End Structure

        ''' <summary>
        ''' Must be open before any call. Every command here runs on this connection.
        ''' </summary>
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        ''' <summary>
        ''' Shared by all write methods. Insert and Update start a new transaction each time, and
        ''' Delete(False) leaves one open for FncSITZ_Insert_NonCmmit to continue.
        ''' </summary>
        Public mtrnOracle As OracleTransaction

        ''' <summary>
        ''' Bound as KAISYA in every query and written to every inserted row, whatever
        ''' mudtKey.intKAISYA holds.
        ''' </summary>
        Public mintKaisya As Integer
        Public mstrPGMID As String = ""
        ''' <summary>
        ''' Stored as the header TNMTNO on insert and update. FncSITZ_Update_DENPR takes its
        ''' terminal number as an argument instead.
        ''' </summary>
        Public mintTNMTNO As Integer
        Public mlngTANTO As Long

        ''' <summary>
        ''' Upper bound of the 1-based mudtM rows written by fncInsertLines; index 0 is never used.
        ''' FncSITZ_DATA_Get does not set this, so the caller must set it before a write.
        ''' </summary>
        Public mintM_udt_Max As Integer
        ''' <summary>
        ''' Upper bound of the 1-based mudtMB rows; each row from 1 to this value is written
        ''' unconditionally.
        ''' </summary>
        Public mintMB_udt_Max As Integer
        ''' <summary>
        ''' Number of detail lines loaded by FncSITZ_DATA_Get, which are stored in mudtM(1) to
        ''' mudtM(mintM_Raed_Max).
        ''' </summary>
        Public mintM_Raed_Max As Integer

        Public mudtKey As Data_Key
        Public mudtT As Data_T
        Public mudtM() As Data_M
        Public mudtMB() As Data_M

        Private mudtReadKey As Data_Key         '読み込んだ (登録した) 伝票のキー: FncSITZ_Update_Syori が更新する行
        Private mblnTrnOpen As Boolean          'FncSITZ_Delete_Syori(False) が mtrnOracle を開いたまま

        ''' <summary>
        ''' The eight columns that identify one slip, with CYOUAI excluded. The leading space lets
        ''' it be appended directly after "WHERE". Parameters must be supplied through subAddKey so
        ''' that names and order line up.
        ''' </summary>
        Private Const C_WHERE_KEY As String = _
            " KAISYA = :KAISYA AND S_DATE = :S_DATE AND TENPO = :TENPO AND KUBN = :KUBN" & _
            " AND SIIRE = :SIIRE AND DDATE = :DDATE AND DENP = :DENP AND SEQ = :SEQ "

        '--- 日付 (yyyymmdd) / 時刻 (hhmmss)
        Private Function fncToday() As Integer
            ' An eight-digit yyyymmdd value stays below Integer.MaxValue (2147483647), so CInt
            ' cannot overflow.
            Return CInt(Now.ToString("yyyyMMdd"))
        End Function
        Private Function fncNowTime() As Integer
            ' Uses the 24-hour clock. The leading zero is lost in conversion, so 09:05:07 becomes
            ' 90507.
            Return CInt(Now.ToString("HHmmss"))
        End Function

        Private Sub subErrLog(ByVal strFnc As String, ByVal ex As Exception)
            ' Errors are logged only when mobjcommDB has been set; otherwise they are dropped and
            ' the caller sees only the False or -1 return. The message starts with the class and
            ' function name.
            If mobjcommDB IsNot Nothing Then Call mobjcommDB.psbログ出力ERR_LOG(mstrPGMID, "ClsSITZ." & strFnc & vbCrLf & ex.Message, Nothing)
        End Sub

        Private Sub subRollback()
            ' A failing rollback is swallowed so the original exception can still be logged and
            ' turned into a False return.
            Try
                If mtrnOracle IsNot Nothing Then mtrnOracle.Rollback()
            Catch
            End Try
            ' Clearing the flag makes the next FncSITZ_Insert_NonCmmit begin its own transaction
            ' instead of reusing the one that was rolled back.
            mblnTrnOpen = False
        End Sub

        '--- キー (会社は mintKaisya) をパラメータに
        Private Sub subAddKey(ByVal cmd As OracleCommand, ByVal udtKey As Data_Key)
            ' Adds the key values in the same order as the columns appear in C_WHERE_KEY. The
            ' company always comes from mintKaisya, never from udtKey.
            With cmd.Parameters
                .Add(":KAISYA", mintKaisya)
                .Add(":S_DATE", udtKey.intS_DATE)
                .Add(":TENPO", udtKey.intTENPO)
                .Add(":KUBN", udtKey.intKUBN)
                .Add(":SIIRE", udtKey.intSIIRE)
                .Add(":DDATE", udtKey.intDDATE)
                .Add(":DENP", udtKey.intDENP)
                .Add(":SEQ", udtKey.intSEQ)
            End With
        End Sub

        '--- INSERT INTO strTable (列...) VALUES (:列...)
        Private Sub subInsertRow(ByVal strTable As String, ByVal dic As Dictionary(Of String, Object))
            ' Both the column list and the placeholder list come from dic.Keys, so they stay in
            ' the same order. For example, keys A and B give "INSERT INTO T (A,B) VALUES (:A,:B)".
            ' The table name is concatenated directly and is only ever SITZT or SITZM here.
            Dim strSQL As String = "INSERT INTO " & strTable & " (" & String.Join(",", dic.Keys) & _
                                   ") VALUES (:" & String.Join(",:", dic.Keys) & ")"
            ' Runs inside mtrnOracle, so each row commits or rolls back with the rest of the slip.
            Using cmd As New OracleCommand(strSQL, mcnnMate, mtrnOracle)
                For Each kv As KeyValuePair(Of String, Object) In dic
                    cmd.Parameters.Add(":" & kv.Key, kv.Value)
                Next
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        '--- キー列 (SITZT / SITZM 共通)
        Private Function fncKeyCols(ByVal intSEQ As Integer) As Dictionary(Of String, Object)
            ' Builds the columns that SITZT and SITZM share: the key, CYOUAI, the program ID and
            ' the change timestamp.
            Dim dic As New Dictionary(Of String, Object)
            dic("KAISYA") = mintKaisya
            dic("S_DATE") = mudtKey.intS_DATE
            dic("TENPO") = mudtKey.intTENPO
            dic("KUBN") = mudtKey.intKUBN
            dic("SIIRE") = mudtKey.intSIIRE
            dic("DDATE") = mudtKey.intDDATE
            dic("DENP") = mudtKey.intDENP
            ' SEQ comes from the parameter rather than mudtKey, because a new number is written
            ' into mudtKey only after all rows are inserted.
            dic("SEQ") = intSEQ
            dic("CYOUAI") = mudtKey.intCYOUAI
            dic("PGMID") = mstrPGMID
            ' Every row built during one call carries the time of its own build, so header and
            ' detail stamps can differ by a second.
            dic("KOSDATE") = fncToday()
            dic("KOSTIME") = fncNowTime()
            Return dic
        End Function

        '--- ヘッダ列 (mudtT)
        Private Function fncHeadCols(ByVal intSEQ As Integer, ByVal intGYO As Integer) As Dictionary(Of String, Object)
            ' Starts from the shared key columns and adds the header totals. The caller passes GYO
            ' because it is known only after the detail rows are written.
            Dim dic As Dictionary(Of String, Object) = fncKeyCols(intSEQ)
            With mudtT
                dic("TNMTNO") = mintTNMTNO
                dic("TANTO") = mlngTANTO
                dic("GYO") = intGYO
                dic("TKOSU") = .decTKOSU
                dic("TDKEI") = .decTDKEI
                dic("TDKEIS") = .decTDKEIS
                dic("TDKEIN") = .decTDKEIN
                dic("TUKEI") = .decTUKEI
                dic("TUKEIS") = .decTUKEIS
                dic("TUKEIN") = .decTUKEIN
                dic("SZEI_TAISYO_D") = .decSZEI_TAISYO_D
                dic("SZEI_TAISYO_U") = .decSZEI_TAISYO_U
                dic("SZEI_TAISYO_K") = .decSZEI_TAISYO_K
                dic("UZEI_TAISYO_D") = .decUZEI_TAISYO_D
                dic("UZEI_TAISYO_U") = .decUZEI_TAISYO_U
                dic("HZEI_TAISYO_D") = .decHZEI_TAISYO_D
                dic("HZEI_TAISYO_U") = .decHZEI_TAISYO_U
                dic("NEBIKI") = .decNEBIKI
                dic("SORYO") = .decSORYO
                dic("TAXKIN") = .decTAXKIN
                dic("TAXKKIN") = .decTAXKKIN
                dic("ITAK") = .intITAK
                dic("SKEI") = .decSKEI
                dic("TEGATA") = .lngTEGATA
                dic("TEDATE") = .intTEDATE
                dic("TESURYO") = .decTESURYO
                dic("ZAN") = .lngZAN
                dic("TKKEI") = .decTKKEI
                dic("TKKEIS") = .decTKKEIS
                dic("TKKEIN") = .decTKKEIN
                dic("TPKEIN") = .decTPKEIN
                dic("DENPR") = .intDENPR
                ' Maps Nothing or "" to one space, so MEMO is never stored as an empty string.
                dic("MEMO") = If(.strMEMO Is Nothing OrElse .strMEMO = "", " ", .strMEMO)
            End With
            Return dic
        End Function

        '--- 明細１行 (SITZM)
        Private Sub subInsertLine(ByVal intSEQ As Integer, ByVal intGYO As Integer, ByVal intBGYO As Integer, ByVal udtM As Data_M)
            ' Uses the same key columns as the header, so each detail row matches its header
            ' through C_WHERE_KEY.
            Dim dic As Dictionary(Of String, Object) = fncKeyCols(intSEQ)
            With udtM
                dic("GYO") = intGYO
                dic("BGYO") = intBGYO
                dic("MKUBN") = .intMKUBN
                ' A line whose TANTO is 0 takes the class-level mlngTANTO.
                dic("TANTO") = If(.lngTANTO = 0, mlngTANTO, .lngTANTO)
                dic("MAKER") = .intMAKER
                dic("BUMON") = .intBUMON
                dic("JAN") = .lngJAN
                dic("TOKUBAI") = .intTOKUBAI
                dic("HAHOU") = .intHAHOU
                dic("ITAK") = .intITAK
                dic("TAXKUBN") = .intTAXKUBN
                dic("ZKOSIN") = .intZKOSIN
                dic("NFLAG") = .intNFLAG
                dic("KOSU") = .decKOSU
                dic("DKIN") = .decDKIN
                dic("DKINS") = .decDKINS
                dic("DKINN") = .decDKINN
                dic("UKIN") = .decUKIN
                dic("UKINS") = .decUKINS
                dic("UKINN") = .decUKINN
                dic("DKEI") = .decDKEI
                dic("DKEIS") = .decDKEIS
                dic("DKEIN") = .decDKEIN
                dic("UKEI") = .decUKEI
                dic("UKEIS") = .decUKEIS
                dic("UKEIN") = .decUKEIN
                dic("KKEI") = .decKKEI
                dic("KKEIS") = .decKKEIS
                dic("KKEIN") = .decKKEIN
                dic("PKEIN") = .decPKEIN
                dic("NDATE") = .intNDATE
                dic("HSDATE") = .intHSDate
                dic("HDENP") = .intHDenp
                dic("HGYO") = .intHGyo
            End With
            Call subInsertRow("SITZM", dic)
        End Sub

        '--- 明細 (mudtM: GYO = 添字, BGYO = 0 / mudtMB: GYO = 親行, BGYO = セット行) を書き、行数を返す
        Private Function fncInsertLines(ByVal intSEQ As Integer) As Integer
            ' Returns only the number of mudtM rows written, which becomes the header GYO. For
            ' example, with mintM_udt_Max = 3 and row 2 deleted, rows are written with GYO 1 and 3
            ' and the function returns 2, so stored GYO values can have gaps.
            Dim intGYO As Integer = 0
            For i As Integer = 1 To mintM_udt_Max
                If mudtM(i).intchkDelete = 1 Then Continue For
                ' The array index becomes GYO and BGYO is 0. FncSITZ_DATA_Get loads only rows with
                ' BGYO = 0.
                Call subInsertLine(intSEQ, i, 0, mudtM(i))
                intGYO += 1
            Next
            For i As Integer = 1 To mintMB_udt_Max
                ' Split rows take GYO from intLine and BGYO from the row itself. They are not
                ' counted in the header GYO.
                Call subInsertLine(intSEQ, mudtMB(i).intLine, mudtMB(i).intBGYO, mudtMB(i))
            Next
            Return intGYO
        End Function

        '--- 伝票の登録 (mtrnOracle の中で): ヘッダの行数は明細を書いてから
        Private Sub subInsertSlip(ByVal intSEQ As Integer)
            ' The lines are written first so the header can store their count. Both steps run
            ' inside mtrnOracle, so a failure leaves neither.
            Dim intGYO As Integer = fncInsertLines(intSEQ)
            Call subInsertRow("SITZT", fncHeadCols(intSEQ, intGYO))
            ' After success the key holds the new SEQ and is remembered as the read key, so a
            ' later FncSITZ_Update_Syori rewrites this same slip.
            mudtKey.intKAISYA = mintKaisya
            mudtKey.intSEQ = intSEQ
            mudtReadKey = mudtKey
        End Sub

        '*****************************************************************************************************
        'NAME           : FncSITZ_Insert_Syori
        'FUNCTION       : 新規登録 (SEQ = mobjcommDB で採番した番号を mudtKey.intSEQ に返す)
        '*****************************************************************************************************
        Public Function FncSITZ_Insert_Syori() As Boolean
            Try
                ' The number is obtained before the transaction begins and read back from
                ' mobjcommDB.mintSirtzSEQ_999. A failed insert does not return it.
                Call mobjcommDB.pfcGetSirtzSEQ_999()
                mtrnOracle = mcnnMate.BeginTransaction()
                Call subInsertSlip(mobjcommDB.mintSirtzSEQ_999)
                ' Commits only after the header and all lines are written. Any exception rolls
                ' back the whole slip and returns False.
                mtrnOracle.Commit()
                Return True
            Catch ex As Exception
                Call subRollback()
                Call subErrLog("FncSITZ_Insert_Syori", ex)
                Return False
            End Try
        End Function

        '*****************************************************************************************************
        'NAME           : FncSITZ_Insert_NonCmmit
        'FUNCTION       : 新規登録 (SEQ = intTRNNO)。mtrnOracle はコミットせずに呼び出し側へ
        '*****************************************************************************************************
        Public Function FncSITZ_Insert_NonCmmit(ByVal intTRNNO As Integer) As Boolean
            Try
                ' When FncSITZ_Delete_Syori(False) has left its transaction open, the insert joins
                ' it, so the delete and the insert commit or roll back together.
                If Not mblnTrnOpen Then mtrnOracle = mcnnMate.BeginTransaction()
                ' Clears the flag right away, so that only one insert can join a pending delete.
                mblnTrnOpen = False
                ' The transaction stays open on success, and the caller must commit or roll back
                ' mtrnOracle. On failure it is rolled back here, which also undoes any joined
                ' delete.
                Call subInsertSlip(intTRNNO)
                Return True
            Catch ex As Exception
                Call subRollback()
                Call subErrLog("FncSITZ_Insert_NonCmmit", ex)
                Return False
            End Try
        End Function

        '*****************************************************************************************************
        'NAME           : FncSITZ_Update_Syori
        'FUNCTION       : 読み込んだ伝票 (キー・SEQ) をヘッダ mudtT・キー mudtKey で更新し、明細を書き直す
        '*****************************************************************************************************
        Public Function FncSITZ_Update_Syori() As Boolean
            Try
                ' Targets the slip last read or registered. When none is remembered (SEQ 0), the
                ' current mudtKey is used instead.
                Dim udtOld As Data_Key = mudtReadKey
                If udtOld.intSEQ = 0 Then udtOld = mudtKey
                mtrnOracle = mcnnMate.BeginTransaction()
                ' Physically removes all detail rows of the old key, including split rows and
                ' logically deleted ones. fncInsertLines then writes them again from mudtM and
                ' mudtMB.
                Using cmd As New OracleCommand("DELETE FROM SITZM WHERE" & C_WHERE_KEY, mcnnMate, mtrnOracle)
                    Call subAddKey(cmd, udtOld)
                    cmd.ExecuteNonQuery()
                End Using
                ' New rows keep the old SEQ but take the other key columns from the current
                ' mudtKey. For example, if mudtKey.intDDATE was changed, the lines move to the new
                ' DDATE.
                Dim intGYO As Integer = fncInsertLines(udtOld.intSEQ)
                Dim dic As Dictionary(Of String, Object) = fncHeadCols(udtOld.intSEQ, intGYO)
                Dim lstSet As New List(Of String)
                For Each strCol As String In dic.Keys
                    ' The N_ prefix keeps the new values apart from the WHERE parameters of the
                    ' same columns. For example, DDATE gives "DDATE = :N_DDATE" next to ":DDATE"
                    ' in the key.
                    lstSet.Add(strCol & " = :N_" & strCol)
                Next
                Using cmd As New OracleCommand("UPDATE SITZT SET " & String.Join(",", lstSet) & _
                                               " WHERE" & C_WHERE_KEY & " AND DELDATE = 0", mcnnMate, mtrnOracle)
                    For Each kv As KeyValuePair(Of String, Object) In dic
                        cmd.Parameters.Add(":N_" & kv.Key, kv.Value)
                    Next
                    Call subAddKey(cmd, udtOld)
                    ' When no header matched, the rollback also undoes the detail delete and
                    ' re-insert. The function returns False without logging.
                    If cmd.ExecuteNonQuery() = 0 Then
                        Call subRollback()
                        Return False
                    End If
                End Using
                mtrnOracle.Commit()
                ' The key is updated only after the commit succeeds. The stored SEQ is kept, and
                ' the possibly changed key becomes the new read key.
                mudtKey.intKAISYA = mintKaisya
                mudtKey.intSEQ = udtOld.intSEQ
                mudtReadKey = mudtKey
                Return True
            Catch ex As Exception
                Call subRollback()
                Call subErrLog("FncSITZ_Update_Syori", ex)
                Return False
            End Try
        End Function

        '*****************************************************************************************************
        'NAME           : FncSITZ_Delete_Syori
        'FUNCTION       : mudtKey の伝票を論理削除 (DELDATE = 今日)。blnCommit = False なら mtrnOracle を開いたまま
        '*****************************************************************************************************
        Public Function FncSITZ_Delete_Syori(Optional ByVal blnCommit As Boolean = True) As Boolean
            Try
                ' Always begins a new transaction from mudtKey, not from mudtReadKey.
                mtrnOracle = mcnnMate.BeginTransaction()
                ' The header is processed first. A missing live header rolls back and returns
                ' False, while zero detail rows are accepted for a slip without lines.
                For Each strTable As String In New String() {"SITZT", "SITZM"}
                    Using cmd As New OracleCommand("UPDATE " & strTable & " SET DELDATE = :DEL, PGMID = :PGMID," & _
                                                   " KOSDATE = :DEL, KOSTIME = :TIME WHERE" & C_WHERE_KEY & _
                                                   " AND DELDATE = 0", mcnnMate, mtrnOracle)
                        ' Today's date is used for both DELDATE and KOSDATE.
                        cmd.Parameters.Add(":DEL", fncToday())
                        cmd.Parameters.Add(":PGMID", mstrPGMID)
                        cmd.Parameters.Add(":TIME", fncNowTime())
                        Call subAddKey(cmd, mudtKey)
                        If cmd.ExecuteNonQuery() = 0 AndAlso strTable = "SITZT" Then
                            Call subRollback()
                            Return False
                        End If
                    End Using
                Next
                ' With blnCommit = False, the rows stay marked deleted only inside the open
                ' transaction until the caller or FncSITZ_Insert_NonCmmit finishes it.
                If blnCommit Then
                    mtrnOracle.Commit()
                Else
                    mblnTrnOpen = True
                End If
                Return True
            Catch ex As Exception
                Call subRollback()
                Call subErrLog("FncSITZ_Delete_Syori", ex)
                Return False
            End Try
        End Function

        '--- 伝票番号での検索条件 (S_DATE / DDATE は 0 = 全て)
        Private Const C_WHERE_DENP As String = _
            " FROM SITZT WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND KUBN = :KUBN AND SIIRE = :SIIRE" & _
            " AND DENP = :DENP AND DELDATE = 0 "
        ''' <summary>
        ''' The value 0 acts as a wildcard for each date. For example, S_DATE = 0 with DDATE = d
        ''' matches every live slip with that number whose DDATE is d, whatever its S_DATE.
        ''' </summary>
        Private Const C_WHERE_DATES As String = " AND (:S_DATE = 0 OR S_DATE = :S_DATE) AND (:DDATE = 0 OR DDATE = :DDATE) "
        '--- 発注から: intDDATE は発注明細の SIDATE (= 仕入の処理日付) なので S_DATE・DDATE のどちらでも
        Private Const C_WHERE_SDATE As String = " AND (:DDATE = 0 OR S_DATE = :DDATE OR DDATE = :DDATE) "

        ''' <summary>
        ''' Counts live slips with mudtKey's company, store, type, supplier and number under the
        ''' extra condition. Returns -1 on error, so callers must test for a negative value and not
        ''' just for zero.
        ''' </summary>
        Private Function fncCount(ByVal strWhere As String) As Integer
            Try
                Using cmd As New OracleCommand("SELECT COUNT(*)" & C_WHERE_DENP & strWhere, mcnnMate)
                    Call subAddKey(cmd, mudtKey)
                    ' COUNT(*) comes back as a numeric value, and CInt converts it for the Integer
                    ' return.
                    Return CInt(cmd.ExecuteScalar())
                End Using
            Catch ex As Exception
                Call subErrLog("FncSITZ_Check_SEQ", ex)
                Return -1
            End Try
        End Function

        '--- 一番新しい伝票の SEQ・S_DATE・DDATE を mudtKey へ
        Private Function fncSeqGet(ByVal strWhere As String) As Boolean
            Try
                Using cmd As New OracleCommand("SELECT SEQ, S_DATE, DDATE" & C_WHERE_DENP & strWhere & _
                                               " ORDER BY S_DATE DESC, SEQ DESC", mcnnMate)
                    Call subAddKey(cmd, mudtKey)
                    Using dr As OracleDataReader = cmd.ExecuteReader()
                        If Not dr.Read() Then Return False
                        ' Overwrites both dates too, so a 0 wildcard in mudtKey is replaced by the
                        ' found slip's real dates, ready for FncSITZ_DATA_Get.
                        mudtKey.intSEQ = dr("SEQ")
                        mudtKey.intS_DATE = dr("S_DATE")
                        mudtKey.intDDATE = dr("DDATE")
                    End Using
                End Using
                Return True
            Catch ex As Exception
                Call subErrLog("FncSITZ_SEQ_Get", ex)
                Return False
            End Try
        End Function

        '*****************************************************************************************************
        'NAME           : FncSITZ_Check_SEQ / FncSITZ_SEQ_Get
        'FUNCTION       : mudtKey の伝票の件数 (負 = エラー) / その伝票の SEQ (と 0 だった日付) を mudtKey へ
        '*****************************************************************************************************
        Public Function FncSITZ_Check_SEQ() As Integer
            ' Both dates in mudtKey are applied, each unless it is 0.
            Return fncCount(C_WHERE_DATES)
        End Function

        Public Function FncSITZ_SEQ_Get() As Boolean
            ' Fills mudtKey with the newest matching slip, using the same filter as
            ' FncSITZ_Check_SEQ.
            Return fncSeqGet(C_WHERE_DATES)
        End Function

        '*****************************************************************************************************
        'NAME           : FncSITZ_Check_SEQ_SDATE / FncSITZ_SEQ_Get_SDATE
        'FUNCTION       : 発注から作った伝票の件数 / 最新の SEQ・S_DATE を mudtKey へ (S_DATE は見ない)
        '*****************************************************************************************************
        Public Function FncSITZ_Check_SEQ_SDATE() As Integer
            ' Only mudtKey.intDDATE is compared, against either date column.
            Return fncCount(C_WHERE_SDATE)
        End Function

        Public Function FncSITZ_SEQ_Get_SDATE() As Boolean
            ' Fills mudtKey with the newest matching slip, using the same filter as
            ' FncSITZ_Check_SEQ_SDATE.
            Return fncSeqGet(C_WHERE_SDATE)
        End Function

        '*****************************************************************************************************
        'NAME           : FncSITZ_DATA_Get
        'FUNCTION       : mudtKey (SEQ まで) の伝票を mudtT・mudtM(1..mintM_Raed_Max) へ
        '                 商品 (JAN > 0) か部門がマスターに無い行は intERR = 99999999
        '*****************************************************************************************************
        Public Function FncSITZ_DATA_Get() As Boolean
            Try
                ' Reads the live header for the full key, including SEQ. When there is no row it
                ' returns False with mudtT, mudtM and mudtReadKey left unchanged.
                Using cmd As New OracleCommand("SELECT *" & " FROM SITZT WHERE" & C_WHERE_KEY & " AND DELDATE = 0", mcnnMate)
                    Call subAddKey(cmd, mudtKey)
                    Using dr As OracleDataReader = cmd.ExecuteReader()
                        If Not dr.Read() Then Return False
                        mudtKey.intKAISYA = mintKaisya
                        mudtKey.intCYOUAI = dr("CYOUAI")
                        With mudtT
                            .intGYO = dr("GYO")
                            .lngTANTO = dr("TANTO")
                            .decTKOSU = dr("TKOSU")
                            .decTDKEI = dr("TDKEI")
                            .decTDKEIS = dr("TDKEIS")
                            .decTDKEIN = dr("TDKEIN")
                            .decTUKEI = dr("TUKEI")
                            .decTUKEIS = dr("TUKEIS")
                            .decTUKEIN = dr("TUKEIN")
                            .decSZEI_TAISYO_D = dr("SZEI_TAISYO_D")
                            .decSZEI_TAISYO_U = dr("SZEI_TAISYO_U")
                            .decSZEI_TAISYO_K = dr("SZEI_TAISYO_K")
                            .decUZEI_TAISYO_D = dr("UZEI_TAISYO_D")
                            .decUZEI_TAISYO_U = dr("UZEI_TAISYO_U")
                            .decHZEI_TAISYO_D = dr("HZEI_TAISYO_D")
                            .decHZEI_TAISYO_U = dr("HZEI_TAISYO_U")
                            .decNEBIKI = dr("NEBIKI")
                            .decSORYO = dr("SORYO")
                            .decTAXKIN = dr("TAXKIN")
                            .decTAXKKIN = dr("TAXKKIN")
                            .intITAK = dr("ITAK")
                            .decSKEI = dr("SKEI")
                            .lngTEGATA = dr("TEGATA")
                            .intTEDATE = dr("TEDATE")
                            .decTESURYO = dr("TESURYO")
                            .lngZAN = dr("ZAN")
                            .decTKKEI = dr("TKKEI")
                            .decTKKEIS = dr("TKKEIS")
                            .decTKKEIN = dr("TKKEIN")
                            .decTPKEIN = dr("TPKEIN")
                            ' A memo stored as a single space comes back as " ".
                            .strMEMO = dr("MEMO")
                            .intDENPR = dr("DENPR")
                        End With
                    End Using
                End Using

                Dim lstM As New List(Of Data_M)
                Using cmd As New OracleCommand( _
                    "SELECT A.*, CASE WHEN (A.JAN > 0 AND NOT EXISTS (SELECT 1 FROM SYOHN B WHERE B.KAISYA = A.KAISYA" & _
                    "   AND B.TENPO IN (A.TENPO, 0) AND B.CD = A.JAN AND B.DELDATE = 0))" & _
                    "   OR NOT EXISTS (SELECT 1 FROM BUMON F WHERE F.KAISYA = A.KAISYA AND F.CD = A.BUMON AND F.DELDATE = 0)" & _
                    "  THEN 99999999 ELSE 0 END AS ERR" & _
                    " FROM SITZM A WHERE" & C_WHERE_KEY & " AND A.BGYO = 0 AND A.DELDATE = 0 ORDER BY A.GYO", mcnnMate)
                    Call subAddKey(cmd, mudtKey)
                    Using dr As OracleDataReader = cmd.ExecuteReader()
                        Do While dr.Read()
                            Dim udtM As New Data_M
                            With udtM
                                .intLine = lstM.Count + 1
                                .intGYO = dr("GYO")
                                .intBGYO = dr("BGYO")
                                .intMKUBN = dr("MKUBN")
                                .lngTANTO = dr("TANTO")
                                .intMAKER = dr("MAKER")
                                .intBUMON = dr("BUMON")
                                .lngJAN = dr("JAN")
                                .intTOKUBAI = dr("TOKUBAI")
                                .intHAHOU = dr("HAHOU")
                                .intITAK = dr("ITAK")
                                .intTAXKUBN = dr("TAXKUBN")
                                .intZKOSIN = dr("ZKOSIN")
                                .intNFLAG = dr("NFLAG")
                                .intERR = dr("ERR")
                                .decKOSU = dr("KOSU")
                                .decDKIN = dr("DKIN")
                                .decDKINS = dr("DKINS")
                                .decDKINN = dr("DKINN")
                                .decUKIN = dr("UKIN")
                                .decUKINS = dr("UKINS")
                                .decUKINN = dr("UKINN")
                                .decDKEI = dr("DKEI")
                                .decDKEIS = dr("DKEIS")
                                .decDKEIN = dr("DKEIN")
                                .decUKEI = dr("UKEI")
                                .decUKEIS = dr("UKEIS")
                                .decUKEIN = dr("UKEIN")
                                .decKKEI = dr("KKEI")
                                .decKKEIS = dr("KKEIS")
                                .decKKEIN = dr("KKEIN")
                                .decPKEIN = dr("PKEIN")
                                .intNDATE = dr("NDATE")
                                .intHSDate = dr("HSDATE")
                                .intHDenp = dr("HDENP")
                                .intHGyo = dr("HGYO")
                            End With
                            lstM.Add(udtM)
                        Loop
                    End Using
                End Using

                '--- 呼び出し側は (読込数 + 5) の配列へ CopyTo するので、それより長くしない
                mintM_Raed_Max = lstM.Count
                ' Allocates indexes 0 to n+5: index 0 stays empty, 1 to n hold the lines, and the
                ' last five are default rows. For example, 3 lines give ReDim mudtM(8), with slots
                ' 1–3 filled.
                ReDim mudtM(mintM_Raed_Max + 5)
                lstM.CopyTo(mudtM, 1)
                ' Remembers the loaded key, so FncSITZ_Update_Syori rewrites this slip even if
                ' mudtKey is edited afterwards.
                mudtReadKey = mudtKey
                Return True
            Catch ex As Exception
                Call subErrLog("FncSITZ_DATA_Get", ex)
                Return False
            End Try
        End Function

        '*****************************************************************************************************
        'NAME           : FncSITZ_Update_DENPR
        'FUNCTION       : この端末の印刷した伝票 (DENPR = 1) を印刷済 (DENPR = 0) に
        '*****************************************************************************************************
        Public Function FncSITZ_Update_DENPR(ByVal intTNMTNO As Integer) As Boolean
            Try
                ' Clears DENPR for every live unprinted header of this company and terminal, not
                ' just the current slip. The command is not bound to mtrnOracle.
                Using cmd As New OracleCommand("UPDATE SITZT SET DENPR = 0, PGMID = :PGMID, KOSDATE = :DATE, KOSTIME = :TIME" & _
                                               " WHERE KAISYA = :KAISYA AND TNMTNO = :TNMTNO AND DENPR = 1 AND DELDATE = 0", mcnnMate)
                    cmd.Parameters.Add(":PGMID", mstrPGMID)
                    cmd.Parameters.Add(":DATE", fncToday())
                    cmd.Parameters.Add(":TIME", fncNowTime())
                    cmd.Parameters.Add(":KAISYA", mintKaisya)
                    cmd.Parameters.Add(":TNMTNO", intTNMTNO)
                    ' Returns True even when no row matched.
                    cmd.ExecuteNonQuery()
                End Using
                Return True
            Catch ex As Exception
                Call subErrLog("FncSITZ_Update_DENPR", ex)
                Return False
            End Try
        End Function

        '*****************************************************************************************************
        'NAME           : FncSQL_DataTable_EXEC
        'FUNCTION       : strSQL の結果で dtb を読み直す。件数 (負 = エラー) を返す
        '*****************************************************************************************************
        Public Function FncSQL_DataTable_EXEC(ByVal strSQL As String, ByVal dtb As DataTable) As Integer
            Try
                ' The table is cleared before the fill, so on error it stays empty and -1 is
                ' returned.
                dtb.Clear()
                Using da As New OracleDataAdapter(strSQL, mcnnMate)
                    ' Runs strSQL exactly as given and returns the number of rows added to dtb.
                    Return da.Fill(dtb)
                End Using
            Catch ex As Exception
                Call subErrLog("FncSQL_DataTable_EXEC", ex)
                Return -1
            End Try
        End Function

    End Class

End Namespace
