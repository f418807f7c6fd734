' SQL Server stand-in for DataTest; it is not SQL Server. It listens on 127.0.0.1 (port 1433 unless
' a second argument names another), speaks the part of SQL Server's TDS protocol that
' System.Data.SqlClient uses, and hands every statement to SQLite (Mono.Data.Sqlite) on the database
' file named by the first argument. A new file gets src/Schema.sql first.
' Usage: mono SqlServer.exe <database file> [port]
Module SqlServer

    Private Const PacketSize As Integer = 4096
    ' SQL_Latin1_General_CP1_CI_AS
    Private ReadOnly Collation() As Byte = {&H9, &H4, &HD0, &H0, &H34}
    Private ReadOnly BaseDate As New DateTime(1900, 1, 1)
    Private m_db As SqliteConnection

    Sub Main(ByVal args() As String)
        Dim isNew As Boolean = Not File.Exists(args(0))
        m_db = New SqliteConnection("Data Source=" & args(0))
        m_db.Open()
        If isNew Then
            Dim schema As String = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Schema.sql"))
            ' SQLite's rowid alias stands in for an identity column.
            schema = Text.RegularExpressions.Regex.Replace(schema, "\bint\s+IDENTITY\s*\(\s*1\s*,\s*1\s*\)", "INTEGER", Text.RegularExpressions.RegexOptions.IgnoreCase)
            Using oCommand As New SqliteCommand(schema, m_db)
                oCommand.ExecuteNonQuery()
            End Using
        End If
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, If(args.Length > 1, CInt(args(1)), 1433))
        listener.Start()
        Console.WriteLine("Listening on " & listener.LocalEndpoint.ToString())
        Do
            Dim worker As New Threading.Thread(AddressOf Serve)
            worker.IsBackground = True
            worker.Start(listener.AcceptTcpClient())
        Loop
    End Sub

    ' One client connection: each request message gets one reply message.
    Private Sub Serve(ByVal client As Object)
        Using client
            Dim stream As Stream = client.GetStream()
            Try
                Do
                    Dim type As Byte
                    Dim payload() As Byte = ReadMessage(stream, type)
                    If payload Is Nothing Then Exit Do
                    Dim reply As New MemoryStream
                    Dim w As New BinaryWriter(reply)
                    Select Case type
                        Case &H12 : PreLogin(w)
                        Case &H10 : Login(w, payload)
                        Case 1 : Execute(w, Encoding.Unicode.GetString(payload, BitConverter.ToInt32(payload, 0), payload.Length - BitConverter.ToInt32(payload, 0)), New Dictionary(Of String, Object), False)
                        Case 3 : Rpc(w, payload)
                        Case 6 : Done(w, &HFD, &H20, 0, 0)
                        Case Else : Throw New NotSupportedException("TDS packet type " & type)
                    End Select
                    Send(stream, reply.ToArray())
                Loop
            Catch ex As Exception
                Console.WriteLine(ex.Message)
            End Try
        End Using
    End Sub

    ' Reads the packets of one message; Nothing when the client has closed the connection.
    Private Function ReadMessage(ByVal stream As Stream, ByRef type As Byte) As Byte()
        Dim message As New MemoryStream
        Do
            Dim header() As Byte = ReadExactly(stream, 8)
            If header Is Nothing Then Return Nothing
            type = header(0)
            Dim body() As Byte = ReadExactly(stream, header(2) * 256 + header(3) - 8)
            If body Is Nothing Then Return Nothing
            message.Write(body, 0, body.Length)
            If (header(1) And 1) = 1 Then Return message.ToArray()
        Loop
    End Function

    Private Function ReadExactly(ByVal stream As Stream, ByVal count As Integer) As Byte()
        Dim data(count - 1) As Byte
        Dim done As Integer = 0
        While done < count
            Dim n As Integer = stream.Read(data, done, count - done)
            If n = 0 Then Return Nothing
            done += n
        End While
        Return data
    End Function

    ' Sends a reply as tabular-result packets of at most PacketSize bytes.
    Private Sub Send(ByVal stream As Stream, ByVal data() As Byte)
        Dim offset As Integer = 0
        Dim packetId As Integer = 1
        Do
            Dim size As Integer = Math.Min(data.Length - offset, PacketSize - 8)
            Dim isLast As Boolean = offset + size = data.Length
            Dim header() As Byte = {4, If(isLast, 1, 0), (size + 8) \ 256, (size + 8) Mod 256, 0, 0, packetId Mod 256, 0}
            stream.Write(header, 0, 8)
            stream.Write(data, offset, size)
            offset += size
            packetId += 1
            If isLast Then Exit Do
        Loop
    End Sub

    ' Version 12.0.2000 and encryption NOT_SUP, which keeps the whole connection in clear.
    Private Sub PreLogin(ByVal w As BinaryWriter)
        w.Write(New Byte() {0, 0, 11, 0, 6, 1, 0, 17, 0, 1, &HFF, 12, 0, 7, &HD0, 0, 0, 2})
    End Sub

    ' Accepts any login: the database it names, packet size, collation, LOGINACK for TDS 7.4.
    Private Sub Login(ByVal w As BinaryWriter, ByVal payload() As Byte)
        Dim database As String = Encoding.Unicode.GetString(payload, BitConverter.ToUInt16(payload, 68), 2 * BitConverter.ToUInt16(payload, 70))
        WriteToken(w, &HE3, Sub(b)
                                b.Write(CByte(1)) : WriteBVarchar(b, database) : WriteBVarchar(b, "master")
                            End Sub)
        WriteToken(w, &HE3, Sub(b)
                                ' Both the old and the new packet size are reported as PacketSize
                                ' whatever the login asked for, where SQL Server takes up the size
                                ' the client requests.
                                b.Write(CByte(4)) : WriteBVarchar(b, PacketSize.ToString()) : WriteBVarchar(b, PacketSize.ToString())
                            End Sub)
        WriteToken(w, &HE3, Sub(b)
                                b.Write(CByte(7)) : b.Write(CByte(5)) : b.Write(Collation) : b.Write(CByte(0))
                            End Sub)
        WriteToken(w, &HAD, Sub(b)
                                b.Write(New Byte() {1, &H74, 0, 0, 4}) : WriteBVarchar(b, "SqlServer stand-in") : b.Write(New Byte() {12, 0, 7, &HD0})
                            End Sub)
        Done(w, &HFD, 0, 0, 0)
    End Sub

    ' sp_executesql: the statement, the parameter declarations, then the parameters' values.
    Private Sub Rpc(ByVal w As BinaryWriter, ByVal payload() As Byte)
        Dim r As New BinaryReader(New MemoryStream(payload))
        r.ReadBytes(r.ReadInt32() - 4)
        Dim nameLength As Integer = r.ReadUInt16()
        ' The procedure's name or ID is read past without a check, so every RPC runs as
        ' sp_executesql, where SQL Server runs the procedure the request names.
        If nameLength = &HFFFF Then r.ReadUInt16() Else r.ReadBytes(2 * nameLength)
        r.ReadUInt16()
        Dim values As New List(Of Object)
        Dim parameters As New Dictionary(Of String, Object)
        While r.BaseStream.Position < r.BaseStream.Length
            Dim name As String = Encoding.Unicode.GetString(r.ReadBytes(2 * r.ReadByte()))
            r.ReadByte()
            values.Add(ReadValue(r))
            ' The second value, the declarations, is kept but never used, so no value is converted
            ' to its declared type as SQL Server does before running the statement.
            If values.Count > 2 Then parameters(name) = values(values.Count - 1)
        End While
        Execute(w, CStr(values(0)), parameters, True)
        w.Write(CByte(&H79)) : w.Write(0)
        Done(w, &HFE, 0, 0, 0)
    End Sub

    ' One parameter value (TYPE_INFO then the value) as SQLite stores it.
    Private Function ReadValue(ByVal r As BinaryReader) As Object
        Dim type As Byte = r.ReadByte()
        Select Case type
            Case &H26, &H68, &H6F
                r.ReadByte()
                Dim data() As Byte = r.ReadBytes(r.ReadByte())
                Select Case If(data.Length = 0, 0, type)
                    Case 0 : Return DBNull.Value
                    Case &H6F : Return FormatDate(BaseDate.AddDays(BitConverter.ToInt32(data, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(data, 4) * 10 / 3.0)))
                    Case Else
                        If data.Length = 8 Then Return BitConverter.ToInt64(data, 0)
                        If data.Length = 4 Then Return BitConverter.ToInt32(data, 0)
                        If data.Length = 2 Then Return BitConverter.ToInt16(data, 0)
                        Return data(0)
                End Select
            Case &HE7
                r.ReadUInt16() : r.ReadBytes(5)
                Dim length As Integer = r.ReadUInt16()
                If length = &HFFFF Then Return DBNull.Value
                Return Encoding.Unicode.GetString(r.ReadBytes(length))
            Case Else
                Throw New NotSupportedException("TDS type " & type)
        End Select
    End Function

    ' A datetime is stored in this one text form, so that a value read and sent back compares equal.
    Private Function FormatDate(ByVal value As DateTime) As String
        Return value.ToString("yyyy-MM-dd HH:mm:ss.fff", Globalization.CultureInfo.InvariantCulture)
    End Function

    ' Runs each statement of the batch on SQLite: a SELECT answers with its rows, any other with the
    ' rows it affected; a statement that SQLite refuses ends the batch with an ERROR token.
    Private Sub Execute(ByVal w As BinaryWriter, ByVal sql As String, ByVal parameters As Dictionary(Of String, Object), ByVal inProc As Boolean)
        Dim statements As List(Of String) = SplitStatements(sql)
        Dim doneToken As Byte = If(inProc, &HFF, &HFD)
        SyncLock m_db
            For i As Integer = 0 To statements.Count - 1
                Dim more As Integer = If(inProc OrElse i < statements.Count - 1, 1, 0)
                Try
                    ' @@IDENTITY becomes last_insert_rowid(), which belongs to the one SQLite
                    ' connection that all clients share, whereas SQL Server keeps @@IDENTITY for
                    ' each session.
                    Using oCommand As New SqliteCommand(statements(i).Replace("@@IDENTITY", "last_insert_rowid()"), m_db)
                        For Each parameter As KeyValuePair(Of String, Object) In parameters
                            If statements(i).Contains(parameter.Key) Then oCommand.Parameters.AddWithValue(parameter.Key, parameter.Value)
                        Next
                        Using reader As SqliteDataReader = oCommand.ExecuteReader()
                            If reader.FieldCount > 0 Then
                                Done(w, doneToken, more Or &H10, &HC1, WriteRows(w, reader))
                            Else
                                Done(w, doneToken, more Or &H10, CurCmd(statements(i)), reader.RecordsAffected)
                            End If
                        End Using
                    End Using
                Catch ex As SqliteException
                    WriteToken(w, &HAA, Sub(b)
                                            ' Every SqliteException goes out as number 50000,
                                            ' state 1, class 16, where SQL Server sends each
                                            ' error's own number, state and severity.
                                            b.Write(50000) : b.Write(CByte(1)) : b.Write(CByte(16))
                                            b.Write(CUShort(ex.Message.Length)) : b.Write(Encoding.Unicode.GetBytes(ex.Message))
                                            WriteBVarchar(b, "SqlServer") : WriteBVarchar(b, "") : b.Write(1)
                                        End Sub)
                    Done(w, doneToken, If(inProc, 1, 0) Or 2, 0, 0)
                    Exit For
                End Try
            Next
        End SyncLock
    End Sub

    Private Function SplitStatements(ByVal sql As String) As List(Of String)
        Dim statements As New List(Of String)
        Dim start As Integer = 0
        Dim quoted As Boolean = False
        For i As Integer = 0 To sql.Length
            If i = sql.Length OrElse (sql(i) = ";"c AndAlso Not quoted) Then
                If sql.Substring(start, i - start).Trim() <> "" Then statements.Add(sql.Substring(start, i - start))
                start = i + 1
            ElseIf sql(i) = "'"c Then
                quoted = Not quoted
            End If
        Next
        Return statements
    End Function

    Private Function CurCmd(ByVal statement As String) As Integer
        Select Case statement.TrimStart().Split(" "c)(0).ToUpperInvariant()
            Case "INSERT" : Return &HC3
            Case "DELETE" : Return &HC4
            Case "UPDATE" : Return &HC5
            Case Else : Return 0
        End Select
    End Function

    ' COLMETADATA from the columns' declared SQL types, then a ROW token a row; returns the count.
    Private Function WriteRows(ByVal w As BinaryWriter, ByVal reader As SqliteDataReader) As Long
        Dim types(reader.FieldCount - 1) As Byte
        w.Write(CByte(&H81)) : w.Write(CUShort(reader.FieldCount))
        For i As Integer = 0 To reader.FieldCount - 1
            Dim declared As String = reader.GetDataTypeName(i).ToLowerInvariant()
            w.Write(0) : w.Write(CUShort(1))
            If declared.Contains("int") Then
                ' Any declared type containing int, bigint included, goes out as a 4-byte integer,
                ' where SQL Server sends bigint in 8 bytes.
                types(i) = &H26 : w.Write(New Byte() {&H26, 4})
            ElseIf declared = "bit" Then
                types(i) = &H68 : w.Write(New Byte() {&H68, 1})
            ElseIf declared.Contains("date") Then
                types(i) = &H6F : w.Write(New Byte() {&H6F, 8})
            Else
                ' Every other declared type goes out as a Unicode string column, where SQL Server
                ' sends each column's own type.
                types(i) = &HE7 : w.Write(CByte(&HE7)) : w.Write(CUShort(8000)) : w.Write(Collation)
            End If
            WriteBVarchar(w, reader.GetName(i))
        Next
        Dim count As Long = 0
        While reader.Read()
            count += 1
            w.Write(CByte(&HD1))
            For i As Integer = 0 To reader.FieldCount - 1
                Dim value As Object = reader.GetValue(i)
                If TypeOf value Is DBNull Then
                    If types(i) = &HE7 Then w.Write(CUShort(&HFFFF)) Else w.Write(CByte(0))
                ElseIf types(i) = &H26 Then
                    w.Write(CByte(4)) : w.Write(CInt(value))
                ElseIf types(i) = &H68 Then
                    w.Write(CByte(1)) : w.Write(CByte(If(CBool(value), 1, 0)))
                ElseIf types(i) = &H6F Then
                    Dim d As DateTime = If(TypeOf value Is String, DateTime.Parse(value, Globalization.CultureInfo.InvariantCulture), value)
                    w.Write(CByte(8)) : w.Write((d.Date - BaseDate).Days) : w.Write(CUInt(Math.Round(d.TimeOfDay.Ticks * 300.0 / TimeSpan.TicksPerSecond)))
                Else
                    Dim data() As Byte = Encoding.Unicode.GetBytes(CStr(value))
                    w.Write(CUShort(data.Length)) : w.Write(data)
                End If
            Next
        End While
        Return count
    End Function

    Private Sub Done(ByVal w As BinaryWriter, ByVal token As Byte, ByVal status As Integer, ByVal command As Integer, ByVal count As Long)
        w.Write(token) : w.Write(CUShort(status)) : w.Write(CUShort(command)) : w.Write(count)
    End Sub

    Private Sub WriteToken(ByVal w As BinaryWriter, ByVal token As Byte, ByVal body As Action(Of BinaryWriter))
        Dim data As New MemoryStream
        body(New BinaryWriter(data))
        w.Write(token) : w.Write(CUShort(data.Length)) : w.Write(data.ToArray())
    End Sub

    Private Sub WriteBVarchar(ByVal w As BinaryWriter, ByVal value As String)
        w.Write(CByte(value.Length)) : w.Write(Encoding.Unicode.GetBytes(value))
    End Sub

End Module
