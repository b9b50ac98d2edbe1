Namespace cls共通

    '*****************************************************************************************************
    'NAME           : mclsTAX
    'FUNCTION       : 共通 消費税 (生成だけされる)
    '*****************************************************************************************************
    Public Class mclsTAX
    End Class

    '*****************************************************************************************************
    'NAME           : mcls4Out5in
    'FUNCTION       : 共通 端数処理 (生成だけされる)
    '*****************************************************************************************************
    Public Class mcls4Out5in
    End Class

    '*****************************************************************************************************
    'NAME           : mClsＪＡＮ管理
    'FUNCTION       : ＪＡＮのチェックデジット付加  mlngInJAN (12桁/7桁) → mlngOutJAN (13桁/8桁)
    '*****************************************************************************************************
    Public Class mClsＪＡＮ管理

        ''' <summary>
        ''' The digit count is not checked. Any positive value is processed the same way, and a
        ''' value of 0 or less skips the loop and is simply multiplied by 10.
        ''' </summary>
        Public mlngInJAN As Long = 0
        Public mlngOutJAN As Long = 0

        '*****************************************************************************************************
        'NAME           : fncＪＡＮ_Chk_Add
        'FUNCTION       : 右端から 3,1,3,1… の重みで和を取り、(10 - 和 mod 10) mod 10 を末尾に付ける
        '*****************************************************************************************************
        Public Function fncＪＡＮ_Chk_Add() As Boolean
            Dim lngWork As Long = mlngInJAN
            Dim intSum As Integer = 0
            ' The rightmost input digit gets weight 3, because the check digit will later sit to
            ' its right.
            Dim intWeight As Integer = 3

            Do While lngWork > 0
                intSum += CInt(lngWork Mod 10) * intWeight
                ' 4 - w switches the weight between 3 and 1 at each digit.
                intWeight = 4 - intWeight
                lngWork \= 10
            Loop

            ' Example: 1234567 gives 7·3+6·1+5·3+4·1+3·3+2·1+1·3 = 60. Then 60 mod 10 is 0, 10-0
            ' is 10, and 10 mod 10 is 0, so the output is 12345670. The outer Mod turns a result
            ' of 10 into 0. The method always returns True.
            mlngOutJAN = mlngInJAN * 10 + (10 - intSum Mod 10) Mod 10
            Return True
        End Function

    End Class

End Namespace
