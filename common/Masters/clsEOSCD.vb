Imports Oracle.DataAccess.Client

Namespace clsEOSCD

    '*****************************************************************************************************
    'NAME           : mclsEOSCD
    'FUNCTION       : ＥＯＳコードマスター (EOSCD)  EOS コード → JAN
    '*****************************************************************************************************
    Public Class mclsEOSCD

        Public Structure Data
            Public mintKAISYA As Integer
            Public mintTENPO As Integer
            Public mintSIIRE As Integer
            Public mlngEOSCD As Long
            Public mlngJAN As Long
        End Structure

        ''' <summary>
        ''' This connection is never opened here, so the caller must assign an open one. A closed or
        ''' missing connection makes the query throw, which is logged and returns False.
        ''' </summary>
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB

        ''' <summary>
        ''' This is a one-element buffer: index 0 holds both the lookup key and the result.
        ''' </summary>
        Public mudtEOSCD() As Data = New Data(0) {}

        '*****************************************************************************************************
        'NAME           : fnc仕入単品_get
        'FUNCTION       : mudtEOSCD(0) のキー (KAISYA, TENPO, SIIRE, EOSCD) の JAN を mlngJAN に  True=あり
        '*****************************************************************************************************
        Public Function fnc仕入単品_get() As Boolean
            ' The caller must first fill KAISYA, TENPO, SIIRE and EOSCD in mudtEOSCD(0); the JAN
            ' found is written back into the same element.
            Dim strSQL As String = "SELECT JAN FROM EOSCD WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND SIIRE = :SIIRE AND EOSCD = :EOSCD"
            Try
                Using cmd As New OracleCommand(strSQL, mcnnMate)
                    cmd.Parameters.Add(":KAISYA", mudtEOSCD(0).mintKAISYA)
                    cmd.Parameters.Add(":TENPO", mudtEOSCD(0).mintTENPO)
                    cmd.Parameters.Add(":SIIRE", mudtEOSCD(0).mintSIIRE)
                    cmd.Parameters.Add(":EOSCD", mudtEOSCD(0).mlngEOSCD)
                    ' ExecuteScalar returns only the first column of the first row, so if several
                    ' rows match, only one JAN is taken.
                    Dim objJAN As Object = cmd.ExecuteScalar()
                    ' No matching row gives Nothing and a NULL JAN gives DBNull. Both return False
                    ' and leave mlngJAN as it was before the call.
                    If objJAN Is Nothing OrElse IsDBNull(objJAN) Then Return False
                    mudtEOSCD(0).mlngJAN = CLng(objJAN)
                End Using
                Return True
            Catch ex As Exception
                ' Errors are logged and return False, just like a code that is not found, so the
                ' caller cannot tell the two cases apart.
                Call modMaster.psbErrLog(mobjcommDB, "fnc仕入単品_get", ex)
                Return False
            End Try
        End Function

    End Class

End Namespace
