// Stand-in for the vendor's upgrade web service (BeltarixUpgradeService), which cannot be reached here.
// A small SOAP 1.1 server on 127.0.0.1 answering the calls TouchImport makes through UpgradeService/Reference.vb:
// UpgradeCheck, GetUpdateLength and GetUpdateFile, from a folder of update files and the list updates.csv in it,
// one update a line: Application,Priority,Version,FileName (blank lines and lines starting with # are skipped).
// UpgradeCheck(ApplicationID, Priority) answers "Version|FileName" of the newest update of that application
// whose priority is at most the one asked, or "" when there is none.
// Usage: dotnet UpgradeService.dll [--port 8765] [--folder updates]
using System.Net;
using System.Text;
using System.Xml.Linq;

int port = 8765;
string folder = "updates";
for (int i = 0; i + 1 < args.Length; i += 2)
{
    if (args[i] == "--port") port = int.Parse(args[i + 1]);
    else if (args[i] == "--folder") folder = args[i + 1];
    else { Console.Error.WriteLine("usage: UpgradeService [--port N] [--folder DIR]"); return 2; }
}
folder = Path.GetFullPath(folder);
XNamespace soap = "http://schemas.xmlsoap.org/soap/envelope/";
XNamespace ns = "http://www.obrimex.co.uk/";

var listener = new HttpListener();
listener.Prefixes.Add($"http://127.0.0.1:{port}/");
listener.Start();
Console.WriteLine($"Upgrade service stand-in listening on http://127.0.0.1:{port}/ serving {folder}");

while (true)
{
    var ctx = listener.GetContext();
    int status = 200;
    string op = "";
    object result;
    try
    {
        var call = XDocument.Load(ctx.Request.InputStream).Root.Element(soap + "Body").Elements().First();
        op = call.Name.LocalName;
        string Arg(string name) => (string)call.Element(ns + name) ?? throw new ArgumentException("missing " + name);
        result = op switch
        {
            "UpgradeCheck" => UpgradeCheck(Arg("ApplicationID"), int.Parse(Arg("Priority"))),
            "GetUpdateLength" => (int)new FileInfo(UpdateFile(Arg("filename"))).Length,
            "GetUpdateFile" => Convert.ToBase64String(File.ReadAllBytes(UpdateFile(Arg("filename")))),
            var other => throw new NotSupportedException("operation not served: " + other),
        };
        Console.WriteLine(op + " answered");
    }
    catch (Exception ex)
    {
        status = 500;
        result = ex.Message;
        Console.WriteLine("fault: " + ex.Message);
    }
    var body = status == 200
        ? new XElement(ns + (op + "Response"), new XElement(ns + (op + "Result"), result))
        : new XElement(soap + "Fault", new XElement("faultcode", "soap:Server"), new XElement("faultstring", result));
    var doc = new XDocument(new XDeclaration("1.0", "utf-8", null),
        new XElement(soap + "Envelope", new XAttribute(XNamespace.Xmlns + "soap", soap), new XElement(soap + "Body", body)));
    var bytes = Encoding.UTF8.GetBytes(doc.Declaration + doc.ToString(SaveOptions.DisableFormatting));
    ctx.Response.StatusCode = status;
    ctx.Response.ContentType = "text/xml; charset=utf-8";
    ctx.Response.ContentLength64 = bytes.Length;
    ctx.Response.OutputStream.Write(bytes);
    ctx.Response.Close();
}

string UpgradeCheck(string application, int priority)
{
    var best = File.ReadAllLines(Path.Combine(folder, "updates.csv"))
        .Where(l => l.Trim() != "" && !l.TrimStart().StartsWith('#'))
        .Select(l => l.Split(',').Select(f => f.Trim()).ToArray())
        .Where(f => string.Equals(f[0], application, StringComparison.OrdinalIgnoreCase) && int.Parse(f[1]) <= priority)
        .OrderByDescending(f => Version.Parse(f[2]))
        .FirstOrDefault();
    return best == null ? "" : best[2] + "|" + best[3];
}

// Only plain file names inside the folder are served.
string UpdateFile(string name)
{
    if (name != Path.GetFileName(name)) throw new ArgumentException("not a file name: " + name);
    var path = Path.Combine(folder, name);
    if (!File.Exists(path)) throw new FileNotFoundException("no such update: " + name);
    return path;
}
