' Stand-in for Microsoft SQL Server (TDS 7.4 over SQLite): the command line.
' SqlServerStandIn --port 14333 --database <file.db> --schema <schema.sql> [--fresh]
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' Listens on the loopback address only and serves one SQLite file, with a background thread for
''' each client; the schema is applied only when that file is first created.
''' </summary>
Module Program
    Function Main(args As String()) As Integer
        Dim port = 14333, dbPath = "", schema = "", fresh = False
        For i = 0 To args.Length - 1
            Select Case args(i)
                Case "--port" : i += 1 : port = CInt(args(i))
                Case "--database" : i += 1 : dbPath = args(i)
                Case "--schema" : i += 1 : schema = args(i)
                Case "--fresh" : fresh = True
            End Select
        Next
        If dbPath = "" Then Console.Error.WriteLine("usage: --port N --database file.db --schema schema.sql [--fresh]") : Return 2
        If fresh Then
            For Each f In {dbPath, dbPath & "-wal", dbPath & "-shm"}
                If File.Exists(f) Then File.Delete(f)
            Next
        End If
        If Not File.Exists(dbPath) Then
            Try
                Using db = TdsSession.OpenDb(dbPath)
                    If schema <> "" Then
                        For Each stmt In TSql.Translate(File.ReadAllText(schema))
                            TdsSession.Exec(db, stmt)
                        Next
                    End If
                End Using
            Catch ex As Exception
                Console.Error.WriteLine("schema: " & ex.Message)
                File.Delete(dbPath)
                Return 1
            End Try
        End If
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("listening on 127.0.0.1:" & port)
        Console.Out.Flush()
        Do
            Dim client = listener.AcceptTcpClient()
            client.NoDelay = True
            Dim t As New Thread(AddressOf New TdsSession(client, dbPath).Run) With {.IsBackground = True}
            t.Start()
        Loop
    End Function
End Module
