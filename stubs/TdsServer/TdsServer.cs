// Stand-in for Microsoft SQL Server, so that MailMergePRO's SqlClient code can run on this machine.
// It speaks the part of TDS 7.4 that System.Data.SqlClient sends here: PRELOGIN (no encryption),
// LOGIN7, SQL batches and RPC calls of sp_executesql with parameters. Every statement runs on
// SQLite (Mono.Data.Sqlite) on the database file named on the command line; only the T-SQL that
// SQLite lacks is translated: SELECT TOP n, INFORMATION_SCHEMA.TABLES and INFORMATION_SCHEMA.COLUMNS.
// Usage: mono TdsServer.exe <database file> [port]   (listens on 127.0.0.1, port 1433 by default)
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using Mono.Data.Sqlite;

namespace TdsServer
{
	public class Program
	{
		public static void Main(string[] args)
		{
			if (args.Length < 1)
			{
				Console.Error.WriteLine("Usage: mono TdsServer.exe <database file> [port]");
				Environment.Exit(2);
			}
			int port = args.Length > 1 ? int.Parse(args[1]) : 1433;
			TcpListener listener = new TcpListener(IPAddress.Loopback, port);
			listener.Start();
			Console.WriteLine("TdsServer: " + args[0] + " on 127.0.0.1:" + port);
			while (true)
			{
				TcpClient client = listener.AcceptTcpClient();
				Session session = new Session(client, args[0]);
				new Thread(session.Run) { IsBackground = true }.Start();
			}
		}
	}

	// One client connection: reads TDS messages and answers each with one tabular result message.
	public class Session
	{
		static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };	// Latin1_General, code page 1252
		static readonly DateTime Epoch = new DateTime(1900, 1, 1);
		static readonly Encoding Latin1 = Encoding.GetEncoding(28591);

		const string TablesView = "(SELECT 'main' AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, name AS TABLE_NAME, " +
			"CASE type WHEN 'view' THEN 'VIEW' ELSE 'BASE TABLE' END AS TABLE_TYPE FROM sqlite_master " +
			"WHERE type IN ('table', 'view') AND name NOT LIKE 'sqlite!_%' ESCAPE '!')";
		const string ColumnsView = "(SELECT 'main' AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, m.name AS TABLE_NAME, " +
			"c.name AS COLUMN_NAME, c.cid + 1 AS ORDINAL_POSITION, c.dflt_value AS COLUMN_DEFAULT, " +
			"CASE c.\"notnull\" WHEN 0 THEN 'YES' ELSE 'NO' END AS IS_NULLABLE, " +
			"lower(trim(CASE WHEN instr(c.type, '(') > 0 THEN substr(c.type, 1, instr(c.type, '(') - 1) ELSE c.type END)) AS DATA_TYPE " +
			"FROM sqlite_master m, pragma_table_info(m.name) c " +
			"WHERE m.type IN ('table', 'view') AND m.name NOT LIKE 'sqlite!_%' ESCAPE '!')";

		TcpClient client;
		Stream stream;
		string dbPath;
		SqliteConnection db;
		int packetSize = 4096;
		BinaryWriter w;

		public Session(TcpClient client, string dbPath)
		{
			this.client = client;
			this.stream = client.GetStream();
			this.dbPath = dbPath;
		}

		public void Run()
		{
			try
			{
				byte type, status;
				byte[] msg;
				while ((msg = ReadMessage(out type, out status)) != null)
				{
					MemoryStream output = new MemoryStream();
					w = new BinaryWriter(output);
					if ((status & 0x08) != 0)
						Token(0xE3, new byte[] { 18, 0, 0 });	// the pooled connection was reset
					switch (type)
					{
						case 0x12: PreLogin(); break;
						case 0x10: Login(msg); break;
						case 0x01: Execute(Encoding.Unicode.GetString(msg, Headers(msg), msg.Length - Headers(msg)), null, false); break;
						case 0x03: Rpc(msg); break;
						case 0x06: Done(0xFD, 0x20, 0, 0); break;	// attention: all was already sent
						default: Error(50000, "TdsServer: message type " + type + " is not supported."); Done(0xFD, 0x02, 0, 0); break;
					}
					Send(output.ToArray());
				}
			}
			catch (IOException)
			{
			}
			finally
			{
				if (db != null)
					db.Dispose();
				client.Close();
			}
		}

		// Joins the packets of one message; false at the end of the connection.
		byte[] ReadMessage(out byte type, out byte status)
		{
			MemoryStream msg = new MemoryStream();
			byte[] head = new byte[8];
			type = status = 0;
			do
			{
				if (!ReadFull(head))
					return null;
				type = head[0];
				status |= head[1];
				byte[] body = new byte[(head[2] << 8 | head[3]) - 8];
				if (!ReadFull(body))
					return null;
				msg.Write(body, 0, body.Length);
			} while ((head[1] & 0x01) == 0);
			return msg.ToArray();
		}

		bool ReadFull(byte[] buffer)
		{
			for (int done = 0, n; done < buffer.Length; done += n)
				if ((n = stream.Read(buffer, done, buffer.Length - done)) <= 0)
					return false;
			return true;
		}

		// Sends a tabular result (type 4) in packets of the agreed size, the last one marked end of message.
		void Send(byte[] data)
		{
			int offset = 0, id = 1;
			do
			{
				int n = Math.Min(packetSize - 8, data.Length - offset);
				bool last = offset + n == data.Length;
				stream.Write(new byte[] { 4, (byte)(last ? 1 : 0), (byte)((n + 8) >> 8), (byte)(n + 8), 0, 51, (byte)id++, 0 }, 0, 8);
				stream.Write(data, offset, n);
				offset += n;
			} while (offset < data.Length);
		}

		void PreLogin()
		{
			// Options VERSION, ENCRYPTION (not supported), INSTOPT (instance matches), MARS (off).
			w.Write(new byte[] { 0, 0, 21, 0, 6, 1, 0, 27, 0, 1, 2, 0, 28, 0, 1, 4, 0, 29, 0, 1, 0xFF });
			w.Write(new byte[] { 12, 0, 0x07, 0xD0, 0, 0, 2, 0, 0 });
		}

		void Login(byte[] msg)
		{
			// The login name and password in LOGIN7 are never read, so any login is accepted; the
			// requested database only names the reply, and every session opens the file given on
			// the command line, whereas SQL Server checks the credentials and opens the named
			// database.
			string database = Encoding.Unicode.GetString(msg, BitConverter.ToUInt16(msg, 68), BitConverter.ToUInt16(msg, 70) * 2);
			try
			{
				db = new SqliteConnection("Data Source=" + dbPath);
				db.Open();
			}
			catch (Exception ex)
			{
				db = null;
				Error(4060, "Cannot open database \"" + database + "\": " + ex.Message);
				Done(0xFD, 0x02, 0, 0);
				return;
			}
			EnvChange(1, database == "" ? "master" : database, "master");
			Token(0xE3, new byte[] { 7, 5, Collation[0], Collation[1], Collation[2], Collation[3], Collation[4], 0 });
			EnvChange(2, "us_english", "");
			Token(0xAD, Build(b => { b.Write((byte)1); b.Write(new byte[] { 0x74, 0, 0, 4 }); BVarChar(b, "TdsServer"); b.Write(new byte[] { 12, 0, 0x07, 0xD0 }); }));
			// The client's packet size is agreed; this small answer fits in any size.
			packetSize = Math.Max(512, Math.Min(32767, BitConverter.ToInt32(msg, 8)));
			EnvChange(4, packetSize.ToString(), "4096");
			Done(0xFD, 0, 0, 0);
		}

		// Length of the ALL_HEADERS block that starts batches and RPC calls.
		static int Headers(byte[] msg)
		{
			return BitConverter.ToInt32(msg, 0);
		}

		void Rpc(byte[] msg)
		{
			BinaryReader r = new BinaryReader(new MemoryStream(msg));
			r.ReadBytes(Headers(msg));
			int nameLength = r.ReadUInt16();
			// Only sp_executesql, by name or by procedure id 10, and sp_reset_connection are
			// answered here; any other procedure gives error 2812, where SQL Server would run it.
			string name = nameLength == 0xFFFF ? (r.ReadUInt16() == 10 ? "sp_executesql" : "") : Encoding.Unicode.GetString(r.ReadBytes(nameLength * 2));
			r.ReadUInt16();
			if (name.EndsWith("sp_reset_connection", StringComparison.OrdinalIgnoreCase))
			{
				Done(0xFE, 0, 0, 0);
				return;
			}
			if (!name.EndsWith("sp_executesql", StringComparison.OrdinalIgnoreCase))
			{
				Error(2812, "Could not find stored procedure '" + name + "'.");
				Done(0xFE, 0x02, 0, 0);
				return;
			}
			// sp_executesql: the statement, the parameter declarations, then the parameter values.
			List<KeyValuePair<string, object>> values = new List<KeyValuePair<string, object>>();
			string sql = null;
			try
			{
				for (int i = 0; r.BaseStream.Position < msg.Length && msg[r.BaseStream.Position] != 0x80 && msg[r.BaseStream.Position] != 0xFF; i++)
				{
					string parameter = Encoding.Unicode.GetString(r.ReadBytes(r.ReadByte() * 2));
					r.ReadByte();
					object value = ReadValue(r);
					// The declarations in the second value are skipped and the status byte read
					// just above is discarded, so output parameters are never returned as SQL
					// Server returns them; values reach SQLite under the names the client sent.
					if (i == 0)
						sql = (string)value;
					else if (i > 1)
						values.Add(new KeyValuePair<string, object>(parameter, value));
				}
			}
			catch (NotSupportedException ex)
			{
				Error(50000, ex.Message);
				Done(0xFE, 0x02, 0, 0);
				return;
			}
			Execute(sql ?? "", values, true);
		}

		static object ReadValue(BinaryReader r)
		{
			byte type = r.ReadByte();
			switch (type)
			{
				case 0x26: case 0x68: case 0x6D: case 0x6F:	// INTN, BITN, FLTN, DATETIMN
					r.ReadByte();
					byte[] v = r.ReadBytes(r.ReadByte());
					if (v.Length == 0)
						return null;
					if (type == 0x68)
						return v[0] != 0;
					if (type == 0x6D)
						return v.Length == 4 ? BitConverter.ToSingle(v, 0) : BitConverter.ToDouble(v, 0);
					if (type == 0x6F)
						return v.Length == 4 ? Epoch.AddDays(BitConverter.ToUInt16(v, 0)).AddMinutes(BitConverter.ToUInt16(v, 2))
							: Epoch.AddDays(BitConverter.ToInt32(v, 0)).AddTicks(BitConverter.ToUInt32(v, 4) * 100000L / 3);
					return v.Length == 1 ? v[0] : v.Length == 2 ? BitConverter.ToInt16(v, 0) : v.Length == 4 ? BitConverter.ToInt32(v, 0) : BitConverter.ToInt64(v, 0);
				case 0xE7: case 0xEF: case 0xA7: case 0xAF:	// NVARCHAR, NCHAR, VARCHAR, CHAR
				case 0xA5: case 0xAD:	// VARBINARY, BINARY
					bool text = type != 0xA5 && type != 0xAD;
					int max = r.ReadUInt16();
					if (text)
						r.ReadBytes(5);
					byte[] data;
					if (max != 0xFFFF)
					{
						int length = r.ReadUInt16();
						data = length == 0xFFFF ? null : r.ReadBytes(length);
					}
					else if (r.ReadUInt64() == ulong.MaxValue)
						data = null;
					else
					{
						MemoryStream chunks = new MemoryStream();
						for (int length; (length = r.ReadInt32()) > 0; )
							chunks.Write(r.ReadBytes(length), 0, length);
						data = chunks.ToArray();
					}
					if (data == null || !text)
						return data;
					return (type == 0xE7 || type == 0xEF ? Encoding.Unicode : Latin1).GetString(data);
				case 0x63: case 0x23:	// NTEXT, TEXT
					r.ReadInt32();
					r.ReadBytes(5);
					int size = r.ReadInt32();
					return size < 0 ? null : (type == 0x63 ? Encoding.Unicode : Latin1).GetString(r.ReadBytes(size));
				default:
					// DECIMAL, MONEY, GUID and the other parameter types not listed above end the
					// call with error 50000 in this stub, while SQL Server accepts them.
					throw new NotSupportedException("TdsServer: parameter type 0x" + type.ToString("X2") + " is not supported.");
			}
		}

		// The T-SQL that the program sends and SQLite lacks.
		static string Translate(string sql)
		{
			// The views report catalog main and schema dbo for every table, whereas SQL Server
			// reports the actual database and each table's own schema; TOP is rewritten only when
			// it opens the whole statement, not inside subqueries or with PERCENT or WITH TIES.
			sql = Regex.Replace(sql, @"\bINFORMATION_SCHEMA\s*\.\s*TABLES\b", TablesView, RegexOptions.IgnoreCase);
			sql = Regex.Replace(sql, @"\bINFORMATION_SCHEMA\s*\.\s*COLUMNS\b", ColumnsView, RegexOptions.IgnoreCase);
			Match top = Regex.Match(sql, @"^\s*SELECT\s+(DISTINCT\s+)?TOP\s*\(?\s*(\d+)\s*\)?\s+(.*?)[\s;]*$", RegexOptions.IgnoreCase | RegexOptions.Singleline);
			if (top.Success)
				sql = "SELECT " + top.Groups[1].Value + top.Groups[3].Value + " LIMIT " + top.Groups[2].Value;
			return sql;
		}

		void Execute(string sql, List<KeyValuePair<string, object>> values, bool rpc)
		{
			Console.WriteLine(sql);
			try
			{
				using (SqliteCommand command = db.CreateCommand())
				{
					command.CommandText = Translate(sql);
					if (values != null)
						foreach (KeyValuePair<string, object> value in values)
							command.Parameters.Add(new SqliteParameter(value.Key, value.Value ?? DBNull.Value));
					using (SqliteDataReader reader = command.ExecuteReader())
					{
						do
						{
							if (reader.FieldCount > 0)
								SendRows(reader, rpc);
						} while (reader.NextResult());
						int affected = reader.RecordsAffected;
						if (rpc)
						{
							if (affected >= 0)
								Done(0xFF, 0x11, 0xC3, affected);
							// The return status of the call is always 0 here.
							w.Write((byte)0x79);
							w.Write(0);
							Done(0xFE, 0, 0, 0);
						}
						else
							Done(0xFD, (ushort)(affected >= 0 ? 0x10 : 0), 0xC3, Math.Max(affected, 0));
					}
				}
			}
			catch (Exception ex)
			{
				SqliteException sqliteError = ex as SqliteException;
				// The number sent is SQLite's result code, not the SQL Server message number that
				// the same failure would carry there.
				Error(sqliteError != null ? (int)sqliteError.ErrorCode : 50000, ex.Message);
				Done((byte)(rpc ? 0xFE : 0xFD), 0x02, 0, 0);
			}
		}

		// One result set: COLMETADATA, ROWs and DONE. Each column's type follows the values SQLite gave.
		void SendRows(SqliteDataReader reader, bool rpc)
		{
			int count = reader.FieldCount;
			List<object[]> rows = new List<object[]>();
			while (reader.Read())
			{
				object[] row = new object[count];
				for (int i = 0; i < count; i++)
					row[i] = reader.IsDBNull(i) ? null : reader.GetValue(i);
				rows.Add(row);
			}
			// Column types are chosen from the values in the fetched rows, not from declared types
			// as SQL Server sends them: a column that is empty or all null goes out as
			// nvarchar(max), and one mixing numbers and text goes out as text.
			char[] kinds = new char[count];
			w.Write((byte)0x81);
			w.Write((ushort)count);
			for (int i = 0; i < count; i++)
			{
				kinds[i] = ' ';
				foreach (object[] row in rows)
					if (row[i] != null)
						kinds[i] = Merge(kinds[i], Kind(row[i]));
				w.Write(0);
				w.Write((ushort)1);	// nullable
				switch (kinds[i])
				{
					case 'b': w.Write(new byte[] { 0x68, 1 }); break;
					case 'i': w.Write(new byte[] { 0x26, 4 }); break;
					case 'l': w.Write(new byte[] { 0x26, 8 }); break;
					case 'f': w.Write(new byte[] { 0x6D, 8 }); break;
					case 'd': w.Write(new byte[] { 0x6F, 8 }); break;
					case 'x': w.Write(new byte[] { 0xA5, 0xFF, 0xFF }); break;
					default: w.Write(new byte[] { 0xE7, 0xFF, 0xFF }); w.Write(Collation); break;
				}
				string name = reader.GetName(i) ?? "";
				BVarChar(w, name.Length > 128 ? name.Substring(0, 128) : name);
			}
			foreach (object[] row in rows)
			{
				w.Write((byte)0xD1);
				for (int i = 0; i < count; i++)
					WriteValue(kinds[i], row[i]);
			}
			Done((byte)(rpc ? 0xFF : 0xFD), 0x11, 0xC1, rows.Count);
		}

		static char Kind(object value)
		{
			TypeCode code = Type.GetTypeCode(value.GetType());
			if (code == TypeCode.Boolean)
				return 'b';
			if (code >= TypeCode.SByte && code <= TypeCode.Int64)
			{
				long number = Convert.ToInt64(value);
				return number >= int.MinValue && number <= int.MaxValue ? 'i' : 'l';
			}
			if (code >= TypeCode.Single && code <= TypeCode.Decimal)
				return 'f';
			if (code == TypeCode.DateTime)
				return 'd';
			return value is byte[] ? 'x' : 's';
		}

		// The type that holds both: int and bigint give bigint, a number and a float give float, else text.
		static char Merge(char a, char b)
		{
			const string numbers = "ilf";
			if (a == ' ' || a == b)
				return b;
			if (numbers.IndexOf(a) >= 0 && numbers.IndexOf(b) >= 0)
				return numbers[Math.Max(numbers.IndexOf(a), numbers.IndexOf(b))];
			return 's';
		}

		void WriteValue(char kind, object value)
		{
			if (value == null && kind != 'x' && kind != 's' && kind != ' ')
			{
				w.Write((byte)0);
				return;
			}
			switch (kind)
			{
				case 'b': w.Write((byte)1); w.Write((bool)value); break;
				case 'i': w.Write((byte)4); w.Write(Convert.ToInt32(value)); break;
				case 'l': w.Write((byte)8); w.Write(Convert.ToInt64(value)); break;
				case 'f': w.Write((byte)8); w.Write(Convert.ToDouble(value)); break;
				case 'd':
					DateTime date = (DateTime)value;
					w.Write((byte)8);
					w.Write((date.Date - Epoch).Days);
					w.Write((uint)(date.TimeOfDay.Ticks * 3 / 100000));
					break;
				case 'x': Plp((byte[])value); break;
				default: Plp(value == null ? null : Encoding.Unicode.GetBytes(Convert.ToString(value, CultureInfo.InvariantCulture))); break;
			}
		}

		// A varchar(max) style value: total length, one chunk, terminator.
		void Plp(byte[] data)
		{
			if (data == null)
			{
				w.Write(ulong.MaxValue);
				return;
			}
			w.Write((ulong)data.Length);
			if (data.Length > 0)
			{
				w.Write(data.Length);
				w.Write(data);
			}
			w.Write(0);
		}

		void Done(byte token, ushort status, ushort command, long rows)
		{
			w.Write(token);
			w.Write(status);
			w.Write(command);
			w.Write(rows);
		}

		void Error(int number, string message)
		{
			if (message.Length > 4000)
				message = message.Substring(0, 4000);
			Console.WriteLine("Error: " + message);
			Token(0xAA, Build(b =>
			{
				b.Write(number);
				b.Write((byte)1);	// state
				b.Write((byte)16);	// severity: an error the user can mend
				b.Write((ushort)message.Length);
				b.Write(Encoding.Unicode.GetBytes(message));
				BVarChar(b, "TdsServer");
				BVarChar(b, "");
				b.Write(1);
			}));
		}

		void EnvChange(byte type, string newValue, string oldValue)
		{
			Token(0xE3, Build(b => { b.Write(type); BVarChar(b, newValue); BVarChar(b, oldValue); }));
		}

		void Token(byte token, byte[] body)
		{
			w.Write(token);
			w.Write((ushort)body.Length);
			w.Write(body);
		}

		static byte[] Build(Action<BinaryWriter> write)
		{
			MemoryStream m = new MemoryStream();
			write(new BinaryWriter(m));
			return m.ToArray();
		}

		static void BVarChar(BinaryWriter b, string s)
		{
			b.Write((byte)s.Length);
			b.Write(Encoding.Unicode.GetBytes(s));
		}
	}
}
