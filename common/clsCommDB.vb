Imports System.IO
Imports System.Xml.Serialization
Imports Oracle.DataAccess.Client

Namespace clsCommDB

    '*****************************************************************************************************
    'NAME           : XmlData初期設定
    'FUNCTION       : 共通設定ファイル(INI\共通設定.xml)の内容
    '*****************************************************************************************************
    Public Class XmlData初期設定
        ''' <summary>
        ''' XmlSerializer reads and writes these public fields by name. An element missing from
        ''' 共通設定.xml keeps the initializer shown here, so company, store and terminal default to 1,
        ''' and 処理店舗 defaults to 99999.
        ''' </summary>
        Public Xml会社 As Integer = 1
        Public Xml店舗 As Integer = 1
        Public Xml名称 As String = ""
        Public Xml端末 As Integer = 1
        Public Xml端末名称 As String = ""
        ''' <summary>
        ''' Declared Long, so the file may hold a staff number wider than Integer.
        ''' </summary>
        Public Xml担当者 As Long = 0
        Public Xml複数起動 As Integer = 0
        ''' <summary>
        ''' Holds the Oracle connection string, which pfc共通開始 and pfcDBOpen copy into mcnnMate.
        ''' </summary>
        Public Xmlオラクル As String = ""
        Public XmlCSV_READ_PATH As String = ""
        Public XmlCSV_READ_PATHLast As String = ""
        Public XmlCSV_READ_Last As Integer = 0
        Public XmlCSV_WRITE_PATH As String = ""
        Public XmlCSV_WRITE_PATHLast As String = ""
        Public XmlCSV_WRITE_Last As Integer = 0
        Public XmlEXCEL_PATH As String = ""
        Public XmlPDF_PATH As String = ""
        ''' <summary>
        ''' An empty value sends the error log to a LOG folder under mstrPATH.
        ''' </summary>
        Public XmlLOG_PATH As String = ""
        Public XmlLOG As String = ""
        Public Xml端末Level As Integer = 0
        Public Xml担当Level As Integer = 0
        Public XmlメンテMode As Integer = 0
        ''' <summary>
        ''' Read as an XML boolean, so the file must hold true, false, 1 or 0; any other text makes
        ''' deserialization fail.
        ''' </summary>
        Public Xml実行チェック As Boolean = False
        Public XmlSuperPassWord As Integer = 0
        Public XmlPrintNo As Integer = 0
        Public Xml検索 As Integer = 0
        Public Xml処理店舗 As Integer = 99999
        Public Xml週開始曜日 As Integer = 0
        Public Xmlプリンター As String = ""
        Public Xml合計検証 As Integer = 0
        Public Xml複数実行 As Integer = 0
        Public Xml履歴実行 As Integer = 0
        Public XmlMATE As Integer = 0
        Public Xml発仕分配 As Integer = 0
        Public Xml伝票変更Pass As Integer = 0
        Public Xml伝票削除Pass As Integer = 0
        Public Xml下代表示 As Integer = 0
    End Class

    '*****************************************************************************************************
    'NAME           : mclsCommDB
    'FUNCTION       : 共通設定・データベース接続・ログ
    '*****************************************************************************************************
    Public Class mclsCommDB

        ''' <summary>
        ''' File name only; fnc設定Path joins it under the INI folder of mstrPATH.
        ''' </summary>
        Public Const C_FILE_共通設定 As String = "共通設定.xml"

        ''' <summary>
        ''' One connection is shared by every database method here. pfcDBOpen must succeed before
        ''' pfcGetSysdate or pfcGetSirtzSEQ_999 can run commands on it.
        ''' </summary>
        Public mcnnMate As New OracleConnection
        ''' <summary>
        ''' Must be set before pfc共通開始. An empty value makes the settings path relative,
        ''' "INI\共通設定.xml", which resolves against the current directory.
        ''' </summary>
        Public mstrPATH As String = ""
        ''' <summary>
        ''' Written into each error log line as the program column.
        ''' </summary>
        Public mstrPGMID As String = ""
        ''' <summary>
        ''' pfc共通開始 replaces this object wholesale, and psb共通終了 serializes it back to the file.
        ''' </summary>
        Public Xml初期設定 As New XmlData初期設定

        ''' <summary>
        ''' An eight-digit yyyymmdd number filled by pfcGetSysdate.
        ''' </summary>
        Public mintSYSDATE As Integer = 0
        ''' <summary>
        ''' HHmmss as a number, so leading zeros are lost: 09:05:03 is stored as 90503.
        ''' </summary>
        Public mintSYSDATE_Time As Integer = 0
        ''' <summary>
        ''' Holds the number just taken by pfcGetSirtzSEQ_999 and stays unchanged until the next
        ''' successful call.
        ''' </summary>
        Public mintSirtzSEQ_999 As Integer = 0
        Public gintSYS_TYPE As Integer = 0

        '--- 共通設定ファイルのパス
        Private Function fnc設定Path() As String
            ' Example: mstrPATH "C:\APP" gives "C:\APP\INI\共通設定.xml".
            Return Path.Combine(mstrPATH, "INI", C_FILE_共通設定)
        End Function

        '*****************************************************************************************************
        'NAME           : pfc共通開始
        'FUNCTION       : 共通設定ファイルを読み込む
        '*****************************************************************************************************
        Public Function pfc共通開始(ByVal objArg As Object) As Boolean
            Try
                Dim objSerializer As New XmlSerializer(GetType(XmlData初期設定))
                ' A missing or unreadable file throws before the assignment below, so Xml初期設定
                ' keeps its earlier or default values and the method returns False.
                Using objReader As New StreamReader(fnc設定Path(), Text.Encoding.UTF8)
                    Xml初期設定 = CType(objSerializer.Deserialize(objReader), XmlData初期設定)
                End Using
                ' Only sets the string. The connection is opened later by pfcDBOpen.
                mcnnMate.ConnectionString = Xml初期設定.Xmlオラクル
                Return True
            Catch ex As Exception
                ' On this failure the log path comes from the settings not yet loaded, so the
                ' error usually goes to LOG under mstrPATH.
                Call psbログ出力ERR_LOG(mstrPGMID, "pfc共通開始" & vbCrLf & ex.Message, Nothing)
                Return False
            End Try
        End Function

        '*****************************************************************************************************
        'NAME           : pfcDBOpen
        'FUNCTION       : データベース接続 (Xmlオラクル の接続文字列)
        '*****************************************************************************************************
        Public Function pfcDBOpen() As Boolean
            Try
                ' The string is copied again so that any change made to Xmlオラクル after start-up is
                ' used.
                mcnnMate.ConnectionString = Xml初期設定.Xmlオラクル
                mcnnMate.Open()
                Return True
            Catch ex As Exception
                Call psbログ出力ERR_LOG(mstrPGMID, "pfcDBOpen" & vbCrLf & ex.Message, Nothing)
                Return False
            End Try
        End Function

        '*****************************************************************************************************
        'NAME           : pfcGetSysdate
        'FUNCTION       : サーバーの日付(yyyymmdd)・時刻(hhmmss)を取得
        '*****************************************************************************************************
        Public Function pfcGetSysdate() As Boolean
            ' The fixed TO_CHAR masks guarantee digit-only strings for CInt. DUAL returns exactly
            ' one row.
            Dim strSQL As String = "SELECT TO_CHAR(LOCALTIMESTAMP, 'YYYYMMDD'), TO_CHAR(LOCALTIMESTAMP, 'HH24MISS') FROM DUAL"
            Try
                Using cmd As OracleCommand = mcnnMate.CreateCommand
                    cmd.CommandText = strSQL
                    Using dr As OracleDataReader = cmd.ExecuteReader()
                        ' The result of Read is not checked because DUAL always yields a row.
                        dr.Read()
                        mintSYSDATE = CInt(dr(0))
                        mintSYSDATE_Time = CInt(dr(1))
                    End Using
                End Using
                Return True
            Catch ex As Exception
                Call psbログ出力ERR_LOG(mstrPGMID, "pfcGetSysdate" & vbCrLf & ex.Message, Nothing)
                Return False
            End Try
        End Function

        '*****************************************************************************************************
        'NAME           : pfcGetSirtzSEQ_999
        'FUNCTION       : 仕入伝票番号の採番 (SEQMF の SEQID 999 を１つ進める)
        '*****************************************************************************************************
        Public Function pfcGetSirtzSEQ_999() As Boolean
            Try
                Using cmd As OracleCommand = mcnnMate.CreateCommand
                    ' The increment runs first, and the SELECT afterwards reads the new value. A
                    ' company with no SEQID 999 row gets the first number, 1.
                    cmd.CommandText = "UPDATE SEQMF SET SEQNO = SEQNO + 1 WHERE KAISYA = :KAISYA AND SEQID = 999"
                    ' This one parameter stays in the collection and is reused by the INSERT and
                    ' SELECT below, since each of them names :KAISYA once.
                    cmd.Parameters.Add(":KAISYA", Xml初期設定.Xml会社)
                    ' Zero rows affected means the company has no SEQID 999 row yet.
                    If cmd.ExecuteNonQuery() = 0 Then
                        cmd.CommandText = "INSERT INTO SEQMF (KAISYA, SEQID, SEQNO) VALUES (:KAISYA, 999, 1)"
                        cmd.ExecuteNonQuery()
                    End If
                    cmd.CommandText = "SELECT SEQNO FROM SEQMF WHERE KAISYA = :KAISYA AND SEQID = 999"
                    ' Reads back the value just written, for example 41 becomes 42.
                    mintSirtzSEQ_999 = CInt(cmd.ExecuteScalar())
                End Using
                Return True
            Catch ex As Exception
                Call psbログ出力ERR_LOG(mstrPGMID, "pfcGetSirtzSEQ_999" & vbCrLf & ex.Message, Nothing)
                Return False
            End Try
        End Function

        '*****************************************************************************************************
        'NAME           : psbログ出力ERR_LOG
        'FUNCTION       : エラーログ出力 (LOG_PATH\ERR_LOG_yyyyMMdd.txt)
        '*****************************************************************************************************
        Public Sub psbログ出力ERR_LOG(ByVal strPGMID As String, ByVal strMsg As String, ByVal objArg As Object)
            Try
                ' Uses the loaded settings, so logging behaves the same before and after pfc共通開始.
                Dim strDir As String = Xml初期設定.XmlLOG_PATH
                If strDir = "" Then strDir = Path.Combine(mstrPATH, "LOG")
                ' Does nothing when the folder already exists.
                Directory.CreateDirectory(strDir)
                ' One file per day, with tab-separated time, program and message. Callers put
                ' vbCrLf inside strMsg, so each entry spans at least two lines.
                File.AppendAllText(Path.Combine(strDir, "ERR_LOG_" & Now.ToString("yyyyMMdd") & ".txt"), _
                                   Now.ToString("yyyy/MM/dd HH:mm:ss") & vbTab & strPGMID & vbTab & strMsg & vbCrLf)
            Catch
                ' ログが書けなくても処理は続ける
            End Try
        End Sub

        '*****************************************************************************************************
        'NAME           : psb共通終了
        'FUNCTION       : 共通設定ファイルへ書き戻す
        '*****************************************************************************************************
        Public Sub psb共通終了()
            Try
                Dim objSerializer As New XmlSerializer(GetType(XmlData初期設定))
                ' Overwrites the whole file from the in-memory object, so values changed at run
                ' time persist, and elements the class lacks are dropped.
                Using objWriter As New StreamWriter(fnc設定Path(), False, Text.Encoding.UTF8)
                    objSerializer.Serialize(objWriter, Xml初期設定)
                End Using
            Catch ex As Exception
                ' As a Sub, this method can only log a failed write; the caller is not told.
                Call psbログ出力ERR_LOG(mstrPGMID, "psb共通終了" & vbCrLf & ex.Message, Nothing)
            End Try
        End Sub

    End Class

End Namespace
