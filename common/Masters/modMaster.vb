'*****************************************************************************************************
'NAME           : modMaster
'FUNCTION       : マスタークラス共通 (エラーログ)
'*****************************************************************************************************
Friend Module modMaster

    ''' <summary>
    ''' Does nothing when no logging object is given. Otherwise it logs the function name, a line
    ''' break and the exception message under that object's program ID.
    ''' </summary>
    Friend Sub psbErrLog(ByVal objCommDB As clsCommDB.mclsCommDB, ByVal strFunc As String, ByVal ex As Exception)
        If objCommDB Is Nothing Then Exit Sub
        Call objCommDB.psbログ出力ERR_LOG(objCommDB.mstrPGMID, strFunc & vbCrLf & ex.Message, Nothing)
    End Sub

End Module
