// Stand-in for SQL Server: listens on port 1433 of the loopback addresses and answers SqlClient's
// TDS (PRELOGIN without encryption, LOGIN7, SQL batches, RPC) from the Engine, which
// holds Northwind seeded from northwind.sql at each start.
using System.Net;
using System.Net.Sockets;
using System.Text;
using SqlServer;

var engine = new Engine(File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "northwind.sql")));
foreach (var address in new[] { IPAddress.Loopback, IPAddress.IPv6Loopback })
{
    var listener = new TcpListener(address, 1433);
    listener.Start();
    _ = Task.Run(async () =>
    {
        while (true)
        {
            var client = await listener.AcceptTcpClientAsync();
            _ = Task.Run(() => Serve(client));
        }
    });
}
Console.WriteLine("SQL Server stand-in listening on port 1433");
await Task.Delay(Timeout.Infinite);

void Serve(TcpClient client)
{
    using var connection = client;
    var stream = connection.GetStream();
    var output = new TdsWriter();
    try
    {
        while (true)
        {
            var (type, body) = Packets.Read(stream);
            if (body == null) return;
            switch (type)
            {
                case 0x12:
                    // This answer is the same for every client and does not depend on the request.
                    output.Bytes(new byte[] { 0, 0, 21, 0, 6, 1, 0, 27, 0, 1, 2, 0, 28, 0, 1, 3, 0, 29, 0, 0, 0xFF,
                        16, 0, 0x0F, 0xA0, 0, 0, 2, 0 });
                    break;
                case 0x10:
                    if (!Login(body, output)) { output.Send(stream); return; }
                    break;
                case 0x01:
                    var batch = new TdsReader(body);
                    batch.SkipHeaders();
                    engine.Batch(Encoding.Unicode.GetString(body, batch.Position, body.Length - batch.Position), output);
                    break;
                case 0x03:
                    Rpc(new TdsReader(body), output);
                    break;
                default:
                    output.Error(40000, 16, $"Message type {type} is not supported by this server.");
                    output.Done(0xFD, 0x02);
                    break;
            }
            output.Send(stream);
        }
    }
    catch (IOException) { }
}

bool Login(byte[] body, TdsWriter output)
{
    var login = new TdsReader(body);
    string Field(int at) { login.Position = at; int offset = login.UShort(), length = login.UShort(); login.Position = offset; return login.Unicode(length); }
    bool integrated = (body[25] & 0x80) != 0;
    string user = Field(40), database = Field(68);
    // No password is ever checked, so any login named sa passes, and so does any integrated login,
    // without Windows authentication.
    if (!integrated && !user.Equals("sa", StringComparison.OrdinalIgnoreCase))
    {
        output.Error(18456, 14, $"Login failed for user '{user}'.");
        output.Done(0xFD, 0x02);
        return false;
    }
    if (database != "" && !database.Equals("northwind", StringComparison.OrdinalIgnoreCase))
    {
        output.Error(4060, 11, $"Cannot open database \"{database}\" requested by the login. The login failed.");
        output.Done(0xFD, 0x02);
        return false;
    }
    output.EnvChange(1, Encoding.Unicode.GetBytes("northwind"), Encoding.Unicode.GetBytes("master"));
    output.EnvChange(7, TdsWriter.Collation, Array.Empty<byte>());
    output.LoginAck();
    output.Done(0xFD, 0);
    return true;
}

void Rpc(TdsReader request, TdsWriter output)
{
    request.SkipHeaders();
    int length = request.UShort();
    // A procedure sent by a number other than 10 gets an empty name and fails as not found.
    string name = length == 0xFFFF ? request.UShort() == 10 ? "sp_executesql" : "" : request.Unicode(length);
    request.UShort();
    var parameters = new List<(string Name, bool Output, WireType Type, object Value)>();
    while (!request.AtEnd)
    {
        string parameter = request.Unicode(request.Byte());
        bool isOutput = (request.Byte() & 1) != 0;
        var type = request.TypeInfo();
        parameters.Add((parameter, isOutput, type, request.Value(type)));
    }
    engine.Rpc(name, parameters, output);
}
