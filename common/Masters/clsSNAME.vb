Imports Oracle.DataAccess.Client

Namespace clsSNAME

    '*****************************************************************************************************
    'NAME           : mclsSNAME
    'FUNCTION       : その他名称マスター (SNAME)  mudtSNAME(0) のキー (KAISYA, MAIN, SUB) で読む
    '                 無いときはキーも値もそのまま (呼び出し側の既定値が残る)
    '*****************************************************************************************************
    Public Class mclsSNAME

        ''' <summary>
        ''' The caller sets KAISYA, MAIN and SUB in element 0. VALUE1 and VALUE2 receive the result.
        ''' </summary>
        Public Structure Data
            Public mintKAISYA As Integer
            Public mintMAIN As Integer
            Public mlngSUB As Long
            Public mdecVALUE1 As Decimal
            Public mdecVALUE2 As Decimal
        End Structure

        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB

        ''' <summary>
        ''' This is a one-element buffer holding both the key and the values.
        ''' </summary>
        Public mudtSNAME() As Data = New Data(0) {}

        '*****************************************************************************************************
        'NAME           : fncその他名_get
        'FUNCTION       : 1 件読んで VALUE1 / VALUE2 をセット  True=あり
        '*****************************************************************************************************
        Public Function fncその他名_get() As Boolean
            Try
                Using cmd As New OracleCommand("SELECT VALUE1, VALUE2 FROM SNAME WHERE KAISYA = :KAISYA AND MAIN = :MAIN AND SUB = :SUB", mcnnMate)
                    cmd.Parameters.Add(":KAISYA", mudtSNAME(0).mintKAISYA)
                    cmd.Parameters.Add(":MAIN", mudtSNAME(0).mintMAIN)
                    cmd.Parameters.Add(":SUB", mudtSNAME(0).mlngSUB)
                    Using dr As OracleDataReader = cmd.ExecuteReader()
                        ' If several rows match, only the first row the reader returns is used.
                        ' The rest are ignored.
                        If Not dr.Read() Then Return False
                        ' If VALUE2 is NULL, its conversion throws after VALUE1 has already been
                        ' overwritten. The method then returns False with VALUE1 changed.
                        mudtSNAME(0).mdecVALUE1 = CDec(dr("VALUE1"))
                        mudtSNAME(0).mdecVALUE2 = CDec(dr("VALUE2"))
                    End Using
                End Using
                Return True
            Catch ex As Exception
                ' An error returns False, so the caller cannot tell it apart from a missing row.
                Call modMaster.psbErrLog(mobjcommDB, "fncその他名_get", ex)
                Return False
            End Try
        End Function

    End Class

End Namespace
