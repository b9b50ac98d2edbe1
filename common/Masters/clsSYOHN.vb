Imports Oracle.DataAccess.Client

Namespace clsSYOHN

    '*****************************************************************************************************
    'NAME           : mclsSYOHN
    'FUNCTION       : 商品マスター (SYOHN)
    '                 mudtSYOHN(0) のキーで fnc商品_get、スカラーキー mintKaisya/mintTenpo/mlngCd で fncSyohn_Check
    '                 mintSyohnTenpoLock = 1 のときは店舗 0 で読む
    '*****************************************************************************************************
    Public Class mclsSYOHN

        ''' <summary>
        ''' The caller fills KAISYA, TENPO and CD in element 0, and fnc商品_get fills the rest.
        ''' DELDATE is returned as read, so the caller can spot a deleted product.
        ''' </summary>
        Public Structure Data
            Public mintKAISYA As Integer
            Public mintTENPO As Integer
            Public mlngCD As Long
            Public mstrNM As String
            Public mintDELDATE As Integer
            Public mintITAK As Integer
            Public mintSIIRE As Integer
            Public mintSETKUB As Integer
            Public mintBUMON As Integer
            Public mintSIRTAX As Integer
            Public mintMAKER As Integer
            Public mintKIKAKCD6 As Integer
            Public mdecDKIN As Decimal
            Public mdecDKINS As Decimal
            Public mdecUKIN As Decimal
            Public mdecUKINS As Decimal
        End Structure

        ''' <summary>
        ''' Must be an open connection assigned by the caller; neither query opens it.
        ''' </summary>
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB

        ''' <summary>
        ''' Only the value 1 switches lookups to store 0. Any other value uses the store given in
        ''' the key.
        ''' </summary>
        Public mintSyohnTenpoLock As Integer = 0
        ''' <summary>
        ''' This is a one-element buffer used by fnc商品_get for both its key and its result.
        ''' </summary>
        Public mudtSYOHN() As Data = New Data(0) {}

        '--- fncSyohn_Check のキー
        Public mintKaisya As Integer = 0
        Public mintTenpo As Integer = 0
        ''' <summary>
        ''' These keys are separate from mudtSYOHN(0). Setting one set does not affect the other.
        ''' </summary>
        Public mlngCd As Long = 0

        '--- 店舗ロック時は店舗 0
        Private Function fncTenpo(ByVal intTenpo As Integer) As Integer
            ' Example: with the lock set to 1 and mintTENPO set to 12, the query uses TENPO 0;
            ' with the lock set to 0 it uses 12. The stored key value itself is never changed.
            If mintSyohnTenpoLock = 1 Then Return 0
            Return intTenpo
        End Function

        '*****************************************************************************************************
        'NAME           : sub商品_Clear_All
        'FUNCTION       : バッファを空の 1 件 (0) にする
        '*****************************************************************************************************
        Public Sub sub商品_Clear_All()
            ' Replacing the array also clears the key fields. The caller must set KAISYA, TENPO
            ' and CD again before calling fnc商品_get.
            mudtSYOHN = New Data(0) {}
        End Sub

        '*****************************************************************************************************
        'NAME           : fnc商品_get
        'FUNCTION       : mudtSYOHN(0) のキー (KAISYA, TENPO, CD) で 1 件読む  True=あり (削除済みも返す)
        '*****************************************************************************************************
        Public Function fnc商品_get() As Boolean
            ' There is no DELDATE filter here, unlike fncSyohn_Check, so deleted products are read
            ' as well.
            Dim strSQL As String = "SELECT NM, DELDATE, ITAK, SIIRE, SETKUB, BUMON, SIRTAX, MAKER, KIKAKCD6, DKIN, DKINS, UKIN, UKINS" _
                                 & " FROM SYOHN WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND CD = :CD"
            Try
                Using cmd As New OracleCommand(strSQL, mcnnMate)
                    cmd.Parameters.Add(":KAISYA", mudtSYOHN(0).mintKAISYA)
                    cmd.Parameters.Add(":TENPO", fncTenpo(mudtSYOHN(0).mintTENPO))
                    cmd.Parameters.Add(":CD", mudtSYOHN(0).mlngCD)
                    Using dr As OracleDataReader = cmd.ExecuteReader()
                        ' When no row is found, element 0 keeps its earlier values. Calling
                        ' sub商品_Clear_All first prevents stale fields from being read as a result.
                        If Not dr.Read() Then Return False
                        With mudtSYOHN(0)
                            ' A NULL column makes its conversion throw. The fields assigned before
                            ' that column stay changed, and False is returned.
                            .mstrNM = CStr(dr("NM"))
                            .mintDELDATE = CInt(dr("DELDATE"))
                            .mintITAK = CInt(dr("ITAK"))
                            .mintSIIRE = CInt(dr("SIIRE"))
                            .mintSETKUB = CInt(dr("SETKUB"))
                            .mintBUMON = CInt(dr("BUMON"))
                            .mintSIRTAX = CInt(dr("SIRTAX"))
                            .mintMAKER = CInt(dr("MAKER"))
                            .mintKIKAKCD6 = CInt(dr("KIKAKCD6"))
                            .mdecDKIN = CDec(dr("DKIN"))
                            .mdecDKINS = CDec(dr("DKINS"))
                            .mdecUKIN = CDec(dr("UKIN"))
                            .mdecUKINS = CDec(dr("UKINS"))
                        End With
                    End Using
                End Using
                Return True
            Catch ex As Exception
                Call modMaster.psbErrLog(mobjcommDB, "fnc商品_get", ex)
                Return False
            End Try
        End Function

        '*****************************************************************************************************
        'NAME           : fncSyohn_Check
        'FUNCTION       : mintKaisya / mintTenpo / mlngCd の商品があるか (削除済みは無し)
        '*****************************************************************************************************
        Public Function fncSyohn_Check() As Boolean
            Try
                ' COUNT(*) always returns exactly one row, so ExecuteScalar is never Nothing here.
                ' Duplicate rows still give True.
                Using cmd As New OracleCommand("SELECT COUNT(*) FROM SYOHN WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND CD = :CD AND DELDATE = 0", mcnnMate)
                    cmd.Parameters.Add(":KAISYA", mintKaisya)
                    cmd.Parameters.Add(":TENPO", fncTenpo(mintTenpo))
                    cmd.Parameters.Add(":CD", mlngCd)
                    Return CInt(cmd.ExecuteScalar()) > 0
                End Using
            Catch ex As Exception
                Call modMaster.psbErrLog(mobjcommDB, "fncSyohn_Check", ex)
                ' An error returns False, which is the same as "product not found" to the caller.
                Return False
            End Try
        End Function

    End Class

End Namespace
