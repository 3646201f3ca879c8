' Stand-in for the Oracle client's data reader (see OracleClient.vb): a DbDataReader over
' MySqlConnector's reader, so that callers and DataTable.Load read MariaDB's rows through it.

Public Class OracleDataReader
    Inherits DbDataReader

    Private ReadOnly mdrd As MySqlDataReader

    Friend Sub New(drd As MySqlDataReader)
        mdrd = drd
    End Sub

    Public Overrides ReadOnly Property Depth As Integer
        Get
            Return mdrd.Depth
        End Get
    End Property

    Public Overrides ReadOnly Property FieldCount As Integer
        Get
            Return mdrd.FieldCount
        End Get
    End Property

    Public Overrides ReadOnly Property HasRows As Boolean
        Get
            Return mdrd.HasRows
        End Get
    End Property

    Public Overrides ReadOnly Property IsClosed As Boolean
        Get
            Return mdrd.IsClosed
        End Get
    End Property

    Public Overrides ReadOnly Property RecordsAffected As Integer
        Get
            Return mdrd.RecordsAffected
        End Get
    End Property

    Default Public Overrides ReadOnly Property Item(ordinal As Integer) As Object
        Get
            Return mdrd(ordinal)
        End Get
    End Property

    Default Public Overrides ReadOnly Property Item(name As String) As Object
        Get
            Return mdrd(name)
        End Get
    End Property

    Public Overrides Sub Close()
        mdrd.Close()
    End Sub

    ''' <summary>
    ''' ProviderType in this schema table holds MySqlConnector's type codes, where Oracle's reader
    ''' gives OracleDbType values.
    ''' </summary>
    Public Overrides Function GetSchemaTable() As DataTable
        Return mdrd.GetSchemaTable()
    End Function

    Public Overrides Function Read() As Boolean
        Return mdrd.Read()
    End Function

    Public Overrides Function NextResult() As Boolean
        Return mdrd.NextResult()
    End Function

    Public Overrides Function GetName(ordinal As Integer) As String
        Return mdrd.GetName(ordinal)
    End Function

    Public Overrides Function GetOrdinal(name As String) As Integer
        Return mdrd.GetOrdinal(name)
    End Function

    Public Overrides Function GetFieldType(ordinal As Integer) As Type
        Return mdrd.GetFieldType(ordinal)
    End Function

    ''' <summary>
    ''' Names come from MariaDB through MySqlConnector, such as VARCHAR or DECIMAL, where Oracle's
    ''' reader gives Oracle's own type names.
    ''' </summary>
    Public Overrides Function GetDataTypeName(ordinal As Integer) As String
        Return mdrd.GetDataTypeName(ordinal)
    End Function

    Public Overrides Function GetValue(ordinal As Integer) As Object
        Return mdrd.GetValue(ordinal)
    End Function

    Public Overrides Function GetValues(values() As Object) As Integer
        Return mdrd.GetValues(values)
    End Function

    Public Overrides Function IsDBNull(ordinal As Integer) As Boolean
        Return mdrd.IsDBNull(ordinal)
    End Function

    Public Overrides Function GetBoolean(ordinal As Integer) As Boolean
        Return mdrd.GetBoolean(ordinal)
    End Function

    Public Overrides Function GetByte(ordinal As Integer) As Byte
        Return mdrd.GetByte(ordinal)
    End Function

    Public Overrides Function GetBytes(ordinal As Integer, dataOffset As Long, buffer() As Byte, bufferOffset As Integer, length As Integer) As Long
        Return mdrd.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length)
    End Function

    Public Overrides Function GetChar(ordinal As Integer) As Char
        Return mdrd.GetChar(ordinal)
    End Function

    Public Overrides Function GetChars(ordinal As Integer, dataOffset As Long, buffer() As Char, bufferOffset As Integer, length As Integer) As Long
        Return mdrd.GetChars(ordinal, dataOffset, buffer, bufferOffset, length)
    End Function

    Public Overrides Function GetDateTime(ordinal As Integer) As Date
        Return mdrd.GetDateTime(ordinal)
    End Function

    Public Overrides Function GetDecimal(ordinal As Integer) As Decimal
        Return mdrd.GetDecimal(ordinal)
    End Function

    Public Overrides Function GetDouble(ordinal As Integer) As Double
        Return mdrd.GetDouble(ordinal)
    End Function

    Public Overrides Function GetFloat(ordinal As Integer) As Single
        Return mdrd.GetFloat(ordinal)
    End Function

    Public Overrides Function GetGuid(ordinal As Integer) As Guid
        Return mdrd.GetGuid(ordinal)
    End Function

    Public Overrides Function GetInt16(ordinal As Integer) As Short
        Return mdrd.GetInt16(ordinal)
    End Function

    Public Overrides Function GetInt32(ordinal As Integer) As Integer
        Return mdrd.GetInt32(ordinal)
    End Function

    Public Overrides Function GetInt64(ordinal As Integer) As Long
        Return mdrd.GetInt64(ordinal)
    End Function

    Public Overrides Function GetString(ordinal As Integer) As String
        Return mdrd.GetString(ordinal)
    End Function

    Public Overrides Function GetEnumerator() As IEnumerator
        Return mdrd.GetEnumerator()
    End Function

End Class
