// Stand-in for Microsoft SQL Server (not served here), written for TouchImport's tests and runs.
// A small TDS server on 127.0.0.1 that keeps each database as a SQLite file in a data folder and runs the
// T-SQL subset TouchImport sends (see TSql.cs); it also answers SQL Server Browser requests on loopback UDP.
// Usage: dotnet SqlServer.dll [--port 1433] [--browser-port 1434 (0: off)] [--data DIR] [--name SERVERNAME (127.0.0.1)]
//        [--login user:password ...] [--create DBNAME [--schema FILE.sql]]
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;

namespace SqlServerStandIn;

sealed class Server
{
    public const string Version = "15.0.2000";
    public string DataDir = "data", Name = "127.0.0.1";
    public int Port = 1433;
    public readonly Dictionary<string, string> Logins = new(StringComparer.OrdinalIgnoreCase);
    public static readonly string[] SystemDbs = { "master", "model", "msdb", "tempdb" };

    public string DbPath(string name)
    {
        foreach (var f in Directory.GetFiles(DataDir, "*.db"))
            if (string.Equals(Path.GetFileNameWithoutExtension(f), name, StringComparison.OrdinalIgnoreCase)) return f;
        return null;
    }

    static int Main(string[] args)
    {
        Encoding.RegisterProvider(CodePagesEncodingProvider.Instance);
        var srv = new Server();
        int browser = 1434;
        string create = null, schema = null;
        for (int i = 0; i + 1 < args.Length; i += 2)
        {
            string v = args[i + 1];
            switch (args[i])
            {
                case "--port": srv.Port = int.Parse(v); break;
                case "--browser-port": browser = int.Parse(v); break;
                case "--data": srv.DataDir = v; break;
                case "--name": srv.Name = v; break;
                case "--create": create = v; break;
                case "--schema": schema = v; break;
                case "--login": var p = v.Split(':', 2); srv.Logins[p[0]] = p.Length > 1 ? p[1] : ""; break;
                default: Console.Error.WriteLine("unknown option " + args[i]); return 2;
            }
        }
        // With no --login given, the only login stored is sa with a password fixed in this code,
        // whereas SQL Server keeps its logins in its own security catalog and has no built-in
        // password.
        if (srv.Logins.Count == 0) srv.Logins["sa"] = "Touch#2026";
        Directory.CreateDirectory(srv.DataDir);
        if (create != null && srv.DbPath(create) == null)
        {
            string file = Path.Combine(srv.DataDir, create + ".db");
            try
            {
                var s = new Interp(srv, null);
                s.Use(file, create);
                if (schema != null)
                    foreach (var batch in Regex.Split(File.ReadAllText(schema), @"^\s*GO\s*$", RegexOptions.Multiline | RegexOptions.IgnoreCase))
                        if (batch.Trim().Length > 0) s.RunBatch(batch);
                s.Close();
            }
            catch (Exception e)
            {
                Console.Error.WriteLine("schema failed: " + e.Message);
                Microsoft.Data.Sqlite.SqliteConnection.ClearAllPools();
                File.Delete(file);
                return 1;
            }
        }
        // Only the loopback address is bound, so clients on other machines cannot connect, unlike
        // SQL Server, which listens on all of the machine's addresses once TCP is enabled.
        var tcp = new TcpListener(IPAddress.Loopback, srv.Port);
        tcp.Start();
        if (browser > 0) new Thread(() => srv.Browser(browser)) { IsBackground = true }.Start();
        Console.WriteLine($"SQL Server stand-in listening on 127.0.0.1:{srv.Port}, data in {Path.GetFullPath(srv.DataDir)}");
        while (true)
        {
            var client = tcp.AcceptTcpClient();
            new Thread(() => new Tds(srv, client).Run()) { IsBackground = true }.Start();
        }
    }

    // SQL Server Browser: 0x02/0x03 ask for all instances, 0x04 for one by name; the answer is 0x05, length, text.
    void Browser(int port)
    {
        UdpClient udp;
        try { udp = new UdpClient(new IPEndPoint(IPAddress.Loopback, port)); }
        catch (SocketException e) { Console.Error.WriteLine($"Browser not started on UDP {port}: {e.Message}"); return; }
        while (true)
        {
            var from = new IPEndPoint(IPAddress.Any, 0);
            byte[] req = udp.Receive(ref from);
            if (req.Length == 0) continue;
            if (req[0] == 4 && !Encoding.ASCII.GetString(req, 1, req.Length - 1).TrimEnd('\0').Equals("MSSQLSERVER", StringComparison.OrdinalIgnoreCase)) continue;
            if (req[0] is not (2 or 3 or 4)) continue;
            var text = Encoding.ASCII.GetBytes($"ServerName;{Name};InstanceName;MSSQLSERVER;IsClustered;No;Version;{Version}.0;tcp;{Port};;");
            var resp = new byte[3 + text.Length];
            resp[0] = 5;
            BitConverter.GetBytes((ushort)text.Length).CopyTo(resp, 1);
            text.CopyTo(resp, 3);
            udp.Send(resp, resp.Length, from);
        }
    }
}
