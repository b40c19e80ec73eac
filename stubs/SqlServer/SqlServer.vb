' Stand-in for Microsoft SQL Server, which cannot be had here. It listens on 127.0.0.1 at the port
' that it is given and speaks the part of the TDS protocol that Mono's System.Data.SqlClient uses:
' PRELOGIN (no encryption), LOGIN7 (no login is checked), SQL batches and sp_executesql RPC calls,
' answered with result sets, row counts and error tokens. Every statement goes to SQLite, its
' parameters bound by name; only scope_identity() and IDENTITY keys are rewritten for it. The
' database is made from the schema script when its file does not exist.
' Usage: SqlServer <port> <database file> <schema script>
Module SqlServer
    ' SQL_Latin1_General_CP1_CI_AS: varchar and text values travel in code page 1252.
    ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Dim Ansi As Encoding
    Dim ConnectionString As String

    Sub Main(ByVal args As String())
        Encoding.RegisterProvider(CodePagesEncodingProvider.Instance)
        Ansi = Encoding.GetEncoding(1252)
        ConnectionString = "Data Source=" & args(1)
        If Not File.Exists(args(1)) Then
            Using db As New SqliteConnection(ConnectionString), cmd As SqliteCommand = db.CreateCommand()
                db.Open()
                cmd.CommandText = ToSqlite(File.ReadAllText(args(2)))
                cmd.ExecuteNonQuery()
            End Using
        End If
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("SQL Server stand-in on 127.0.0.1:" & args(0) & ", database " & args(1))
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim worker As New Thread(Sub() Serve(client))
            worker.IsBackground = True
            worker.Start()
        Loop
    End Sub

    ' What SQLite lacks of the T-SQL that the site and the schema send.
    Function ToSqlite(ByVal sql As String) As String
        sql = Regex.Replace(sql, "\bscope_identity\(\)", "last_insert_rowid()", RegexOptions.IgnoreCase)
        Return Regex.Replace(sql, "\bINT\s+IDENTITY\s*(\(\s*\d+\s*,\s*\d+\s*\))?\s+PRIMARY\s+KEY",
                             "INTEGER PRIMARY KEY AUTOINCREMENT", RegexOptions.IgnoreCase)
    End Function

    Sub Serve(ByVal client As TcpClient)
        Using stream As NetworkStream = client.GetStream(), db As New SqliteConnection(ConnectionString)
            db.Open()
            Try
                Do
                    Dim type As Byte
                    Dim request As New BinaryReader(New MemoryStream(ReadMessage(stream, type)))
                    Dim reply As New BinaryWriter(New MemoryStream)
                    Try
                        Select Case type
                            Case &H12 ' PRELOGIN: VERSION, ENCRYPTION (not supported), INSTOPT, MARS (off)
                                reply.Write(New Byte() {0, 0, 21, 0, 6, 1, 0, 27, 0, 1, 2, 0, 28, 0, 1, 4, 0, 29, 0, 1, &HFF,
                                                        16, 0, 0, 0, 0, 0, 2, 0, 0})
                            Case &H10 ' LOGIN7: database and collation changes, LOGINACK for TDS 7.4
                                WriteToken(reply, &HE3, Bytes(1, "MelriVo", "master"))
                                WriteToken(reply, &HE3, Bytes(7, 5, Collation, 0))
                                WriteToken(reply, &HAD, Bytes(1, &H74, 0, 0, 4, "SQL Server stand-in", 16, 0, 0, 0))
                                WriteDone(reply, 0, 0, 0)
                            Case &H1 ' SQL batch
                                SkipHeaders(request)
                                Execute(db, reply, ReadChars(request, (request.BaseStream.Length - request.BaseStream.Position) \ 2),
                                        New List(Of KeyValuePair(Of String, Object)))
                            Case &H3 ' RPC
                                SkipHeaders(request)
                                CallProcedure(db, request, reply)
                            Case &H6 ' attention
                                ' An attention only gets a DONE with its acknowledgment bit: each
                                ' request has already been answered in full, so nothing is
                                ' cancelled, whereas SQL Server stops the running batch.
                                WriteDone(reply, &H20, 0, 0)
                            Case Else
                                Throw New NotSupportedException("The SQL Server stand-in takes no TDS messages of type " & type & ".")
                        End Select
                    Catch ex As Exception
                        ' Every failure comes back as error 50000, state 1, severity 16, with the
                        ' exception's message, whereas SQL Server reports each error with its own
                        ' number.
                        WriteToken(reply, &HAA, Bytes(BitConverter.GetBytes(50000), 1, 16, BitConverter.GetBytes(CUShort(ex.Message.Length)),
                                                      Encoding.Unicode.GetBytes(ex.Message), "MelriVo", "", BitConverter.GetBytes(1)))
                        WriteDone(reply, 2, 0, 0)
                    End Try
                    SendMessage(stream, CType(reply.BaseStream, MemoryStream).ToArray())
                Loop
            Catch ex As IOException
            End Try
        End Using
    End Sub

    ' One TDS message: the payloads of its packets, up to the one marked end of message.
    Function ReadMessage(ByVal stream As Stream, ByRef type As Byte) As Byte()
        Dim payload As New MemoryStream
        Dim header(7) As Byte
        Do
            stream.ReadExactly(header, 0, 8)
            type = header(0)
            Dim body(header(2) * 256 + header(3) - 9) As Byte
            stream.ReadExactly(body, 0, body.Length)
            payload.Write(body, 0, body.Length)
        Loop Until (header(1) And 1) = 1
        Return payload.ToArray()
    End Function

    ' Sent in packets of 4096 bytes at most, the size that the client reads before any is agreed.
    Sub SendMessage(ByVal stream As Stream, ByVal payload As Byte())
        Dim offset As Integer = 0
        Dim packetId As Integer = 1
        Do
            Dim size As Integer = Math.Min(4096 - 8, payload.Length - offset)
            Dim packet(size + 7) As Byte
            packet(0) = 4
            packet(1) = If(offset + size = payload.Length, 1, 0)
            packet(2) = (size + 8) >> 8
            packet(3) = (size + 8) And 255
            packet(6) = packetId And 255
            Array.Copy(payload, offset, packet, 8, size)
            stream.Write(packet, 0, packet.Length)
            offset += size
            packetId += 1
        Loop Until offset = payload.Length
    End Sub

    Sub SkipHeaders(ByVal request As BinaryReader)
        request.ReadBytes(request.ReadInt32() - 4)
    End Sub

    Function ReadChars(ByVal request As BinaryReader, ByVal count As Integer) As String
        Return Encoding.Unicode.GetString(request.ReadBytes(count * 2))
    End Function

    ' sp_executesql: the statement, the parameters' declarations, then the parameters.
    Sub CallProcedure(ByVal db As SqliteConnection, ByVal request As BinaryReader, ByVal reply As BinaryWriter)
        Dim nameLength As Integer = request.ReadUInt16()
        Dim name As String = If(nameLength = &HFFFF, "#" & request.ReadUInt16(), ReadChars(request, nameLength))
        request.ReadUInt16()
        Dim parameters As New List(Of KeyValuePair(Of String, Object))
        While request.BaseStream.Position < request.BaseStream.Length
            Dim parameterName As String = ReadChars(request, request.ReadByte())
            request.ReadByte()
            parameters.Add(New KeyValuePair(Of String, Object)(parameterName, ReadValue(request)))
        End While
        ' Only sp_executesql is run, named or given as procedure ID 10; SQL Server would run any
        ' stored procedure that exists.
        If name <> "#10" AndAlso String.Compare(name, "sp_executesql", True) <> 0 Then
            Throw New NotSupportedException("Could not find stored procedure '" & name & "'.")
        End If
        ' The declarations string at index 1 is skipped, so declared types are not checked and
        ' each value binds as read, whereas SQL Server converts values to the declared types.
        Execute(db, reply, parameters(0).Value, parameters.Skip(2))
    End Sub

    ' A parameter's TYPE_INFO and value, of the types that the site sends.
    Function ReadValue(ByVal request As BinaryReader) As Object
        Dim type As Byte = request.ReadByte()
        Select Case type
            Case &H26 ' int, bigint
                request.ReadByte()
                Select Case request.ReadByte()
                    Case 0 : Return DBNull.Value
                    Case 1 : Return CLng(request.ReadByte())
                    Case 2 : Return CLng(request.ReadInt16())
                    Case 4 : Return CLng(request.ReadInt32())
                    Case Else : Return request.ReadInt64()
                End Select
            Case &HA7, &HE7 ' varchar, nvarchar
                Dim maxLength As Integer = request.ReadUInt16()
                request.ReadBytes(5)
                If maxLength = &HFFFF Then Return Decode(ReadPlp(request), type = &HE7)
                Dim length As Integer = request.ReadUInt16()
                Return Decode(If(length = &HFFFF, Nothing, request.ReadBytes(length)), type = &HE7)
            Case &H23, &H63 ' text, ntext
                request.ReadInt32()
                request.ReadBytes(5)
                Dim length As Integer = request.ReadInt32()
                Return Decode(If(length = -1, Nothing, request.ReadBytes(length)), type = &H63)
        End Select
        Throw New NotSupportedException("The SQL Server stand-in takes no parameters of TDS type 0x" & type.ToString("X2") & ".")
    End Function

    Function ReadPlp(ByVal request As BinaryReader) As Byte()
        If request.ReadUInt64() = ULong.MaxValue Then Return Nothing
        Dim data As New MemoryStream
        Do
            Dim chunk As Integer = request.ReadInt32()
            If chunk = 0 Then Return data.ToArray()
            data.Write(request.ReadBytes(chunk), 0, chunk)
        Loop
    End Function

    Function Decode(ByVal data As Byte(), ByVal unicode As Boolean) As Object
        If data Is Nothing Then Return DBNull.Value
        Return If(unicode, Encoding.Unicode, Ansi).GetString(data)
    End Function

    Sub Execute(ByVal db As SqliteConnection, ByVal reply As BinaryWriter, ByVal sql As String,
                ByVal parameters As IEnumerable(Of KeyValuePair(Of String, Object)))
        Using cmd As SqliteCommand = db.CreateCommand()
            cmd.CommandText = ToSqlite(sql)
            For Each parameter In parameters
                cmd.Parameters.AddWithValue(parameter.Key, parameter.Value)
            Next
            Using rdr As SqliteDataReader = cmd.ExecuteReader()
                Do
                    If rdr.FieldCount > 0 Then WriteResult(reply, rdr)
                Loop While rdr.NextResult()
                ' One DONE closes the whole batch with the reader's count of changed rows, where
                ' SQL Server closes each statement with its own DONE token.
                WriteDone(reply, If(rdr.RecordsAffected >= 0, &H10, 0), &HC3, Math.Max(0, rdr.RecordsAffected))
            End Using
        End Using
    End Sub

    ' COLMETADATA, ROWs and DONE: integers as bigint, reals as float, blobs as varbinary(max) and
    ' the rest as nvarchar(max); a column takes the type of its first value that is not null.
    Sub WriteResult(ByVal reply As BinaryWriter, ByVal rdr As SqliteDataReader)
        Dim rows As New List(Of Object())
        While rdr.Read()
            Dim values(rdr.FieldCount - 1) As Object
            rdr.GetValues(values)
            rows.Add(values)
        End While
        Dim types(rdr.FieldCount - 1) As Type
        reply.Write(CByte(&H81))
        reply.Write(CUShort(rdr.FieldCount))
        For i As Integer = 0 To rdr.FieldCount - 1
            Dim column As Integer = i
            Dim sample As Object = rows.Select(Function(row) row(column)).FirstOrDefault(Function(value) Not IsDBNull(value))
            types(i) = If(sample IsNot Nothing, sample.GetType(),
                          If(rdr.GetDataTypeName(i).ToUpperInvariant().Contains("INT"), GetType(Long), GetType(String)))
            reply.Write(0)
            reply.Write(CUShort(1))
            If types(i) Is GetType(Long) Then
                reply.Write(New Byte() {&H26, 8})
            ElseIf types(i) Is GetType(Double) Then
                reply.Write(New Byte() {&H6D, 8})
            ElseIf types(i) Is GetType(Byte()) Then
                reply.Write(New Byte() {&HA5, &HFF, &HFF})
            Else
                reply.Write(New Byte() {&HE7, &HFF, &HFF})
                reply.Write(Collation)
            End If
            reply.Write(Bytes(rdr.GetName(i)))
        Next
        For Each row As Object() In rows
            reply.Write(CByte(&HD1))
            For i As Integer = 0 To row.Length - 1
                WriteValue(reply, types(i), row(i))
            Next
        Next
        WriteDone(reply, &H11, &HC1, rows.Count)
    End Sub

    Sub WriteValue(ByVal reply As BinaryWriter, ByVal type As Type, ByVal value As Object)
        If type Is GetType(Long) OrElse type Is GetType(Double) Then
            If IsDBNull(value) Then
                reply.Write(CByte(0))
            ElseIf type Is GetType(Long) Then
                reply.Write(CByte(8))
                reply.Write(CLng(value))
            Else
                reply.Write(CByte(8))
                reply.Write(CDbl(value))
            End If
        ElseIf IsDBNull(value) Then
            reply.Write(ULong.MaxValue)
        Else
            Dim data As Byte() = If(TypeOf value Is Byte(), value, Encoding.Unicode.GetBytes(CStr(value)))
            reply.Write(CLng(data.Length))
            If data.Length > 0 Then
                reply.Write(data.Length)
                reply.Write(data)
            End If
            reply.Write(0)
        End If
    End Sub

    Sub WriteDone(ByVal reply As BinaryWriter, ByVal status As Integer, ByVal command As Integer, ByVal count As Long)
        reply.Write(CByte(&HFD))
        reply.Write(CUShort(status))
        reply.Write(CUShort(command))
        reply.Write(count)
    End Sub

    Sub WriteToken(ByVal reply As BinaryWriter, ByVal token As Byte, ByVal body As Byte())
        reply.Write(token)
        reply.Write(CUShort(body.Length))
        reply.Write(body)
    End Sub

    ' Numbers as single bytes, byte arrays as they are, strings as B_VARCHAR (length, then UTF-16).
    Function Bytes(ByVal ParamArray parts As Object()) As Byte()
        Dim result As New List(Of Byte)
        For Each part As Object In parts
            If TypeOf part Is String Then
                result.Add(CByte(CStr(part).Length))
                result.AddRange(Encoding.Unicode.GetBytes(CStr(part)))
            ElseIf TypeOf part Is Byte() Then
                result.AddRange(CType(part, Byte()))
            Else
                result.Add(CByte(part))
            End If
        Next
        Return result.ToArray()
    End Function
End Module
