' Stand-in for Microsoft SQL Server, which cannot run here: a console program that speaks enough of
' TDS 7.4 for System.Data.SqlClient (no encryption, any login accepted) and runs each SQL batch and
' sp_executesql call on one in-memory SQLite database, loaded at its start from the .sql files that
' its command line names. Usage: mono SqlServer.exe [port] file.sql ... (the port is 1433 by default)
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports Mono.Data.Sqlite

''' <summary>
''' Each client gets its own background thread, but every batch of every connection runs one at a
''' time under a lock on a single shared SQLite connection, so one slow statement holds up all
''' others. SQL Server runs them side by side. Column types in a reply are inferred from the values
''' returned rather than taken from a table's schema.
''' </summary>
Module SqlServer
    Private ReadOnly Database As New SqliteConnection("Data Source=:memory:")

    Sub Main(args As String())
        Dim port As Integer = 1433
        Database.Open()
        For Each arg As String In args
            If IsNumeric(arg) Then
                port = CInt(arg)
            Else
                Using cmd As New SqliteCommand(File.ReadAllText(arg), Database)
                    cmd.ExecuteNonQuery()
                End Using
            End If
        Next
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" & port)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim worker As New Thread(Sub() Serve(client)) With {.IsBackground = True}
            worker.Start()
        Loop
    End Sub

    ' Answers each message of one connection until the client closes it.
    Private Sub Serve(client As TcpClient)
        Using client
            Dim stream As NetworkStream = client.GetStream()
            Dim type As Byte
            Dim message As Byte() = ReadMessage(stream, type)
            While message IsNot Nothing
                Dim reply As New MemoryStream
                Dim w As New BinaryWriter(reply)
                Try
                    Select Case type
                        Case &H12 ' PRELOGIN: version 11.0, encryption not supported
                            w.Write(New Byte() {0, 0, 11, 0, 6, 1, 0, 17, 0, 1, &HFF, 11, 0, 0, 0, 0, 0, 2})
                        Case &H10 ' LOGIN7
                            LoginAck(w)
                        Case 1 ' SQL batch
                            Dim r As New BinaryReader(New MemoryStream(message))
                            SkipHeaders(r)
                            Run(w, Encoding.Unicode.GetString(r.ReadBytes(message.Length)), New List(Of SqliteParameter))
                        Case 3 ' RPC, which SqlClient sends for sp_executesql
                            RunRpc(w, New BinaryReader(New MemoryStream(message)))
                    End Select
                Catch ex As Exception
                    ' An error discards any result sets the batch had already written, and always
                    ' goes out as number 50000, state 1, severity 16. SQL Server sends the results
                    ' produced before the error, and reports the error under its own number.
                    reply.SetLength(0)
                    WriteError(w, ex.Message)
                End Try
                Send(stream, reply.ToArray())
                message = ReadMessage(stream, type)
            End While
        End Using
    End Sub

    ' Reads the packets of one message; Nothing once the connection is closed.
    Private Function ReadMessage(stream As Stream, ByRef type As Byte) As Byte()
        Dim body As New MemoryStream
        Dim header(7) As Byte
        Do
            If Not ReadFully(stream, header) Then Return Nothing
            type = header(0)
            Dim data(header(2) * 256 + header(3) - 9) As Byte
            ReadFully(stream, data)
            body.Write(data, 0, data.Length)
        Loop Until (header(1) And 1) = 1
        Return body.ToArray()
    End Function

    Private Function ReadFully(stream As Stream, buffer As Byte()) As Boolean
        Dim done As Integer = 0
        While done < buffer.Length
            Dim count As Integer = stream.Read(buffer, done, buffer.Length - done)
            If count = 0 Then Return False
            done += count
        End While
        Return True
    End Function

    ' Sends a reply as tabular result packets of at most 4096 bytes.
    Private Sub Send(stream As Stream, data As Byte())
        Dim offset As Integer = 0
        Do
            Dim size As Integer = Math.Min(4088, data.Length - offset)
            Dim last As Boolean = offset + size = data.Length
            stream.Write(New Byte() {4, If(last, 1, 0), (size + 8) >> 8, (size + 8) And 255, 0, 0, 1, 0}, 0, 8)
            stream.Write(data, offset, size)
            offset += size
        Loop Until offset = data.Length
    End Sub

    Private Sub LoginAck(w As BinaryWriter)
        Dim name As Byte() = Encoding.Unicode.GetBytes("SQL Server stand-in")
        w.Write(CByte(&HAD))
        w.Write(CShort(10 + name.Length))
        w.Write(New Byte() {1, &H74, 0, 0, 4, name.Length \ 2})
        w.Write(name)
        w.Write(New Byte() {11, 0, 0, 0})
        ' ENVCHANGE: the collation that SqlClient gives text parameters
        w.Write(New Byte() {&HE3, 8, 0, 7, 5, 9, 4, &HD0, 0, &H34, 0})
        WriteDone(w, 0, 0)
    End Sub

    Private Sub WriteName(w As BinaryWriter, name As String)
        w.Write(CByte(name.Length))
        w.Write(Encoding.Unicode.GetBytes(name))
    End Sub

    Private Sub WriteDone(w As BinaryWriter, status As Integer, count As Long)
        w.Write(CByte(&HFD))
        w.Write(CShort(status))
        w.Write(CShort(0))
        w.Write(count)
    End Sub

    Private Sub WriteError(w As BinaryWriter, message As String)
        Dim text As Byte() = Encoding.Unicode.GetBytes(message)
        w.Write(CByte(&HAA))
        w.Write(CShort(14 + text.Length))
        w.Write(50000)
        w.Write(New Byte() {1, 16})
        w.Write(CShort(message.Length))
        w.Write(text)
        w.Write(New Byte() {0, 0})
        w.Write(1)
        WriteDone(w, 2, 0)
    End Sub

    Private Sub SkipHeaders(r As BinaryReader)
        r.ReadBytes(r.ReadInt32() - 4)
    End Sub

    ' sp_executesql: its first two parameters are the statement and the declarations of the others.
    Private Sub RunRpc(w As BinaryWriter, r As BinaryReader)
        SkipHeaders(r)
        Dim nameLength As Integer = r.ReadUInt16()
        ' The procedure's name or id is read and dropped, so every RPC runs as sp_executesql. SQL
        ' Server calls the procedure that is named.
        r.ReadBytes(If(nameLength = &HFFFF, 2, nameLength * 2))
        r.ReadUInt16()
        Dim parameters As New List(Of SqliteParameter)
        While r.BaseStream.Position < r.BaseStream.Length
            Dim name As String = Encoding.Unicode.GetString(r.ReadBytes(r.ReadByte() * 2))
            ' The parameter's status byte is ignored, so output parameters are never sent back,
            ' whereas SQL Server returns their values.
            r.ReadByte()
            parameters.Add(New SqliteParameter(name, ReadValue(r)))
        End While
        Run(w, CStr(parameters(0).Value), parameters.Skip(2).ToList())
    End Sub

    ' Reads a parameter's type and value: whole numbers, floats, bits and text.
    Private Function ReadValue(r As BinaryReader) As Object
        Dim type As Byte = r.ReadByte()
        Select Case type
            Case &H26, &H68, &H6D ' INTN, BITN, FLTN
                r.ReadByte()
                Dim value As Byte() = r.ReadBytes(r.ReadByte())
                Select Case value.Length
                    Case 0 : Return DBNull.Value
                    Case 1 : Return value(0)
                    Case 2 : Return BitConverter.ToInt16(value, 0)
                    Case 4 : Return If(type = &H6D, CObj(BitConverter.ToSingle(value, 0)), BitConverter.ToInt32(value, 0))
                    Case Else : Return If(type = &H6D, CObj(BitConverter.ToDouble(value, 0)), BitConverter.ToInt64(value, 0))
                End Select
            Case &HE7, &HEF, &HA7, &HAF ' NVARCHAR, NCHAR, VARCHAR, CHAR
                Dim maxLength As Integer = r.ReadUInt16()
                r.ReadBytes(5) ' collation
                Dim text As New MemoryStream
                If maxLength = &HFFFF Then ' (max), sent in chunks
                    If r.ReadInt64() = -1 Then Return DBNull.Value
                    Dim chunk As Integer = r.ReadInt32()
                    While chunk > 0
                        text.Write(r.ReadBytes(chunk), 0, chunk)
                        chunk = r.ReadInt32()
                    End While
                Else
                    Dim length As Integer = r.ReadUInt16()
                    If length = &HFFFF Then Return DBNull.Value
                    text.Write(r.ReadBytes(length), 0, length)
                End If
                Return If(type = &HE7 OrElse type = &HEF, Encoding.Unicode, Encoding.UTF8).GetString(text.ToArray())
        End Select
        Throw New NotSupportedException("Parameters of TDS type " & type & " are not supported.")
    End Function

    ' Runs the statements and writes each result set that they give.
    Private Sub Run(w As BinaryWriter, sql As String, parameters As List(Of SqliteParameter))
        SyncLock Database
            Using cmd As New SqliteCommand(sql, Database)
                cmd.Parameters.AddRange(parameters.ToArray())
                Using reader As SqliteDataReader = cmd.ExecuteReader()
                    Do
                        If reader.FieldCount > 0 Then WriteResult(w, reader)
                    Loop While reader.NextResult()
                    WriteDone(w, If(reader.RecordsAffected < 0, 0, &H10), Math.Max(reader.RecordsAffected, 0))
                End Using
            End Using
        End SyncLock
    End Sub

    ' Text goes as NVARCHAR(MAX), whole numbers as INT or BIGINT, other numbers as FLOAT.
    Private Sub WriteResult(w As BinaryWriter, reader As SqliteDataReader)
        Dim rows As New List(Of Object())
        While reader.Read()
            Dim values(reader.FieldCount - 1) As Object
            reader.GetValues(values)
            rows.Add(values)
        End While
        Dim types(reader.FieldCount - 1) As Byte
        w.Write(CByte(&H81))
        w.Write(CShort(reader.FieldCount))
        For i As Integer = 0 To types.Length - 1
            Dim column As Integer = i
            Dim values As List(Of Object) = rows.Select(Function(row) row(column)).Where(Function(value) Not IsDBNull(value)).ToList()
            Dim codes As List(Of TypeCode) = values.Select(Function(value) Type.GetTypeCode(value.GetType())).ToList()
            w.Write(0) ' user type
            w.Write(CShort(1)) ' nullable
            ' A column whose values are all null, or that has no rows, passes this test and is
            ' sent as INT whatever its declared type, where SQL Server would send the declared
            ' type.
            If codes.All(Function(code) code >= TypeCode.SByte AndAlso code <= TypeCode.UInt64) Then
                types(i) = If(values.All(Function(value) CLng(value) >= Integer.MinValue AndAlso CLng(value) <= Integer.MaxValue), 4, 8)
                w.Write(New Byte() {&H26, types(i)})
            ElseIf codes.All(Function(code) code >= TypeCode.SByte AndAlso code <= TypeCode.Decimal) Then
                types(i) = &H6D
                w.Write(New Byte() {&H6D, 8})
            Else
                types(i) = &HE7
                w.Write(New Byte() {&HE7, &HFF, &HFF, 9, 4, &HD0, 0, &H34})
            End If
            WriteName(w, reader.GetName(i))
        Next
        For Each row As Object() In rows
            w.Write(CByte(&HD1))
            For i As Integer = 0 To types.Length - 1
                If IsDBNull(row(i)) Then
                    If types(i) = &HE7 Then w.Write(-1L) Else w.Write(CByte(0))
                ElseIf types(i) = 4 Then
                    w.Write(CByte(4))
                    w.Write(CInt(row(i)))
                ElseIf types(i) = 8 Then
                    w.Write(CByte(8))
                    w.Write(CLng(row(i)))
                ElseIf types(i) = &H6D Then
                    w.Write(CByte(8))
                    w.Write(CDbl(row(i)))
                Else
                    Dim text As Byte() = Encoding.Unicode.GetBytes(Convert.ToString(row(i), CultureInfo.InvariantCulture))
                    w.Write(CLng(text.Length))
                    If text.Length > 0 Then
                        w.Write(text.Length)
                        w.Write(text)
                    End If
                    w.Write(0)
                End If
            Next
        Next
        WriteDone(w, &H11, rows.Count)
    End Sub
End Module
