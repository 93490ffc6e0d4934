' Starts the SQL Server stand-in (stubs/SqlServer) for the tests: a fresh data folder with the back-office
' database created from src/Database/Schema.sql, on a free TCP port with its Browser on UDP 1434 (where the
' server-list stand-in asks by default), stopped after the last test.
' Use: <Collection("SqlServer")> on the test class and a constructor taking SqlServerFixture.
Imports System.Data.SqlClient
Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection

<CollectionDefinition("SqlServer")>
Public Class SqlServerCollection
    Implements ICollectionFixture(Of SqlServerFixture)
End Class

Public Class SqlServerFixture
    Implements IDisposable

    Public Const User As String = "sa"
    Public Const Password As String = "Touch#2026"
    Public Const Database As String = "TouchImport"
    ''' <summary>"127.0.0.1,port": the server name SqlClient connects to.</summary>
    Public Property Server As String
    Public Const BrowserPort As Integer = 1434
    Public Property ConnectionString As String
    Private proc As Process
    Private dataDir As String

    Public Sub New()
        Start()
    End Sub

    Private Shared Function Setting(name As String) As String
        Return GetType(SqlServerFixture).Assembly.GetCustomAttributes(Of AssemblyMetadataAttribute)().First(Function(a) a.Key = name).Value
    End Function

    Private Sub Start()
        Dim tcp As New TcpListener(IPAddress.Loopback, 0)
        tcp.Start()
        Dim port As Integer = CType(tcp.LocalEndpoint, IPEndPoint).Port
        tcp.Stop()
        dataDir = Path.Combine(Path.GetTempPath(), "sqlstandin-" & Guid.NewGuid().ToString("N"))
        Dim dotnet As String = If(Environment.GetEnvironmentVariable("DOTNET_HOST_PATH"), "dotnet")
        proc = Process.Start(New ProcessStartInfo(dotnet, String.Format("""{0}"" --port {1} --browser-port {2} --data ""{3}"" --login {4}:{5} --create {6} --schema ""{7}""",
            Setting("SqlServerDll"), port, BrowserPort, dataDir, User, Password, Database, Setting("SchemaFile"))) With {.UseShellExecute = False})
        Dim deadline As Date = Date.Now.AddSeconds(60)
        Do
            If proc.HasExited Then Throw New InvalidOperationException("SQL Server stand-in exited with code " & proc.ExitCode)
            Try
                Using c As New TcpClient("127.0.0.1", port)
                End Using
                Exit Do
            Catch ex As SocketException
                If Date.Now > deadline Then Throw
                Threading.Thread.Sleep(100)
            End Try
        Loop
        Server = "127.0.0.1," & port
        ConnectionString = String.Format("Data Source={0};Initial Catalog={1};User Id={2};Password={3};Pooling=False", Server, Database, User, Password)
    End Sub

    ''' <summary>Restarts the stand-in on a fresh database (new ports: read Server/ConnectionString again).</summary>
    Public Sub Reset()
        [Stop]()
        Start()
    End Sub

    Private Sub [Stop]()
        SqlConnection.ClearAllPools()
        If Not proc.HasExited Then proc.Kill()
        proc.WaitForExit()
        Try
            Directory.Delete(dataDir, True)
        Catch ex As IOException
        End Try
    End Sub

    ''' <summary>The first column of the first row of sql, with @name, value pairs as parameters.</summary>
    Public Function Q(sql As String, ParamArray values() As Object) As Object
        Using c As New SqlConnection(ConnectionString)
            c.Open()
            Dim cmd As New SqlCommand(sql, c)
            For i As Integer = 0 To values.Length - 1 Step 2
                cmd.Parameters.AddWithValue(values(i), values(i + 1))
            Next
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        [Stop]()
    End Sub
End Class
