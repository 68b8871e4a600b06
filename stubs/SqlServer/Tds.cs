// Stand-in for SQL Server: the TDS 7.4 messages that SqlClient exchanges with it (MS-TDS):
// packets, the tokens of the server's answers, and the typed values of RPC parameters.
using System.Text;

namespace SqlServer;

/// <summary>A column or parameter type on the wire: its type token and length.</summary>
public record WireType(byte Token, int Length)
{
    public const byte IntN = 0x26, BitN = 0x68, FltN = 0x6D, MoneyN = 0x6E, DateTimeN = 0x6F, NVarChar = 0xE7, NChar = 0xEF;
    public static readonly WireType Int = new(IntN, 4), SmallInt = new(IntN, 2), BigInt = new(IntN, 8),
        Bit = new(BitN, 1), Float = new(FltN, 8), Money = new(MoneyN, 8), DateTime = new(DateTimeN, 8),
        String = new(NVarChar, 8000), FixedString = new(NChar, 8000);
}

/// <summary>Reads one message: the payload of packets up to the one marked end of message.</summary>
public static class Packets
{
    public static (byte Type, byte[] Body) Read(Stream stream)
    {
        var body = new MemoryStream();
        var header = new byte[8];
        byte type;
        while (true)
        {
            if (!Fill(stream, header)) return (0, null);
            type = header[0];
            var data = new byte[(header[2] << 8 | header[3]) - 8];
            if (!Fill(stream, data)) return (0, null);
            body.Write(data);
            if ((header[1] & 1) != 0) return (type, body.ToArray());
        }
    }

    static bool Fill(Stream stream, byte[] buffer)
    {
        for (int read = 0, n; read < buffer.Length; read += n)
            if ((n = stream.Read(buffer, read, buffer.Length - read)) == 0) return false;
        return true;
    }
}

/// <summary>Builds a server message (packet type 4) from tokens and sends it in packets.</summary>
public class TdsWriter
{
    public static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };
    readonly MemoryStream body = new();

    public void Byte(int value) => body.WriteByte((byte)value);
    public void UShort(int value) { Byte(value); Byte(value >> 8); }
    public void Int(int value) { UShort(value); UShort(value >> 16); }
    public void Long(long value) { Int((int)value); Int((int)(value >> 32)); }
    public void Bytes(byte[] value) => body.Write(value);
    public void BVarChar(string value) { Byte(value.Length); Bytes(Encoding.Unicode.GetBytes(value)); }
    public void UsVarChar(string value) { UShort(value.Length); Bytes(Encoding.Unicode.GetBytes(value)); }

    /// <summary>
    /// Each packet here holds at most 4088 bytes of payload, 4096 with its header, whatever packet
    /// size the login asked for. SQL Server splits by the negotiated size instead. Example: a
    /// 5000-byte body goes out as 4088 and then 912 bytes, and only the second is marked end of
    /// message.
    /// </summary>
    public void Send(Stream stream)
    {
        var data = body.ToArray();
        int offset = 0;
        do
        {
            int size = Math.Min(4088, data.Length - offset);
            bool last = offset + size == data.Length;
            stream.Write(new byte[] { 4, (byte)(last ? 1 : 0), (byte)((size + 8) >> 8), (byte)(size + 8), 0, 0, 1, 0 });
            stream.Write(data, offset, size);
            offset += size;
        } while (offset < data.Length);
        stream.Flush();
        body.SetLength(0);
    }

    /// <summary>DONE (0xFD), DONEPROC (0xFE) or DONEINPROC (0xFF); a row count sets DONE_COUNT.</summary>
    public void Done(byte token, int status, long? count = null)
    {
        Byte(token);
        UShort(status | (count.HasValue ? 0x10 : 0));
        UShort(0xC1);
        Long(count ?? 0);
    }

    /// <summary>
    /// The server name is fixed, the procedure name is empty, and the state and line are always 1.
    /// SQL Server fills these from itself and from the statement that failed.
    /// </summary>
    public void Error(int number, int errorClass, string message)
    {
        var text = new TdsWriter();
        text.Int(number);
        text.Byte(1);
        text.Byte(errorClass);
        text.UsVarChar(message);
        text.BVarChar("NORTHWIND");
        text.BVarChar("");
        text.Int(1);
        Token(0xAA, text);
    }

    public void EnvChange(int type, byte[] newValue, byte[] oldValue)
    {
        var change = new TdsWriter();
        change.Byte(type);
        change.Byte(type == 7 ? newValue.Length : newValue.Length / 2);
        change.Bytes(newValue);
        change.Byte(type == 7 ? oldValue.Length : oldValue.Length / 2);
        change.Bytes(oldValue);
        Token(0xE3, change);
    }

    /// <summary>
    /// The same TDS version and program version are always sent, whatever the login asked for. SQL
    /// Server answers with the version it agrees to and its own build.
    /// </summary>
    public void LoginAck()
    {
        var ack = new TdsWriter();
        ack.Byte(1);
        ack.Bytes(new byte[] { 0x74, 0, 0, 4 });
        ack.BVarChar("Microsoft SQL Server");
        ack.Bytes(new byte[] { 16, 0, 0x0F, 0xA0 });
        Token(0xAD, ack);
    }

    void Token(byte token, TdsWriter content)
    {
        Byte(token);
        UShort((int)content.body.Length);
        Bytes(content.body.ToArray());
    }

    public void ColMetadata(IList<(string Name, WireType Type)> columns)
    {
        Byte(0x81);
        UShort(columns.Count);
        foreach (var (name, type) in columns)
        {
            Int(0);
            UShort(0x09);
            TypeInfo(type);
            BVarChar(name);
        }
    }

    public void Row(IList<object> values, IList<(string Name, WireType Type)> columns)
    {
        Byte(0xD1);
        for (int i = 0; i < values.Count; i++)
            Value(columns[i].Type, values[i]);
    }

    public void ReturnStatus(int status) { Byte(0x79); Int(status); }

    public void ReturnValue(int ordinal, string name, WireType type, object value)
    {
        Byte(0xAC);
        UShort(ordinal);
        BVarChar(name);
        Byte(1);
        Int(0);
        UShort(0x09);
        TypeInfo(type);
        Value(type, value);
    }

    void TypeInfo(WireType type)
    {
        Byte(type.Token);
        if (type.Token is WireType.NVarChar or WireType.NChar)
        {
            UShort(type.Length);
            Bytes(Collation);
        }
        else
            Byte(type.Length);
    }

    /// <summary>Writes a value in the wire form of its type; null is written as the type's NULL.</summary>
    void Value(WireType type, object value)
    {
        bool isNull = value == null || value is DBNull;
        if (type.Token is WireType.NVarChar or WireType.NChar)
        {
            if (isNull) { UShort(0xFFFF); return; }
            var text = Encoding.Unicode.GetBytes(Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture));
            UShort(text.Length);
            Bytes(text);
            return;
        }
        if (isNull) { Byte(0); return; }
        Byte(type.Length);
        switch (type.Token)
        {
            case WireType.IntN:
                long number = Convert.ToInt64(value);
                for (int i = 0; i < type.Length; i++) Byte((int)(number >> (8 * i)));
                break;
            case WireType.BitN:
                Byte(Convert.ToBoolean(value) ? 1 : 0);
                break;
            case WireType.FltN:
                Long(BitConverter.DoubleToInt64Bits(Convert.ToDouble(value)));
                break;
            case WireType.MoneyN:
                long money = (long)Math.Round(Convert.ToDecimal(value) * 10000);
                Int((int)(money >> 32));
                Int((int)money);
                break;
            case WireType.DateTimeN:
                var date = value is DateTime d ? d : DateTime.Parse(Convert.ToString(value), System.Globalization.CultureInfo.InvariantCulture);
                Int((int)Math.Floor((date - new DateTime(1900, 1, 1)).TotalDays));
                Int((int)Math.Round(date.TimeOfDay.TotalMilliseconds * 0.3));
                break;
        }
    }
}

/// <summary>Reads the fields of a client message.</summary>
public class TdsReader(byte[] data, int position = 0)
{
    public int Position = position;
    public bool AtEnd => Position >= data.Length;

    public byte Byte() => data[Position++];
    public int UShort() { Position += 2; return data[Position - 2] | data[Position - 1] << 8; }
    public int Int() { Position += 4; return BitConverter.ToInt32(data, Position - 4); }
    public long Long() { Position += 8; return BitConverter.ToInt64(data, Position - 8); }
    public byte[] Bytes(int count) { Position += count; return data[(Position - count)..Position]; }
    public string Unicode(int chars) => Encoding.Unicode.GetString(Bytes(chars * 2));

    /// <summary>Skips ALL_HEADERS, which starts SQL batch and RPC messages.</summary>
    public void SkipHeaders() => Position += BitConverter.ToInt32(data, Position);

    /// <summary>A parameter's type: the nullable fixed types and NVARCHAR/NCHAR, which SqlClient sends.</summary>
    public WireType TypeInfo()
    {
        byte token = Byte();
        if (token is not (WireType.NVarChar or WireType.NChar)) return new WireType(token, Byte());
        var type = new WireType(token, UShort());
        Bytes(5);
        return type;
    }

    public object Value(WireType type)
    {
        if (type.Token is WireType.NVarChar or WireType.NChar)
        {
            if (type.Length != 0xFFFF)
            {
                int size = UShort();
                return size == 0xFFFF ? DBNull.Value : Encoding.Unicode.GetString(Bytes(size));
            }
            if (Long() == -1) return DBNull.Value;
            var chunks = new MemoryStream();
            for (int size; (size = Int()) != 0;) chunks.Write(Bytes(size));
            return Encoding.Unicode.GetString(chunks.ToArray());
        }
        int length = Byte();
        if (length == 0) return DBNull.Value;
        var value = new TdsReader(Bytes(length));
        // Besides the string types, this stub reads only integer, bit, float, money and datetime
        // parameters. Any other type, such as decimal or varbinary, which SQL Server accepts, ends
        // in error 8016.
        return type.Token switch
        {
            WireType.IntN => length switch { 1 => (long)value.Byte(), 2 => (long)(short)value.UShort(), 4 => (long)value.Int(), _ => value.Long() },
            WireType.BitN => value.Byte() != 0,
            WireType.FltN => length == 4 ? BitConverter.Int32BitsToSingle(value.Int()) : BitConverter.Int64BitsToDouble(value.Long()),
            WireType.MoneyN => length == 4 ? value.Int() / 10000m : ((long)value.Int() << 32 | (uint)value.Int()) / 10000m,
            WireType.DateTimeN => length == 4 ? new DateTime(1900, 1, 1).AddDays(value.UShort()).AddMinutes(value.UShort())
                : new DateTime(1900, 1, 1).AddDays(value.Int()).AddMilliseconds(Math.Round((uint)value.Int() / 0.3)),
            _ => throw new SqlError(8016, 16, $"The parameter type 0x{type.Token:X2} is not supported by this server."),
        };
    }
}
