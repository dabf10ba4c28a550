' SQL Server stand-in for TELVIVIA: answers the part of SQL Server's wire protocol (TDS 7.4) that
' System.Data.SqlClient uses for clsCN, and runs each SQL batch for real on the SQLite database
' FOLDER/<login's database>.db.
' Usage: SqlStandIn PORT FOLDER [SCRIPT]   (SCRIPT builds the databases before it listens)
Public Module SqlStandIn
    Private Folder As String

    Sub Main(ByVal args As String())
        Folder = Path.GetFullPath(args(1))
        If args.Length > 2 Then RunScript(Folder, File.ReadAllText(args(2)))
        Dim Listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        Listener.Start()
        Console.WriteLine("SQL Server stand-in on 127.0.0.1," + args(0) + ", databases in " + Folder)
        Do
            Dim Client As TcpClient = Listener.AcceptTcpClient()
            Dim t As New Thread(Sub() Serve(Client))
            t.IsBackground = True
            t.Start()
        Loop
    End Sub

    ' Runs a script on an empty connection, in FOLDER, so that it ATTACHes the database files by name.
    Public Sub RunScript(ByVal Folder As String, ByVal Script As String)
        Dim Here As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = Folder
        Try
            Using Conn As New SqliteConnection("Data Source=:memory:")
                Conn.Open()
                Using cmd As New SqliteCommand(Script, Conn)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        Finally
            Environment.CurrentDirectory = Here
        End Try
    End Sub

    Private Sub Serve(ByVal Client As TcpClient)
        Dim s As NetworkStream = Client.GetStream()
        Dim Db As SqliteConnection = Nothing
        Dim Reply As New MemoryStream
        Dim w As New BinaryWriter(Reply)
        Dim Type As Byte
        Dim Msg As Byte()
        Try
            Do
                Msg = ReadMessage(s, Type)
                If Msg Is Nothing Then Exit Do
                Reply.SetLength(0)
                Select Case Type
                    Case &H12 'PRELOGIN: VERSION 0.0.0.0, ENCRYPTION 2 (not supported)
                        ' Encryption is answered as not supported, so no TLS handshake ever
                        ' follows, whatever the client asks for.
                        w.Write(New Byte() {0, 0, 11, 0, 6, 1, 0, 17, 0, 1, &HFF, 0, 0, 0, 0, 0, 0, 2})
                    Case &H10 'LOGIN7: the database name is at the offset and length in bytes 68-71
                        ' Only the database name is read from LOGIN7; the user name and password
                        ' are ignored, so any login to an existing file succeeds where SQL Server
                        ' would authenticate it.
                        Dim Name As String = Encoding.Unicode.GetString(Msg, BitConverter.ToUInt16(Msg, 68), 2 * BitConverter.ToUInt16(Msg, 70))
                        Dim FileName As String = Path.Combine(Folder, Name + ".db")
                        If Name = "" OrElse Not File.Exists(FileName) Then
                            WriteError(w, "Cannot open database """ + Name + """ requested by the login. The login failed.")
                        Else
                            Db = New SqliteConnection("Data Source=" + FileName)
                            Db.Open()
                            Dim Prog As Byte() = Encoding.Unicode.GetBytes("StandIn")
                            ' The reply carries just LOGINACK and DONE, without the ENVCHANGE
                            ' tokens a real server sends for database, language and packet size.
                            w.Write(CByte(&HAD))
                            w.Write(CShort(10 + Prog.Length))
                            w.Write(New Byte() {1, &H74, 0, 0, 4, Prog.Length \ 2})
                            w.Write(Prog)
                            w.Write(New Byte() {1, 0, 0, 0})
                            WriteDone(w, 0, 0, 0)
                        End If
                    Case &H1 'SQL batch, behind ALL_HEADERS
                        Dim Skip As Integer = BitConverter.ToInt32(Msg, 0)
                        Try
                            ' The batch text runs as SQLite SQL, not as T-SQL.
                            RunBatch(Db, Encoding.Unicode.GetString(Msg, Skip, Msg.Length - Skip), w)
                        Catch ex As Exception
                            Reply.SetLength(0)
                            ' Every failure comes back as error 50000, class 16, with SQLite's
                            ' message, not with SQL Server's own error numbers.
                            WriteError(w, ex.Message)
                        End Try
                    Case Else 'attention and the rest: acknowledge
                        ' RPC requests, which SqlClient uses for parameterized commands, are
                        ' acknowledged here without being run.
                        WriteDone(w, &H20, 0, 0)
                End Select
                Send(s, Reply.ToArray())
            Loop
        Catch ex As IOException
        Finally
            If Db IsNot Nothing Then Db.Close()
            Client.Close()
        End Try
    End Sub

    ' A result set goes back with every column as nvarchar(4000); otherwise the changed row count.
    Private Sub RunBatch(ByVal Db As SqliteConnection, ByVal Sql As String, ByVal w As BinaryWriter)
        Using cmd As New SqliteCommand(Sql, Db), dr As SqliteDataReader = cmd.ExecuteReader()
            If dr.FieldCount = 0 Then
                WriteDone(w, &H10, 0, dr.RecordsAffected)
                Exit Sub
            End If
            w.Write(CByte(&H81))
            w.Write(CShort(dr.FieldCount))
            For i As Integer = 0 To dr.FieldCount - 1
                w.Write(New Byte() {0, 0, 0, 0, 1, 0, &HE7, &H40, &H1F, 9, 4, &HD0, 0, &H34, dr.GetName(i).Length})
                w.Write(Encoding.Unicode.GetBytes(dr.GetName(i)))
            Next
            Dim Rows As Long = 0
            Do While dr.Read()
                w.Write(CByte(&HD1))
                For i As Integer = 0 To dr.FieldCount - 1
                    If dr.IsDBNull(i) Then
                        w.Write(&HFFFFUS)
                    Else
                        Dim Value As Byte() = Encoding.Unicode.GetBytes(Convert.ToString(dr.GetValue(i)))
                        w.Write(CUShort(Value.Length))
                        w.Write(Value)
                    End If
                Next
                Rows += 1
            Loop
            WriteDone(w, &H10, &HC1, Rows)
        End Using
    End Sub

    Private Sub WriteDone(ByVal w As BinaryWriter, ByVal Status As Short, ByVal Cmd As Short, ByVal Count As Long)
        w.Write(CByte(&HFD))
        w.Write(Status)
        w.Write(Cmd)
        w.Write(Count)
    End Sub

    ' ERROR token of class 16, then DONE with the error bit.
    Private Sub WriteError(ByVal w As BinaryWriter, ByVal Text As String)
        Dim Msg As Byte() = Encoding.Unicode.GetBytes(Text)
        w.Write(CByte(&HAA))
        w.Write(CShort(14 + Msg.Length))
        w.Write(50000)
        w.Write(New Byte() {1, 16})
        w.Write(CShort(Text.Length))
        w.Write(Msg)
        w.Write(New Byte() {0, 0, 0, 0, 0, 0})
        WriteDone(w, 2, 0, 0)
    End Sub

    ' Reads the packets of one message; Nothing when the client has gone.
    Private Function ReadMessage(ByVal s As Stream, ByRef Type As Byte) As Byte()
        Dim Msg As New MemoryStream
        Dim Head(7) As Byte
        Do
            If Not ReadAll(s, Head) Then Return Nothing
            Type = Head(0)
            Dim Body(Head(2) * 256 + Head(3) - 9) As Byte
            If Not ReadAll(s, Body) Then Return Nothing
            Msg.Write(Body, 0, Body.Length)
        Loop Until (Head(1) And 1) = 1
        Return Msg.ToArray()
    End Function

    Private Function ReadAll(ByVal s As Stream, ByVal Buf As Byte()) As Boolean
        Dim n As Integer = 0
        Do While n < Buf.Length
            Dim r As Integer = s.Read(Buf, n, Buf.Length - n)
            If r = 0 Then Return False
            n += r
        Loop
        Return True
    End Function

    ' Sends a reply (packet type 4) in packets of at most 4096 bytes.
    Private Sub Send(ByVal s As Stream, ByVal Data As Byte())
        Dim Pos As Integer = 0
        Do
            Dim n As Integer = Math.Min(4088, Data.Length - Pos)
            Dim Last As Integer = If(Pos + n = Data.Length, 1, 0)
            s.Write(New Byte() {4, Last, (n + 8) \ 256, (n + 8) Mod 256, 0, 0, 1, 0}, 0, 8)
            s.Write(Data, Pos, n)
            Pos += n
        Loop Until Pos = Data.Length
    End Sub
End Module
