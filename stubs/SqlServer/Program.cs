// Stand-in for SQL Server, which cannot be had here: a small TDS server for Mono's SqlClient that
// keeps each database in a SQLite file (Microsoft.Data.Sqlite) in the data folder. It runs what
// Kardex's installer and DAL send: CREATE DATABASE, use, CREATE PROCEDURE (kept in the database),
// stored procedure calls with their parameters, and plain statements, mapping the few T-SQL forms
// SQLite lacks. It interprets no control flow. Any SQL login is accepted.
// Usage: dotnet SqlServer.dll <data folder> [port, 1433 by default]
using System.Globalization;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;

CultureInfo.DefaultThreadCurrentCulture = CultureInfo.InvariantCulture;
string dir = Path.GetFullPath(args[0]);
Directory.CreateDirectory(dir);
var listener = new TcpListener(IPAddress.Loopback, args.Length > 1 ? int.Parse(args[1]) : 1433);
listener.Start();
while (true)
{
    var client = listener.AcceptTcpClient();
    client.NoDelay = true;
    new Thread(() =>
    {
        try { new Session(client.GetStream(), dir).Run(); } catch (Exception) { }
        client.Close();
    }).Start();
}

class Session(Stream net, string dir)
{
    const RegexOptions I = RegexOptions.IgnoreCase | RegexOptions.Singleline;
    static readonly byte[] Collation = { 9, 4, 0xD0, 0, 0x34 };
    MemoryStream o = new();
    int packetSize = 4096;
    string loginDb = "master", db = "";
    SqliteConnection cn;

    public void Run()
    {
        while (true)
        {
            var head = new byte[8];
            var msg = new MemoryStream();
            net.ReadExactly(head);
            int type = head[0], status = head[1];
            while (true)
            {
                var body = new byte[(head[2] << 8 | head[3]) - 8];
                net.ReadExactly(body);
                msg.Write(body);
                if ((head[1] & 1) != 0) break;
                net.ReadExactly(head);
            }
            byte[] d = msg.ToArray();
            if ((status & 8) != 0) Use(loginDb, false);
            try
            {
                if (type == 0x12) B(0, 0, 16, 0, 6, 1, 0, 22, 0, 1, 2, 0, 23, 0, 1, 0xFF, 15, 0, 7, 0xD0, 0, 0, 2, 0);
                else if (type == 0x10) Login(d);
                else if (type == 0x01) { Batch(Encoding.Unicode.GetString(d, BitConverter.ToInt32(d, 0), d.Length - BitConverter.ToInt32(d, 0))); Done(0xFD, 0, 0, 0); }
                else if (type == 0x03) Rpc(d);
                else Done(0xFD, type == 6 ? 0x20 : 0, 0, 0);
            }
            catch (Exception e)
            {
                Error(e is SqlError s ? s.Number : 50000, e.Message);
                Done(0xFD, 2, 0, 0);
            }
            Send();
        }
    }

    void Login(byte[] d)
    {
        packetSize = BitConverter.ToInt32(d, 8);
        int at = BitConverter.ToUInt16(d, 68), len = BitConverter.ToUInt16(d, 70);
        if (len > 0) loginDb = Encoding.Unicode.GetString(d, at, len * 2);
        // The user name and password in the login packet are never read, so any login succeeds
        // once the database exists; SQL Server rejects a wrong password.
        if (!Use(loginDb, true)) throw new SqlError(4060, $"Cannot open database \"{loginDb}\" requested by the login. The login failed.");
        Tok(0xE3, () => { B(7, 5); B(Collation); B(0); });
        Tok(0xAD, () => { B(1, 0x74, 0, 0, 4); BStr("SqlServer stand-in"); B(15, 0, 7, 0xD0); });
        Tok(0xE3, () => { B(4); BStr(packetSize.ToString()); BStr("4096"); });
        Done(0xFD, 0, 0, 0);
    }

    string DbFile(string name) => Path.Combine(dir, name.ToLowerInvariant() + ".db");

    bool Use(string name, bool tell)
    {
        if (!name.Equals("master", StringComparison.OrdinalIgnoreCase) && !File.Exists(DbFile(name))) return false;
        cn?.Dispose();
        cn = new SqliteConnection($"Data Source={DbFile(name)};Foreign Keys=True");
        cn.Open();
        Sqlite("CREATE TABLE IF NOT EXISTS __procs (name TEXT PRIMARY KEY COLLATE NOCASE, body TEXT)").ExecuteNonQuery();
        if (tell) Tok(0xE3, () => { B(1); BStr(name); BStr(db); });
        db = name;
        return true;
    }

    SqliteCommand Sqlite(string sql) => new(sql, cn);

    static string Map(string sql)
    {
        sql = Regex.Replace(sql, @"\bINT\s+IDENTITY\s*\(\s*\d+\s*,\s*\d+\s*\)", "INTEGER", I);
        sql = Regex.Replace(sql, @"\bSCOPE_IDENTITY\s*\(\s*\)", "last_insert_rowid()", I);
        sql = Regex.Replace(sql, @"\(\s*MAX\s*\)", "", I);
        return Regex.Replace(sql, @"\[?dbo\]?\.", "", I);
    }

    void Batch(string sql)
    {
        string text = Regex.Replace(sql, @"^(\s+|--[^\n]*|/\*.*?\*/)*", "", I);
        Match m;
        if ((m = Regex.Match(text, @"^use\s+\[?(\w+)\]?\s*;?\s*$", I)).Success)
        {
            if (!Use(m.Groups[1].Value, true)) throw new SqlError(911, $"Database '{m.Groups[1].Value}' does not exist. Make sure that the name is entered correctly.");
        }
        else if ((m = Regex.Match(text, @"^CREATE\s+DATABASE\s+\[?(\w+)\]?", I)).Success)
        {
            string name = m.Groups[1].Value;
            if (File.Exists(DbFile(name))) throw new SqlError(1801, $"Database '{name}' already exists. Choose a different database name.");
            // The new database is an empty SQLite file, and any options after the name are
            // ignored.
            using (var created = new SqliteConnection($"Data Source={DbFile(name)}")) created.Open();
        }
        else if ((m = Regex.Match(text, @"^CREATE\s+PROC(EDURE)?\s+(\[?dbo\]?\.)?\[?(\w+)", I)).Success)
        {
            // The procedure text is stored unchecked, whereas SQL Server parses the body at
            // creation and rejects syntax errors.
            var cmd = Sqlite("INSERT INTO __procs VALUES ($n, $b)");
            cmd.Parameters.AddWithValue("$n", m.Groups[3].Value);
            cmd.Parameters.AddWithValue("$b", text);
            try { cmd.ExecuteNonQuery(); }
            catch (SqliteException) { throw new SqlError(2714, $"There is already an object named '{m.Groups[3].Value}' in the database."); }
        }
        else Results(Sqlite(Map(text)), 0xFD);
    }

    void Rpc(byte[] d)
    {
        int p = BitConverter.ToInt32(d, 0);
        int len = BitConverter.ToUInt16(d, p);
        string name = Encoding.Unicode.GetString(d, p + 2, len * 2);
        p += 4 + len * 2;
        var args = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
        while (p < d.Length)
        {
            string arg = Encoding.Unicode.GetString(d, p + 1, d[p] * 2);
            p += 2 + d[p] * 2;
            args[arg.TrimStart('@')] = Value(d, ref p);
        }
        name = Regex.Replace(name, @"^(\[?dbo\]?\.)", "", I).Trim('[', ']');
        var find = Sqlite("SELECT body FROM __procs WHERE name = $n");
        find.Parameters.AddWithValue("$n", name);
        if (find.ExecuteScalar() is not string text) throw new SqlError(2812, $"Could not find stored procedure '{name}'.");
        var m = Regex.Match(text, @"^CREATE\s+PROC(EDURE)?\s+\S+(.*?)\bAS\b(.*)$", I);
        // After Map, the body after AS runs as SQLite SQL, with no T-SQL control flow or variables
        // interpreted.
        var cmd = Sqlite(Map(m.Groups[3].Value));
        foreach (Match pm in Regex.Matches(m.Groups[2].Value, @"@(\w+)"))
            cmd.Parameters.AddWithValue("@" + pm.Groups[1].Value, args.GetValueOrDefault(pm.Groups[1].Value) ?? DBNull.Value);
        Results(cmd, 0xFF);
        B(0x79);
        // The return status is always 0, unlike SQL Server, which returns the procedure's RETURN
        // value.
        I32(0);
        Done(0xFE, 0, 0xE0, 0);
    }

    // RPC parameter values, for the types SqlClient sends.
    static object Value(byte[] d, ref int p)
    {
        byte t = d[p++];
        if (t is 0xE7 or 0xEF or 0xA7 or 0xAF or 0xA5 or 0xAD)
        {
            int max = BitConverter.ToUInt16(d, p);
            p += t is 0xA5 or 0xAD ? 2 : 7;
            byte[] bytes;
            if (max == 0xFFFF)
            {
                if (BitConverter.ToInt64(d, p) == -1) { p += 8; return DBNull.Value; }
                var all = new MemoryStream();
                for (p += 8; BitConverter.ToInt32(d, p) > 0; p += 4 + BitConverter.ToInt32(d, p)) all.Write(d, p + 4, BitConverter.ToInt32(d, p));
                p += 4;
                bytes = all.ToArray();
            }
            else
            {
                int n = BitConverter.ToUInt16(d, p);
                p += 2;
                if (n == 0xFFFF) return DBNull.Value;
                bytes = d[p..(p += n)];
            }
            return t is 0xA5 or 0xAD ? bytes : t is 0xE7 or 0xEF ? Encoding.Unicode.GetString(bytes) : Encoding.Latin1.GetString(bytes);
        }
        int scale = 0;
        if (t is 0x6A or 0x6C) { scale = d[p + 2]; p += 3; } else p++;
        int l = d[p++];
        var v = d[p..(p += l)];
        if (l == 0) return DBNull.Value;
        return t switch
        {
            0x26 => l == 8 ? BitConverter.ToInt64(v) : l == 4 ? BitConverter.ToInt32(v) : l == 2 ? BitConverter.ToInt16(v) : v[0],
            0x68 => v[0] != 0,
            0x6D => l == 8 ? BitConverter.ToDouble(v) : BitConverter.ToSingle(v),
            0x6F => new DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(v)).AddTicks(BitConverter.ToUInt32(v, 4) * 100000L / 3),
            0x24 => new Guid(v),
            _ => new decimal(BitConverter.ToInt32(v, 1), l > 5 ? BitConverter.ToInt32(v, 5) : 0, l > 9 ? BitConverter.ToInt32(v, 9) : 0, v[0] == 0, (byte)scale),
        };
    }

    // Result sets, typed from the declared types of their table columns (else of their values),
    // then the rows affected.
    void Results(SqliteCommand cmd, int done)
    {
        using var r = cmd.ExecuteReader();
        do
        {
            if (r.FieldCount == 0) continue;
            var kinds = new string[r.FieldCount];
            var schema = r.GetSchemaTable();
            B(0x81);
            U16(r.FieldCount);
            for (int i = 0; i < r.FieldCount; i++)
            {
                var find = Sqlite("SELECT type FROM pragma_table_info($t) WHERE name = $c");
                find.Parameters.AddWithValue("$t", schema.Rows[i]["BaseTableName"]);
                find.Parameters.AddWithValue("$c", schema.Rows[i]["BaseColumnName"]);
                string decl = (find.ExecuteScalar() as string ?? r.GetDataTypeName(i)).ToUpperInvariant();
                var scale = Regex.Match(decl, @",\s*(\d+)");
                // Every integer column is sent as a 4-byte int and all text as nvarchar. A bigint
                // or varchar column therefore arrives with another type than SQL Server would
                // give.
                kinds[i] = decl.Contains("INT") ? "i" : Regex.IsMatch(decl, "^(DEC|NUM)|MONEY") ? "d" + (scale.Success ? scale.Groups[1].Value : "0")
                    : decl.Contains("DATE") ? "t" : decl == "BIT" ? "b" : Regex.IsMatch(decl, "BIN|BLOB|IMAGE") ? "x" : decl is "REAL" or "FLOAT" ? "f" : "s";
                I32(0);
                B(9, 0);
                switch (kinds[i][0])
                {
                    case 'i': B(0x26, 4); break;
                    case 'd': B(0x6A, 17, 38, byte.Parse(kinds[i][1..])); break;
                    case 't': B(0x6F, 8); break;
                    case 'b': B(0x68, 1); break;
                    case 'f': B(0x6D, 8); break;
                    case 'x': B(0xA5); U16(8000); break;
                    default: B(0xE7); U16(8000); B(Collation); break;
                }
                BStr(r.GetName(i));
            }
            int rows = 0;
            for (; r.Read(); rows++)
            {
                B(0xD1);
                for (int i = 0; i < kinds.Length; i++)
                {
                    bool nul = r.IsDBNull(i);
                    char k = kinds[i][0];
                    if (nul) { if (k is 's' or 'x') U16(0xFFFF); else B(0); continue; }
                    switch (k)
                    {
                        case 'i': B(4); I32(Convert.ToInt32(r.GetValue(i))); break;
                        case 'b': B(1, (byte)(Convert.ToBoolean(r.GetValue(i)) ? 1 : 0)); break;
                        case 'f': B(8); o.Write(BitConverter.GetBytes(r.GetDouble(i))); break;
                        case 't':
                            var dt = r.GetDateTime(i);
                            B(8);
                            I32((dt.Date - new DateTime(1900, 1, 1)).Days);
                            I32((int)Math.Round(dt.TimeOfDay.Ticks * 3 / 100000.0));
                            break;
                        case 'd':
                            int sc = int.Parse(kinds[i][1..]);
                            decimal m = decimal.Truncate(Math.Round(r.GetDecimal(i), sc) * (decimal)Math.Pow(10, sc));
                            int[] bits = decimal.GetBits(m);
                            B(17, (byte)(m < 0 ? 0 : 1));
                            I32(bits[0]); I32(bits[1]); I32(bits[2]); I32(0);
                            break;
                        default:
                            byte[] b = k == 'x' ? (byte[])r.GetValue(i) : Encoding.Unicode.GetBytes(Convert.ToString(r.GetValue(i), CultureInfo.InvariantCulture));
                            U16(b.Length);
                            o.Write(b);
                            break;
                    }
                }
            }
            Done(done, 0x11, 0xC1, rows);
        } while (r.NextResult());
        if (r.RecordsAffected >= 0) Done(done, 0x11, 0xC5, r.RecordsAffected);
    }

    void B(params byte[] b) => o.Write(b);
    void U16(int v) => B((byte)v, (byte)(v >> 8));
    void I32(int v) => o.Write(BitConverter.GetBytes(v));
    void BStr(string t) { B((byte)t.Length); o.Write(Encoding.Unicode.GetBytes(t)); }
    void Done(int token, int status, int cmd, long rows) { B((byte)token); U16(status); U16(cmd); o.Write(BitConverter.GetBytes(rows)); }

    void Tok(byte token, Action body)
    {
        var outer = o;
        o = new MemoryStream();
        body();
        byte[] data = o.ToArray();
        o = outer;
        B(token);
        U16(data.Length);
        o.Write(data);
    }

    void Error(int number, string text) => Tok(0xAA, () =>
    {
        I32(number);
        B(1, 16);
        U16(text.Length);
        o.Write(Encoding.Unicode.GetBytes(text));
        BStr("localhost");
        BStr("");
        I32(1);
    });

    void Send()
    {
        byte[] all = o.ToArray();
        o = new MemoryStream();
        int size = packetSize - 8, id = 1;
        for (int at = 0; at < all.Length || at == 0; at += size)
        {
            int n = Math.Min(size, all.Length - at);
            net.Write([4, (byte)(at + n >= all.Length ? 1 : 0), (byte)((n + 8) >> 8), (byte)(n + 8), 0, 0, (byte)id++, 0]);
            net.Write(all, at, n);
            if (n == 0) break;
        }
    }
}

class SqlError(int number, string message) : Exception(message)
{
    public int Number { get; } = number;
}
