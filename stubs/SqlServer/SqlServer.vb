' Stand-in for SQL Server, which cannot be had on this machine. It listens on 127.0.0.1 only,
' speaks the part of TDS 7.4 that SqlClient uses for this project, and runs every statement in
' SQLite (Mono.Data.Sqlite), one database file per catalog in a data folder.
'
'   mono SqlServer.exe [--port 1433] [--data DIR] [--init schema.sql]
'
' --init names a T-SQL script that is run on each catalog when its file is first made. The user
' and password of a login are taken as given. Only the T-SQL that the project's statements use
' and SQLite lacks is rewritten (see Translate).

Imports System.Globalization
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Mono.Data.Sqlite

Public Module Program

    Public Function Main(ByVal args As String()) As Integer
        Dim port As Integer = 1433
        Dim data As String = "data"
        Dim init As String = ""
        For i As Integer = 0 To args.Length - 2
            Select Case args(i)
                Case "--port" : port = CInt(args(i + 1))
                Case "--data" : data = args(i + 1)
                Case "--init" : init = args(i + 1)
            End Select
        Next
        Dim server As New TdsServer(port, data, init)
        server.Start()
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" & server.Port)
        Thread.Sleep(Timeout.Infinite)
        Return 0
    End Function

End Module

''' <summary>
''' Accepts TDS clients on 127.0.0.1 and serves each on its own thread.
''' </summary>
Public Class TdsServer
    Private ReadOnly listener As TcpListener
    Friend ReadOnly DataDir As String
    Friend ReadOnly InitScript As String

    Public Sub New(ByVal port As Integer, ByVal dataDir As String, ByVal initScript As String)
        listener = New TcpListener(IPAddress.Loopback, port)
        Me.DataDir = dataDir
        Me.InitScript = initScript
        Directory.CreateDirectory(dataDir)
    End Sub

    ''' <summary>The port listened on (a free one when 0 was asked for).</summary>
    Public ReadOnly Property Port As Integer
        Get
            Return CType(listener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    Public Sub Start()
        listener.Start()
        Dim t As New Thread(AddressOf AcceptLoop)
        t.IsBackground = True
        t.Start()
    End Sub

    Public Sub [Stop]()
        listener.Stop()
    End Sub

    Private Sub AcceptLoop()
        Try
            Do
                Dim client As TcpClient = listener.AcceptTcpClient()
                Dim session As New TdsSession(Me, client)
                Dim t As New Thread(AddressOf session.Run)
                t.IsBackground = True
                t.Start()
            Loop
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Opens the SQLite file of a catalog, making it with the init script the first time.
    ''' </summary>
    Friend Function OpenCatalog(ByVal catalog As String) As SqliteConnection
        ' Every character that is not a word character or hyphen becomes an underscore, so
        ' catalogs such as "a b" and "a.b" share one file here, unlike SQL Server, where they are
        ' separate databases.
        Dim file As String = Path.Combine(DataDir, Regex.Replace(catalog, "[^\w\-]", "_") & ".db")
        SyncLock Me
            Dim isNew As Boolean = Not IO.File.Exists(file)
            Dim db As New SqliteConnection("Data Source=" & file)
            db.Open()
            Using cmd As New SqliteCommand("PRAGMA busy_timeout = 10000", db)
                cmd.ExecuteNonQuery()
            End Using
            If isNew AndAlso InitScript.Length > 0 Then
                Using cmd As New SqliteCommand(Translate(IO.File.ReadAllText(InitScript), catalog), db)
                    cmd.ExecuteNonQuery()
                End Using
            End If
            Return db
        End SyncLock
    End Function

    ''' <summary>
    ''' Rewrites the T-SQL that the project's statements use and SQLite lacks.
    ''' </summary>
    Friend Shared Function Translate(ByVal sql As String, ByVal catalog As String) As String
        ' [catalog].[dbo].[TABLE] names the table of the catalog connected to.
        sql = Regex.Replace(sql, "\[(?:[^\]]|\]\])+\]\.\[dbo\]\.", "")
        ' N'...' literals.
        sql = Regex.Replace(sql, "(?<![\w'])N'", "'")
        sql = Regex.Replace(sql, "\bINFORMATION_SCHEMA\.TABLES\b",
            "(SELECT '" & catalog.Replace("'", "''") & "' AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, name AS TABLE_NAME, 'BASE TABLE' AS TABLE_TYPE FROM sqlite_master WHERE type = 'table')",
            RegexOptions.IgnoreCase)
        sql = Regex.Replace(sql, "\bINT\s+IDENTITY\s*\(\s*1\s*,\s*1\s*\)\s*PRIMARY\s+KEY", "INTEGER PRIMARY KEY AUTOINCREMENT", RegexOptions.IgnoreCase)
        ' Text compares without regard to case, as in the collation the server reports.
        sql = Regex.Replace(sql, "\bNVARCHAR\s*\(\s*\d+\s*\)", "$0 COLLATE NOCASE", RegexOptions.IgnoreCase)
        Return sql
    End Function
End Class

''' <summary>
''' One client connection: reads TDS messages and answers them.
''' </summary>
Friend Class TdsSession
    Private Const PacketSize As Integer = 4096
    ' SQL_Latin1_General_CP1_CI_AS
    Private Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Private ReadOnly server As TdsServer
    Private ReadOnly client As TcpClient
    Private ReadOnly stream As NetworkStream
    Private db As SqliteConnection
    Private catalog As String = "master"

    Public Sub New(ByVal server As TdsServer, ByVal client As TcpClient)
        Me.server = server
        Me.client = client
        stream = client.GetStream()
    End Sub

    Public Sub Run()
        Try
            Do
                Dim type As Integer
                Dim msg As Byte() = ReadMessage(type)
                If msg Is Nothing Then Exit Do
                ' A message of any other type, such as a transaction manager request, gets no
                ' answer and the client is left waiting, whereas SQL Server answers it.
                Select Case type
                    Case &H12 : Send(PreloginAnswer())
                    Case &H10 : Send(Login(msg))
                    Case &H1 : Send(Batch(msg))
                    Case &H3 : Send(Rpc(msg))
                    ' Attention is acknowledged at once with the 0x20 DONE status and nothing is
                    ' cancelled, since requests here run one at a time on this thread; SQL Server
                    ' first stops the running batch.
                    Case &H6
                        Dim o As New TokenWriter
                        o.Done(&HFD, &H20, 0, 0)
                        Send(o.ToArray())
                End Select
            Loop
        Catch
        Finally
            If db IsNot Nothing Then db.Close()
            client.Close()
        End Try
    End Sub

    ' A message: packets of an 8-byte header and data, the last one with status bit 0x01.
    Private Function ReadMessage(ByRef type As Integer) As Byte()
        Dim body As New MemoryStream
        Do
            Dim header As Byte() = ReadExactly(8)
            If header Is Nothing Then Return Nothing
            type = header(0)
            Dim length As Integer = header(2) * 256 + header(3)
            Dim data As Byte() = ReadExactly(length - 8)
            If data Is Nothing Then Return Nothing
            body.Write(data, 0, data.Length)
            If (header(1) And 1) = 1 Then Return body.ToArray()
        Loop
    End Function

    Private Function ReadExactly(ByVal count As Integer) As Byte()
        Dim buf(count - 1) As Byte
        Dim done As Integer = 0
        While done < count
            Dim n As Integer = stream.Read(buf, done, count - done)
            If n <= 0 Then Return Nothing
            done += n
        End While
        Return buf
    End Function

    Private Sub Send(ByVal data As Byte())
        Dim offset As Integer = 0
        Dim packetId As Integer = 1
        Do
            Dim size As Integer = Math.Min(PacketSize - 8, data.Length - offset)
            Dim last As Boolean = offset + size >= data.Length
            Dim header As Byte() = {&H4, CByte(If(last, 1, 0)), CByte((size + 8) >> 8), CByte((size + 8) And &HFF), 0, 0, CByte(packetId And &HFF), 0}
            stream.Write(header, 0, 8)
            stream.Write(data, offset, size)
            offset += size
            packetId += 1
            If last Then Exit Do
        Loop
    End Sub

    ' PRELOGIN answer: VERSION, ENCRYPTION (0x02, not supported), INSTOPT, THREADID, MARS.
    Private Function PreloginAnswer() As Byte()
        Dim options As Byte()() = {New Byte() {&HF, 0, 0, 0, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {}, New Byte() {0}}
        Dim o As New MemoryStream
        Dim offset As Integer = options.Length * 5 + 1
        For i As Integer = 0 To options.Length - 1
            o.Write(New Byte() {CByte(i), CByte(offset >> 8), CByte(offset And &HFF), 0, CByte(options(i).Length)}, 0, 5)
            offset += options(i).Length
        Next
        o.WriteByte(&HFF)
        For Each opt As Byte() In options
            o.Write(opt, 0, opt.Length)
        Next
        Return o.ToArray()
    End Function

    Private Function Login(ByVal msg As Byte()) As Byte()
        Dim dbOffset As Integer = BitConverter.ToUInt16(msg, 68)
        Dim dbLength As Integer = BitConverter.ToUInt16(msg, 70)
        If dbLength > 0 Then catalog = Encoding.Unicode.GetString(msg, dbOffset, dbLength * 2)
        Dim o As New TokenWriter
        Try
            db = server.OpenCatalog(catalog)
        Catch ex As Exception
            o.ErrorToken(4060, "Cannot open database """ & catalog & """: " & ex.Message)
            o.Done(&HFD, 2, 0, 0)
            Return o.ToArray()
        End Try
        o.EnvChange(1, catalog, "master")
        Dim env As New TokenWriter
        env.Byte(7) : env.Byte(5) : env.Bytes(Collation) : env.Byte(0)
        o.Byte(&HE3) : o.UShort(env.Length) : o.Bytes(env.ToArray())
        Dim ack As New TokenWriter
        ack.Byte(1) : ack.Bytes(New Byte() {&H74, 0, 0, 4}) : ack.BVarChar("SQL Server stand-in") : ack.Bytes(New Byte() {15, 0, 0, 0})
        o.Byte(&HAD) : o.UShort(ack.Length) : o.Bytes(ack.ToArray())
        ' The packet size reported is always 4096, whatever the client asked for in its login,
        ' whereas SQL Server normally grants the size requested.
        o.EnvChange(4, PacketSize.ToString, PacketSize.ToString)
        o.Done(&HFD, 0, 0, 0)
        Return o.ToArray()
    End Function

    Private Function Batch(ByVal msg As Byte()) As Byte()
        Dim skip As Integer = BitConverter.ToInt32(msg, 0)
        Dim sql As String = Encoding.Unicode.GetString(msg, skip, msg.Length - skip)
        Dim o As New TokenWriter
        Execute(sql, New Dictionary(Of String, Object), o, &HFD, 0)
        Return o.ToArray()
    End Function

    ' RPC: only sp_executesql, with the statement, its declarations and the values by name.
    Private Function Rpc(ByVal msg As Byte()) As Byte()
        Dim r As New TdsReader(msg, BitConverter.ToInt32(msg, 0))
        Dim nameLength As Integer = r.UShort()
        Dim proc As String
        If nameLength = &HFFFF Then
            proc = If(r.UShort() = 10, "sp_executesql", "")
        Else
            proc = r.Text(nameLength)
        End If
        r.UShort()
        Dim o As New TokenWriter
        If proc.ToLowerInvariant() <> "sp_executesql" Then
            o.ErrorToken(2812, "Could not find stored procedure '" & proc & "'.")
            o.Done(&HFE, 2, 0, 0)
            Return o.ToArray()
        End If
        Dim values As New List(Of KeyValuePair(Of String, Object))
        While Not r.AtEnd
            Dim name As String = r.Text(r.Byte())
            r.Byte()
            values.Add(New KeyValuePair(Of String, Object)(name, r.Value()))
        End While
        Dim parameters As New Dictionary(Of String, Object)
        ' Values from the third on are the statement's parameters; the declaration string in the
        ' second is ignored, so no declared type is applied, unlike SQL Server, which converts
        ' each value to its declared type.
        For i As Integer = 2 To values.Count - 1
            parameters(values(i).Key) = values(i).Value
        Next
        ' No RETURNSTATUS token or output parameter values are sent back, as SQL Server does for
        ' an RPC; only the statement's results and a DONEPROC follow.
        Dim status As Integer = Execute(CStr(values(0).Value), parameters, o, &HFF, 1)
        o.Done(&HFE, status, 0, 0)
        Return o.ToArray()
    End Function

    ''' <summary>
    ''' Runs one statement and writes its answer, closed by a DONE token of the given kind.
    ''' Returns 2 (error) or 0 for the status of the closing token.
    ''' </summary>
    Private Function Execute(ByVal sql As String, ByVal parameters As Dictionary(Of String, Object), ByVal o As TokenWriter, ByVal doneToken As Integer, ByVal more As Integer) As Integer
        ' The SET statements that SqlClient sends by itself.
        sql = Regex.Replace(sql, "\bSET\s+\w+\s+(ON|OFF)\b\s*;?", "", RegexOptions.IgnoreCase)
        ' The SET options removed above have no effect here, while SQL Server applies them to the
        ' session.
        If sql.Trim.Length = 0 Then
            o.Done(doneToken, more, 0, 0)
            Return 0
        End If
        Try
            Using cmd As New SqliteCommand(TdsServer.Translate(sql, catalog), db)
                For Each p As KeyValuePair(Of String, Object) In parameters
                    Dim value As Object = p.Value
                    If TypeOf value Is Date Then value = CDate(value).ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture)
                    If TypeOf value Is Boolean Then value = If(CBool(value), 1L, 0L)
                    cmd.Parameters.Add(New SqliteParameter(p.Key, value))
                Next
                ' Only the first result set is sent and one DONE closes the whole text, whereas
                ' SQL Server sends every result set of a batch, each with its own DONE.
                Using rdr As SqliteDataReader = cmd.ExecuteReader()
                    If rdr.FieldCount = 0 Then
                        o.Done(doneToken, &H10 Or more, &HC5, Math.Max(rdr.RecordsAffected, 0))
                        Return 0
                    End If
                    Dim rows As New List(Of Object())
                    While rdr.Read()
                        Dim row(rdr.FieldCount - 1) As Object
                        For i As Integer = 0 To rdr.FieldCount - 1
                            row(i) = ReadValue(rdr, i)
                        Next
                        rows.Add(row)
                    End While
                    Dim kinds(rdr.FieldCount - 1) As String
                    o.Byte(&H81) : o.UShort(rdr.FieldCount)
                    For i As Integer = 0 To rdr.FieldCount - 1
                        kinds(i) = ColumnKind(rdr.GetDataTypeName(i), rows, i)
                        ' Every column is described as nullable with user type 0, whatever its
                        ' real nullability or identity, unlike SQL Server's column metadata.
                        o.Bytes(New Byte() {0, 0, 0, 0, 1, 0})
                        Select Case kinds(i)
                            Case "INT" : o.Bytes(New Byte() {&H26, 4})
                            Case "BIGINT" : o.Bytes(New Byte() {&H26, 8})
                            Case "BIT" : o.Bytes(New Byte() {&H68, 1})
                            Case "DATETIME" : o.Bytes(New Byte() {&H6F, 8})
                            Case "FLOAT" : o.Bytes(New Byte() {&H6D, 8})
                            Case "BINARY" : o.Bytes(New Byte() {&HA5, &HFF, &HFF})
                            ' Any other column goes out as NVARCHAR with one fixed maximum length
                            ' and this collation, whatever length the table declares.
                            Case Else : o.Bytes(New Byte() {&HE7, &H40, &H1F}) : o.Bytes(Collation)
                        End Select
                        o.BVarChar(rdr.GetName(i))
                    Next
                    For Each row As Object() In rows
                        o.Byte(&HD1)
                        For i As Integer = 0 To row.Length - 1
                            o.Value(kinds(i), row(i))
                        Next
                    Next
                    o.Done(doneToken, &H10 Or more, &HC1, rows.Count)
                    Return 0
                End Using
            End Using
        Catch ex As Exception
            ' Every failure is reported as error 50000, class 16, state 1, with SQLite's message,
            ' rather than the specific error number SQL Server would give.
            o.ErrorToken(50000, ex.Message)
            o.Done(doneToken, 2 Or more, 0, 0)
            Return 2
        End Try
    End Function

    ' DATETIME columns hold either parameters (yyyy-MM-dd HH:mm:ss.fff) or text in the
    ' client's format; both read back as a date.
    Private Shared Function ReadValue(ByVal rdr As SqliteDataReader, ByVal i As Integer) As Object
        If rdr.IsDBNull(i) Then Return Nothing
        Dim declared As String = If(rdr.GetDataTypeName(i), "").ToUpperInvariant()
        If declared.Contains("DATE") Then
            Dim text As String
            Try
                Dim v As Object = rdr.GetValue(i)
                If TypeOf v Is Date Then Return v
                text = Convert.ToString(v, CultureInfo.InvariantCulture)
            Catch
                text = rdr.GetString(i)
            End Try
            Return Date.Parse(text, CultureInfo.InvariantCulture)
        End If
        Return rdr.GetValue(i)
    End Function

    ' The column's type as declared, or for an expression, as its first value shows.
    Private Shared Function ColumnKind(ByVal declared As String, ByVal rows As List(Of Object()), ByVal i As Integer) As String
        declared = If(declared, "").ToUpperInvariant()
        If declared.Contains("BIGINT") Then Return "BIGINT"
        If declared.Contains("INT") Then Return "INT"
        If declared = "BIT" Then Return "BIT"
        If declared.Contains("DATE") Then Return "DATETIME"
        If declared.Contains("BINARY") Or declared.Contains("IMAGE") Or declared.Contains("BLOB") Then Return "BINARY"
        If declared.Contains("CHAR") Or declared.Contains("TEXT") Then Return "NVARCHAR"
        For Each row As Object() In rows
            If TypeOf row(i) Is Long Or TypeOf row(i) Is Integer Then Return "BIGINT"
            If TypeOf row(i) Is Double Then Return "FLOAT"
            If TypeOf row(i) Is Byte() Then Return "BINARY"
            If row(i) IsNot Nothing Then Exit For
        Next
        Return "NVARCHAR"
    End Function
End Class

''' <summary>
''' Reads the values of RPC parameters: TYPE_INFO, then the value.
''' </summary>
Friend Class TdsReader
    Private ReadOnly data As Byte()
    Private pos As Integer

    Public Sub New(ByVal data As Byte(), ByVal pos As Integer)
        Me.data = data
        Me.pos = pos
    End Sub

    Public ReadOnly Property AtEnd As Boolean
        Get
            Return pos >= data.Length
        End Get
    End Property

    Public Function [Byte]() As Integer
        pos += 1
        Return data(pos - 1)
    End Function

    Public Function [UShort]() As Integer
        pos += 2
        Return BitConverter.ToUInt16(data, pos - 2)
    End Function

    Public Function Bytes(ByVal count As Integer) As Byte()
        Dim b(count - 1) As Byte
        Array.Copy(data, pos, b, 0, count)
        pos += count
        Return b
    End Function

    Public Function Text(ByVal chars As Integer) As String
        Return Encoding.Unicode.GetString(Bytes(chars * 2))
    End Function

    Public Function Value() As Object
        Dim type As Integer = [Byte]()
        Select Case type
            Case &H26, &H68, &H6F, &H6D
                [Byte]()
                Dim length As Integer = [Byte]()
                If length = 0 Then Return DBNull.Value
                Dim b As Byte() = Bytes(length)
                Select Case type
                    Case &H68 : Return b(0) <> 0
                    Case &H6D : Return If(length = 4, CDbl(BitConverter.ToSingle(b, 0)), BitConverter.ToDouble(b, 0))
                    Case &H6F
                        If length = 4 Then Return New Date(1900, 1, 1).AddDays(BitConverter.ToUInt16(b, 0)).AddMinutes(BitConverter.ToUInt16(b, 2))
                        Return New Date(1900, 1, 1).AddDays(BitConverter.ToInt32(b, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(b, 4) / 0.3))
                    Case Else
                        Select Case length
                            Case 1 : Return CLng(b(0))
                            Case 2 : Return CLng(BitConverter.ToInt16(b, 0))
                            Case 4 : Return CLng(BitConverter.ToInt32(b, 0))
                            Case Else : Return BitConverter.ToInt64(b, 0)
                        End Select
                End Select
            Case &HE7, &HEF, &HA5, &HAD
                Dim maxLength As Integer = [UShort]()
                Dim isText As Boolean = type = &HE7 Or type = &HEF
                If isText Then Bytes(5)
                Dim b As Byte()
                If maxLength = &HFFFF Then
                    b = Plp()
                Else
                    Dim length As Integer = [UShort]()
                    b = If(length = &HFFFF, Nothing, Bytes(length))
                End If
                If b Is Nothing Then Return DBNull.Value
                If isText Then Return Encoding.Unicode.GetString(b)
                Return b
        End Select
        ' An RPC parameter of any other type throws outside Execute's handler, so Run ends the
        ' connection instead of answering with an error as SQL Server does.
        Throw New NotSupportedException("TDS type 0x" & type.ToString("X2"))
    End Function

    ' PLP: an 8-byte total length (all ones for NULL), then chunks of a 4-byte length and data,
    ' ended by a length of 0.
    Private Function Plp() As Byte()
        Dim total As Byte() = Bytes(8)
        If BitConverter.ToInt64(total, 0) = -1 Then Return Nothing
        Dim o As New MemoryStream
        Do
            Dim length As Integer = BitConverter.ToInt32(Bytes(4), 0)
            If length = 0 Then Exit Do
            o.Write(Bytes(length), 0, length)
        Loop
        Return o.ToArray()
    End Function
End Class

''' <summary>
''' Writes the tokens of a server answer (little-endian).
''' </summary>
Friend Class TokenWriter
    Private ReadOnly o As New MemoryStream

    Public ReadOnly Property Length As Integer
        Get
            Return CInt(o.Length)
        End Get
    End Property

    Public Function ToArray() As Byte()
        Return o.ToArray()
    End Function

    Public Sub [Byte](ByVal value As Integer)
        o.WriteByte(CByte(value And &HFF))
    End Sub

    Public Sub [UShort](ByVal value As Integer)
        Bytes(BitConverter.GetBytes(CUShort(value And &HFFFF)))
    End Sub

    Public Sub Bytes(ByVal value As Byte())
        o.Write(value, 0, value.Length)
    End Sub

    Public Sub BVarChar(ByVal value As String)
        [Byte](value.Length)
        Bytes(Encoding.Unicode.GetBytes(value))
    End Sub

    Public Sub EnvChange(ByVal type As Integer, ByVal newValue As String, ByVal oldValue As String)
        [Byte](&HE3)
        [UShort](3 + 2 * (newValue.Length + oldValue.Length))
        [Byte](type)
        BVarChar(newValue)
        BVarChar(oldValue)
    End Sub

    Public Sub Done(ByVal token As Integer, ByVal status As Integer, ByVal command As Integer, ByVal count As Long)
        [Byte](token)
        [UShort](status)
        [UShort](command)
        Bytes(BitConverter.GetBytes(count))
    End Sub

    Public Sub ErrorToken(ByVal number As Integer, ByVal message As String)
        Dim e As New TokenWriter
        e.Bytes(BitConverter.GetBytes(number))
        e.Byte(1)
        e.Byte(16)
        e.UShort(message.Length)
        e.Bytes(Encoding.Unicode.GetBytes(message))
        e.BVarChar("SQL Server stand-in")
        e.BVarChar("")
        e.Bytes(BitConverter.GetBytes(1))
        [Byte](&HAA)
        [UShort](e.Length)
        Bytes(e.ToArray())
    End Sub

    ''' <summary>A value of a ROW token in the column's type.</summary>
    Public Sub Value(ByVal kind As String, ByVal value As Object)
        Select Case kind
            Case "INT", "BIGINT", "BIT"
                Dim size As Integer = If(kind = "INT", 4, If(kind = "BIT", 1, 8))
                If value Is Nothing Then [Byte](0) : Return
                [Byte](size)
                Dim n As Long = Convert.ToInt64(value)
                Bytes(BitConverter.GetBytes(n).Take(size).ToArray())
            Case "DATETIME"
                If value Is Nothing Then [Byte](0) : Return
                Dim d As Date = CDate(value)
                [Byte](8)
                Bytes(BitConverter.GetBytes(CInt((d.Date - New Date(1900, 1, 1)).TotalDays)))
                Bytes(BitConverter.GetBytes(CUInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3))))
            Case "FLOAT"
                If value Is Nothing Then [Byte](0) : Return
                [Byte](8)
                Bytes(BitConverter.GetBytes(Convert.ToDouble(value)))
            Case "BINARY"
                If value Is Nothing Then Bytes(BitConverter.GetBytes(-1L)) : Return
                Dim b As Byte() = If(TypeOf value Is Byte(), CType(value, Byte()), Encoding.UTF8.GetBytes(value.ToString))
                Bytes(BitConverter.GetBytes(CLng(b.Length)))
                If b.Length > 0 Then Bytes(BitConverter.GetBytes(b.Length)) : Bytes(b)
                Bytes(BitConverter.GetBytes(0))
            Case Else
                If value Is Nothing Then [UShort](&HFFFF) : Return
                Dim b As Byte() = Encoding.Unicode.GetBytes(Convert.ToString(value, CultureInfo.InvariantCulture))
                [UShort](b.Length)
                Bytes(b)
        End Select
    End Sub
End Class
