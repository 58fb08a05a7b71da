' Stand-in for SQL Server: entry point. Speaks TDS on 127.0.0.1 and runs the T-SQL it receives on PostgreSQL.
'
' Usage:
'   dotnet SqlServer.dll --port 14330 --pg "Host=/tmp/pgsock;Port=5433;Username=postgres;Database=retail" [--schema Web/App_Data/Schema.sql]
'
'   --port    TCP port to listen on (127.0.0.1).
'   --pg      Npgsql connection string of the PostgreSQL database that holds the data.
'   --schema  optional T-SQL script (batches split on GO lines) run once before listening.
'
' At start it installs Functions.sql (helper functions, domains, operators) into the database.
' It prints one line when it listens.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports Npgsql

Module Program
    Function Main(args As String()) As Integer
        Dim port = 14330, pg As String = Nothing, schema As String = Nothing
        For i = 0 To args.Length - 2
            Select Case args(i)
                Case "--port" : port = CInt(args(i + 1))
                Case "--pg" : pg = args(i + 1)
                Case "--schema" : schema = args(i + 1)
            End Select
        Next
        If pg Is Nothing Then Console.Error.WriteLine("usage: SqlServer --port N --pg CONNSTRING [--schema FILE]") : Return 2
        Session.PgConnString = pg & ";Include Error Detail=true;Maximum Pool Size=500"
        Using c As New NpgsqlConnection(pg)
            c.Open()
            Using cmd As New NpgsqlCommand(IO.File.ReadAllText(IO.Path.Combine(AppContext.BaseDirectory, "Functions.sql")), c)
                cmd.ExecuteNonQuery()
            End Using
            c.ReloadTypes()
        End Using
        NpgsqlConnection.ClearAllPools()
        If schema IsNot Nothing Then Call New Session(Nothing).RunScript(schema)
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" & port)
        Do
            Dim client = listener.AcceptTcpClient()
            client.NoDelay = True
            Dim t As New Thread(Sub()
                                    Try
                                        Call New Session(client).Run()
                                    Catch ex As Exception
                                        Console.Error.WriteLine("connection: " & ex.Message) : client.Close()
                                    End Try
                                End Sub) With {.IsBackground = True}
            t.Start()
        Loop
    End Function
End Module
