// Stand-in for the SQL Server that the program and its licence server talk to, which cannot be had
// here. It listens on 127.0.0.1 at the port it is given, speaks the TDS protocol as SqlClient does
// (pre-login answered without encryption, login, SQL batches, begin/commit/rollback transaction
// requests, attention) and runs each batch on SQLite in the database file it is given, built from
// the schema file when missing. Only the SQL Server forms the program's own statements use are
// mapped to SQLite. It serves only the one database it is started for: every login that names
// another database, or none, is refused, so the licence server's database always refuses.
// Written from the protocol's public documentation (MS-TDS) and its callers.
//   usage: mono SqlServerStandIn.exe PORT DATABASE-FILE SCHEMA-FILE DATABASE-NAME
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using Mono.Data.Sqlite;

internal static class Program
{
    private static int Main(string[] args)
    {
        if (args.Length < 4)
        {
            Console.Error.WriteLine("usage: SqlServerStandIn PORT DATABASE-FILE SCHEMA-FILE DATABASE-NAME");
            return 2;
        }
        string database = args[1];
        if (!File.Exists(database))
        {
            using (SqliteConnection conn = Session.Open(database))
            using (SqliteCommand cmd = new SqliteCommand(File.ReadAllText(args[2]), conn))
            {
                cmd.ExecuteNonQuery();
            }
        }
        TcpListener listener = new TcpListener(IPAddress.Loopback, int.Parse(args[0]));
        listener.Start();
        Console.WriteLine("listening on 127.0.0.1:" + args[0]);
        while (true)
        {
            TcpClient client = listener.AcceptTcpClient();
            Session session = new Session(client, database, args[3]);
            new Thread(session.Run) { IsBackground = true }.Start();
        }
    }
}

internal sealed class Session
{
    private const byte Reply = 0x04;
    /// <summary>
    /// Replies are cut into packets of at most 4096 bytes, whatever size the client asked for at
    /// login, and no packet-size change is sent back the way SQL Server sends one.
    /// </summary>
    private const int PacketSize = 4096;
    private readonly TcpClient client;
    private readonly NetworkStream stream;
    private readonly string database;
    private readonly string served;
    private SqliteConnection conn;
    private bool inTransaction;
    private long transactionId;

    public Session(TcpClient client, string database, string served)
    {
        this.client = client;
        stream = client.GetStream();
        this.database = database;
        this.served = served;
    }

    public static SqliteConnection Open(string file)
    {
        SqliteConnection c = new SqliteConnection("Data Source=" + file);
        c.Open();
        using (SqliteCommand cmd = new SqliteCommand("PRAGMA busy_timeout = 10000", c))
        {
            cmd.ExecuteNonQuery();
        }
        return c;
    }

    public void Run()
    {
        try
        {
            while (true)
            {
                byte status;
                byte[] payload;
                int type = ReadMessage(out status, out payload);
                if (type < 0) break;
                if ((status & 0x18) != 0 && inTransaction) Execute("ROLLBACK", null);
                switch (type)
                {
                    case 0x12: PreLogin(); break;
                    case 0x10: if (!Login(payload)) return; break;
                    case 0x01: Batch(payload); break;
                    case 0x0E: TransactionRequest(payload); break;
                    case 0x06: Send(Done(0x20, 0)); break;
                    // Remote procedure calls, which SqlClient sends for commands with parameters
                    // or of the stored-procedure type, land here and get an error.
                    default: Send(Error("Request type " + type + " is not supported.", 16), Done(0x02, 0)); break;
                }
            }
        }
        catch (IOException)
        {
        }
        finally
        {
            if (conn != null) conn.Dispose();
            client.Close();
        }
    }

    private int ReadMessage(out byte status, out byte[] payload)
    {
        MemoryStream message = new MemoryStream();
        int type = -1;
        status = 0;
        byte[] header = new byte[8];
        do
        {
            if (!ReadExactly(header, 8)) { payload = null; return -1; }
            type = header[0];
            if (message.Length == 0) status = header[1];
            int length = (header[2] << 8) | header[3];
            byte[] body = new byte[length - 8];
            if (!ReadExactly(body, body.Length)) { payload = null; return -1; }
            message.Write(body, 0, body.Length);
        } while ((header[1] & 0x01) == 0);
        payload = message.ToArray();
        return type;
    }

    private bool ReadExactly(byte[] buffer, int count)
    {
        int read = 0;
        while (read < count)
        {
            int n = stream.Read(buffer, read, count - read);
            if (n <= 0) return false;
            read += n;
        }
        return true;
    }

    private void Send(params byte[][] tokens)
    {
        byte[] data = tokens.SelectMany(t => t).ToArray();
        int offset = 0;
        byte packetId = 1;
        do
        {
            int size = Math.Min(PacketSize - 8, data.Length - offset);
            bool last = offset + size >= data.Length;
            byte[] packet = new byte[size + 8];
            packet[0] = Reply;
            packet[1] = (byte)(last ? 0x01 : 0x00);
            packet[2] = (byte)((size + 8) >> 8);
            packet[3] = (byte)(size + 8);
            packet[6] = packetId++;
            Buffer.BlockCopy(data, offset, packet, 8, size);
            stream.Write(packet, 0, packet.Length);
            offset += size;
        } while (offset < data.Length);
    }

    // ---- requests ----

    private void PreLogin()
    {
        // VERSION, ENCRYPTION (not supported), INSTOPT (matched), MARS (off), terminator.
        byte[][] options = { new byte[] { 15, 0, 0x07, 0xD0, 0, 0 }, new byte[] { 0x02 }, new byte[] { 0x00 }, new byte[] { 0x00 } };
        byte[] tokens = { 0x00, 0x01, 0x02, 0x04 };
        int offset = tokens.Length * 5 + 1;
        MemoryStream m = new MemoryStream();
        for (int i = 0; i < tokens.Length; i++)
        {
            m.WriteByte(tokens[i]);
            m.WriteByte((byte)(offset >> 8)); m.WriteByte((byte)offset);
            m.WriteByte(0); m.WriteByte((byte)options[i].Length);
            offset += options[i].Length;
        }
        m.WriteByte(0xFF);
        foreach (byte[] o in options) m.Write(o, 0, o.Length);
        Send(m.ToArray());
    }

    private bool Login(byte[] p)
    {
        string db = LoginString(p, 68);
        if (!string.Equals(db, served, StringComparison.OrdinalIgnoreCase))
        {
            Send(Error("Login to database '" + db + "' refused: this server does not hold it.", 14, 18456), Done(0x02, 0));
            return false;
        }
        // Each session opens its own SQLite connection to the shared file. A writer that finds the
        // file locked waits up to the busy timeout set in Open, in place of SQL Server's row
        // locking.
        conn = Open(database);
        Token env = new Token(0xE3);
        env.Byte(1); env.BVarChar(db); env.BVarChar("master");
        Token collation = new Token(0xE3);
        collation.Byte(7); collation.Byte(5); collation.Bytes(new byte[] { 0x09, 0x04, 0xD0, 0x00, 0x34 }); collation.Byte(0);
        Token ack = new Token(0xAD);
        ack.Byte(1); ack.Bytes(new byte[] { 0x74, 0x00, 0x00, 0x04 }); ack.BVarChar("Microsoft SQL Server"); ack.Bytes(new byte[] { 15, 0, 0x07, 0xD0 });
        Send(env.ToArray(), collation.ToArray(), ack.ToArray(), Done(0, 0));
        return true;
    }

    private static string LoginString(byte[] p, int at)
    {
        int offset = p[at] | (p[at + 1] << 8);
        int chars = p[at + 2] | (p[at + 3] << 8);
        return Encoding.Unicode.GetString(p, offset, chars * 2);
    }

    private static int SkipHeaders(byte[] p)
    {
        return BitConverter.ToInt32(p, 0);
    }

    private void Batch(byte[] p)
    {
        int start = SkipHeaders(p);
        string sql = Encoding.Unicode.GetString(p, start, p.Length - start);
        List<byte[]> reply = new List<byte[]>();
        Execute(Translate(sql), reply);
        Send(reply.ToArray());
    }

    private void TransactionRequest(byte[] p)
    {
        int at = SkipHeaders(p);
        int request = p[at] | (p[at + 1] << 8);
        Token env = new Token(0xE3);
        byte[] id = BitConverter.GetBytes(transactionId);
        switch (request)
        {
            case 5:
                Execute("BEGIN", null);
                inTransaction = true;
                // The descriptor sent back is a per-session counter, 1 for the first BEGIN and
                // then 2, where SQL Server hands out its own descriptor.
                id = BitConverter.GetBytes(++transactionId);
                env.Byte(8); env.Byte(8); env.Bytes(id); env.Byte(0);
                break;
            case 7:
            case 8:
                Execute(request == 7 ? "COMMIT" : "ROLLBACK", null);
                inTransaction = false;
                env.Byte((byte)(request == 7 ? 9 : 10)); env.Byte(0); env.Byte(8); env.Bytes(id);
                break;
            default:
                Send(Error("Transaction request " + request + " is not supported.", 16), Done(0x02, 0));
                return;
        }
        Send(env.ToArray(), Done(0, 0));
    }

    // ---- SQL ----

    private static readonly Regex Literal = new Regex("'(?:[^']|'')*'");

    /// <summary>
    /// Gives the program's SQL Server forms their meaning on SQLite: isnull, GETDATE(), @@IDENTITY,
    /// TOP n, and + joining text next to a string literal.
    /// </summary>
    public static string Translate(string sql)
    {
        StringBuilder result = new StringBuilder();
        int at = 0;
        string top = null;
        // For example, SELECT TOP 5 name FROM t WHERE a = 'x' + b becomes select name FROM t WHERE
        // a = 'x' || b LIMIT 5, and a + not next to a literal stays arithmetic.
        foreach (Match m in Literal.Matches(sql + " "))
        {
            result.Append(Code(sql.Substring(at, m.Index - at), at > 0, true, ref top)).Append(m.Value);
            at = m.Index + m.Length;
        }
        result.Append(Code(sql.Substring(at), at > 0, false, ref top));
        string text = result.ToString().TrimEnd().TrimEnd(';');
        return top == null ? text : text + " LIMIT " + top;
    }

    private static string Code(string code, bool afterLiteral, bool beforeLiteral, ref string top)
    {
        code = Regex.Replace(code, @"\bisnull\s*\(", "ifnull(", RegexOptions.IgnoreCase);
        code = Regex.Replace(code, @"\bgetdate\s*\(\s*\)", "datetime('now', 'localtime')", RegexOptions.IgnoreCase);
        code = Regex.Replace(code, @"@@identity\b", "last_insert_rowid()", RegexOptions.IgnoreCase);
        Match t = Regex.Match(code, @"\bselect\s+top\s+(\d+)\s", RegexOptions.IgnoreCase);
        if (t.Success)
        {
            top = t.Groups[1].Value;
            code = code.Remove(t.Index, t.Length).Insert(t.Index, "select ");
        }
        if (afterLiteral) code = Regex.Replace(code, @"^(\s*)\+", "$1||");
        if (beforeLiteral) code = Regex.Replace(code, @"\+(\s*)$", "||$1");
        return code;
    }

    private void Execute(string sql, List<byte[]> reply)
    {
        try
        {
            using (SqliteCommand cmd = new SqliteCommand(sql, conn))
            using (SqliteDataReader reader = cmd.ExecuteReader())
            {
                bool any = false;
                do
                {
                    if (reader.FieldCount == 0) continue;
                    List<object[]> rows = new List<object[]>();
                    while (reader.Read())
                    {
                        object[] row = new object[reader.FieldCount];
                        reader.GetValues(row);
                        rows.Add(row);
                    }
                    if (reply == null) continue;
                    reply.AddRange(ResultSet(reader, rows));
                    any = true;
                    reply.Add(Done(0x10, rows.Count, true));
                } while (reader.NextResult());
                if (reply != null)
                {
                    if (any) reply[reply.Count - 1] = Done(0x10, BitConverter.ToInt64(reply[reply.Count - 1], 5));
                    else reply.Add(Done(0x10, Math.Max(reader.RecordsAffected, 0)));
                }
            }
        }
        catch (Exception ex)
        {
            if (reply == null) throw;
            reply.Clear();
            reply.Add(Error(ex.Message.Replace("\r", "").Replace('\n', ' '), 16));
            reply.Add(Done(0x02, 0));
        }
    }

    private enum Kind { Text, Integer, Real, Date }

    private static readonly Regex DateText = new Regex(@"^\d{4}-\d{2}-\d{2}( \d{2}:\d{2}:\d{2}(\.\d+)?)?$");

    private static Kind KindOf(object v)
    {
        if (v is long || v is int || v is short || v is byte || v is bool) return Kind.Integer;
        if (v is double || v is float || v is decimal) return Kind.Real;
        if (v is DateTime) return Kind.Date;
        // Text shaped like a date is sent as datetime, so it reaches the client as a DateTime,
        // unlike SQL Server, where a text column stays text.
        if (v is string && DateText.IsMatch((string)v)) return Kind.Date;
        return Kind.Text;
    }

    private static IEnumerable<byte[]> ResultSet(SqliteDataReader reader, List<object[]> rows)
    {
        int count = reader.FieldCount;
        Kind[] kinds = new Kind[count];
        for (int c = 0; c < count; c++)
        {
            List<Kind> seen = rows.Select(r => r[c]).Where(v => v != null && !(v is DBNull)).Select(KindOf).Distinct().ToList();
            // Column types come from the values returned, not from the declared ones: only
            // integers give bigint, integers mixed with reals give float, and any other mix or all
            // nulls give nvarchar.
            kinds[c] = seen.Count == 0 ? Kind.Text
                : seen.Count == 1 ? seen[0]
                : seen.All(k => k == Kind.Integer || k == Kind.Real) ? Kind.Real : Kind.Text;
        }
        Token meta = new Token(0x81, false);
        meta.UShort(count);
        for (int c = 0; c < count; c++)
        {
            meta.Bytes(new byte[] { 0, 0, 0, 0 });
            meta.UShort(0x0009);
            switch (kinds[c])
            {
                case Kind.Integer: meta.Byte(0x26); meta.Byte(8); break;
                case Kind.Real: meta.Byte(0x6D); meta.Byte(8); break;
                case Kind.Date: meta.Byte(0x6F); meta.Byte(8); break;
                default: meta.Byte(0xE7); meta.UShort(8000); meta.Bytes(new byte[] { 0x09, 0x04, 0xD0, 0x00, 0x34 }); break;
            }
            meta.BVarChar(reader.GetName(c));
        }
        yield return meta.ToArray();
        foreach (object[] r in rows)
        {
            Token row = new Token(0xD1, false);
            for (int c = 0; c < count; c++)
            {
                object v = r[c];
                bool isNull = v == null || v is DBNull;
                switch (kinds[c])
                {
                    case Kind.Integer:
                        if (isNull) row.Byte(0); else { row.Byte(8); row.Bytes(BitConverter.GetBytes(Convert.ToInt64(v))); }
                        break;
                    case Kind.Real:
                        if (isNull) row.Byte(0); else { row.Byte(8); row.Bytes(BitConverter.GetBytes(Convert.ToDouble(v))); }
                        break;
                    case Kind.Date:
                        if (isNull) { row.Byte(0); break; }
                        DateTime d = v is DateTime ? (DateTime)v : DateTime.Parse((string)v, CultureInfo.InvariantCulture);
                        TimeSpan since = d - new DateTime(1900, 1, 1);
                        row.Byte(8);
                        row.Bytes(BitConverter.GetBytes(since.Days));
                        row.Bytes(BitConverter.GetBytes((uint)Math.Round((since - TimeSpan.FromDays(since.Days)).TotalMilliseconds * 0.3)));
                        break;
                    default:
                        if (isNull) { row.UShort(0xFFFF); break; }
                        byte[] text = Encoding.Unicode.GetBytes(Convert.ToString(v, CultureInfo.InvariantCulture));
                        row.UShort(Math.Min(text.Length, 8000));
                        // Text past 8000 bytes, which is 4000 characters, is cut off, where SQL
                        // Server would send the whole value.
                        row.Bytes(text.Take(8000).ToArray());
                        break;
                }
            }
            yield return row.ToArray();
        }
    }

    // ---- tokens ----

    private static byte[] Done(int status, long rows, bool more = false)
    {
        Token t = new Token(0xFD, false);
        t.UShort(status | (more ? 0x01 : 0));
        t.UShort(0);
        t.Bytes(BitConverter.GetBytes(rows));
        return t.ToArray();
    }

    private static byte[] Error(string message, byte severity, int number = 50000)
    {
        Token t = new Token(0xAA);
        t.Bytes(BitConverter.GetBytes(number));
        t.Byte(1);
        t.Byte(severity);
        t.UShort(message.Length);
        t.Bytes(Encoding.Unicode.GetBytes(message));
        t.BVarChar("standin");
        t.BVarChar("");
        t.Bytes(BitConverter.GetBytes(1));
        return t.ToArray();
    }

    private sealed class Token
    {
        private readonly byte type;
        private readonly bool sized;
        private readonly MemoryStream body = new MemoryStream();

        public Token(byte type, bool sized = true)
        {
            this.type = type;
            this.sized = sized;
        }

        public void Byte(int b) { body.WriteByte((byte)b); }
        public void UShort(int v) { body.WriteByte((byte)v); body.WriteByte((byte)(v >> 8)); }
        public void Bytes(byte[] b) { body.Write(b, 0, b.Length); }
        public void BVarChar(string s) { Byte(s.Length); Bytes(Encoding.Unicode.GetBytes(s)); }

        public byte[] ToArray()
        {
            MemoryStream m = new MemoryStream();
            m.WriteByte(type);
            if (sized) { m.WriteByte((byte)body.Length); m.WriteByte((byte)(body.Length >> 8)); }
            body.WriteTo(m);
            return m.ToArray();
        }
    }
}
