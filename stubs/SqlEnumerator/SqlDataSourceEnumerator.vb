' Stand-in for System.Data.Sql.SqlDataSourceEnumerator, whose GetDataSources throws NotImplementedException
' under Mono. It asks one SQL Server Browser (UDP, port 1434) at the address in the appSettings key
' "SqlBrowserAddress" (host or host:port; 127.0.0.1 when absent) - no broadcast - and lists the instances
' it answers with, in the table SqlClient documents.
Imports System.Configuration
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Namespace Global.System.Data.Sql

    Public NotInheritable Class SqlDataSourceEnumerator

        Public Shared ReadOnly Property Instance As New SqlDataSourceEnumerator()

        Private Sub New()
        End Sub

        Public Function GetDataSources() As DataTable
            Dim table As New DataTable("SqlDataSources")
            For Each name In {"ServerName", "InstanceName", "IsClustered", "Version"}
                table.Columns.Add(name, GetType(String))
            Next
            Dim address As String = ConfigurationManager.AppSettings("SqlBrowserAddress")
            If String.IsNullOrEmpty(address) Then address = "127.0.0.1"
            Dim parts() As String = address.Split(":"c)
            Dim port As Integer = If(parts.Length > 1, Integer.Parse(parts(1)), 1434)
            Dim ip As IPAddress = Array.Find(Dns.GetHostAddresses(parts(0)), Function(a) a.AddressFamily = AddressFamily.InterNetwork)
            Using udp As New UdpClient(AddressFamily.InterNetwork)
                udp.Client.ReceiveTimeout = 2000
                udp.Send(New Byte() {3}, 1, New IPEndPoint(ip, port))
                Dim answer() As Byte
                Try
                    Dim from As New IPEndPoint(IPAddress.Any, 0)
                    ' Only one reply datagram is read. The real enumerator broadcasts and gathers
                    ' answers from every server that replies.
                    answer = udp.Receive(from)
                Catch ex As SocketException
                    Return table
                End Try
                If answer.Length < 3 OrElse answer(0) <> 5 Then Return table
                Dim text As String = Encoding.ASCII.GetString(answer, 3, Math.Min(BitConverter.ToUInt16(answer, 1), answer.Length - 3))
                For Each server As String In text.Split(New String() {";;"}, StringSplitOptions.RemoveEmptyEntries)
                    Dim f() As String = server.Split(";"c)
                    Dim values As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                    For i As Integer = 0 To f.Length - 2 Step 2
                        values(f(i)) = f(i + 1)
                    Next
                    If Not values.ContainsKey("ServerName") Then Continue For
                    Dim instance As String = If(values.ContainsKey("InstanceName"), values("InstanceName"), "")
                    If instance.Equals("MSSQLSERVER", StringComparison.OrdinalIgnoreCase) Then instance = ""
                    table.Rows.Add(values("ServerName"), instance,
                                   If(values.ContainsKey("IsClustered"), values("IsClustered"), "No"),
                                   If(values.ContainsKey("Version"), values("Version"), ""))
                Next
            End Using
            Return table
        End Function

    End Class

End Namespace
