' Stand-in for SQL Server: listens on 127.0.0.1, speaks the part of TDS that the
' managed SqlClient uses, and hands each statement on to a SQLite file.
' Usage: SqlServerStub --port N --db FILE [--init FILE.sql]...
Module Program
    Public DbPath As String

    Function Main(args As String()) As Integer
        Dim port = 0, inits As New List(Of String)
        For i = 0 To args.Length - 2
            Select Case args(i)
                Case "--port" : port = CInt(args(i + 1))
                Case "--db" : DbPath = args(i + 1)
                Case "--init" : inits.Add(args(i + 1))
            End Select
        Next
        If port = 0 OrElse DbPath Is Nothing Then
            Console.Error.WriteLine("usage: SqlServerStub --port N --db FILE [--init FILE.sql]...")
            Return 2
        End If
        If Not File.Exists(DbPath) Then
            Using db = OpenDb()
                For Each f In inits
                    Using cmd = db.CreateCommand()
                        cmd.CommandText = TSql.Rewrite(File.ReadAllText(f), Nothing)
                        cmd.ExecuteNonQuery()
                    End Using
                Next
            End Using
        End If
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("listening on 127.0.0.1:" & port)
        Do
            Dim client = listener.AcceptTcpClient()
            Dim t As New Thread(AddressOf Serve) With {.IsBackground = True}
            t.Start(client)
        Loop
    End Function

    Private Sub Serve(client As Object)
        Call New TdsSession(CType(client, TcpClient)).Run()
    End Sub

    ' One SQLite connection per TDS connection, all on the same file.
    Function OpenDb() As SqliteConnection
        Dim db As New SqliteConnection("Data Source=" & DbPath & ";Pooling=False")
        db.Open()
        Using cmd = db.CreateCommand()
            cmd.CommandText = "PRAGMA journal_mode=WAL; PRAGMA busy_timeout=10000;"
            cmd.ExecuteNonQuery()
        End Using
        Return db
    End Function
End Module

' The few T-SQL forms the site's statements use, rewritten for SQLite outside of
' string literals and comments.
Module TSql
    Private ReadOnly Protect As New Regex("('(?:[^']|'')*'|--[^\n]*|/\*.*?\*/)", RegexOptions.Singleline)
    Private ReadOnly Rules As (Regex, String)() = {
        (New Regex("(\[dbo\]|\bdbo)\s*\.\s*", RegexOptions.IgnoreCase), ""),
        (New Regex("\bint\s+IDENTITY\s*\(\s*\d+\s*,\s*\d+\s*\)\s+NOT\s+NULL\s+PRIMARY\s+KEY", RegexOptions.IgnoreCase), "INTEGER PRIMARY KEY AUTOINCREMENT"),
        (New Regex("\b(n?varchar)\s*\(\s*max\s*\)", RegexOptions.IgnoreCase), "$1"),
        (New Regex("\bSCOPE_IDENTITY\s*\(\s*\)|@@IDENTITY\b", RegexOptions.IgnoreCase), "last_insert_rowid()"),
        (New Regex("\bGETDATE\s*\(\s*\)", RegexOptions.IgnoreCase), "strftime('%Y-%m-%d %H:%M:%f','now','localtime')")}
    Private ReadOnly ParamRef As New Regex("(?<![@\w])@\w+")

    ' names: the parameter names given with the statement, so that @name in the text
    ' matches @Name case-insensitively as on SQL Server.
    Function Rewrite(sql As String, names As List(Of String)) As String
        Dim parts = Protect.Split(sql)
        For i = 0 To parts.Length - 1 Step 2
            Dim s = parts(i)
            If i + 1 < parts.Length AndAlso parts(i + 1).StartsWith("'") Then s = Regex.Replace(s, "(?<![\w@#$])[Nn]$", "")
            For Each r In Rules
                s = r.Item1.Replace(s, r.Item2)
            Next
            If names IsNot Nothing Then
                s = ParamRef.Replace(s, Function(m) If(names.Find(Function(n) String.Equals(n, m.Value, StringComparison.OrdinalIgnoreCase)), m.Value))
            End If
            parts(i) = s
        Next
        Return String.Concat(parts)
    End Function
End Module
