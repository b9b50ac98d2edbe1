Imports System.IO
Imports Xunit

' The tests share one database: they run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

'--- 共通設定・接続・採番 (clsCommDB)
Public Class CommDBTests

    ' The database is h0302ns, or the one that H0302NS_DB names (as db/pg).
    Public Shared ReadOnly C_CONNECT As String = "Host=127.0.0.1;Port=5432;Username=postgres;Database=" & _
        If(Environment.GetEnvironmentVariable("H0302NS_DB"), "h0302ns")

    ''' <summary>
    ''' Makes the INI folder and saves a settings set (connection string, company 1) through
    ''' psb共通終了, so that any later object pointed at strDir can start from those saved settings.
    ''' </summary>
    Private Function fncNewCommDB(ByVal strDir As String) As clsCommDB.mclsCommDB
        Directory.CreateDirectory(Path.Combine(strDir, "INI"))
        Dim objCommDB As New clsCommDB.mclsCommDB
        objCommDB.mstrPATH = strDir
        objCommDB.Xml初期設定.Xmlオラクル = C_CONNECT
        objCommDB.Xml初期設定.Xml会社 = 1
        objCommDB.psb共通終了()
        Return objCommDB
    End Function

    <Fact>
    Public Sub Settings_AreReadOpenedAndWrittenBack()
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "commdb" & Guid.NewGuid.ToString("N"))
        Call fncNewCommDB(strDir)

        Dim objCommDB As New clsCommDB.mclsCommDB
        objCommDB.mstrPATH = strDir
        ' Nothing is set on this object but the path, so its connection string can only come from
        ' the settings that pfc共通開始 loads. That is why pfc共通開始 has to succeed before pfcDBOpen can
        ' open.
        Assert.Equal(ConnectionState.Closed, objCommDB.mcnnMate.State)
        Assert.True(objCommDB.pfc共通開始(Nothing))
        Assert.True(objCommDB.pfcDBOpen())
        Assert.Equal(ConnectionState.Open, objCommDB.mcnnMate.State)

        ' Changing a setting and calling psb共通終了 again writes it back. The next object reads 1234
        ' from the same folder and gets it as a Long.
        objCommDB.Xml初期設定.Xml担当者 = 1234
        objCommDB.psb共通終了()
        objCommDB.mcnnMate.Close()

        Dim objAgain As New clsCommDB.mclsCommDB
        objAgain.mstrPATH = strDir
        Assert.True(objAgain.pfc共通開始(Nothing))
        Assert.Equal(1234L, objAgain.Xml初期設定.Xml担当者)
    End Sub

    <Fact>
    Public Sub MissingSettings_StopTheStart()
        Dim objCommDB As New clsCommDB.mclsCommDB
        ' A folder that does not exist holds no settings, so the start reports False instead of
        ' going on.
        objCommDB.mstrPATH = Path.Combine(Path.GetTempPath(), "none" & Guid.NewGuid.ToString("N"))
        Assert.False(objCommDB.pfc共通開始(Nothing))
    End Sub

    <Fact>
    Public Sub SlipNumbers_GoUp_AndSysdateIsRead()
        Dim objCommDB As clsCommDB.mclsCommDB = fncNewCommDB(Path.Combine(Path.GetTempPath(), "commdb" & Guid.NewGuid.ToString("N")))
        Assert.True(objCommDB.pfcDBOpen())
        ' Two calls in a row must give consecutive numbers, so each call moves the sequence on by
        ' exactly one.
        Assert.True(objCommDB.pfcGetSirtzSEQ_999())
        Dim intFirst As Integer = objCommDB.mintSirtzSEQ_999
        Assert.True(objCommDB.pfcGetSirtzSEQ_999())
        Assert.Equal(intFirst + 1, objCommDB.mintSirtzSEQ_999)
        Assert.True(objCommDB.pfcGetSysdate())
        ' mintSYSDATE holds the database date as a yyyyMMdd integer, for example 20240105, so it
        ' is compared with today's date in the same form.
        Assert.Equal(CInt(Now.ToString("yyyyMMdd")), objCommDB.mintSYSDATE)
        objCommDB.mcnnMate.Close()
    End Sub

End Class
