Imports System.Data.SqlClient

''' <summary>
''' The program's data layer on System.Data.SqlClient: one connection, and one command at a time.
''' A SqlException leaves here as a DataAccessLayerException, or as the subclass for its number,
''' with the SqlException inside.
''' </summary>
Friend NotInheritable Class SqlDataAccessLayer
    Implements IDisposable

    Private _connection As SqlConnection
    Private _command As SqlCommand

    Public Sub CreateConnection(connectionString As String)
        _connection = New SqlConnection(connectionString)
        Run(Sub() _connection.Open())
    End Sub

    ''' <summary>
    ''' Setting it starts a new command, so parameters added before are dropped. A name with no
    ''' spaces runs as a stored procedure, any other text as SQL text.
    ''' </summary>
    Public WriteOnly Property Query As String
        Set(value As String)
            If _command IsNot Nothing Then _command.Dispose()
            _command = New SqlCommand(value, _connection)
            _command.CommandType = If(value.Any(AddressOf Char.IsWhiteSpace), CommandType.Text, CommandType.StoredProcedure)
        End Set
    End Property

    Public Sub AddParameter(name As String, value As Object)
        _command.Parameters.AddWithValue(name, If(value, DBNull.Value))
    End Sub

    Public Function ExecuteDataTable() As DataTable
        Dim dt As New DataTable()
        Run(Sub()
                Using adapter As New SqlDataAdapter(_command)
                    adapter.Fill(dt)
                End Using
            End Sub)
        Return dt
    End Function

    Public Function ExecuteScalar() As Object
        Dim result As Object = Nothing
        Run(Sub() result = _command.ExecuteScalar())
        Return result
    End Function

    Public Sub ExecuteNonQuery()
        Run(Sub() _command.ExecuteNonQuery())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If _command IsNot Nothing Then _command.Dispose()
        If _connection IsNot Nothing Then _connection.Dispose()
    End Sub

    Private Shared Sub Run(action As Action)
        Try
            action()
        Catch ex As SqlException
            Select Case ex.Number
                Case 2627, 2601
                    Throw New DataAccessLayerUniqueConstraintException(ex.Message, ex)
                Case 547
                    Throw New DataAccessLayerForeignKeyException(ex.Message, ex)
                Case 1205
                    Throw New DataAccessLayerDeadLockException(ex.Message, ex)
                Case 18456
                    Throw New DataAccessLayerLoginException(ex.Message, ex)
                Case Else
                    Throw New DataAccessLayerException(ex.Message, ex)
            End Select
        End Try
    End Sub

End Class
