Imports Oracle.DataAccess.Client

Namespace clsBUMON

    '*****************************************************************************************************
    'NAME           : mclsBUMON
    'FUNCTION       : 部門マスター (BUMON)  mudtBUMON(0) のキー (KAISYA, CD) で読む
    '*****************************************************************************************************
    Public Class mclsBUMON

        ''' <summary>
        ''' Element 0 of mudtBUMON carries the key in and the read values out.
        ''' </summary>
        Public Structure Data
            Public mintKAISYA As Integer
            Public mintCD As Integer
            Public mstrNM As String
            Public mintSIRTAX As Integer
            Public mintIKUBN As Integer
        End Structure

        ''' <summary>
        ''' The connection must already be open; unlike fncFill, fnc部門_get does not open it.
        ''' </summary>
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB

        ''' <summary>
        ''' One element only: the caller sets mintKAISYA and mintCD in element 0 before calling
        ''' fnc部門_get, and the result lands in the same element.
        ''' </summary>
        Public mudtBUMON() As Data = New Data(0) {}

        '*****************************************************************************************************
        'NAME           : fnc部門_get
        'FUNCTION       : 部門を 1 件読む  True=あり
        '*****************************************************************************************************
        Public Function fnc部門_get() As Boolean
            Try
                ' Only live departments (DELDATE = 0) are found.
                Using cmd As New OracleCommand("SELECT NM, SIRTAX, IKUBN FROM BUMON WHERE KAISYA = :KAISYA AND CD = :CD AND DELDATE = 0", mcnnMate)
                    cmd.Parameters.Add(":KAISYA", mudtBUMON(0).mintKAISYA)
                    cmd.Parameters.Add(":CD", mudtBUMON(0).mintCD)
                    Using dr As OracleDataReader = cmd.ExecuteReader()
                        ' When no row is found, element 0 keeps whatever NM, SIRTAX and IKUBN it
                        ' held before.
                        If Not dr.Read() Then Return False
                        With mudtBUMON(0)
                            ' A NULL in any of these columns makes the conversion throw, which
                            ' ends in the Catch and returns False.
                            .mstrNM = CStr(dr("NM"))
                            .mintSIRTAX = CInt(dr("SIRTAX"))
                            .mintIKUBN = CInt(dr("IKUBN"))
                        End With
                    End Using
                End Using
                Return True
            Catch ex As Exception
                ' Errors are logged and reported as False, so the caller cannot tell them from a
                ' department that does not exist.
                Call modMaster.psbErrLog(mobjcommDB, "fnc部門_get", ex)
                Return False
            End Try
        End Function

    End Class

End Namespace
