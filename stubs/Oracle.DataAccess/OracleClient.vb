'******************************************************************************
' Stand-in for the Oracle client Oracle.DataAccess.Client (ODP.NET).
' No Oracle server or client can be had here: every call is handed on to PostgreSQL
' through Npgsql. Only the types and members that the program and common/ call are here.
' The Oracle forms of the given SQL (NVL, DECODE, (+) outer joins, FROM DUAL) are turned
' into PostgreSQL by OracleSql.Translate; ":name" parameters pass through to Npgsql.
'******************************************************************************
Imports System.Data.Common
Imports System.Text
Imports System.Text.RegularExpressions
Imports Npgsql

Namespace Oracle.DataAccess.Client

    '--------------------------------------------------------------------------
    ' 接続 (the connection string is an Npgsql one: Host=...;Database=...)
    '--------------------------------------------------------------------------
    Public Class OracleConnection
        Implements IDisposable

        Friend mcnnPg As New NpgsqlConnection()

        Public Sub New()
        End Sub

        Public Sub New(ByVal strConnectionString As String)
            Me.ConnectionString = strConnectionString
        End Sub

        Public Property ConnectionString As String
            Get
                Return mcnnPg.ConnectionString
            End Get
            Set(ByVal value As String)
                mcnnPg.ConnectionString = value
            End Set
        End Property

        Public ReadOnly Property State As ConnectionState
            Get
                Return mcnnPg.State
            End Get
        End Property

        Public Sub Open()
            mcnnPg.Open()
        End Sub

        Public Sub Close()
            mcnnPg.Close()
        End Sub

        Public Function CreateCommand() As OracleCommand
            Return New OracleCommand("", Me)
        End Function

        Public Function BeginTransaction() As OracleTransaction
            Return New OracleTransaction(mcnnPg.BeginTransaction())
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            mcnnPg.Dispose()
        End Sub

    End Class

    '--------------------------------------------------------------------------
    ' トランザクション
    '--------------------------------------------------------------------------
    Public Class OracleTransaction
        Implements IDisposable

        Friend mtrnPg As NpgsqlTransaction

        Friend Sub New(ByVal trn As NpgsqlTransaction)
            mtrnPg = trn
        End Sub

        Public Sub Commit()
            mtrnPg.Commit()
        End Sub

        Public Sub Rollback()
            mtrnPg.Rollback()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            mtrnPg.Dispose()
        End Sub

    End Class

    '--------------------------------------------------------------------------
    ' パラメータ
    '--------------------------------------------------------------------------
    Public Class OracleParameter
        Public Property ParameterName As String
        Public Property Value As Object

        Public Sub New(ByVal strName As String, ByVal objValue As Object)
            ParameterName = strName
            Value = objValue
        End Sub
    End Class

    Public Class OracleParameterCollection
        Inherits List(Of OracleParameter)

        Public Overloads Function Add(ByVal strName As String, ByVal objValue As Object) As OracleParameter
            Dim prm As New OracleParameter(strName, objValue)
            MyBase.Add(prm)
            Return prm
        End Function
    End Class

    '--------------------------------------------------------------------------
    ' コマンド
    '--------------------------------------------------------------------------
    Public Class OracleCommand
        Implements IDisposable

        Public Property CommandText As String = ""
        Public Property Connection As OracleConnection
        Public Property Transaction As OracleTransaction
        Public ReadOnly Property Parameters As New OracleParameterCollection

        Public Sub New(ByVal strSQL As String, ByVal cnn As OracleConnection)
            CommandText = strSQL
            Connection = cnn
        End Sub

        Public Sub New(ByVal strSQL As String, ByVal cnn As OracleConnection, ByVal trn As OracleTransaction)
            Me.New(strSQL, cnn)
            Transaction = trn
        End Sub

        ''' <summary>
        ''' Parameters go to Npgsql by name, with the leading colon removed and Nothing sent as
        ''' DBNull. ODP.NET binds by position unless BindByName is set True, so there the order of
        ''' Parameters decides.
        ''' </summary>
        Friend Function fncMakePg() As NpgsqlCommand
            Dim cmd As New NpgsqlCommand(OracleSql.Translate(CommandText), Connection.mcnnPg)
            If Transaction IsNot Nothing Then cmd.Transaction = Transaction.mtrnPg
            For Each prm As OracleParameter In Parameters
                cmd.Parameters.AddWithValue(prm.ParameterName.TrimStart(":"c), If(prm.Value, DBNull.Value))
            Next
            Return cmd
        End Function

        Public Function ExecuteNonQuery() As Integer
            Using cmd As NpgsqlCommand = fncMakePg()
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        Public Function ExecuteScalar() As Object
            Using cmd As NpgsqlCommand = fncMakePg()
                Return OracleSql.fncNumber(cmd.ExecuteScalar())
            End Using
        End Function

        Public Function ExecuteReader() As OracleDataReader
            Dim cmd As NpgsqlCommand = fncMakePg()
            Return New OracleDataReader(cmd, cmd.ExecuteReader())
        End Function

        ''' <summary>
        ''' Does nothing in this stub, unlike ODP.NET, where Dispose frees the command. Each execute
        ''' call here makes and disposes its own NpgsqlCommand, and ExecuteReader's command is
        ''' disposed when the reader closes.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

    '--------------------------------------------------------------------------
    ' データリーダー (NUMBER columns come back as Decimal, as from Oracle)
    '--------------------------------------------------------------------------
    Public Class OracleDataReader
        Implements IDisposable

        Private mcmd As NpgsqlCommand
        Private mdr As NpgsqlDataReader

        Friend Sub New(ByVal cmd As NpgsqlCommand, ByVal dr As NpgsqlDataReader)
            mcmd = cmd
            mdr = dr
        End Sub

        Public Function Read() As Boolean
            Return mdr.Read()
        End Function

        Default Public ReadOnly Property Item(ByVal intIndex As Integer) As Object
            Get
                Return OracleSql.fncNumber(mdr.GetValue(intIndex))
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal strName As String) As Object
            Get
                Return OracleSql.fncNumber(mdr.GetValue(mdr.GetOrdinal(strName)))
            End Get
        End Property

        Public Sub Close()
            mdr.Close()
            mcmd.Dispose()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

    End Class

    '--------------------------------------------------------------------------
    ' データアダプター (Fill only)
    '--------------------------------------------------------------------------
    Public Class OracleDataAdapter
        Implements IDisposable

        Public Property SelectCommand As OracleCommand

        Public Sub New(ByVal cmd As OracleCommand)
            SelectCommand = cmd
        End Sub

        Public Sub New(ByVal strSQL As String, ByVal cnn As OracleConnection)
            SelectCommand = New OracleCommand(strSQL, cnn)
        End Sub

        Public Function Fill(ByVal dtb As DataTable) As Integer
            Using cmd As NpgsqlCommand = SelectCommand.fncMakePg()
                Using da As New NpgsqlDataAdapter(cmd)
                    Dim intCount As Integer = da.Fill(dtb)
                    ' Oracle は列名を大文字で返す
                    For Each col As DataColumn In dtb.Columns
                        col.ColumnName = col.ColumnName.ToUpperInvariant()
                        If col.DataType Is GetType(Decimal) Then
                            For Each dr As DataRow In dtb.Rows
                                dr(col) = OracleSql.fncNumber(dr(col))
                            Next
                        End If
                    Next
                    dtb.AcceptChanges()
                    Return intCount
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Does nothing in this stub. Fill creates and disposes its own Npgsql command and adapter
        ''' on each call.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

    '--------------------------------------------------------------------------
    ' Oracle の SQL を PostgreSQL の SQL に直す
    '--------------------------------------------------------------------------
    Public NotInheritable Class OracleSql

        Private Sub New()
        End Sub

        ''' <summary>A NUMBER comes back from Oracle without trailing zeros (10, not 10.00).</summary>
        Public Shared Function fncNumber(ByVal objValue As Object) As Object
            If TypeOf objValue Is Decimal Then Return CDec(objValue) / 1.0000000000000000000000000000D
            Return objValue
        End Function

        ''' <summary>
        ''' ODP.NET sends the SQL to Oracle as written. Here only NVL, FROM DUAL, DECODE and (+) are
        ''' rewritten, and any other Oracle-only syntax reaches PostgreSQL unchanged.
        ''' </summary>
        Public Shared Function Translate(ByVal strSQL As String) As String
            Dim strOut As String = Regex.Replace(strSQL, "\bNVL\s*\(", "COALESCE(", RegexOptions.IgnoreCase)
            strOut = Regex.Replace(strOut, "\s+FROM\s+DUAL\b", " ", RegexOptions.IgnoreCase)
            strOut = fncDecode(strOut)
            If strOut.Contains("(+)") Then strOut = fncOuterJoin(strOut)
            Return strOut
        End Function

        ''' <summary>DECODE(x, a, b, [c, d, ...] [, default]) → CASE x WHEN a THEN b ... ELSE default END</summary>
        Private Shared Function fncDecode(ByVal strSQL As String) As String
            ' Oracle's DECODE treats two NULLs as equal. The CASE x WHEN form built here never
            ' matches a NULL x, so such a value falls to ELSE, or gives NULL when there is no
            ' default.
            Dim m As Match = Regex.Match(strSQL, "\bDECODE\s*\(", RegexOptions.IgnoreCase)
            Do While m.Success
                Dim intStart As Integer = m.Index + m.Length
                Dim lstArg As List(Of String) = fncSplitTop(strSQL, intStart, ","c)
                Dim intEnd As Integer = intStart + String.Join(",", lstArg).Length
                Dim sb As New StringBuilder(" CASE " & lstArg(0))
                Dim i As Integer = 1
                Do While i + 1 < lstArg.Count
                    sb.Append(" WHEN " & lstArg(i) & " THEN " & lstArg(i + 1))
                    i += 2
                Loop
                If i < lstArg.Count Then sb.Append(" ELSE " & lstArg(i))
                sb.Append(" END ")
                strSQL = strSQL.Substring(0, m.Index) & sb.ToString & strSQL.Substring(intEnd + 1)
                m = Regex.Match(strSQL, "\bDECODE\s*\(", RegexOptions.IgnoreCase)
            Loop
            Return strSQL
        End Function

        ''' <summary>Splits the text from intStart up to the closing bracket at depth 0 by chDelim.</summary>
        Private Shared Function fncSplitTop(ByVal strSQL As String, ByVal intStart As Integer, ByVal chDelim As Char) As List(Of String)
            Dim lst As New List(Of String)
            Dim intDepth As Integer = 0
            Dim blnQuote As Boolean = False
            Dim intFrom As Integer = intStart
            For i As Integer = intStart To strSQL.Length - 1
                Dim ch As Char = strSQL(i)
                If ch = "'"c Then blnQuote = Not blnQuote
                If blnQuote Then Continue For
                If ch = "("c Then intDepth += 1
                If ch = ")"c Then
                    If intDepth = 0 Then
                        lst.Add(strSQL.Substring(intFrom, i - intFrom))
                        Return lst
                    End If
                    intDepth -= 1
                End If
                If ch = chDelim AndAlso intDepth = 0 Then
                    lst.Add(strSQL.Substring(intFrom, i - intFrom))
                    intFrom = i + 1
                End If
            Next
            lst.Add(strSQL.Substring(intFrom))
            Return lst
        End Function

        ''' <summary>
        ''' FROM A a, B b WHERE ... AND a.x = b.y(+) → FROM A a CROSS JOIN ... LEFT JOIN B b ON a.x = b.y
        ''' (every condition that marks an alias with (+) goes into that alias's ON).
        ''' </summary>
        Private Shared Function fncOuterJoin(ByVal strSQL As String) As String
            ' Oracle accepts (+) in any statement. Here only text with FROM and WHERE, optionally
            ' ending in GROUP BY or ORDER BY, is rewritten; anything else is sent with its (+)
            ' left in.
            Dim m As Match = Regex.Match(strSQL, "^(?<head>.*?)\bFROM\b(?<from>.*?)\bWHERE\b(?<where>.*?)(?<tail>\bGROUP\s+BY\b.*|\bORDER\s+BY\b.*)?$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If Not m.Success Then Return strSQL
            Dim lstCond As New List(Of String)(Regex.Split(m.Groups("where").Value, "\bAND\b", RegexOptions.IgnoreCase))
            Dim dicOn As New Dictionary(Of String, List(Of String))(StringComparer.OrdinalIgnoreCase)
            Dim lstWhere As New List(Of String)
            For Each strCond As String In lstCond
                Dim mo As Match = Regex.Match(strCond, "(\w+)\.\w+\s*\(\+\)")
                If mo.Success Then
                    Dim strAlias As String = mo.Groups(1).Value
                    If Not dicOn.ContainsKey(strAlias) Then dicOn(strAlias) = New List(Of String)
                    dicOn(strAlias).Add(strCond.Replace("(+)", ""))
                ElseIf strCond.Trim <> "" Then
                    lstWhere.Add(strCond)
                End If
            Next
            Dim lstInner As New List(Of String)
            Dim lstOuter As New List(Of String)
            ' Outer-joined tables are placed after every cross-joined one, whatever their place in
            ' the FROM list.
            For Each strTable As String In m.Groups("from").Value.Split(","c)
                Dim strParts() As String = strTable.Trim.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                Dim strAlias As String = strParts(strParts.Length - 1)
                If dicOn.ContainsKey(strAlias) Then
                    lstOuter.Add(" LEFT JOIN " & strTable.Trim & " ON " & String.Join(" AND ", dicOn(strAlias)))
                Else
                    lstInner.Add(strTable.Trim)
                End If
            Next
            Dim strWhere As String = If(lstWhere.Count = 0, "", " WHERE " & String.Join(" AND ", lstWhere))
            Return m.Groups("head").Value & " FROM " & String.Join(" CROSS JOIN ", lstInner) & String.Join("", lstOuter) & strWhere & " " & m.Groups("tail").Value
        End Function

    End Class

End Namespace
