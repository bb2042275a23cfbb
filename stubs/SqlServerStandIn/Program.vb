' SQL Server stand-in: not SQL Server, and no part of the program. It lets the project's SqlClient code run
' where SQL Server can't be had. It speaks as much TDS 7.4 as System.Data.SqlClient needs here (prelogin with
' no encryption, LOGIN7, SQL batches, sp_executesql calls) and runs the SQL in SQLite through Mono.Data.Sqlite,
' one file NAME.db a database in the data folder; a login to a database that has no file yet creates it.
' Of T-SQL it translates only what the project's own SQL uses and SQLite lacks: "select top N" and sysdatabases.
' Start: mono SqlServerStandIn.exe DATA_FOLDER USER PASSWORD [ADDRESS:PORT]   (default 127.0.0.1:1433)
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

''' <summary>
''' Main accepts TCP clients without end and gives each one its own Session on a background thread,
''' so a slow client does not hold up the next; the data folder, user and password set in Main are
''' the only state that sessions share. A Session reads whole TDS messages, switches on their packet
''' type, and builds each answer with a TokenWriter whose bytes Send then cuts into packets of the
''' size the login agreed. Login opens the SQLite connection that Execute and Rpc use, so a batch
''' sent before a successful login fails inside Execute's catch.
''' </summary>
Module Program
    Public DataFolder, User, Password As String

    Sub Main(args As String())
        DataFolder = Path.GetFullPath(args(0))
        User = args(1)
        Password = args(2)
        Dim endpoint = If(args.Length > 3, args(3), "127.0.0.1:1433").Split(":"c)
        Directory.CreateDirectory(DataFolder)
        Dim listener As New TcpListener(IPAddress.Parse(endpoint(0)), If(endpoint.Length > 1, CInt(endpoint(1)), 1433))
        listener.Start()
        Console.WriteLine("SQL Server stand-in listening on " & listener.LocalEndpoint.ToString())
        Do
            Dim session As New Session(listener.AcceptTcpClient())
            Dim worker As New Threading.Thread(AddressOf session.Run)
            worker.IsBackground = True
            worker.Start()
        Loop
    End Sub

    ''' <summary>
    ''' Rewrites each "select top N ..." as "select ... limit N", the limit closing that select's own scope.
    ''' </summary>
    Function Translate(sql As String) As String
        ' Only a literal number after top is rewritten: T-SQL's "top (10)", "top (@n)" and "top n
        ' percent" are left unchanged and then fail in SQLite.
        Dim top As New Regex("\bselect\s+top\s+(\d+)\s", RegexOptions.IgnoreCase)
        Dim m = top.Match(sql)
        While m.Success
            Dim depth = 0, i = m.Index + m.Length
            While i < sql.Length
                Dim c = sql(i)
                If c = "'"c Then
                    i = sql.IndexOf("'"c, i + 1)
                    If i < 0 Then i = sql.Length
                ElseIf c = "("c Then
                    depth += 1
                ElseIf (c = ")"c OrElse c = ";"c) AndAlso depth = 0 Then
                    Exit While
                ElseIf c = ")"c Then
                    depth -= 1
                End If
                i += 1
            End While
            i = Math.Min(i, sql.Length)
            Dim body = sql.Substring(m.Index + m.Length, i - m.Index - m.Length)
            sql = sql.Substring(0, m.Index) & "select " & body & " limit " & m.Groups(1).Value & sql.Substring(i)
            m = top.Match(sql)
        End While
        Return sql
    End Function
End Module

''' <summary>
''' Little-endian token writer with the TDS string forms.
''' </summary>
Class TokenWriter
    Inherits BinaryWriter
    ' SQL_Latin1_General_CP1_CI_AS
    Public Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    Public Sub New()
        MyBase.New(New MemoryStream())
    End Sub

    Public Function ToArray() As Byte()
        Return DirectCast(BaseStream, MemoryStream).ToArray()
    End Function

    Public Sub BVarchar(text As String)
        Write(CByte(text.Length))
        Write(Encoding.Unicode.GetBytes(text))
    End Sub

    ''' <summary>Writes a token whose body follows a two-byte length.</summary>
    Public Sub Token(type As Byte, body As Action(Of TokenWriter))
        Dim inner As New TokenWriter()
        body(inner)
        Dim bytes = inner.ToArray()
        Write(type)
        Write(CUShort(bytes.Length))
        Write(bytes)
    End Sub

    Public Sub EnvChange(type As Byte, newValue As String, oldValue As String)
        Token(&HE3, Sub(t)
                        t.Write(type)
                        t.BVarchar(newValue)
                        t.BVarchar(oldValue)
                    End Sub)
    End Sub

    Public Sub ErrorToken(number As Integer, severity As Byte, message As String)
        Token(&HAA, Sub(t)
                        t.Write(number)
                        t.Write(CByte(1))
                        t.Write(severity)
                        t.Write(CUShort(message.Length))
                        t.Write(Encoding.Unicode.GetBytes(message))
                        t.BVarchar("")
                        t.BVarchar("")
                        t.Write(0)
                    End Sub)
    End Sub

    ''' <summary>DONE (&amp;HFD), DONEPROC (&amp;HFE) or DONEINPROC (&amp;HFF).</summary>
    Public Sub Done(type As Byte, status As UShort, command As UShort, count As Long)
        Write(type)
        Write(status)
        Write(command)
        Write(count)
    End Sub
End Class

''' <summary>
''' One client connection: reads its messages and answers each in turn.
''' </summary>
Class Session
    Private ReadOnly client As TcpClient
    Private ReadOnly stream As NetworkStream
    Private packetSize As Integer = 4096
    Private db As SqliteConnection

    Public Sub New(client As TcpClient)
        Me.client = client
        stream = client.GetStream()
    End Sub

    Public Sub Run()
        Try
            Do
                Dim type As Byte
                Dim message = ReadMessage(type)
                If message Is Nothing Then Exit Do
                Select Case type
                    Case &H12
                        Send(Prelogin())
                    Case &H10
                        If Not Login(message) Then Exit Do
                    Case &H1
                        Dim headers = BitConverter.ToInt32(message, 0)
                        Send(Execute(Encoding.Unicode.GetString(message, headers, message.Length - headers), New List(Of SqliteParameter), False))
                    Case &H3
                        Send(Rpc(message))
                    ' An attention gets a DONE with the attention bit, and nothing is cancelled,
                    ' because each batch has already run to its end before the next message is
                    ' read; SQL Server instead stops the batch that is running.
                    Case &H6
                        Dim w As New TokenWriter()
                        w.Done(&HFD, &H20, 0, 0)
                        Send(w.ToArray())
                End Select
            Loop
        Catch ex As Exception
        Finally
            If db IsNot Nothing Then db.Dispose()
            client.Close()
        End Try
    End Sub

    Private Sub ReadExactly(buffer As Byte(), offset As Integer, count As Integer)
        While count > 0
            Dim n = stream.Read(buffer, offset, count)
            If n = 0 Then Throw New IOException("The client closed the connection.")
            offset += n
            count -= n
        End While
    End Sub

    ''' <summary>Joins a message's packets; Nothing once the client has gone.</summary>
    Private Function ReadMessage(ByRef type As Byte) As Byte()
        Dim message As New MemoryStream()
        Dim header(7) As Byte
        Do
            If stream.Read(header, 0, 1) = 0 Then Return Nothing
            ReadExactly(header, 1, 7)
            type = header(0)
            Dim body(header(2) * 256 + header(3) - 9) As Byte
            ReadExactly(body, 0, body.Length)
            message.Write(body, 0, body.Length)
        Loop Until (header(1) And 1) = 1
        Return message.ToArray()
    End Function

    ''' <summary>Sends a reply as tabular-result packets no larger than the agreed size.</summary>
    Private Sub Send(data As Byte())
        Dim offset = 0, id = 1
        Do
            Dim size = Math.Min(packetSize - 8, data.Length - offset)
            Dim last = offset + size >= data.Length
            Dim header As Byte() = {4, If(last, 1, 0), CByte((size + 8) >> 8), CByte((size + 8) And 255), 0, 0, CByte(id Mod 256), 0}
            stream.Write(header, 0, 8)
            stream.Write(data, offset, size)
            offset += size
            id += 1
            If last Then Exit Do
        Loop
    End Sub

    ''' <summary>Version, encryption not supported, instance accepted, no MARS.</summary>
    Private Function Prelogin() As Byte()
        Dim options As Byte()() = {New Byte() {11, 0, 0, 0, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {0}}
        Dim tokens As Byte() = {0, 1, 2, 4}
        Dim w As New TokenWriter()
        Dim offset = tokens.Length * 5 + 1
        For i = 0 To tokens.Length - 1
            w.Write(New Byte() {tokens(i), CByte(offset >> 8), CByte(offset And 255), 0, CByte(options(i).Length)})
            offset += options(i).Length
        Next
        w.Write(CByte(&HFF))
        For Each o In options
            w.Write(o)
        Next
        Return w.ToArray()
    End Function

    Private Function Login(message As Byte()) As Boolean
        Dim field = Function(at As Integer) As Byte()
                        Return New ArraySegment(Of Byte)(message, BitConverter.ToUInt16(message, at), BitConverter.ToUInt16(message, at + 2) * 2).ToArray()
                    End Function
        Dim userName = Encoding.Unicode.GetString(field(40))
        ' The client swaps each password byte's halves and XORs it with A5.
        Dim secret = field(44).Select(Function(b) CByte((((b Xor &HA5) << 4) Or ((b Xor &HA5) >> 4)) And &HFF)).ToArray()
        Dim database = Encoding.Unicode.GetString(field(68))
        ' With no database named in the login, master is used. Unlike SQL Server, which refuses a
        ' missing database with error 4060, a name that matches \w+ but has no file is simply
        ' opened.
        If database = "" Then database = "master"
        packetSize = BitConverter.ToInt32(message, 8)
        Dim w As New TokenWriter()
        If userName <> Program.User OrElse Encoding.Unicode.GetString(secret) <> Program.Password Then
            w.ErrorToken(18456, 14, "Login failed for user '" & userName & "'.")
        ElseIf Not Regex.IsMatch(database, "^\w+$") Then
            w.ErrorToken(4060, 11, "Cannot open database """ & database & """ requested by the login. The login failed.")
        Else
            db = New SqliteConnection("Data Source=" & Path.Combine(Program.DataFolder, database & ".db"))
            db.Open()
            Using busy As New SqliteCommand("pragma busy_timeout = 5000", db)
                busy.ExecuteNonQuery()
            End Using
            w.EnvChange(1, database, "")
            w.Token(&HE3, Sub(t)
                              t.Write(CByte(7))
                              t.Write(CByte(5))
                              t.Write(TokenWriter.Collation)
                              t.Write(CByte(0))
                          End Sub)
            w.Token(&HAD, Sub(t)
                              t.Write(CByte(1))
                              t.Write(New Byte() {&H74, 0, 0, 4})
                              t.BVarchar("SQL Server stand-in")
                              t.Write(New Byte() {11, 0, 0, 0})
                          End Sub)
            w.EnvChange(4, packetSize.ToString(), packetSize.ToString())
            w.Done(&HFD, 0, 0, 0)
            Send(w.ToArray())
            Return True
        End If
        w.Done(&HFD, 2, 0, 0)
        Send(w.ToArray())
        Return False
    End Function

    ''' <summary>sp_executesql: the statement, its declarations, then the named values.</summary>
    Private Function Rpc(message As Byte()) As Byte()
        Dim r As New BinaryReader(New MemoryStream(message))
        r.BaseStream.Position = BitConverter.ToInt32(message, 0)
        Dim nameLength = r.ReadUInt16()
        Dim procedure = If(nameLength = &HFFFF, If(r.ReadUInt16() = 10, "sp_executesql", "?"), Encoding.Unicode.GetString(r.ReadBytes(nameLength * 2)))
        r.ReadUInt16()
        Dim values As New List(Of SqliteParameter)
        Try
            While r.BaseStream.Position < message.Length
                Dim name = Encoding.Unicode.GetString(r.ReadBytes(r.ReadByte() * 2))
                r.ReadByte()
                values.Add(New SqliteParameter(name, ReadValue(r)))
            End While
            If Not procedure.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then Throw New NotSupportedException("The stand-in runs no procedure but sp_executesql.")
        Catch ex As Exception
            Dim w As New TokenWriter()
            w.ErrorToken(50000, 16, ex.Message)
            w.Done(&HFE, 2, 0, 0)
            Return w.ToArray()
        End Try
        ' Unlike SQL Server, this stub runs no procedure except sp_executesql. The declarations
        ' string, which is the second parameter, is skipped, so each value keeps the type of its
        ' own TDS encoding and not the type that was declared.
        Return Execute(CStr(values(0).Value), values.Skip(2).ToList(), True)
    End Function

    Private Shared Function ReadValue(r As BinaryReader) As Object
        Dim type = r.ReadByte()
        Select Case type
            Case &H26, &H68, &H6D ' INTN, BITN, FLTN
                r.ReadByte()
                Dim bytes = r.ReadBytes(r.ReadByte())
                Select Case If(type = &H6D, -bytes.Length, bytes.Length)
                    Case 0 : Return DBNull.Value
                    Case 1 : Return CLng(bytes(0))
                    Case 2 : Return CLng(BitConverter.ToInt16(bytes, 0))
                    Case 4 : Return CLng(BitConverter.ToInt32(bytes, 0))
                    Case 8 : Return BitConverter.ToInt64(bytes, 0)
                    Case -4 : Return CDbl(BitConverter.ToSingle(bytes, 0))
                    Case Else : Return BitConverter.ToDouble(bytes, 0)
                End Select
            Case &HE7, &HEF ' NVARCHAR, NCHAR
                Dim max = r.ReadUInt16()
                r.ReadBytes(5)
                If max <> &HFFFF Then
                    Dim length = r.ReadUInt16()
                    Return If(length = &HFFFF, DBNull.Value, CObj(Encoding.Unicode.GetString(r.ReadBytes(length))))
                End If
                ' PLP: total length, then chunks up to one of length 0.
                If r.ReadUInt64() = ULong.MaxValue Then Return DBNull.Value
                Dim text As New MemoryStream()
                Dim chunk = r.ReadInt32()
                While chunk > 0
                    text.Write(r.ReadBytes(chunk), 0, chunk)
                    chunk = r.ReadInt32()
                End While
                Return Encoding.Unicode.GetString(text.ToArray())
        End Select
        Throw New NotSupportedException("The stand-in takes no parameter of TDS type 0x" & type.ToString("X2") & ".")
    End Function

    Private Function TotalChanges() As Long
        Using cmd As New SqliteCommand("select total_changes()", db)
            Return CLng(cmd.ExecuteScalar())
        End Using
    End Function

    ''' <summary>Fills this connection's temporary sysdatabases with the databases the data folder holds.</summary>
    Private Sub ListDatabases()
        Using cmd As New SqliteCommand("create temp table if not exists sysdatabases(name text collate nocase); delete from temp.sysdatabases", db)
            cmd.ExecuteNonQuery()
        End Using
        For Each file In Directory.GetFiles(Program.DataFolder, "*.db")
            Using cmd As New SqliteCommand("insert into temp.sysdatabases values (@name)", db)
                cmd.Parameters.Add(New SqliteParameter("@name", Path.GetFileNameWithoutExtension(file)))
                cmd.ExecuteNonQuery()
            End Using
        Next
    End Sub

    ''' <summary>Runs a batch and returns its tokens: each result set, then a DONE with the rows changed,
    ''' counted only for DML, or an ERROR when a statement fails.</summary>
    Private Function Execute(sql As String, values As List(Of SqliteParameter), rpc As Boolean) As Byte()
        Dim w As New TokenWriter()
        Try
            sql = Program.Translate(sql)
            If Regex.IsMatch(sql, "\bsysdatabases\b", RegexOptions.IgnoreCase) Then ListDatabases()
            Dim before = TotalChanges()
            Using cmd As New SqliteCommand(sql, db)
                For Each value In values
                    cmd.Parameters.Add(value)
                Next
                Using reader = cmd.ExecuteReader()
                    Do
                        If reader.FieldCount > 0 Then WriteResult(w, reader, rpc)
                    Loop While reader.NextResult()
                End Using
            End Using
            Dim changed = TotalChanges() - before
            Dim dml = changed > 0 OrElse Regex.IsMatch(sql, "^\s*(insert|update|delete)\b", RegexOptions.IgnoreCase)
            w.Done(If(rpc, &HFE, &HFD), If(dml, &H10, 0), &HC3, changed)
        Catch ex As Exception
            ' Every failing statement is reported as error 50000 at severity 16 with SQLite's
            ' message, whereas SQL Server reports its own error number and text.
            w.ErrorToken(50000, 16, ex.Message)
            w.Done(If(rpc, &HFE, &HFD), 2, 0, 0)
        End Try
        Return w.ToArray()
    End Function

    ''' <summary>A column is bigint when every value is whole, float when every value is a number, else
    ''' nvarchar(max); a column with no value takes its declared type.</summary>
    Private Shared Function ColumnType(declared As String, values As IEnumerable(Of Object)) As Byte
        Dim codes = values.Where(Function(v) Not IsDBNull(v)).Select(Function(v) Type.GetTypeCode(v.GetType())).ToList()
        If codes.Count = 0 Then
            declared = If(declared, "").ToUpperInvariant()
            If declared.Contains("INT") Then Return &H26
            If declared.Contains("REAL") OrElse declared.Contains("FLOA") OrElse declared.Contains("DOUB") Then Return &H6D
            Return &HE7
        End If
        If codes.All(Function(c) c >= TypeCode.Boolean AndAlso c <= TypeCode.UInt64) Then Return &H26
        If codes.All(Function(c) c >= TypeCode.Boolean AndAlso c <= TypeCode.Decimal) Then Return &H6D
        Return &HE7
    End Function

    Private Shared Sub WriteResult(w As TokenWriter, reader As SqliteDataReader, rpc As Boolean)
        Dim rows As New List(Of Object())
        While reader.Read()
            Dim row(reader.FieldCount - 1) As Object
            reader.GetValues(row)
            rows.Add(row)
        End While
        ' Every column goes out as nullable bigint, float or nvarchar(max), so a SQL Server int,
        ' bit, decimal or varchar column reaches the client as one of these types.
        Dim types(reader.FieldCount - 1) As Byte
        w.Write(CByte(&H81))
        w.Write(CUShort(reader.FieldCount))
        For i = 0 To reader.FieldCount - 1
            Dim column = i
            types(i) = ColumnType(reader.GetDataTypeName(i), rows.Select(Function(row) row(column)))
            w.Write(0UI)
            w.Write(CUShort(1))
            w.Write(types(i))
            If types(i) = &HE7 Then
                w.Write(UShort.MaxValue)
                w.Write(TokenWriter.Collation)
            Else
                w.Write(CByte(8))
            End If
            w.BVarchar(reader.GetName(i))
        Next
        For Each row In rows
            w.Write(CByte(&HD1))
            For i = 0 To row.Length - 1
                Dim value = row(i)
                If types(i) = &HE7 Then
                    If IsDBNull(value) Then
                        w.Write(ULong.MaxValue)
                        Continue For
                    End If
                    Dim text = Encoding.Unicode.GetBytes(Convert.ToString(value, Globalization.CultureInfo.InvariantCulture))
                    w.Write(CULng(text.Length))
                    If text.Length > 0 Then
                        w.Write(text.Length)
                        w.Write(text)
                    End If
                    w.Write(0)
                ElseIf IsDBNull(value) Then
                    w.Write(CByte(0))
                Else
                    w.Write(CByte(8))
                    If types(i) = &H26 Then w.Write(Convert.ToInt64(value)) Else w.Write(Convert.ToDouble(value))
                End If
            Next
        Next
        w.Done(If(rpc, &HFF, &HFD), &H11, &HC1, rows.Count)
    End Sub
End Class
