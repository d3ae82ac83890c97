' Stand-in for the Oracle client (Oracle.DataAccess.Client): only the members that H8412MT calls,
' handed on to MySqlConnector against a local MariaDB that runs in ORACLE sql_mode.
Imports MySqlConnector

Namespace Oracle.DataAccess.Client

    Public Class OracleConnection
        Friend mCnn As MySqlConnection

        Public Sub New()
            mCnn = New MySqlConnection()
        End Sub

        Public Sub New(ByVal strConnect As String)
            mCnn = New MySqlConnection(strConnect)
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                Return mCnn.State
            End Get
        End Property

        ' Opens the MariaDB connection and switches it to ORACLE mode, so NVL, SYSDATE, DUAL and
        ' TO_CHAR run as written.
        Public Sub Open()
            mCnn.Open()
            Using cmd As New MySqlCommand("SET SESSION sql_mode='ORACLE'", mCnn)
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        Public Sub Close()
            mCnn.Close()
        End Sub
    End Class

    ' Declared by the program; nothing begins a transaction.
    Public Class OracleTransaction
    End Class

    Public Class OracleParameter
        Public Property ParameterName As String
        Public Property Value As Object

        Public Sub New(ByVal strName As String, ByVal objValue As Object)
            ParameterName = strName
            Value = objValue
        End Sub
    End Class

    Public Class OracleParameterCollection
        Inherits System.Collections.ObjectModel.Collection(Of OracleParameter)
    End Class

    Public Class OracleCommand
        Public Property CommandText As String
        Public Property CommandType As CommandType = CommandType.Text
        Public Property Connection As OracleConnection
        Public Property Transaction As OracleTransaction
        Public ReadOnly Property Parameters As New OracleParameterCollection

        ' Oracle binds :NAME; MySqlConnector binds @NAME.
        Private Function ToMySql() As MySqlCommand
            ' Unlike ODP.NET, this stub does not pass on the command's CommandType or Transaction:
            ' the MySqlConnector command always runs as plain text with no transaction.
            Dim strSQL As String = CommandText
            Dim cmd As New MySqlCommand()
            ' This stub matches parameters to the SQL by name, whereas ODP.NET's OracleCommand
            ' binds by position unless BindByName is set. Here the order of Parameters.Add does
            ' not matter, but with the real client it does.
            For Each prm As OracleParameter In Parameters
                Dim strName As String = prm.ParameterName.TrimStart(":"c)
                strSQL = Text.RegularExpressions.Regex.Replace(strSQL, ":" & strName & "\b", "@" & strName)
                cmd.Parameters.AddWithValue("@" & strName, prm.Value)
            Next
            cmd.CommandText = strSQL
            cmd.Connection = Connection.mCnn
            Return cmd
        End Function

        Public Function ExecuteReader() As OracleDataReader
            Return New OracleDataReader(ToMySql().ExecuteReader())
        End Function

        Public Function ExecuteNonQuery() As Integer
            Return ToMySql().ExecuteNonQuery()
        End Function
    End Class

    ' A DbDataReader over the MariaDB reader, so that DataTable.Load can read it.
    Public Class OracleDataReader
        Inherits DbDataReader
        Private ReadOnly r As DbDataReader

        Friend Sub New(ByVal rdr As DbDataReader)
            r = rdr
        End Sub

        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return r.HasRows
            End Get
        End Property
        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return r.Depth
            End Get
        End Property
        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return r.FieldCount
            End Get
        End Property
        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return r.IsClosed
            End Get
        End Property
        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return r.RecordsAffected
            End Get
        End Property
        Default Public Overrides ReadOnly Property Item(ByVal ordinal As Integer) As Object
            Get
                Return r(ordinal)
            End Get
        End Property
        Default Public Overrides ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return r(name)
            End Get
        End Property

        Public Overrides Sub Close()
            r.Close()
        End Sub
        Public Overrides Function GetSchemaTable() As DataTable
            Return r.GetSchemaTable()
        End Function
        Public Overrides Function Read() As Boolean
            Return r.Read()
        End Function
        Public Overrides Function NextResult() As Boolean
            Return r.NextResult()
        End Function
        Public Overrides Function GetBoolean(ByVal i As Integer) As Boolean
            Return r.GetBoolean(i)
        End Function
        Public Overrides Function GetByte(ByVal i As Integer) As Byte
            Return r.GetByte(i)
        End Function
        Public Overrides Function GetBytes(ByVal i As Integer, ByVal o As Long, ByVal b() As Byte, ByVal bo As Integer, ByVal n As Integer) As Long
            Return r.GetBytes(i, o, b, bo, n)
        End Function
        Public Overrides Function GetChar(ByVal i As Integer) As Char
            Return r.GetChar(i)
        End Function
        Public Overrides Function GetChars(ByVal i As Integer, ByVal o As Long, ByVal b() As Char, ByVal bo As Integer, ByVal n As Integer) As Long
            Return r.GetChars(i, o, b, bo, n)
        End Function
        Public Overrides Function GetDataTypeName(ByVal i As Integer) As String
            Return r.GetDataTypeName(i)
        End Function
        Public Overrides Function GetDateTime(ByVal i As Integer) As Date
            Return r.GetDateTime(i)
        End Function
        Public Overrides Function GetDecimal(ByVal i As Integer) As Decimal
            Return r.GetDecimal(i)
        End Function
        Public Overrides Function GetDouble(ByVal i As Integer) As Double
            Return r.GetDouble(i)
        End Function
        Public Overrides Function GetEnumerator() As Collections.IEnumerator
            Return r.GetEnumerator()
        End Function
        Public Overrides Function GetFieldType(ByVal i As Integer) As Type
            Return r.GetFieldType(i)
        End Function
        Public Overrides Function GetFloat(ByVal i As Integer) As Single
            Return r.GetFloat(i)
        End Function
        Public Overrides Function GetGuid(ByVal i As Integer) As Guid
            Return r.GetGuid(i)
        End Function
        Public Overrides Function GetInt16(ByVal i As Integer) As Short
            Return r.GetInt16(i)
        End Function
        Public Overrides Function GetInt32(ByVal i As Integer) As Integer
            Return r.GetInt32(i)
        End Function
        Public Overrides Function GetInt64(ByVal i As Integer) As Long
            Return r.GetInt64(i)
        End Function
        Public Overrides Function GetName(ByVal i As Integer) As String
            Return r.GetName(i)
        End Function
        Public Overrides Function GetOrdinal(ByVal name As String) As Integer
            Return r.GetOrdinal(name)
        End Function
        Public Overrides Function GetString(ByVal i As Integer) As String
            Return r.GetString(i)
        End Function
        Public Overrides Function GetValue(ByVal i As Integer) As Object
            Return r.GetValue(i)
        End Function
        Public Overrides Function GetValues(ByVal values() As Object) As Integer
            Return r.GetValues(values)
        End Function
        Public Overrides Function IsDBNull(ByVal i As Integer) As Boolean
            Return r.IsDBNull(i)
        End Function
    End Class

End Namespace
