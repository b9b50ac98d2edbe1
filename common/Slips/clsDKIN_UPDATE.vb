Imports Oracle.DataAccess.Client

Namespace clsDKIN_UPDATE

    '*****************************************************************************************************
    'NAME           : MclsDkin_UpDate
    'FUNCTION       : 原価変更の適用。gSYOHN_Data(1..gintSyohn_Max) の原価 (DKIN/DKINS/DKINN) を、
    '                 その店舗・JAN・日付範囲 (intDateS..intDateE) の行に、フラグの立った表ごとに書く
    '*****************************************************************************************************
    Public Class MclsDkin_UpDate

        '--- 原価変更する商品
        Public Structure Syohn
            ''' <summary>
            ''' Describes one cost change: a store, a JAN, an inclusive date range, and the three
            ''' cost values to write.
            ''' </summary>
            Public intTENPO As Integer
            Public lngJAN As Long
            Public intDateS As Integer
            Public intDateE As Integer
            Public decDKin As Decimal
            Public decDkinS As Decimal
            Public decDkinN As Decimal
        End Structure

        Public mcnnMate As OracleConnection

        ''' <summary>
        ''' Read from index 1 to gintSyohn_Max, with element 0 unused. The array must therefore have
        ''' at least gintSyohn_Max+1 elements.
        ''' </summary>
        Public gSYOHN_Data() As Syohn
        Public gintSyohn_Max As Integer

        ''' <summary>
        ''' Each flag adds the UPDATE for one table. With no flag set, the loop still runs, executes
        ''' nothing, and commits.
        ''' </summary>
        Public gblnHACYU As Boolean
        Public gblnSIIRE As Boolean
        Public gblnIDO As Boolean
        Public gblnURIAGE As Boolean
        Public gblnTORIOKI As Boolean
        Public gblnTANA As Boolean
        Public gblnZAIKO As Boolean
        Public gblnSYOHN As Boolean

        ''' <summary>
        ''' Used as KAISYA for every table updated.
        ''' </summary>
        Public gintIni会社 As Integer
        Public glng担当者 As Long
        Public gintIni端末 As Integer
        Public gstrPGMID As String = ""

        '*****************************************************************************************************
        'NAME           : FncDKIN_Update_Main
        'FUNCTION       : フラグの立った表の原価を１トランザクションで更新 (JAN 0 = 部門行は対象外)
        '*****************************************************************************************************
        Public Function FncDKIN_Update_Main() As Boolean
            '--- 対象の UPDATE 文 (:DKIN :DKINS :DKINN :KAISYA :TENPO :JAN :DATES :DATEE)
            Dim lstSQL As New List(Of String)
            ' Shared by the tables matched on DDATE. BETWEEN includes both intDateS and intDateE.
            Const C_PLAIN As String = " SET DKIN = :DKIN, DKINS = :DKINS, DKINN = :DKINN" & _
                                      " WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND JAN = :JAN AND DDATE BETWEEN :DATES AND :DATEE"
            ' SITZM also requires DELDATE = 0, so deleted rows keep their old cost.
            If gblnSIIRE Then lstSQL.Add("UPDATE SITZM" & C_PLAIN & " AND DELDATE = 0")
            ' HACYM is matched on S_DATE, not DDATE, skips deleted rows, and gets only DKIN and
            ' DKINS.
            If gblnHACYU Then lstSQL.Add("UPDATE HACYM SET DKIN = :DKIN, DKINS = :DKINS" & _
                                         " WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND JAN = :JAN AND S_DATE BETWEEN :DATES AND :DATEE AND DELDATE = 0")
            If gblnIDO Then lstSQL.Add("UPDATE IDO" & C_PLAIN)
            If gblnURIAGE Then lstSQL.Add("UPDATE URIAGE" & C_PLAIN)
            If gblnTORIOKI Then lstSQL.Add("UPDATE TORIOKI" & C_PLAIN)
            If gblnTANA Then lstSQL.Add("UPDATE TANA" & C_PLAIN)
            If gblnZAIKO Then lstSQL.Add("UPDATE ZAIKO" & C_PLAIN)
            ' SYOHN is matched on CD = JAN with no date range, so its current cost is always
            ' replaced when this flag is set.
            If gblnSYOHN Then lstSQL.Add("UPDATE SYOHN SET DKIN = :DKIN, DKINS = :DKINS WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND CD = :JAN")

            Dim trn As OracleTransaction = Nothing
            Try
                ' All items and all tables share one transaction, so one failure undoes every
                ' change made so far.
                trn = mcnnMate.BeginTransaction()
                For i As Integer = 1 To gintSyohn_Max
                    With gSYOHN_Data(i)
                        ' JAN 0 rows are skipped.
                        If .lngJAN = 0 Then Continue For
                        ' Each selected statement runs once per item, in the order the statements
                        ' were added above.
                        For Each strSQL As String In lstSQL
                            Using cmd As New OracleCommand(strSQL, mcnnMate, trn)
                                cmd.Parameters.Add(":DKIN", .decDKin)
                                cmd.Parameters.Add(":DKINS", .decDkinS)
                                cmd.Parameters.Add(":DKINN", .decDkinN)
                                cmd.Parameters.Add(":KAISYA", gintIni会社)
                                cmd.Parameters.Add(":TENPO", .intTENPO)
                                cmd.Parameters.Add(":JAN", .lngJAN)
                                cmd.Parameters.Add(":DATES", .intDateS)
                                cmd.Parameters.Add(":DATEE", .intDateE)
                                cmd.ExecuteNonQuery()
                            End Using
                        Next
                    End With
                Next
                trn.Commit()
                Return True
            Catch ex As Exception
                ' A failure is rolled back but not logged; the caller only sees False. If
                ' BeginTransaction itself fails, trn is still Nothing and there is nothing to roll
                ' back.
                If trn IsNot Nothing Then trn.Rollback()
                Return False
            End Try
        End Function

    End Class

End Namespace
