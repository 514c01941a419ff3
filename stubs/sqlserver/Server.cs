// Stand-in for Microsoft SQL Server, for testing DBLogging on a machine without one.
// A small TDS 7.4 server on 127.0.0.1 that accepts one SQL login and runs the statements DBLogging
// sends (CREATE DATABASE, USE, CREATE TABLE, SELECT ... FROM [sysobjects], INSERT with parameters and
// GETDATE(), three-part names) on SQLite, one file per database in the data folder.
//
//   dotnet SqlServer.dll PORT LOGIN PASSWORD DATA_FOLDER
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;

static class Program
{
    static int Main(string[] args)
    {
        if (args.Length != 4)
        {
            Console.Error.WriteLine("usage: SqlServer PORT LOGIN PASSWORD DATA_FOLDER");
            return 2;
        }
        var databases = new Databases(args[3]);
        var listener = new TcpListener(IPAddress.Loopback, int.Parse(args[0]));
        listener.Start();
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1," + args[0]);
        for (int spid = 51; ; spid++)
        {
            var session = new Session(listener.AcceptTcpClient(), spid, args[1], args[2], databases);
            new Thread(session.Run) { IsBackground = true }.Start();
        }
    }
}

/// <summary>A SQL error as SQL Server reports it: number, severity class and message.</summary>
class SqlError : Exception
{
    public readonly int Number, Class;
    public SqlError(int number, int severity, string message) : base(message) { Number = number; Class = severity; }
}

/// <summary>The databases: one SQLite file per database, master made at start.</summary>
class Databases
{
    readonly string folder;
    public readonly object Lock = new object();

    public Databases(string folder)
    {
        this.folder = folder;
        Directory.CreateDirectory(folder);
        if (!Exists("master")) Create("master");
    }

    string FileOf(string name) => Path.Combine(folder, name.ToLowerInvariant() + ".db");
    public bool Exists(string name) => File.Exists(FileOf(name));

    public void Create(string name)
    {
        if (name == "") throw new SqlError(1038, 15, "An object or column name is missing or empty.");
        if (Exists(name)) throw new SqlError(1801, 16, $"Database '{name}' already exists. Choose a different database name.");
        using var conn = Open(name, SqliteOpenMode.ReadWriteCreate);
    }

    public void MustExist(string name)
    {
        if (!Exists(name)) throw new SqlError(911, 16, $"Database '{name}' does not exist. Make sure that the name is entered correctly.");
    }

    public SqliteConnection Open(string name, SqliteOpenMode mode = SqliteOpenMode.ReadWrite)
    {
        if (mode == SqliteOpenMode.ReadWrite) MustExist(name);
        var conn = new SqliteConnection(new SqliteConnectionStringBuilder { DataSource = FileOf(name), Mode = mode }.ToString());
        conn.Open();
        return conn;
    }
}

/// <summary>One client connection: pre-login, login, then SQL batches and sp_executesql calls.</summary>
class Session
{
    const byte Reply = 0x04, Batch = 0x01, Rpc = 0x03, Attention = 0x06, Login7 = 0x10, PreLogin = 0x12;
    const ushort DoneMore = 0x01, DoneError = 0x02, DoneCount = 0x10, DoneAttention = 0x20;

    static readonly string Name = @"(\[(?:[^\]]|\]\])*\]|\w+)";
    static readonly Regex Use = new Regex(@"^USE\s+" + Name + @"$", RegexOptions.IgnoreCase);
    static readonly Regex CreateDatabase = new Regex(@"^CREATE\s+DATABASE\s+" + Name + @"$", RegexOptions.IgnoreCase);
    static readonly Regex ThreePartName = new Regex(Name + @"\.(\[dbo\]|dbo)\.", RegexOptions.IgnoreCase);

    readonly TcpClient client;
    readonly NetworkStream stream;
    readonly int spid;
    readonly string login, password;
    readonly Databases databases;
    int packetSize = 4096;
    string database = "master", defaultDatabase = "master";
    byte status;
    bool loggedIn;

    public Session(TcpClient client, int spid, string login, string password, Databases databases)
    {
        this.client = client;
        stream = client.GetStream();
        this.spid = spid;
        this.login = login;
        this.password = password;
        this.databases = databases;
    }

    public void Run()
    {
        try
        {
            for (byte[] message; (message = Receive(out byte type)) != null;)
            {
                if ((status & 0x18) != 0) database = defaultDatabase; // connection reset from the client's pool
                if (type == PreLogin) Send(PreLoginReply());
                else if (type == Login7) { if (!(loggedIn = LogIn(message))) break; }
                else if (!loggedIn) break;
                else if (type == Batch) Send(RunBatch(Encoding.Unicode.GetString(message, HeadersLength(message), message.Length - HeadersLength(message)), null, false));
                else if (type == Rpc) Send(RunRpc(message));
                else if (type == Attention) { var tokens = new Tokens(); tokens.Done(DoneAttention, 0, 0xFD); Send(tokens.ToArray()); }
            }
        }
        catch (Exception e)
        {
            if (e is not IOException) Console.Error.WriteLine(e); // a message this stand-in cannot read ends its connection
        }
        client.Close();
    }

    // Messages: packets of an 8-byte header (type, status, big-endian length, spid, id, window) and data.
    byte[] Receive(out byte type)
    {
        var message = new MemoryStream();
        var header = new byte[8];
        type = 0;
        do
        {
            if (!ReadFully(header)) return null;
            type = header[0];
            if (message.Length == 0) status = header[1];
            var data = new byte[(header[2] << 8 | header[3]) - 8];
            if (!ReadFully(data)) return null;
            message.Write(data);
        } while ((header[1] & 0x01) == 0);
        return message.ToArray();
    }

    bool ReadFully(byte[] buffer)
    {
        for (int read = 0, n; read < buffer.Length; read += n)
            if ((n = stream.Read(buffer, read, buffer.Length - read)) == 0) return false;
        return true;
    }

    void Send(byte[] message)
    {
        int chunk = packetSize - 8, id = 1;
        for (int offset = 0; offset == 0 || offset < message.Length; offset += chunk)
        {
            int length = Math.Min(chunk, message.Length - offset);
            var packet = new byte[length + 8];
            packet[0] = Reply;
            packet[1] = (byte)(offset + length >= message.Length ? 1 : 0);
            packet[2] = (byte)((length + 8) >> 8); packet[3] = (byte)(length + 8);
            packet[4] = (byte)(spid >> 8); packet[5] = (byte)spid;
            packet[6] = (byte)id++;
            Array.Copy(message, offset, packet, 8, length);
            stream.Write(packet);
        }
    }

    byte[] PreLoginReply()
    {
        // Options VERSION, ENCRYPTION (not supported: the client stays in clear text), INSTOPT, THREADID, MARS.
        byte[][] values = { new byte[] { 15, 0, 0x07, 0xD0, 0, 0 }, new byte[] { 2 }, new byte[] { 0 }, new byte[4], new byte[] { 0 } };
        var reply = new MemoryStream();
        int offset = values.Length * 5 + 1;
        for (int option = 0; option < values.Length; option++)
        {
            reply.Write(new byte[] { (byte)option, (byte)(offset >> 8), (byte)offset, 0, (byte)values[option].Length });
            offset += values[option].Length;
        }
        reply.WriteByte(0xFF);
        foreach (var value in values) reply.Write(value);
        return reply.ToArray();
    }

    bool LogIn(byte[] login7)
    {
        string Field(int at) => Encoding.Unicode.GetString(login7, BitConverter.ToUInt16(login7, at), BitConverter.ToUInt16(login7, at + 2) * 2);
        var user = Field(40);
        // The password is sent with each byte's halves swapped and XORed with 0xA5.
        var secret = login7.Skip(BitConverter.ToUInt16(login7, 44)).Take(BitConverter.ToUInt16(login7, 46) * 2)
            .Select(b => (byte)(((b ^ 0xA5) << 4 | (b ^ 0xA5) >> 4) & 0xFF)).ToArray();
        var tokens = new Tokens();
        if (user != login || Encoding.Unicode.GetString(secret) != password)
        {
            tokens.Error(new SqlError(18456, 14, $"Login failed for user '{user}'."));
            tokens.Done(DoneError, 0, 0xFD);
            Send(tokens.ToArray());
            return false;
        }
        var requested = Field(68);
        if (requested != "" && databases.Exists(requested)) database = defaultDatabase = requested;
        packetSize = Math.Clamp((int)BitConverter.ToUInt32(login7, 8), 512, 32767);
        tokens.EnvChange(1, database, database);
        tokens.EnvChange(7, Tokens.Collation, Array.Empty<byte>());
        tokens.EnvChange(4, packetSize.ToString(), "4096");
        tokens.LoginAck("SQL Server stand-in");
        tokens.Done(0, 0, 0xFD);
        Send(tokens.ToArray());
        return true;
    }

    static int HeadersLength(byte[] message) => (int)BitConverter.ToUInt32(message, 0);

    // sp_executesql: the statement, the parameter declarations, then the values by name.
    byte[] RunRpc(byte[] message)
    {
        var reader = new BinaryReader(new MemoryStream(message));
        reader.BaseStream.Position = HeadersLength(message);
        int nameLength = reader.ReadUInt16();
        if (nameLength != 0xFFFF || reader.ReadUInt16() != 10)
            return Failed(new SqlError(2812, 16, "Only sp_executesql is supported here."), 0xFE);
        reader.ReadUInt16();
        var values = new List<KeyValuePair<string, object>>();
        while (reader.BaseStream.Position < message.Length)
        {
            var name = Encoding.Unicode.GetString(reader.ReadBytes(reader.ReadByte() * 2));
            reader.ReadByte();
            try { values.Add(new KeyValuePair<string, object>(name, ReadValue(reader))); }
            catch (SqlError e) { return Failed(e, 0xFE); }
        }
        var parameters = values.Skip(2).ToDictionary(v => v.Key, v => v.Value);
        return RunBatch((string)values[0].Value, parameters, true);
    }

    static object ReadValue(BinaryReader reader)
    {
        byte type = reader.ReadByte();
        if (type == 0x26) // INTN
        {
            reader.ReadByte();
            return reader.ReadByte() switch { 0 => DBNull.Value, 1 => reader.ReadByte(), 2 => reader.ReadInt16(), 4 => reader.ReadInt32(), _ => reader.ReadInt64() };
        }
        if (type != 0xE7) throw new SqlError(8016, 16, $"Parameter type 0x{type:X2} is not supported here.");
        bool max = reader.ReadUInt16() == 0xFFFF; // NVARCHAR: max length, collation, then the text
        reader.ReadBytes(5);
        if (!max)
        {
            int length = reader.ReadUInt16();
            return length == 0xFFFF ? DBNull.Value : Encoding.Unicode.GetString(reader.ReadBytes(length));
        }
        if (reader.ReadUInt64() == ulong.MaxValue) return DBNull.Value;
        var text = new MemoryStream();
        for (int chunk; (chunk = reader.ReadInt32()) != 0;) text.Write(reader.ReadBytes(chunk));
        return Encoding.Unicode.GetString(text.ToArray());
    }

    byte[] Failed(SqlError error, byte doneToken)
    {
        var tokens = new Tokens();
        tokens.Error(error);
        tokens.Done(DoneError, 0, doneToken);
        return tokens.ToArray();
    }

    // Runs the statements of a batch in order; the first failing one ends it with its error.
    byte[] RunBatch(string sql, Dictionary<string, object> parameters, bool inProcedure)
    {
        var tokens = new Tokens();
        var statements = Split(sql);
        byte done = inProcedure ? (byte)0xFF : (byte)0xFD;
        try
        {
            for (int i = 0; i < statements.Count; i++)
            {
                Console.WriteLine($"[{spid}] {database}: {statements[i]}");
                ushort more = i < statements.Count - 1 || inProcedure ? DoneMore : (ushort)0;
                Match match;
                if ((match = Use.Match(statements[i])).Success)
                {
                    var name = Unquote(match.Groups[1].Value);
                    databases.MustExist(name);
                    tokens.EnvChange(1, name, database);
                    database = name;
                    tokens.Done(more, 0, done);
                }
                else if ((match = CreateDatabase.Match(statements[i])).Success)
                {
                    lock (databases.Lock) databases.Create(Unquote(match.Groups[1].Value));
                    tokens.Done(more, 0, done);
                }
                else
                {
                    lock (databases.Lock) Execute(statements[i], parameters, tokens, more, done);
                }
            }
        }
        catch (SqlError e)
        {
            tokens.Error(e);
            tokens.Done(DoneError, 0, done);
        }
        if (inProcedure)
        {
            tokens.ReturnStatus(0);
            tokens.Done(0, 0, 0xFE);
        }
        return tokens.ToArray();
    }

    void Execute(string statement, Dictionary<string, object> parameters, Tokens tokens, ushort more, byte done)
    {
        var target = database;
        var sql = ThreePartName.Replace(statement, m =>
        {
            if (m.Groups[1].Value.ToLowerInvariant() is not ("[dbo]" or "dbo")) target = Unquote(m.Groups[1].Value);
            return "";
        });
        sql = Regex.Replace(sql, @"\[dbo\]\.|\bdbo\.", "", RegexOptions.IgnoreCase);
        sql = Regex.Replace(sql, @"\[?\bint\]?\s+IDENTITY\s*\(\s*\d+\s*,\s*\d+\s*\)", "INTEGER PRIMARY KEY AUTOINCREMENT", RegexOptions.IgnoreCase);
        sql = Regex.Replace(sql, @"\s+ON\s+\[?PRIMARY\]?\s*$", "", RegexOptions.IgnoreCase);
        sql = Regex.Replace(sql, @"\bGETDATE\s*\(\s*\)", "strftime('%Y-%m-%d %H:%M:%f','now','localtime')", RegexOptions.IgnoreCase);
        sql = Regex.Replace(sql, @"\[sysobjects\]|\bsysobjects\b", "sqlite_master", RegexOptions.IgnoreCase);
        using var conn = databases.Open(target);
        using var command = new SqliteCommand(sql, conn);
        foreach (var parameter in parameters ?? new Dictionary<string, object>())
            command.Parameters.AddWithValue(parameter.Key, parameter.Value);
        try
        {
            using var reader = command.ExecuteReader();
            if (reader.FieldCount == 0)
            {
                // Like SQL Server, only INSERT, UPDATE and DELETE report the rows they changed.
                bool counts = Regex.IsMatch(sql, @"^\s*(INSERT|UPDATE|DELETE)\b", RegexOptions.IgnoreCase);
                tokens.Done((ushort)(counts ? more | DoneCount : more), counts ? reader.RecordsAffected : 0, done, 0xC3);
                return;
            }
            var rows = new List<object[]>();
            while (reader.Read())
            {
                var row = new object[reader.FieldCount];
                reader.GetValues(row);
                rows.Add(row);
            }
            tokens.Rows(Enumerable.Range(0, reader.FieldCount).Select(i => (reader.GetName(i), reader.GetDataTypeName(i))).ToArray(), rows);
            tokens.Done((ushort)(more | DoneCount), rows.Count, done);
        }
        catch (SqliteException e)
        {
            var text = Regex.Match(e.Message, @"'(.*)'").Groups[1].Value;
            Match match;
            if ((match = Regex.Match(text, @"^no such table: (\S+)")).Success)
                throw new SqlError(208, 16, $"Invalid object name '{match.Groups[1].Value}'.");
            if ((match = Regex.Match(text, @"^table (\S+) already exists")).Success)
                throw new SqlError(2714, 16, $"There is already an object named '{Unquote(match.Groups[1].Value)}' in the database.");
            throw new SqlError(50000, 16, text == "" ? e.Message : text);
        }
    }

    static string Unquote(string name) => name.StartsWith("[") ? name.Substring(1, name.Length - 2).Replace("]]", "]") : name;

    // Splits a batch at the semicolons that stand outside quotes and brackets.
    static List<string> Split(string sql)
    {
        var statements = new List<string>();
        int start = 0;
        char closing = '\0';
        for (int i = 0; i <= sql.Length; i++)
        {
            if (i < sql.Length && closing != '\0') { if (sql[i] == closing) closing = '\0'; continue; }
            if (i < sql.Length && sql[i] == '\'') closing = '\'';
            else if (i < sql.Length && sql[i] == '[') closing = ']';
            else if (i == sql.Length || sql[i] == ';')
            {
                var statement = sql.Substring(start, i - start).Trim();
                if (statement != "") statements.Add(statement);
                start = i + 1;
            }
        }
        return statements;
    }
}

/// <summary>Writes the tokens of a reply (little-endian, strings in UTF-16).</summary>
class Tokens
{
    public static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 }; // Latin1_General CI_AS, code page 1252
    readonly MemoryStream buffer = new MemoryStream();
    readonly BinaryWriter writer;

    public Tokens() => writer = new BinaryWriter(buffer, Encoding.Unicode);
    public byte[] ToArray() => buffer.ToArray();

    void BString(string text) { writer.Write((byte)text.Length); writer.Write(Encoding.Unicode.GetBytes(text)); }
    void UsString(string text) { writer.Write((ushort)text.Length); writer.Write(Encoding.Unicode.GetBytes(text)); }

    // A token with a 2-byte length before its body.
    void WithLength(byte token, Action<BinaryWriter, Tokens> body)
    {
        var inner = new Tokens();
        body(inner.writer, inner);
        var bytes = inner.ToArray();
        writer.Write(token);
        writer.Write((ushort)bytes.Length);
        writer.Write(bytes);
    }

    public void EnvChange(byte type, string newValue, string oldValue) =>
        WithLength(0xE3, (w, t) => { w.Write(type); t.BString(newValue); t.BString(oldValue); });

    public void EnvChange(byte type, byte[] newValue, byte[] oldValue) =>
        WithLength(0xE3, (w, t) => { w.Write(type); w.Write((byte)newValue.Length); w.Write(newValue); w.Write((byte)oldValue.Length); w.Write(oldValue); });

    public void LoginAck(string program) =>
        WithLength(0xAD, (w, t) => { w.Write((byte)1); w.Write(new byte[] { 0x74, 0, 0, 0x04 }); t.BString(program); w.Write(new byte[] { 15, 0, 0x07, 0xD0 }); });

    public void Error(SqlError error) =>
        WithLength(0xAA, (w, t) =>
        {
            w.Write(error.Number); w.Write((byte)1); w.Write((byte)error.Class);
            t.UsString(error.Message); t.BString("127.0.0.1"); t.BString(""); w.Write(1);
        });

    public void Done(ushort status, long count, byte token, ushort command = 0xC1)
    {
        writer.Write(token); writer.Write(status); writer.Write(command); writer.Write(count);
    }

    public void ReturnStatus(int value) { writer.Write((byte)0x79); writer.Write(value); }

    // A result set: COLMETADATA, then one ROW token a row. Column types follow SQL Server's for
    // what is stored: int, datetime (the declared type) and nvarchar.
    public void Rows((string Name, string DeclaredType)[] columns, List<object[]> rows)
    {
        var kinds = new char[columns.Length];
        writer.Write((byte)0x81);
        writer.Write((ushort)columns.Length);
        for (int i = 0; i < columns.Length; i++)
        {
            var values = rows.Select(r => r[i]).Where(v => v is not DBNull).ToList();
            var declared = columns[i].DeclaredType.ToLowerInvariant();
            kinds[i] = values.Count > 0 && values.All(v => v is long) ? 'i'
                : declared.Contains("datetime") && values.All(v => DateTime.TryParse(v.ToString(), out _)) ? 'd'
                : values.Any(v => v.ToString().Length > 4000) ? 'm' : 's';
            writer.Write(0); writer.Write((ushort)0x0001);
            switch (kinds[i])
            {
                case 'i': writer.Write(new byte[] { 0x26, 4 }); break;
                case 'd': writer.Write(new byte[] { 0x6F, 8 }); break;
                default: writer.Write((byte)0xE7); writer.Write((ushort)(kinds[i] == 'm' ? 0xFFFF : 8000)); writer.Write(Collation); break;
            }
            BString(columns[i].Name);
        }
        foreach (var row in rows)
        {
            writer.Write((byte)0xD1);
            for (int i = 0; i < columns.Length; i++)
            {
                var value = row[i];
                bool isNull = value is DBNull;
                switch (kinds[i])
                {
                    case 'i': writer.Write((byte)(isNull ? 0 : 4)); if (!isNull) writer.Write((int)(long)value); break;
                    case 'd':
                        writer.Write((byte)(isNull ? 0 : 8));
                        if (isNull) break;
                        var time = DateTime.Parse(value.ToString());
                        writer.Write((int)(time.Date - new DateTime(1900, 1, 1)).TotalDays);
                        writer.Write((uint)Math.Round(time.TimeOfDay.TotalMilliseconds * 0.3));
                        break;
                    case 'm':
                        if (isNull) { writer.Write(ulong.MaxValue); break; }
                        var text = Encoding.Unicode.GetBytes(value.ToString());
                        writer.Write((ulong)text.Length); writer.Write(text.Length); writer.Write(text); writer.Write(0);
                        break;
                    default:
                        if (isNull) { writer.Write((ushort)0xFFFF); break; }
                        UsBytes(Encoding.Unicode.GetBytes(value.ToString()));
                        break;
                }
            }
        }
    }

    void UsBytes(byte[] bytes) { writer.Write((ushort)bytes.Length); writer.Write(bytes); }
}
