Imports Oracle.DataAccess.Client

Namespace clsTENPO

    '*****************************************************************************************************
    'NAME           : mclsTENPO
    'FUNCTION       : 店舗マスター (TENPO)  接続を持つだけ (一覧は modH0302MF_Get が読む)
    '*****************************************************************************************************
    Public Class mclsTENPO

        ''' <summary>
        ''' This class only holds a connection and a logging object. It runs no query itself, so
        ''' callers just assign these fields.
        ''' </summary>
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB

    End Class

End Namespace
