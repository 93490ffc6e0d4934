// Stand-in for the Windows-only Visual FoxPro OLE DB provider: reads and writes FoxPro free tables
// (.dbf, memo fields in .fpt) for the programs' System.Data.OleDb stand-in classes and for tests.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;
using System.Text.RegularExpressions;

namespace FoxPro
{
    /// <summary>A field: "NAME C(10)", "PRICE N(10,2)", "WHEN T"; types C N F L D T I Y B M.</summary>
    public class Field
    {
        public string Name;
        public char Type;
        public int Length, Decimals, Offset;
        internal bool Hidden;

        public Field(string name, char type, int length, int decimals)
        {
            Name = name; Type = char.ToUpperInvariant(type); Length = length; Decimals = decimals;
        }

        public static Field Parse(string spec)
        {
            // NULL or NOT NULL after a field is matched and then dropped, so no field here can
            // hold null values; in Visual FoxPro, NULL makes the field nullable.
            Match m = Regex.Match(spec.Trim(), @"^[`""]?(\w+)[`""]?\s+([A-Za-z])\s*(?:\(\s*(\d+)\s*(?:,\s*(\d+)\s*)?\))?(?:\s+(?:NOT\s+)?NULL)?$", RegexOptions.IgnoreCase);
            if (!m.Success) throw new FormatException("Bad field: " + spec);
            char t = char.ToUpperInvariant(m.Groups[2].Value[0]);
            // Types such as V (varchar) and G (general) are refused here, although Visual FoxPro
            // supports them.
            if ("CNFLDTIYBM".IndexOf(t) < 0) throw new FormatException("Bad field type: " + spec);
            int len = "DTYB".IndexOf(t) >= 0 ? 8 : "IM".IndexOf(t) >= 0 ? 4 : t == 'L' ? 1
                : m.Groups[3].Success ? int.Parse(m.Groups[3].Value) : t == 'C' ? 1 : 10;
            return new Field(m.Groups[1].Value, t, len, m.Groups[4].Success ? int.Parse(m.Groups[4].Value) : 0);
        }

        /// <summary>The type the provider returns for this field.</summary>
        public Type ClrType
        {
            get
            {
                switch (Type)
                {
                    case 'N': case 'F': case 'Y': return typeof(decimal);
                    case 'L': return typeof(bool);
                    case 'D': case 'T': return typeof(DateTime);
                    case 'I': return typeof(int);
                    case 'B': return typeof(double);
                    default: return typeof(string);
                }
            }
        }
    }

    /// <summary>One .dbf file. Record numbers count from 0.</summary>
    public class Table : IDisposable
    {
        static readonly DateTime Epoch = new DateTime(1970, 1, 1);
        const int EpochJulian = 2440588;
        internal static readonly Encoding Enc = GetEncoding();
        public readonly string Path;
        public readonly List<Field> Fields = new List<Field>();
        readonly List<Field> all = new List<Field>();
        int headerLength, recordLength;
        FileStream rs;

        static Encoding GetEncoding()
        {
            // Falls back to Latin-1 where code page 1252 is unavailable; the two differ for bytes
            // 0x80 to 0x9F, which 1252 maps to printable characters such as the euro sign.
            try { return Encoding.GetEncoding(1252); } catch (Exception) { return Encoding.GetEncoding(28591); }
        }

        Table(string path) { Path = path; }

        public int RecordCount
        {
            get { byte[] h = ReadAt(0, 8); return BitConverter.ToInt32(h, 4); }
        }

        public static Table Create(string path, params string[] fieldSpecs)
        {
            List<Field> fields = new List<Field>();
            foreach (string s in fieldSpecs) fields.Add(Field.Parse(s));
            return Create(path, fields);
        }

        public static Table Create(string path, IList<Field> fields)
        {
            if (System.IO.Path.GetExtension(path) == "") path += ".dbf";
            path = Files.Local(path);
            int hl = 32 + 32 * fields.Count + 1 + 263, rl = 1;
            bool memo = false;
            using (MemoryStream ms = new MemoryStream())
            {
                byte[] h = new byte[32];
                h[0] = 0x30;
                h[1] = (byte)(DateTime.Today.Year % 100); h[2] = (byte)DateTime.Today.Month; h[3] = (byte)DateTime.Today.Day;
                foreach (Field f in fields) { rl += f.Length; memo |= f.Type == 'M'; }
                BitConverter.GetBytes((short)hl).CopyTo(h, 8);
                BitConverter.GetBytes((short)rl).CopyTo(h, 10);
                h[28] = (byte)(memo ? 2 : 0); h[29] = 3;
                ms.Write(h, 0, 32);
                int off = 1;
                foreach (Field f in fields)
                {
                    byte[] d = new byte[32];
                    string n = f.Name.ToUpperInvariant();
                    Encoding.ASCII.GetBytes(n.Length > 10 ? n.Substring(0, 10) : n).CopyTo(d, 0);
                    d[11] = (byte)f.Type;
                    BitConverter.GetBytes(off).CopyTo(d, 12);
                    d[16] = (byte)f.Length; d[17] = (byte)f.Decimals;
                    d[18] = (byte)("IYBM".IndexOf(f.Type) >= 0 ? 4 : 0);
                    off += f.Length;
                    ms.Write(d, 0, 32);
                }
                ms.WriteByte(0x0D);
                ms.Write(new byte[263], 0, 263);
                ms.WriteByte(0x1A);
                File.WriteAllBytes(path, ms.ToArray());
            }
            if (memo)
            {
                byte[] m = new byte[512];
                m[3] = 512 / 64; m[7] = 64;
                File.WriteAllBytes(System.IO.Path.ChangeExtension(path, ".fpt"), m);
            }
            return Open(path);
        }

        public static Table Open(string path)
        {
            Table t = new Table(Files.Local(path));
            byte[] h = t.ReadAt(0, 32);
            t.headerLength = BitConverter.ToInt16(h, 8);
            t.recordLength = BitConverter.ToInt16(h, 10);
            byte[] d = t.ReadAt(32, t.headerLength - 32);
            int off = 1;
            for (int i = 0; i + 32 <= d.Length && d[i] != 0x0D; i += 32)
            {
                string name = Encoding.ASCII.GetString(d, i, 11).Split('\0')[0].Trim();
                Field f = new Field(name.ToLowerInvariant(), (char)d[i + 11], d[i + 16], d[i + 17]);
                f.Offset = off; off += f.Length;
                f.Hidden = (d[i + 18] & 1) != 0;
                t.all.Add(f);
                if (!f.Hidden) t.Fields.Add(f);
            }
            return t;
        }

        byte[] ReadAt(long pos, int count)
        {
            if (rs == null) rs = new FileStream(Path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite);
            byte[] b = new byte[count];
            rs.Position = pos;
            int n = 0, r;
            while (n < count && (r = rs.Read(b, n, count - n)) > 0) n += r;
            return b;
        }

        void WriteAt(long pos, byte[] b)
        {
            using (FileStream ws = new FileStream(Path, FileMode.Open, FileAccess.Write, FileShare.ReadWrite))
            {
                ws.Position = pos;
                ws.Write(b, 0, b.Length);
            }
        }

        internal byte[] Record(int recno) { return ReadAt(headerLength + (long)recno * recordLength, recordLength); }

        public void Delete(int recno) { WriteAt(headerLength + (long)recno * recordLength, new byte[] { (byte)'*' }); }

        internal object[] Decode(byte[] r)
        {
            object[] v = new object[Fields.Count];
            for (int i = 0; i < v.Length; i++)
            {
                Field f = Fields[i];
                string s = f.Type == 'C' ? "" : Encoding.ASCII.GetString(r, f.Offset, f.Length).Trim();
                switch (f.Type)
                {
                    case 'N': case 'F':
                        decimal d;
                        v[i] = decimal.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, out d) ? d : 0m; break;
                    case 'L': v[i] = "TtYy".IndexOf((char)r[f.Offset]) >= 0; break;
                    case 'D':
                        v[i] = s == "" ? (object)DBNull.Value : DateTime.ParseExact(s, "yyyyMMdd", CultureInfo.InvariantCulture); break;
                    case 'T':
                        int jd = BitConverter.ToInt32(r, f.Offset);
                        v[i] = jd == 0 ? (object)DBNull.Value : Epoch.AddDays(jd - EpochJulian).AddMilliseconds(BitConverter.ToInt32(r, f.Offset + 4)); break;
                    case 'I': v[i] = BitConverter.ToInt32(r, f.Offset); break;
                    case 'Y': v[i] = BitConverter.ToInt64(r, f.Offset) / 10000m; break;
                    case 'B': v[i] = BitConverter.ToDouble(r, f.Offset); break;
                    case 'M':
                        int block = f.Length == 4 ? BitConverter.ToInt32(r, f.Offset) : s == "" ? 0 : int.Parse(s);
                        v[i] = ReadMemo(block); break;
                    default: v[i] = Enc.GetString(r, f.Offset, f.Length); break;
                }
            }
            return v;
        }

        /// <summary>Appends a record; values in field order, or fewer (the rest blank). Null or DBNull leaves a field blank.</summary>
        public void Append(params object[] values)
        {
            byte[] r = new byte[recordLength];
            for (int i = 0; i < r.Length; i++) r[i] = 0x20;
            foreach (Field f in all)
                if ("TIYB".IndexOf(f.Type) >= 0 || (f.Type == 'M' && f.Length == 4) || f.Hidden) Array.Clear(r, f.Offset, f.Length);
            for (int i = 0; i < values.Length && i < Fields.Count; i++)
                if (values[i] != null && !(values[i] is DBNull)) Encode(Fields[i], values[i], r);
            int n = RecordCount;
            WriteAt(headerLength + (long)n * recordLength, Concat(r, new byte[] { 0x1A }));
            WriteAt(4, BitConverter.GetBytes(n + 1));
        }

        static byte[] Concat(byte[] a, byte[] b)
        {
            byte[] c = new byte[a.Length + b.Length];
            a.CopyTo(c, 0); b.CopyTo(c, a.Length);
            return c;
        }

        void Encode(Field f, object o, byte[] r)
        {
            byte[] b;
            CultureInfo ic = CultureInfo.InvariantCulture;
            switch (f.Type)
            {
                case 'N': case 'F':
                    string s = Convert.ToDecimal(o, ic).ToString("F" + f.Decimals, ic);
                    b = Encoding.ASCII.GetBytes(s.Length > f.Length ? new string('*', f.Length) : s.PadLeft(f.Length)); break;
                case 'L': b = new byte[] { (byte)(Convert.ToBoolean(o, ic) ? 'T' : 'F') }; break;
                case 'D': b = Encoding.ASCII.GetBytes(Convert.ToDateTime(o, ic).ToString("yyyyMMdd", ic)); break;
                case 'T':
                    DateTime t = Convert.ToDateTime(o, ic);
                    b = Concat(BitConverter.GetBytes((t.Date - Epoch).Days + EpochJulian), BitConverter.GetBytes((int)t.TimeOfDay.TotalMilliseconds)); break;
                case 'I': b = BitConverter.GetBytes(Convert.ToInt32(o, ic)); break;
                case 'Y': b = BitConverter.GetBytes((long)Math.Round(Convert.ToDecimal(o, ic) * 10000m)); break;
                case 'B': b = BitConverter.GetBytes(Convert.ToDouble(o, ic)); break;
                case 'M': b = BitConverter.GetBytes(WriteMemo(Convert.ToString(o, ic))); break;
                default:
                    b = Enc.GetBytes(Convert.ToString(o, ic));
                    if (b.Length < f.Length) b = Concat(b, Encoding.ASCII.GetBytes(new string(' ', f.Length - b.Length))); break;
            }
            Array.Copy(b, 0, r, f.Offset, Math.Min(b.Length, f.Length));
        }

        static int BigEndian(byte[] b, int i) { return b[i] << 24 | b[i + 1] << 16 | b[i + 2] << 8 | b[i + 3]; }

        static byte[] BigEndian(int v) { return new byte[] { (byte)(v >> 24), (byte)(v >> 16), (byte)(v >> 8), (byte)v }; }

        string MemoPath { get { return Files.Local(System.IO.Path.ChangeExtension(Path, ".fpt")); } }

        string ReadMemo(int block)
        {
            if (block == 0) return "";
            using (FileStream fs = new FileStream(MemoPath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            {
                byte[] h = new byte[8];
                fs.Read(h, 0, 8);
                int size = h[6] << 8 | h[7];
                fs.Position = (long)block * (size == 0 ? 1 : size);
                fs.Read(h, 0, 8);
                byte[] d = new byte[BigEndian(h, 4)];
                fs.Read(d, 0, d.Length);
                return Enc.GetString(d);
            }
        }

        int WriteMemo(string text)
        {
            if (text == "") return 0;
            using (FileStream fs = new FileStream(MemoPath, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite))
            {
                byte[] h = new byte[8];
                fs.Read(h, 0, 8);
                int next = BigEndian(h, 0), size = h[6] << 8 | h[7];
                byte[] d = Enc.GetBytes(text);
                fs.Position = (long)next * size;
                fs.Write(BigEndian(1), 0, 4);
                fs.Write(BigEndian(d.Length), 0, 4);
                fs.Write(d, 0, d.Length);
                int blocks = (8 + d.Length + size - 1) / size;
                fs.Write(new byte[blocks * size - 8 - d.Length], 0, blocks * size - 8 - d.Length);
                fs.Position = 0;
                fs.Write(BigEndian(next + blocks), 0, 4);
                return next;
            }
        }

        public void Dispose()
        {
            if (rs != null) rs.Dispose();
            rs = null;
        }
    }

    /// <summary>File names as the Windows provider takes them: backslashes and any case.</summary>
    public static class Files
    {
        /// <summary>The path with this system's separators, each part matched case-insensitively where it exists.</summary>
        public static string Local(string path)
        {
            if (Path.DirectorySeparatorChar == '/') path = path.Replace('\\', '/');
            if (File.Exists(path) || Directory.Exists(path)) return path;
            string dir = Path.GetDirectoryName(path), name = Path.GetFileName(path);
            if (!string.IsNullOrEmpty(dir)) dir = Local(dir);
            string look = string.IsNullOrEmpty(dir) ? "." : dir;
            if (Directory.Exists(look))
                foreach (string e in Directory.GetFileSystemEntries(look))
                    if (string.Equals(Path.GetFileName(e), name, StringComparison.OrdinalIgnoreCase)) name = Path.GetFileName(e);
            return string.IsNullOrEmpty(dir) ? name : Path.Combine(dir, name);
        }
    }
}
