// Part of the SQL Server stand-in: TDS token encoding and decoding of parameter and column values.
using System.Data;
using System.Numerics;
using System.Text;

namespace SqlServerStandIn
{
    /// <summary>The kinds of column and parameter values the stand-in reads and writes.</summary>
    enum Kind { Int, BigInt, Bit, Decimal, Float, DateTime, Guid, NVarChar, VarChar, VarBinary, Table }

    class Parameter
    {
        public string Name;
        public bool IsOutput;
        public Kind Kind;
        public int Scale;
        public object Value;      // null for SQL NULL; a DataTable for a table-valued parameter
    }

    class TdsWriter
    {
        public static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };
        static readonly DateTime Epoch = new DateTime(1900, 1, 1);
        readonly MemoryStream ms = new MemoryStream();

        public byte[] ToArray() => ms.ToArray();
        public void Byte(byte b) => ms.WriteByte(b);
        public void Bytes(byte[] b) => ms.Write(b, 0, b.Length);
        public void UShort(int v) => Bytes(BitConverter.GetBytes((ushort)v));
        public void Int(int v) => Bytes(BitConverter.GetBytes(v));
        public void Long(long v) => Bytes(BitConverter.GetBytes(v));

        public void BVarChar(string s) { Byte((byte)s.Length); Bytes(Encoding.Unicode.GetBytes(s)); }
        public void USVarChar(string s) { UShort(s.Length); Bytes(Encoding.Unicode.GetBytes(s)); }

        public void EnvChange(byte type, string newValue, string oldValue)
        {
            Byte(0xE3);
            UShort(3 + 2 * (newValue.Length + oldValue.Length));
            Byte(type); BVarChar(newValue); BVarChar(oldValue);
        }

        public void Done(byte token, int status, int curCmd, long count)
        {
            Byte(token); UShort(status); UShort(curCmd); Long(count);
        }

        public void Error(int number, string message, string proc)
        {
            var e = new TdsWriter();
            // Severity is always 16, state and line are always 1 and the server name is fixed,
            // where SQL Server reports the real values for each error.
            e.Int(number); e.Byte(1); e.Byte(16); e.USVarChar(message); e.BVarChar("stand-in"); e.BVarChar(proc ?? ""); e.Int(1);
            byte[] b = e.ToArray();
            Byte(0xAA); UShort(b.Length); Bytes(b);
        }

        public void TypeInfo(Kind kind, int scale)
        {
            switch (kind)
            {
                case Kind.Int: Byte(0x26); Byte(4); break;
                case Kind.BigInt: Byte(0x26); Byte(8); break;
                case Kind.Bit: Byte(0x68); Byte(1); break;
                case Kind.Float: Byte(0x6D); Byte(8); break;
                // Decimal values are always sent as precision 38 with a length of 17 bytes; SQL
                // Server sends the column's declared precision and the matching length.
                case Kind.Decimal: Byte(0x6A); Byte(17); Byte(38); Byte((byte)scale); break;
                case Kind.DateTime: Byte(0x6F); Byte(8); break;
                case Kind.Guid: Byte(0x24); Byte(16); break;
                case Kind.VarBinary: Byte(0xA5); UShort(0xFFFF); break;
                default: Byte(0xE7); UShort(0xFFFF); Bytes(Collation); break;
            }
        }

        public void ColumnMetadata(IList<Column> columns)
        {
            Byte(0x81); UShort(columns.Count);
            foreach (Column c in columns)
            {
                Int(0); UShort(0x0001);
                TypeInfo(c.Kind, c.Scale);
                BVarChar(c.Name);
            }
        }

        /// <summary>Writes a value (already converted to the kind's CLR type, or null).</summary>
        public void Value(Kind kind, int scale, object v)
        {
            switch (kind)
            {
                case Kind.Int: if (v == null) Byte(0); else { Byte(4); Int((int)v); } break;
                case Kind.BigInt: if (v == null) Byte(0); else { Byte(8); Long((long)v); } break;
                case Kind.Bit: if (v == null) Byte(0); else { Byte(1); Byte((bool)v ? (byte)1 : (byte)0); } break;
                case Kind.Float: if (v == null) Byte(0); else { Byte(8); Bytes(BitConverter.GetBytes((double)v)); } break;
                case Kind.Guid: if (v == null) Byte(0); else { Byte(16); Bytes(((Guid)v).ToByteArray()); } break;
                case Kind.DateTime:
                    if (v == null) { Byte(0); break; }
                    DateTime d = (DateTime)v;
                    Byte(8); Int((int)(d.Date - Epoch).TotalDays); Int((int)Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3));
                    break;
                case Kind.Decimal:
                    if (v == null) { Byte(0); break; }
                    decimal m = (decimal)v;
                    BigInteger scaled = new BigInteger(Math.Round(Math.Abs(m) * (decimal)Math.Pow(10, scale)));
                    byte[] digits = new byte[16];
                    byte[] raw = scaled.ToByteArray();
                    Array.Copy(raw, digits, Math.Min(raw.Length, 16));
                    Byte(17); Byte(m < 0 ? (byte)0 : (byte)1); Bytes(digits);
                    break;
                default:
                    if (v == null) { Long(-1); break; }
                    byte[] data = v as byte[] ?? Encoding.Unicode.GetBytes(v.ToString());
                    Long(data.Length);
                    if (data.Length > 0) { Int(data.Length); Bytes(data); }
                    Int(0);
                    break;
            }
        }
    }

    class Column
    {
        public string Name;
        public Kind Kind;
        public int Scale;
    }

    class TdsReader
    {
        static readonly DateTime Epoch = new DateTime(1900, 1, 1);
        /// <summary>
        /// varchar text is read as Latin-1 whatever the collation, where SQL Server uses the
        /// collation's code page.
        /// </summary>
        static readonly Encoding Ansi = Encoding.Latin1;
        readonly byte[] b;
        int pos;

        public TdsReader(byte[] b) { this.b = b; }
        public bool End => pos >= b.Length;
        public byte Peek() => b[pos];
        public byte Byte() => b[pos++];
        public void Skip(int n) => pos += n;
        public int UShort() { int v = BitConverter.ToUInt16(b, pos); pos += 2; return v; }
        public uint UInt() { uint v = BitConverter.ToUInt32(b, pos); pos += 4; return v; }
        public byte[] Take(int n) { byte[] r = new byte[n]; Array.Copy(b, pos, r, 0, n); pos += n; return r; }
        public string Unicode(int chars) { string s = Encoding.Unicode.GetString(b, pos, chars * 2); pos += chars * 2; return s; }
        public string BVarChar() => Unicode(Byte());

        class TypeInfo { public byte Type; public int MaxLength; public int Scale; public List<TypeInfo> Columns; public List<string> Names; }

        public Parameter Parameter()
        {
            var p = new Parameter { Name = BVarChar() };
            p.IsOutput = (Byte() & 0x01) != 0;
            TypeInfo t = ReadTypeInfo();
            p.Kind = KindOf(t);
            p.Scale = t.Scale;
            p.Value = ReadValue(t);
            return p;
        }

        TypeInfo ReadTypeInfo()
        {
            var t = new TypeInfo { Type = Byte() };
            switch (t.Type)
            {
                case 0x30: t.MaxLength = 1; break;                 // INT1
                case 0x32: t.MaxLength = 1; break;                 // BIT
                case 0x34: t.MaxLength = 2; break;                 // INT2
                case 0x38: t.MaxLength = 4; break;                 // INT4
                case 0x7F: t.MaxLength = 8; break;                 // INT8
                case 0x3E: t.MaxLength = 8; break;                 // FLT8
                case 0x3D: t.MaxLength = 8; break;                 // DATETIME
                case 0x28: t.MaxLength = 3; break;                 // DATEN
                case 0x26: case 0x68: case 0x6D: case 0x6E: case 0x6F: case 0x24: t.MaxLength = Byte(); break;
                case 0x6A: case 0x6C: t.MaxLength = Byte(); Byte(); t.Scale = Byte(); break;
                case 0x29: case 0x2A: case 0x2B: t.Scale = Byte(); break;
                case 0xA7: case 0xAF: case 0xE7: case 0xEF: t.MaxLength = UShort(); Skip(5); break;
                case 0xA5: case 0xAD: t.MaxLength = UShort(); break;
                case 0x23: case 0x63: t.MaxLength = (int)UInt(); Skip(5); break;
                case 0x22: t.MaxLength = (int)UInt(); break;
                case 0xF3:
                    BVarChar(); BVarChar(); BVarChar();
                    int count = UShort();
                    t.Columns = new List<TypeInfo>();
                    t.Names = new List<string>();
                    if (count == 0xFFFF) break;
                    for (int i = 0; i < count; i++)
                    {
                        Skip(4); Skip(2);
                        t.Columns.Add(ReadTypeInfo());
                        t.Names.Add(BVarChar());
                    }
                    while (Peek() != 0x00)
                    {
                        // TVP_ORDER_UNIQUE (0x10) or TVP_COLUMN_ORDERING (0x11)
                        byte token = Byte();
                        int n = UShort();
                        Skip(token == 0x10 ? n * 3 : n * 2);
                    }
                    Byte();
                    break;
                // Types not listed here, sql_variant and xml among them, are refused, while SQL
                // Server accepts them as parameters.
                default: throw new InvalidDataException("parameter type 0x" + t.Type.ToString("X2") + " is not handled");
            }
            return t;
        }

        static Kind KindOf(TypeInfo t)
        {
            switch (t.Type)
            {
                case 0x30: case 0x34: case 0x38: return Kind.Int;
                case 0x7F: return Kind.BigInt;
                case 0x26: return t.MaxLength == 8 ? Kind.BigInt : Kind.Int;
                case 0x32: case 0x68: return Kind.Bit;
                case 0x3E: case 0x6D: return Kind.Float;
                case 0x6A: case 0x6C: case 0x6E: return Kind.Decimal;
                case 0x3D: case 0x6F: case 0x28: case 0x29: case 0x2A: case 0x2B: return Kind.DateTime;
                case 0x24: return Kind.Guid;
                case 0xA7: case 0xAF: case 0x23: return Kind.VarChar;
                case 0xA5: case 0xAD: case 0x22: return Kind.VarBinary;
                case 0xF3: return Kind.Table;
                default: return Kind.NVarChar;
            }
        }

        object ReadValue(TypeInfo t)
        {
            switch (t.Type)
            {
                case 0x30: case 0x32: case 0x34: case 0x38: case 0x7F: case 0x3E: case 0x3D:
                    return Fixed(t.Type, Take(t.MaxLength));
                case 0x26: case 0x68: case 0x6D: case 0x6E: case 0x6F: case 0x24:
                    {
                        int len = Byte();
                        if (len == 0) return null;
                        byte type = t.Type == 0x26 ? (byte)(len == 1 ? 0x30 : len == 2 ? 0x34 : len == 4 ? 0x38 : 0x7F)
                            : t.Type == 0x68 ? (byte)0x32 : t.Type == 0x6D ? (byte)(len == 4 ? 0x3B : 0x3E)
                            : t.Type == 0x6E ? (byte)(len == 4 ? 0x7A : 0x3C) : t.Type == 0x6F ? (byte)(len == 4 ? 0x3A : 0x3D) : (byte)0x24;
                        return Fixed(type, Take(len));
                    }
                case 0x6A: case 0x6C:
                    {
                        int len = Byte();
                        if (len == 0) return null;
                        bool positive = Byte() == 1;
                        byte[] mag = Take(len - 1);
                        var big = new BigInteger(mag.Concat(new byte[] { 0 }).ToArray());
                        decimal d = (decimal)big / (decimal)Math.Pow(10, t.Scale);
                        return positive ? d : -d;
                    }
                case 0x28: case 0x29: case 0x2A: case 0x2B:
                    {
                        int len = Byte();
                        if (len == 0) return null;
                        byte[] v = Take(len);
                        if (t.Type == 0x28) return Epoch.AddDays(Date3(v, 0) - 693595);
                        int timeLen = t.Type == 0x29 ? len : len - 3 - (t.Type == 0x2B ? 2 : 0);
                        long ticks = 0;
                        for (int i = timeLen - 1; i >= 0; i--) ticks = (ticks << 8) | v[i];
                        ticks *= (long)Math.Pow(10, 7 - t.Scale);
                        // A time value comes back as a DateTime on the first day of year one
                        // rather than as a time of day.
                        if (t.Type == 0x29) return new DateTime(ticks);
                        // The offset of a datetimeoffset is skipped, so the value keeps only its
                        // UTC date and time, where SQL Server keeps both the time and the offset.
                        return new DateTime(1, 1, 1).AddDays(Date3(v, timeLen)).AddTicks(ticks);
                    }
                case 0xF3:
                    return ReadTable(t);
                default:
                    {
                        byte[] data;
                        if (t.MaxLength == 0xFFFF && t.Type != 0x23 && t.Type != 0x63 && t.Type != 0x22) data = Plp();
                        else if (t.Type == 0x23 || t.Type == 0x63 || t.Type == 0x22)
                        {
                            uint len = UInt();
                            data = len == 0xFFFFFFFF ? null : Take((int)len);
                        }
                        else
                        {
                            int len = UShort();
                            data = len == 0xFFFF ? null : Take(len);
                        }
                        if (data == null) return null;
                        switch (KindOf(t))
                        {
                            case Kind.VarBinary: return data;
                            case Kind.VarChar: return Ansi.GetString(data);
                            default: return Encoding.Unicode.GetString(data);
                        }
                    }
            }
        }

        static int Date3(byte[] v, int at) => v[at] | (v[at + 1] << 8) | (v[at + 2] << 16);

        static object Fixed(byte type, byte[] v)
        {
            switch (type)
            {
                case 0x30: return (int)v[0];
                case 0x32: return v[0] != 0;
                case 0x34: return (int)BitConverter.ToInt16(v, 0);
                case 0x38: return BitConverter.ToInt32(v, 0);
                case 0x7F: return BitConverter.ToInt64(v, 0);
                case 0x3B: return (double)BitConverter.ToSingle(v, 0);
                case 0x3E: return BitConverter.ToDouble(v, 0);
                case 0x7A: return BitConverter.ToInt32(v, 0) / 10000m;
                case 0x3C: return (((long)BitConverter.ToInt32(v, 0) << 32) | BitConverter.ToUInt32(v, 4)) / 10000m;
                case 0x3A: return Epoch.AddDays(BitConverter.ToUInt16(v, 0)).AddMinutes(BitConverter.ToUInt16(v, 2));
                case 0x3D: return Epoch.AddDays(BitConverter.ToInt32(v, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(v, 4) / 0.3));
                default: return new Guid(v);
            }
        }

        byte[] Plp()
        {
            ulong total = BitConverter.ToUInt64(b, pos);
            pos += 8;
            if (total == ulong.MaxValue) return null;
            var ms = new MemoryStream();
            while (true)
            {
                int chunk = (int)UInt();
                if (chunk == 0) break;
                ms.Write(b, pos, chunk);
                pos += chunk;
            }
            return ms.ToArray();
        }

        DataTable ReadTable(TypeInfo t)
        {
            var table = new DataTable();
            for (int i = 0; i < t.Columns.Count; i++)
                table.Columns.Add(t.Names[i].Length > 0 ? t.Names[i] : "c" + (i + 1), typeof(object));
            while (Byte() == 0x01)
            {
                object[] row = new object[t.Columns.Count];
                for (int i = 0; i < row.Length; i++) row[i] = ReadValue(t.Columns[i]) ?? DBNull.Value;
                table.Rows.Add(row);
            }
            return table;
        }
    }
}
