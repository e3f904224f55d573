' Stands in for the host's SQL Server database, which can't be had here: runs the host's SQL and
' its stored procedures on SQLite.
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Microsoft.Data.Sqlite

Friend Enum ColumnType
    Int
    Bit
    DateTime
    NVarChar
End Enum

Friend NotInheritable Class ResultSet
    Public ReadOnly Names As New List(Of String)
    Public ReadOnly Types As New List(Of ColumnType)
    Public ReadOnly Rows As New List(Of Object())
End Class

''' <summary>
''' What one batch or procedure gave: its result sets and the rows it changed (-1 for none).
''' </summary>
Friend NotInheritable Class Outcome
    Public ReadOnly Results As New List(Of ResultSet)
    Public RecordsAffected As Integer = -1
End Class

Friend NotInheritable Class Database
    Private ReadOnly _connectionString As String

    ''' <summary>
    ''' Creates the file from zalnevel.sql, beside the program, when it is missing.
    ''' </summary>
    Public Sub New(file As String)
        _connectionString = New SqliteConnectionStringBuilder With {.DataSource = file, .ForeignKeys = True}.ToString()
        If IO.File.Exists(file) Then Return
        Using connection = Open(), command = connection.CreateCommand()
            command.CommandText = IO.File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "zalnevel.sql"))
            command.ExecuteNonQuery()
        End Using
    End Sub

    Public Function Open() As SqliteConnection
        Dim connection As New SqliteConnection(_connectionString)
        connection.Open()
        Return connection
    End Function

    ''' <summary>
    ''' The plain translation that SQLite needs: no "dbo." prefixes, and the database's extended
    ''' properties read from their table.
    ''' </summary>
    Public Shared Function Translate(sql As String) As String
        sql = Regex.Replace(sql, "\bdbo\.", "", RegexOptions.IgnoreCase)
        Return Regex.Replace(sql, "fn_listextendedproperty\s*\(\s*('[^']*')[^)]*\)",
                             "(SELECT name, value FROM ExtendedProperties WHERE name = $1)", RegexOptions.IgnoreCase)
    End Function

    ''' <summary>
    ''' Runs a stored procedure as the statement that the script wrote for it.
    ''' </summary>
    Public Function ExecuteProcedure(connection As SqliteConnection, name As String, parameters As IEnumerable(Of KeyValuePair(Of String, Object))) As Outcome
        Dim body As Object
        Using command = connection.CreateCommand()
            command.CommandText = "SELECT Body FROM StandInProcedures WHERE Name = @name"
            command.Parameters.AddWithValue("@name", Translate(name))
            body = command.ExecuteScalar()
        End Using
        If body Is Nothing Then Throw New InvalidOperationException("Could not find stored procedure '" & name & "'.")
        Return Execute(connection, CStr(body), parameters)
    End Function

    Public Function Execute(connection As SqliteConnection, sql As String, parameters As IEnumerable(Of KeyValuePair(Of String, Object))) As Outcome
        Dim outcome As New Outcome()
        Using command = connection.CreateCommand()
            command.CommandText = Translate(sql)
            For Each parameter In parameters
                command.Parameters.AddWithValue(parameter.Key, parameter.Value)
            Next
            Using reader = command.ExecuteReader()
                Do
                    If reader.FieldCount > 0 Then outcome.Results.Add(ReadResult(reader))
                Loop While reader.NextResult()
                outcome.RecordsAffected = reader.RecordsAffected
            End Using
        End Using
        Return outcome
    End Function

    ''' <summary>
    ''' Types the columns from SQLite's declared types (or, for an expression, from the first
    ''' row's value).
    ''' </summary>
    Private Shared Function ReadResult(reader As SqliteDataReader) As ResultSet
        Dim result As New ResultSet()
        For i = 0 To reader.FieldCount - 1
            result.Names.Add(reader.GetName(i))
            Dim declared = reader.GetDataTypeName(i).ToUpperInvariant()
            result.Types.Add(If(declared.Contains("INT"), ColumnType.Int,
                             If(declared.Contains("BIT"), ColumnType.Bit,
                             If(declared.Contains("DATE"), ColumnType.DateTime, ColumnType.NVarChar))))
        Next
        While reader.Read()
            Dim row(reader.FieldCount - 1) As Object
            For i = 0 To reader.FieldCount - 1
                row(i) = If(reader.IsDBNull(i), Nothing, ToColumnValue(reader.GetValue(i), result.Types(i)))
            Next
            result.Rows.Add(row)
        End While
        Return result
    End Function

    Private Shared Function ToColumnValue(value As Object, type As ColumnType) As Object
        Select Case type
            Case ColumnType.Int : Return Convert.ToInt32(value, CultureInfo.InvariantCulture)
            Case ColumnType.Bit : Return Convert.ToInt64(value, CultureInfo.InvariantCulture) <> 0
            Case ColumnType.DateTime : Return Date.Parse(CStr(value), CultureInfo.InvariantCulture)
            Case Else : Return Convert.ToString(value, CultureInfo.InvariantCulture)
        End Select
    End Function

    ''' <summary>
    ''' SQLite's unique and foreign-key failures as SQL Server's numbers; anything else as 50000.
    ''' </summary>
    Public Shared Function ErrorNumber(ex As Exception) As Integer
        Dim sqlite = TryCast(ex, SqliteException)
        If sqlite Is Nothing Then Return 50000
        Select Case sqlite.SqliteExtendedErrorCode
            Case 2067, 1555 : Return 2627
            Case 787 : Return 547
            Case Else : Return 50000
        End Select
    End Function

End Class
