' Stands in for the host's SQL Server database, which can't be had here: the TDS side of one
' client connection (prelogin, login, SQL batches and RPC calls).
Imports System.Globalization
Imports System.Net.Sockets
Imports Microsoft.Data.Sqlite

Friend NotInheritable Class TdsSession
    Private Const MaxPacket As Integer = 8000
    Private Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Private Shared ReadOnly BaseDate As New Date(1900, 1, 1)

    Private ReadOnly _client As TcpClient
    Private ReadOnly _database As Database
    Private _stream As NetworkStream

    Public Sub New(client As TcpClient, database As Database)
        _client = client
        _database = database
    End Sub

    Public Sub Run()
        Try
            Using client = _client, connection = _database.Open()
                _stream = client.GetStream()
                Do
                    Dim type As Byte
                    Dim payload = ReadMessage(type)
                    If payload Is Nothing Then Exit Do
                    ' Any other message type gets no reply at all, unlike SQL Server. An attention
                    ' (06) or a transaction-manager request (0E) from the client is ignored here,
                    ' so a cancelled command or a BeginTransaction waits for an answer that never
                    ' comes.
                    Select Case type
                        Case &H12 : Send(PreloginReply())
                        Case &H10 : Send(LoginReply())
                        Case &H1 : Send(Respond(connection, payload, False))
                        Case &H3 : Send(Respond(connection, payload, True))
                    End Select
                Loop
            End Using
        Catch ex As IOException
        End Try
    End Sub

#Region " Packets "

    ''' <summary>
    ''' Reads the packets of one message up to the one whose status carries end-of-message (01).
    ''' Nothing when the client has gone.
    ''' </summary>
    Private Function ReadMessage(ByRef type As Byte) As Byte()
        Dim message As New MemoryStream()
        Dim header(7) As Byte
        Do
            If Not ReadExactly(header) Then Return Nothing
            type = header(0)
            Dim body((header(2) * 256 + header(3)) - 9) As Byte
            If Not ReadExactly(body) Then Return Nothing
            message.Write(body, 0, body.Length)
            If (header(1) And 1) = 1 Then Return message.ToArray()
        Loop
    End Function

    Private Function ReadExactly(buffer As Byte()) As Boolean
        Dim read = 0
        While read < buffer.Length
            Dim n = _stream.Read(buffer, read, buffer.Length - read)
            If n = 0 Then Return False
            read += n
        End While
        Return True
    End Function

    Private Sub Send(message As Byte())
        Dim offset = 0
        Dim packetId As Byte = 1
        Do
            Dim size = Math.Min(MaxPacket - 8, message.Length - offset)
            Dim last = offset + size = message.Length
            Dim length = size + 8
            Dim header As Byte() = {&H4, If(last, CByte(1), CByte(0)), CByte(length >> 8), CByte(length And &HFF), 0, 0, packetId, 0}
            _stream.Write(header, 0, 8)
            _stream.Write(message, offset, size)
            offset += size
            packetId = CByte((packetId + 1) And &HFF)
            If last Then Exit Do
        Loop
    End Sub

#End Region

#Region " Prelogin and login "

    ''' <summary>
    ''' VERSION and ENCRYPTION = 02 (not supported), so the client does not start TLS.
    ''' </summary>
    Private Shared Function PreloginReply() As Byte()
        Return {&H0, &H0, 11, &H0, 6, &H1, &H0, 17, &H0, 1, &HFF, &H10, &H0, &H10, &H0, &H0, &H0, &H2}
    End Function

    ''' <summary>
    ''' Any user is let in: ENVCHANGE collation, LOGINACK, DONE.
    ''' </summary>
    Private Shared Function LoginReply() As Byte()
        Dim w As New BinaryWriter(New MemoryStream())
        w.Write(New Byte() {&HE3, &H8, &H0, &H7, &H5})
        w.Write(Collation)
        w.Write(CByte(0))
        Dim name = Encoding.Unicode.GetBytes("ZalnevelDb")
        w.Write(CByte(&HAD))
        w.Write(CUShort(1 + 4 + 1 + name.Length + 4))
        w.Write(New Byte() {&H1, &H74, &H0, &H0, &H4, CByte(name.Length \ 2)})
        w.Write(name)
        w.Write(New Byte() {&H10, &H0, &H10, &H0})
        WriteDone(w, &HFD, 0, 0, 0)
        Return DirectCast(w.BaseStream, MemoryStream).ToArray()
    End Function

#End Region

#Region " Requests "

    ''' <summary>
    ''' Runs a SQL batch or an RPC call and writes its results, or an ERROR token if it fails.
    ''' </summary>
    Private Function Respond(connection As SqliteConnection, payload As Byte(), isRpc As Boolean) As Byte()
        Dim w As New BinaryWriter(New MemoryStream())
        Dim doneToken As Byte = If(isRpc, CByte(&HFE), CByte(&HFD))
        Try
            Dim position = BitConverter.ToInt32(payload, 0)
            Dim outcome As Outcome
            If isRpc Then
                ' A name length of FFFF is followed by a procedure id: 10 is sp_executesql, SQL text
                ' with parameters, whose first two parameters are the text and its declarations.
                Dim nameLength = BitConverter.ToUInt16(payload, position)
                Dim name As String = Nothing
                If nameLength = &HFFFF Then
                    If BitConverter.ToUInt16(payload, position + 2) <> 10 Then Throw New NotSupportedException("Only sp_executesql is called by id.")
                    position += 4
                Else
                    name = Encoding.Unicode.GetString(payload, position + 2, nameLength * 2)
                    position += 2 + nameLength * 2
                End If
                Dim parameters = ReadParameters(payload, position + 2)
                If name Is Nothing Then
                    outcome = _database.Execute(connection, CStr(parameters(0).Value), parameters.Skip(2))
                Else
                    outcome = _database.ExecuteProcedure(connection, name, parameters)
                End If
            Else
                outcome = _database.Execute(connection, Encoding.Unicode.GetString(payload, position, payload.Length - position), {})
            End If
            Dim inner As Byte = If(isRpc, CByte(&HFF), CByte(&HFD))
            For Each result In outcome.Results
                WriteResult(w, result)
                WriteDone(w, inner, &H11, &HC1, result.Rows.Count)
            Next
            If isRpc Then
                If outcome.RecordsAffected >= 0 Then WriteDone(w, inner, &H11, &HC3, outcome.RecordsAffected)
                ' The return status is always 0, whatever the procedure did, unlike SQL Server,
                ' which sends the procedure's RETURN value.
                w.Write(CByte(&H79))
                w.Write(0)
                WriteDone(w, doneToken, 0, 0, 0)
            ElseIf outcome.RecordsAffected >= 0 Then
                WriteDone(w, doneToken, &H10, &HC3, outcome.RecordsAffected)
            Else
                WriteDone(w, doneToken, 0, 0, 0)
            End If
        Catch ex As Exception When TypeOf ex IsNot IOException
            w = New BinaryWriter(New MemoryStream())
            WriteError(w, Database.ErrorNumber(ex), ex.Message)
            WriteDone(w, doneToken, &H2, 0, 0)
        End Try
        Return DirectCast(w.BaseStream, MemoryStream).ToArray()
    End Function

    ''' <summary>
    ''' The RPC's parameters, back to back to the end of the message: int, bit, nvarchar and
    ''' datetime, each bound by its @name (a datetime as SQLite text).
    ''' </summary>
    Private Shared Function ReadParameters(payload As Byte(), position As Integer) As List(Of KeyValuePair(Of String, Object))
        Dim parameters As New List(Of KeyValuePair(Of String, Object))
        While position < payload.Length
            Dim nameLength = payload(position)
            Dim name = Encoding.Unicode.GetString(payload, position + 1, nameLength * 2)
            ' The status byte after the name is skipped unread, so an OUTPUT parameter is bound
            ' like an input and, unlike SQL Server, its value never comes back.
            position += 1 + nameLength * 2 + 1
            Dim type = payload(position)
            Dim value As Object = DBNull.Value
            Select Case type
                Case &H26, &H68
                    Dim length = payload(position + 2)
                    position += 3
                    If length > 0 Then
                        Dim number As Long = 0
                        For i = length - 1 To 0 Step -1
                            number = (number << 8) Or payload(position + i)
                        Next
                        If length < 8 AndAlso type = &H26 AndAlso (payload(position + length - 1) And &H80) <> 0 Then number -= 1L << (8 * length)
                        value = number
                    End If
                    position += length
                Case &HE7
                    Dim length = BitConverter.ToUInt16(payload, position + 8)
                    position += 10
                    If length <> &HFFFF Then
                        value = Encoding.Unicode.GetString(payload, position, length)
                        position += length
                    End If
                Case &H6F
                    Dim length = payload(position + 2)
                    position += 3
                    If length = 8 Then
                        Dim days = BitConverter.ToInt32(payload, position)
                        Dim ticks = BitConverter.ToUInt32(payload, position + 4)
                        ' Unlike SQL Server, which keeps a datetime to 1/300 second, only whole
                        ' seconds survive here: the ticks are floored to seconds, so 450 ticks
                        ' gives 1 second and the rest is dropped.
                        value = BaseDate.AddDays(days).AddSeconds(Math.Floor(ticks / 300.0)).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
                    End If
                    position += length
                Case Else
                    Throw New NotSupportedException("Parameter " & name & " has a type this server does not read: 0x" & type.ToString("X2"))
            End Select
            parameters.Add(New KeyValuePair(Of String, Object)(name, value))
        End While
        Return parameters
    End Function

#End Region

#Region " Tokens "

    Private Shared Sub WriteResult(w As BinaryWriter, result As ResultSet)
        w.Write(CByte(&H81))
        w.Write(CUShort(result.Names.Count))
        For i = 0 To result.Names.Count - 1
            w.Write(0)
            w.Write(CUShort(1))
            Select Case result.Types(i)
                Case ColumnType.Int : w.Write(New Byte() {&H26, 4})
                Case ColumnType.Bit : w.Write(New Byte() {&H68, 1})
                Case ColumnType.DateTime : w.Write(New Byte() {&H6F, 8})
                Case Else
                    w.Write(New Byte() {&HE7, &H40, &H1F})
                    w.Write(Collation)
            End Select
            WriteBVarChar(w, result.Names(i))
        Next
        For Each row In result.Rows
            w.Write(CByte(&HD1))
            For i = 0 To row.Length - 1
                Dim value = row(i)
                Select Case result.Types(i)
                    Case ColumnType.Int
                        If value Is Nothing Then w.Write(CByte(0)) Else w.Write(CByte(4)) : w.Write(CInt(value))
                    Case ColumnType.Bit
                        If value Is Nothing Then w.Write(CByte(0)) Else w.Write(CByte(1)) : w.Write(CBool(value))
                    Case ColumnType.DateTime
                        If value Is Nothing Then
                            w.Write(CByte(0))
                        Else
                            Dim d = CDate(value)
                            w.Write(CByte(8))
                            w.Write((d.Date - BaseDate).Days)
                            w.Write(CUInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3)))
                        End If
                    Case Else
                        If value Is Nothing Then
                            w.Write(&HFFFFUS)
                        Else
                            Dim bytes = Encoding.Unicode.GetBytes(CStr(value))
                            w.Write(CUShort(bytes.Length))
                            w.Write(bytes)
                        End If
                End Select
            Next
        Next
    End Sub

    Private Shared Sub WriteDone(w As BinaryWriter, token As Byte, status As UShort, command As UShort, count As Long)
        w.Write(token)
        w.Write(status)
        w.Write(command)
        w.Write(count)
    End Sub

    ''' <summary>
    ''' ERROR, class 16: the client throws a SqlException with this number.
    ''' </summary>
    Private Shared Sub WriteError(w As BinaryWriter, number As Integer, message As String)
        Dim text = Encoding.Unicode.GetBytes(message)
        Dim server = Encoding.Unicode.GetBytes("ZalnevelDb")
        w.Write(CByte(&HAA))
        w.Write(CUShort(4 + 1 + 1 + 2 + text.Length + 1 + server.Length + 1 + 4))
        w.Write(number)
        w.Write(CByte(1))
        w.Write(CByte(16))
        w.Write(CUShort(message.Length))
        w.Write(text)
        WriteBVarChar(w, "ZalnevelDb")
        w.Write(CByte(0))
        w.Write(0)
    End Sub

    Private Shared Sub WriteBVarChar(w As BinaryWriter, text As String)
        w.Write(CByte(text.Length))
        w.Write(Encoding.Unicode.GetBytes(text))
    End Sub

#End Region

End Class
