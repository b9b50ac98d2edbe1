Imports Oracle.DataAccess.Client

Namespace clsSETMF

    '*****************************************************************************************************
    'NAME           : mclsSETMF
    'FUNCTION       : セットマスター (SETMF)  セット JAN の構成品を mudtSETMF(1..n) に読む
    '*****************************************************************************************************
    Public Class mclsSETMF

        ''' <summary>
        ''' Holds one component row of a set. GYO orders the rows and KOSU is its quantity; the
        ''' price columns are copied exactly as read.
        ''' </summary>
        Public Structure Data
            Public mlngJAN As Long
            Public mintGYO As Integer
            Public mdecKOSU As Decimal
            Public mdecDKIN As Decimal
            Public mdecDKINS As Decimal
            Public mdecUKIN As Decimal
            Public mdecUKINS As Decimal
        End Structure

        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB

        '--- キー (店舗ロックは呼び出し側で 0 にする)
        Public mintKaisya As Integer = 0
        Public mintTenpo As Integer = 0
        Public mlngCd As Long = 0

        ''' <summary>
        ''' Element 0 is always left as an empty slot. The components fill 1..n, so callers can loop
        ''' from 1 to the returned count.
        ''' </summary>
        Public mudtSETMF() As Data = New Data(0) {}

        '*****************************************************************************************************
        'NAME           : fncGetAll
        'FUNCTION       : 構成品を GYO 順に mudtSETMF(1..n) へ読む  戻り値 n (0=なし、-1=エラー)
        '*****************************************************************************************************
        Public Function fncGetAll() As Integer
            Dim lstSET As New List(Of Data)
            ' udtSET is a reused value type. Every field is overwritten for each row before Add,
            ' and Add stores a copy, so the list entries never share data.
            Dim udtSET As Data
            Dim strSQL As String = "SELECT GYO, JAN, KOSU, DKIN, DKINS, UKIN, UKINS FROM SETMF" _
                                 & " WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND CD = :CD ORDER BY GYO"
            Try
                Using cmd As New OracleCommand(strSQL, mcnnMate)
                    cmd.Parameters.Add(":KAISYA", mintKaisya)
                    cmd.Parameters.Add(":TENPO", mintTenpo)
                    cmd.Parameters.Add(":CD", mlngCd)
                    Using dr As OracleDataReader = cmd.ExecuteReader()
                        Do While dr.Read()
                            ' A NULL in any column makes its conversion throw. The whole read then
                            ' fails and returns -1, not a partial list.
                            udtSET.mintGYO = CInt(dr("GYO"))
                            udtSET.mlngJAN = CLng(dr("JAN"))
                            udtSET.mdecKOSU = CDec(dr("KOSU"))
                            udtSET.mdecDKIN = CDec(dr("DKIN"))
                            udtSET.mdecDKINS = CDec(dr("DKINS"))
                            udtSET.mdecUKIN = CDec(dr("UKIN"))
                            udtSET.mdecUKINS = CDec(dr("UKINS"))
                            lstSET.Add(udtSET)
                        Loop
                    End Using
                End Using
            Catch ex As Exception
                Call modMaster.psbErrLog(mobjcommDB, "fncGetAll", ex)
                ' On an error the buffer is reset to one empty element. This stops components from
                ' an earlier call from being read alongside the -1.
                mudtSETMF = New Data(0) {}
                Return -1
            End Try

            ' ReDim with an upper bound of Count gives Count+1 elements, and CopyTo at index 1
            ' fills 1..Count. For example, 3 rows give mudtSETMF(0..3) and a return of 3. Zero
            ' rows give a single empty element and a return of 0.
            ReDim mudtSETMF(lstSET.Count)
            lstSET.CopyTo(mudtSETMF, 1)
            Return lstSET.Count
        End Function

    End Class

End Namespace
