' Stand-in for SQL Server, the database the program was written for. It runs the program's T-SQL
' on PostgreSQL through Npgsql: Translate rewrites the few T-SQL forms PostgreSQL does not take,
' and db/00-dialect.sql defines the functions and operators for the rest (text + text, getdate()).
Imports System.Configuration
Imports System.Text.RegularExpressions
Imports Npgsql

Public NotInheritable Class SqlServer

    Private Sub New()
    End Sub

    ' A string literal ('...' with '' inside) or a run of SQL text outside literals.
    Private Shared ReadOnly Pieces As New Regex("'(?:[^']|'')*'?|[^']+")
    Private Shared ReadOnly SpColumns As New Regex("^\s*(?:exec\s+)?sp_columns\s+'?\[?(\w+)\]?'?\s*;?\s*$", RegexOptions.IgnoreCase)
    Private Shared ReadOnly SelectTop As New Regex("^(\s*select\s+(?:distinct\s+)?)top\s*(?:\(\s*(\d+)\s*\)|(\d+))\s*", RegexOptions.IgnoreCase)

    ' T-SQL -> PostgreSQL. Only text outside string literals is changed.
    Public Shared Function Translate(ByVal sql As String) As String
        If sql Is Nothing Then Return Nothing
        Dim m As Match = SpColumns.Match(sql)
        If m.Success Then
            Return "select table_catalog as ""TABLE_QUALIFIER"", table_schema as ""TABLE_OWNER"", table_name as ""TABLE_NAME"", " & _
                "column_name as ""COLUMN_NAME"", data_type as ""TYPE_NAME"", coalesce(character_maximum_length, numeric_precision) as ""PRECISION"", " & _
                "character_maximum_length as ""LENGTH"", numeric_scale as ""SCALE"", case is_nullable when 'YES' then 1 else 0 end as ""NULLABLE"", " & _
                "column_default as ""COLUMN_DEF"", ordinal_position as ""ORDINAL_POSITION"", is_nullable as ""IS_NULLABLE"" " & _
                "from information_schema.columns where table_schema = current_schema() and table_name = '" & m.Groups(1).Value.ToLowerInvariant() & "' order by ordinal_position"
        End If

        Dim limit As String = ""
        Dim code As String = ""
        Dim result As New System.Text.StringBuilder()
        For Each piece As Match In Pieces.Matches(sql)
            Dim s As String = piece.Value
            If s.StartsWith("'") Then
                ' 'C1' after "as" is a column alias in T-SQL.
                If Regex.IsMatch(code, "\bas\s*$", RegexOptions.IgnoreCase) AndAlso Regex.IsMatch(s, "^'\w+'$") Then
                    s = """" & s.Trim("'"c) & """"
                End If
            Else
                If result.Length = 0 Then
                    m = SelectTop.Match(s)
                    If m.Success Then
                        limit = " LIMIT " & m.Groups(2).Value & m.Groups(3).Value
                        s = m.Groups(1).Value & s.Substring(m.Length)
                    End If
                End If
                s = Regex.Replace(s, "\[(\w+)\]", "$1")
                s = Regex.Replace(s, "\b(nvarchar|nchar)\b", "varchar", RegexOptions.IgnoreCase)
                s = Regex.Replace(s, "\b(as\s+)(small)?datetime\b", "$1timestamp", RegexOptions.IgnoreCase)
                s = Regex.Replace(s, "\bIsNull\s*\(", "coalesce(", RegexOptions.IgnoreCase)
                s = Regex.Replace(s, "\bLike\b", "ILIKE", RegexOptions.IgnoreCase)
                code = s
            End If
            result.Append(s)
        Next
        If limit <> "" Then
            Return Regex.Replace(result.ToString(), "[\s;]*$", "") & limit
        End If
        Return result.ToString()
    End Function

    Public Shared Function Query(ByVal sql As String, ByVal ParamArray args() As Object) As DataTable
        Dim table As New DataTable()
        Using conn As NpgsqlConnection = Open(), cmd As NpgsqlCommand = MakeCommand(conn, sql, args), reader As NpgsqlDataReader = cmd.ExecuteReader()
            Dim plain As String = Regex.Replace(sql, "'(?:[^']|'')*'", "''")
            For i As Integer = 0 To reader.FieldCount - 1
                ' PostgreSQL folds names to lower case: give each column the spelling the SQL text uses.
                Dim name As String = reader.GetName(i)
                Dim found As Match = Regex.Match(plain, "(?<![\w@])" & Regex.Escape(name) & "(?!\w)", RegexOptions.IgnoreCase)
                If found.Success Then name = found.Value
                Dim unique As String = name
                Dim n As Integer = 0
                While table.Columns.Contains(unique)
                    n += 1
                    unique = name & n
                End While
                table.Columns.Add(unique, reader.GetFieldType(i))
            Next
            Dim values(reader.FieldCount - 1) As Object
            table.BeginLoadData()
            While reader.Read()
                reader.GetValues(values)
                table.LoadDataRow(values, True)
            End While
            table.EndLoadData()
        End Using
        Return table
    End Function

    ' Rows affected.
    Public Shared Function Execute(ByVal sql As String, ByVal ParamArray args() As Object) As Integer
        Using conn As NpgsqlConnection = Open(), cmd As NpgsqlCommand = MakeCommand(conn, sql, args)
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    ' First column of the first row: Nothing when there is no row, DBNull.Value for NULL.
    Public Shared Function Scalar(ByVal sql As String, ByVal ParamArray args() As Object) As Object
        Using conn As NpgsqlConnection = Open(), cmd As NpgsqlCommand = MakeCommand(conn, sql, args)
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Private Shared Function Open() As NpgsqlConnection
        Dim conn As New NpgsqlConnection(ConnectionString())
        conn.Open()
        Return conn
    End Function

    Private Shared Function ConnectionString() As String
        Dim setting As ConnectionStringSettings = ConfigurationManager.ConnectionStrings("Biz")
        If setting IsNot Nothing AndAlso setting.ConnectionString <> "" Then Return setting.ConnectionString
        Dim env As String = Environment.GetEnvironmentVariable("BIZ_DB")
        If env <> "" Then Return env
        Return "Host=127.0.0.1;Port=5432;Database=biz;Username=biz;Password=biz"
    End Function

    ' args(i) binds to @pi. Strings go as untyped literals, so PostgreSQL converts them to the
    ' column's type the way SQL Server converts a quoted value.
    Private Shared Function MakeCommand(ByVal conn As NpgsqlConnection, ByVal sql As String, ByVal args() As Object) As NpgsqlCommand
        Dim cmd As New NpgsqlCommand(Translate(sql), conn)
        If args IsNot Nothing Then
            For i As Integer = 0 To args.Length - 1
                Dim p As NpgsqlParameter = cmd.Parameters.AddWithValue("p" & i, If(args(i), DBNull.Value))
                If TypeOf args(i) Is String Then p.NpgsqlDbType = NpgsqlTypes.NpgsqlDbType.Unknown
            Next
        End If
        Return cmd
    End Function

End Class
