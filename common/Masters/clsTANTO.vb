Imports Oracle.DataAccess.Client

Namespace clsTANTO

    '*****************************************************************************************************
    'NAME           : mclsTANTO
    'FUNCTION       : 担当者マスター (TANTO)  キー mintKAISYA / mlngCD
    '*****************************************************************************************************
    Public Class mclsTANTO

        ''' <summary>
        ''' Must be an open connection supplied by the caller.
        ''' </summary>
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB

        '--- キー
        Public mintKAISYA As Integer = 0
        ''' <summary>
        ''' These keys are set by the caller before calling fncTANTO_Check. They are not changed by
        ''' the check.
        ''' </summary>
        Public mlngCD As Long = 0

        '--- 取得結果
        Public mstrTANTO_Name As String = ""
        ''' <summary>
        ''' These fields are filled only when the check finds a row.
        ''' </summary>
        Public mintPassWord As Integer = 0
        Public mintLevel As Integer = 0

        '*****************************************************************************************************
        'NAME           : fncTANTO_Check
        'FUNCTION       : 担当者の存在チェック  True=あり (名称・パスワード・レベルをセット)
        '*****************************************************************************************************
        Public Function fncTANTO_Check() As Boolean
            ' The results are cleared first, so "not found" always leaves an empty name and zero
            ' values. An error partway through the read can still leave the earlier columns set.
            mstrTANTO_Name = ""
            mintPassWord = 0
            mintLevel = 0
            Try
                ' DELDATE = 0 means a deleted staff member counts as not found.
                Using cmd As New OracleCommand("SELECT NM, PASSWORD, LEVEL FROM TANTO WHERE KAISYA = :KAISYA AND CD = :CD AND DELDATE = 0", mcnnMate)
                    cmd.Parameters.Add(":KAISYA", mintKAISYA)
                    cmd.Parameters.Add(":CD", mlngCD)
                    Using dr As OracleDataReader = cmd.ExecuteReader()
                        If Not dr.Read() Then Return False
                        mstrTANTO_Name = CStr(dr("NM"))
                        ' PASSWORD goes through CInt, so a NULL or non-numeric value throws, and
                        ' the check returns False.
                        mintPassWord = CInt(dr("PASSWORD"))
                        mintLevel = CInt(dr("LEVEL"))
                    End Using
                End Using
                Return True
            Catch ex As Exception
                Call modMaster.psbErrLog(mobjcommDB, "fncTANTO_Check", ex)
                Return False
            End Try
        End Function

    End Class

End Namespace
