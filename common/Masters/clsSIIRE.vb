Imports Oracle.DataAccess.Client

Namespace clsSIIRE

    '*****************************************************************************************************
    'NAME           : mclsSIIRE
    'FUNCTION       : 仕入先マスター (SIIRE)  mudtSIIRE(0) のキー (KAISYA, CD) で読む
    '*****************************************************************************************************
    Public Class mclsSIIRE

        ''' <summary>
        ''' The caller fills mintKAISYA and mintCD in element 0. The other fields are filled by
        ''' fnc仕入先_get.
        ''' </summary>
        Public Structure Data
            Public mintKAISYA As Integer
            Public mintCD As Integer
            Public mstrNM As String
            Public mintSOUGAKU As Integer
            Public mintTAXKUBN As Integer
            Public mintTAXCOMP As Integer
            Public mintHAKUBN As Integer
            Public mintHAHOU As Integer
            Public mintDKEI_COMP As Integer
            Public mintUKEI_COMP As Integer
            Public mintCYOUAI As Integer
        End Structure

        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB

        ''' <summary>
        ''' This is a one-element buffer: index 0 carries both the key and the supplier that was
        ''' read.
        ''' </summary>
        Public mudtSIIRE() As Data = New Data(0) {}

        '*****************************************************************************************************
        'NAME           : fnc仕入先_get
        'FUNCTION       : 仕入先を 1 件読む  True=あり
        '*****************************************************************************************************
        Public Function fnc仕入先_get() As Boolean
            ' DELDATE = 0 skips rows marked as deleted, so a deleted supplier is treated as not
            ' found.
            Dim strSQL As String = "SELECT NM, SOUGAKU, TAXKUBN, TAXCOMP, HAKUBN, HAHOU, DKEI_COMP, UKEI_COMP, CYOUAI" _
                                 & " FROM SIIRE WHERE KAISYA = :KAISYA AND CD = :CD AND DELDATE = 0"
            Try
                Using cmd As New OracleCommand(strSQL, mcnnMate)
                    cmd.Parameters.Add(":KAISYA", mudtSIIRE(0).mintKAISYA)
                    cmd.Parameters.Add(":CD", mudtSIIRE(0).mintCD)
                    Using dr As OracleDataReader = cmd.ExecuteReader()
                        ' When no row is found, element 0 is not touched and the fields from any
                        ' earlier read stay in place. After a False, the caller should not trust
                        ' the fields.
                        If Not dr.Read() Then Return False
                        With mudtSIIRE(0)
                            ' With works on the array element in place. If a later column is NULL
                            ' and its conversion throws, the columns already assigned stay changed
                            ' even though False is returned.
                            .mstrNM = CStr(dr("NM"))
                            .mintSOUGAKU = CInt(dr("SOUGAKU"))
                            .mintTAXKUBN = CInt(dr("TAXKUBN"))
                            .mintTAXCOMP = CInt(dr("TAXCOMP"))
                            .mintHAKUBN = CInt(dr("HAKUBN"))
                            .mintHAHOU = CInt(dr("HAHOU"))
                            .mintDKEI_COMP = CInt(dr("DKEI_COMP"))
                            .mintUKEI_COMP = CInt(dr("UKEI_COMP"))
                            .mintCYOUAI = CInt(dr("CYOUAI"))
                        End With
                    End Using
                End Using
                Return True
            Catch ex As Exception
                ' Errors are logged and return False, the same result as a missing supplier.
                Call modMaster.psbErrLog(mobjcommDB, "fnc仕入先_get", ex)
                Return False
            End Try
        End Function

    End Class

End Namespace
