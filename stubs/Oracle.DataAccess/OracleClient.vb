' Stand-in for the Oracle client Oracle.DataAccess.Client, since no Oracle server or client can be
' had here. It holds only the members that clsSAINYU and its callers use, and hands every statement
' on to MariaDB through MySqlConnector, in MariaDB's Oracle mode, so that it runs as Oracle runs it.

''' <summary>
''' ConnectionString is MySqlConnector's. Each session runs in sql_mode ORACLE with
''' EMPTY_STRING_IS_NULL: NVL, VARCHAR2 and NUMBER, and '' stored as NULL.
''' </summary>
Public Class OracleConnection

    Friend ReadOnly mcnnMaria As New MySqlConnection
    ''' <summary>The open transaction, or Nothing: every command runs in it, as in Oracle.</summary>
    Friend mtrnOpen As MySqlTransaction

    Public Property ConnectionString As String
        Get
            Return mcnnMaria.ConnectionString
        End Get
        Set(value As String)
            mcnnMaria.ConnectionString = value
        End Set
    End Property

    Public Sub Open()
        mcnnMaria.Open()
        Using cmd As New MySqlCommand("SET SESSION sql_mode = 'ORACLE,EMPTY_STRING_IS_NULL'", mcnnMaria)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Sub Close()
        mcnnMaria.Close()
    End Sub

    Public Function BeginTransaction() As OracleTransaction
        mtrnOpen = mcnnMaria.BeginTransaction()
        Return New OracleTransaction(Me, mtrnOpen)
    End Function

End Class

Public Class OracleTransaction

    Private ReadOnly mcnn As OracleConnection
    Private ReadOnly mtrn As MySqlTransaction

    Friend Sub New(cnn As OracleConnection, trn As MySqlTransaction)
        mcnn = cnn
        mtrn = trn
    End Sub

    Public Sub Commit()
        mtrn.Commit()
        subEnd()
    End Sub

    Public Sub Rollback()
        mtrn.Rollback()
        subEnd()
    End Sub

    ' After Commit or Rollback the connection's commands run outside any transaction.
    Private Sub subEnd()
        If mcnn.mtrnOpen Is mtrn Then mcnn.mtrnOpen = Nothing
    End Sub

End Class

Public Class OracleCommand

    Public Property CommandText As String
    Public Property CommandType As CommandType = CommandType.Text
    Public Property Connection As OracleConnection
    ''' <summary>
    ''' Kept as set, but as in Oracle a statement runs in its connection's open transaction, and in
    ''' none once that has ended, whatever this still holds.
    ''' </summary>
    Public Property Transaction As OracleTransaction

    Public Function ExecuteReader() As OracleDataReader
        Return New OracleDataReader(fncCommand().ExecuteReader())
    End Function

    Public Function ExecuteNonQuery() As Integer
        Using cmd As MySqlCommand = fncCommand()
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    Private Function fncCommand() As MySqlCommand
        Return New MySqlCommand(fncMariaSQL(CommandText), Connection.mcnnMaria, Connection.mtrnOpen) With {.CommandType = CommandType}
    End Function

    ''' <summary>
    ''' Rewrites the two Oracle forms that MariaDB 10.11 lacks: a single-table DELETE with an alias,
    ''' DELETE FROM T A WHERE ..., becomes DELETE A FROM T A WHERE ...; and old-style outer joins,
    ''' AND A.X = B.X(+) in the WHERE clause, become LEFT JOIN B ON A.X = B.X in the FROM list, the
    ''' tables joined in the order that list gives.
    ''' </summary>
    Private Shared Function fncMariaSQL(ByVal strSQL As String) As String

        strSQL = Regex.Replace(strSQL, "^\s*DELETE\s+FROM\s+(\w+)\s+(?!WHERE\b)(\w+)\s+WHERE\b", "DELETE $2 FROM $1 $2 WHERE", RegexOptions.IgnoreCase)

        Const C_OUTER As String = "\s+AND\s+(\w+\.\w+\s*=\s*(\w+)\.\w+)\s*\(\+\)"
        Dim joins As MatchCollection = Regex.Matches(strSQL, C_OUTER, RegexOptions.IgnoreCase)
        If joins.Count = 0 Then Return strSQL

        Dim tables As Group = Regex.Match(strSQL, "\bFROM\s+(.+?)\s+WHERE\b", RegexOptions.IgnoreCase Or RegexOptions.Singleline).Groups(1)
        Dim strFrom As String = ""
        For Each strTable As String In tables.Value.Split(","c)
            strTable = strTable.Trim()
            Dim strAlias As String = strTable.Split(" "c).Last()
            Dim conditions = From m As Match In joins Where String.Equals(m.Groups(2).Value, strAlias, StringComparison.OrdinalIgnoreCase) Select m.Groups(1).Value
            If strFrom = "" Then
                strFrom = strTable
            ElseIf conditions.Any() Then
                strFrom &= " LEFT JOIN " & strTable & " ON " & String.Join(" AND ", conditions)
            Else
                strFrom &= " CROSS JOIN " & strTable
            End If
        Next
        strSQL = strSQL.Substring(0, tables.Index) & strFrom & strSQL.Substring(tables.Index + tables.Length)
        Return Regex.Replace(strSQL, C_OUTER, "", RegexOptions.IgnoreCase)

    End Function

End Class
