'Stand-in for SQL Server, which can't be had on this machine. It listens on localhost:1433, runs the
'SQL scripts named on its command line (split at GO lines) and serves SQL Server's wire protocol (TDS 7.4:
'PRELOGIN, LOGIN7, SQLBatch, RPC) to the program's client, handing the SQL to SQLite. A CREATE PROCEDURE
'is kept by its name; an RPC call of that name runs its body with the call's values bound as parameters.
Module SqlServer

    Private ReadOnly Db As New SqliteConnection("Data Source=:memory:")
    Private ReadOnly Procedures As New Dictionary(Of String, String())(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly Collation As Byte() = {&H9, &H4, &HD0, 0, &H34}

    Sub Main(args As String())
        Db.Open()
        For Each script In args
            For Each batch In Regex.Split(File.ReadAllText(script), "^\s*GO\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                Dim proc = Regex.Match(batch, "^\s*CREATE\s+PROC(?:EDURE)?\s+(\S+)(.*?)\bAS\b(.*)$", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
                If proc.Success Then
                    ' The procedure is only stored here, split into its parameter list and its
                    ' body, so its SQL is first checked when an RPC runs it, whereas SQL Server
                    ' parses a procedure when it is created.
                    Procedures(proc.Groups(1).Value) = {proc.Groups(2).Value, proc.Groups(3).Value}
                ElseIf batch.Trim() <> "" Then
                    Call New SqliteCommand(batch, Db).ExecuteNonQuery()
                End If
            Next
        Next
        Dim listener As New TcpListener(IPAddress.Loopback, 1433)
        listener.Start()
        Console.WriteLine("SQL Server stand-in listening on localhost:1433")
        Do
            Dim client = listener.AcceptTcpClient()
            Call New Threading.Thread(Sub() Serve(client)).Start()
        Loop
    End Sub

    Private Sub Serve(client As TcpClient)
        Using client
            Dim stream = client.GetStream()
            Try
                Do
                    Dim type As Byte
                    Dim message = ReadMessage(stream, type)
                    If message Is Nothing Then Exit Do
                    Select Case type
                        Case &H12 'PRELOGIN: version 16.0, encryption not supported
                            Send(stream, {0, 0, 11, 0, 6, 1, 0, 17, 0, 1, &HFF, 16, 0, 0, 0, 0, 0, 2})
                        Case &H10 'LOGIN7: any login is taken
                            Dim w As New BinaryWriter(New MemoryStream)
                            Dim name = Encoding.Unicode.GetBytes("SQL stand-in")
                            Token(w, &HAD, {1, &H74, 0, 0, 4, CByte(name.Length \ 2)}, name, {16, 0, 0, 0})
                            Token(w, &HE3, {7, 5}, Collation, {0})
                            Done(w, &HFD, 0, 0)
                            Send(stream, CType(w.BaseStream, MemoryStream).ToArray())
                        Case &H1 'SQLBatch
                            Dim skip = BitConverter.ToInt32(message, 0)
                            Send(stream, Execute(Encoding.Unicode.GetString(message, skip, message.Length - skip), Nothing, &HFD, &HFD))
                        Case &H3 'RPC
                            Send(stream, Rpc(message))
                    End Select
                Loop
            Catch ex As IOException
            End Try
        End Using
    End Sub

    Private Function Rpc(message As Byte()) As Byte()
        Dim pos = BitConverter.ToInt32(message, 0)
        Dim nameLength As Integer = BitConverter.ToUInt16(message, pos)
        Dim name = Encoding.Unicode.GetString(message, pos + 2, nameLength * 2)
        pos += 4 + nameLength * 2
        Dim values As New Dictionary(Of String, Object)
        While pos < message.Length
            Dim parameter = Encoding.Unicode.GetString(message, pos + 1, message(pos) * 2)
            pos += 2 + message(pos) * 2
            Dim type = message(pos)
            Select Case type
                Case &HA7 'BIGVARCHAR: max length, collation, length, bytes
                    Dim length As Integer = BitConverter.ToUInt16(message, pos + 8)
                    pos += 10
                    If length = &HFFFF Then
                        values(parameter) = DBNull.Value
                    Else
                        values(parameter) = Encoding.Latin1.GetString(message, pos, length)
                        pos += length
                    End If
                Case &H6F 'DATETIMN: days since 1900-01-01, then 1/300 seconds
                    Dim length = message(pos + 2)
                    pos += 3
                    values(parameter) = DBNull.Value
                    If length = 8 Then
                        values(parameter) = New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(message, pos)).AddMilliseconds(BitConverter.ToUInt32(message, pos + 4) * 10 / 3).ToString("yyyy-MM-dd HH:mm:ss.fff")
                        pos += 8
                    End If
                Case Else
                    Return ErrorReply("Parameter type 0x" & Hex(type) & " of " & parameter & " is not served", &HFE)
            End Select
        End While
        If Not Procedures.ContainsKey(name) Then Return ErrorReply("Could not find stored procedure '" & name & "'.", &HFE)
        'Parameters that the call leaves out default to NULL
        For Each declared As Match In Regex.Matches(Procedures(name)(0), "@\w+")
            ' SQL Server instead rejects a call that leaves out a parameter that has no default
            ' value.
            If Not values.ContainsKey(declared.Value) Then values(declared.Value) = DBNull.Value
        Next
        Return Execute(Procedures(name)(1), values, &HFF, &HFE)
    End Function

    'Runs the SQL in SQLite and answers with its result sets (NVARCHAR columns), or with an ERROR token.
    Private Function Execute(sql As String, values As Dictionary(Of String, Object), doneToken As Byte, lastToken As Byte) As Byte()
        Dim w As New BinaryWriter(New MemoryStream)
        Try
            SyncLock Db
                Dim command As New SqliteCommand(sql, Db)
                If values IsNot Nothing Then
                    For Each value In values
                        command.Parameters.AddWithValue(value.Key, value.Value)
                    Next
                End If
                Using reader = command.ExecuteReader()
                    Do
                        ' A statement without a result set writes no DONE token with a row count
                        ' here, so the client never learns how many rows an INSERT, UPDATE or
                        ' DELETE touched, unlike SQL Server without NOCOUNT.
                        If reader.FieldCount > 0 Then
                            w.Write(CByte(&H81))
                            w.Write(CUShort(reader.FieldCount))
                            For i = 0 To reader.FieldCount - 1
                                w.Write(0)
                                w.Write(CUShort(1))
                                w.Write(CByte(&HE7))
                                w.Write(CUShort(8000))
                                w.Write(Collation)
                                w.Write(CByte(reader.GetName(i).Length))
                                w.Write(Encoding.Unicode.GetBytes(reader.GetName(i)))
                            Next
                            Dim rows = 0L
                            While reader.Read()
                                w.Write(CByte(&HD1))
                                For i = 0 To reader.FieldCount - 1
                                    If reader.IsDBNull(i) Then
                                        w.Write(CUShort(&HFFFF))
                                    Else
                                        Dim text = Encoding.Unicode.GetBytes(Convert.ToString(reader.GetValue(i), Globalization.CultureInfo.InvariantCulture))
                                        w.Write(CUShort(text.Length))
                                        w.Write(text)
                                    End If
                                Next
                                rows += 1
                            End While
                            Done(w, doneToken, &H11, rows)
                        End If
                    Loop While reader.NextResult()
                End Using
            End SyncLock
            Done(w, lastToken, 0, 0)
        Catch ex As Exception
            Return ErrorReply(ex.Message, lastToken)
        End Try
        Return CType(w.BaseStream, MemoryStream).ToArray()
    End Function

    'An ERROR token (class 16) with the message, then the final DONE marked as error.
    Private Function ErrorReply(message As String, lastToken As Byte) As Byte()
        Dim w As New BinaryWriter(New MemoryStream)
        ' Every error goes out as number 50000, state 1, whatever its cause, where SQL Server
        ' sends its own number for each kind of error.
        Token(w, &HAA, BitConverter.GetBytes(50000), {1, 16}, BitConverter.GetBytes(CUShort(message.Length)), Encoding.Unicode.GetBytes(message), {0, 0}, BitConverter.GetBytes(1))
        Done(w, lastToken, 2, 0)
        Return CType(w.BaseStream, MemoryStream).ToArray()
    End Function

    Private Sub Token(w As BinaryWriter, type As Byte, ParamArray parts As Byte()())
        w.Write(type)
        w.Write(CUShort(parts.Sum(Function(part) part.Length)))
        For Each part In parts
            w.Write(part)
        Next
    End Sub

    Private Sub Done(w As BinaryWriter, type As Byte, status As UShort, rows As Long)
        w.Write(type)
        w.Write(status)
        w.Write(CUShort(0))
        w.Write(rows)
    End Sub

    'A TDS message: packets of an 8-byte header and their data, up to the one marked end of message.
    Private Function ReadMessage(stream As Stream, ByRef type As Byte) As Byte()
        Dim message As New MemoryStream
        Dim header(7) As Byte
        Do
            If Not ReadAll(stream, header) Then Return Nothing
            type = header(0)
            Dim data((header(2) * 256 + header(3)) - 9) As Byte
            If Not ReadAll(stream, data) Then Return Nothing
            message.Write(data, 0, data.Length)
        Loop Until (header(1) And 1) = 1
        Return message.ToArray()
    End Function

    Private Function ReadAll(stream As Stream, buffer As Byte()) As Boolean
        Dim done = 0
        While done < buffer.Length
            Dim count = stream.Read(buffer, done, buffer.Length - done)
            If count = 0 Then Return False
            done += count
        End While
        Return True
    End Function

    Private Sub Send(stream As Stream, data As Byte())
        Dim offset = 0
        Do
            Dim size = Math.Min(4088, data.Length - offset)
            Dim last = offset + size = data.Length
            stream.Write({4, CByte(If(last, 1, 0)), CByte((size + 8) \ 256), CByte((size + 8) Mod 256), 0, 0, 1, 0}, 0, 8)
            stream.Write(data, offset, size)
            offset += size
            If last Then Exit Do
        Loop
    End Sub

End Module
