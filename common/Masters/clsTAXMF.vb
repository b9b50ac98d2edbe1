Imports Oracle.DataAccess.Client

Namespace clsTAXMF

    '*****************************************************************************************************
    'NAME           : mclsTAXMF
    'FUNCTION       : 消費税マスター (TAXMF)  接続を持つだけ (税率は fncGet税込額/税抜額 が TAXMF を読む)
    '*****************************************************************************************************
    Public Class mclsTAXMF

        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB

    End Class

End Namespace
