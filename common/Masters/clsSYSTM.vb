Imports Oracle.DataAccess.Client

Namespace clsSYSTM

    '*****************************************************************************************************
    'NAME           : mclsSYSTM
    'FUNCTION       : システムマスター (SYSTM)  mudtSYSTM(0).mintKAISYA で読む
    '*****************************************************************************************************
    Public Class mclsSYSTM

        ''' <summary>
        ''' The caller sets mintKAISYA, and fncシステム_get fills SIRLOCK, HASU and SIDENGYO.
        ''' </summary>
        Public Structure Data
            Public mintKAISYA As Integer
            Public mintSIRLOCK As Integer
            Public mintHASU As Integer
            Public mintSIDENGYO As Integer
        End Structure

        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB

        ''' <summary>
        ''' This is a one-element buffer: index 0 carries both the company key and the system
        ''' settings.
        ''' </summary>
        Public mudtSYSTM() As Data = New Data(0) {}

        '*****************************************************************************************************
        'NAME           : subシステム_Clear_All
        'FUNCTION       : バッファを空の 1 件 (0) にする
        '*****************************************************************************************************
        Public Sub subシステム_Clear_All()
            ' Replacing the array also resets mintKAISYA to 0. The company must be set again
            ' before reading.
            mudtSYSTM = New Data(0) {}
        End Sub

        '*****************************************************************************************************
        'NAME           : fncシステム_get
        'FUNCTION       : 会社のシステム行を読む  True=あり
        '*****************************************************************************************************
        Public Function fncシステム_get() As Boolean
            Try
                ' The company is the only key. If several rows exist for one company, only the
                ' first row read is used.
                Using cmd As New OracleCommand("SELECT SIRLOCK, HASU, SIDENGYO FROM SYSTM WHERE KAISYA = :KAISYA", mcnnMate)
                    cmd.Parameters.Add(":KAISYA", mudtSYSTM(0).mintKAISYA)
                    Using dr As OracleDataReader = cmd.ExecuteReader()
                        ' When no row is found, the previous values in element 0 are kept. Calling
                        ' subシステム_Clear_All first avoids mistaking old settings for new ones.
                        If Not dr.Read() Then Return False
                        With mudtSYSTM(0)
                            ' A NULL column throws. The read is then reported as False, but any
                            ' columns already assigned stay changed.
                            .mintSIRLOCK = CInt(dr("SIRLOCK"))
                            .mintHASU = CInt(dr("HASU"))
                            .mintSIDENGYO = CInt(dr("SIDENGYO"))
                        End With
                    End Using
                End Using
                Return True
            Catch ex As Exception
                ' An error is logged and returns False, the same as a missing company row.
                Call modMaster.psbErrLog(mobjcommDB, "fncシステム_get", ex)
                Return False
            End Try
        End Function

    End Class

End Namespace
