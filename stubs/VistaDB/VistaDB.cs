// Stand-in for the VistaDB embedded database engine (not to be had here): the members that the
// DataMigrationWizard's readers, PageStep4, VistaDBErrorBox and DataMigrationEngine call, over SQLite.
// A database file is a SQLite file. Column types are the tables' declared SQLite types (such as
// "NVarChar(50)"); descriptions, captions, identities, defaults, indexes, constraints, relationships and
// the password check are kept in the table [__VistaDBSchema]. Indexes are real SQLite indexes;
// constraints and relationships are kept as schema and not enforced; the file is not encrypted.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using VistaDB.DDA;
using VistaDB.Diagnostic;

namespace VistaDB
{
	public enum VistaDBType
	{
		Unknown, Char, NChar, VarChar, NVarChar, Text, NText, TinyInt, SmallInt, Int, BigInt, Real, Float,
		Decimal, Money, SmallMoney, Bit, DateTime, SmallDateTime, Image, VarBinary, UniqueIdentifier, Timestamp
	}

	public interface IVistaDBValue
	{
		object Value { get; }
	}
}

namespace VistaDB.Diagnostic
{
	public class VistaDBException : Exception
	{
		public int ErrorId { get; private set; }

		/// <summary>The message without the error code, for the error box's main line.</summary>
		public string LevelMessage { get; private set; }

		public VistaDBException(int errorId, string message)
			: base(message + " Error code: " + errorId)
		{
			ErrorId = errorId;
			LevelMessage = message;
		}
	}
}

namespace VistaDB.DDA
{
	public interface IVistaDBKeyColumn
	{
		int RowIndex { get; }
		bool Descending { get; }
	}

	public interface IVistaDBColumnAttributes
	{
		string Name { get; }
		VistaDBType Type { get; }
		int MaxLength { get; }
		int CodePage { get; }
		string Caption { get; set; }
		bool AllowNull { get; set; }
		string Description { get; set; }
		bool ReadOnly { get; set; }
		bool Encrypted { get; set; }
	}

	public interface IVistaDBIdentityInformation
	{
		string SeedValue { get; }
		string StepExpression { get; }
	}

	public interface IVistaDBDefaultValueInformation
	{
		string Expression { get; }
		string Description { get; }
		bool UseInUpdate { get; }
	}

	public interface IVistaDBIndexInformation
	{
		string Name { get; }
		string KeyExpression { get; }
		IVistaDBKeyColumn[] KeyStructure { get; }
		bool Primary { get; }
		bool Unique { get; }
		bool FKConstraint { get; }
		bool VIndex { get; }
		string ForExpression { get; }
	}

	public interface IVistaDBConstraintInformation
	{
		string Name { get; }
		string Expression { get; }
		string Description { get; }
		bool AffectsInsertion { get; }
		bool AffectsUpdate { get; }
		bool AffectsDelete { get; }
	}

	public interface IVistaDBRelationshipInformation
	{
		string Name { get; }
		string PrimaryTable { get; }
		string ForeignTable { get; }
		/// <summary>The foreign table's key columns, separated by ';'.</summary>
		string ForeignKey { get; }
		string Description { get; }
		int UpdateIntegrity { get; }
		int DeleteIntegrity { get; }
	}

	/// <summary>Named schema objects, enumerated in definition order; a missing name gives null.</summary>
	public class VistaDBSchemaCollection<T> : IEnumerable<T> where T : class
	{
		private readonly List<KeyValuePair<string, T>> items = new List<KeyValuePair<string, T>>();

		internal void Add(string name, T item) { items.Add(new KeyValuePair<string, T>(name, item)); }

		public int Count { get { return items.Count; } }

		public IEnumerable<T> Values { get { return items.Select(p => p.Value); } }

		public T this[string name]
		{
			get { return items.Where(p => string.Equals(p.Key, name, StringComparison.OrdinalIgnoreCase)).Select(p => p.Value).FirstOrDefault(); }
		}

		public IEnumerator<T> GetEnumerator() { return Values.GetEnumerator(); }
		IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
	}

	public interface IVistaDBTableSchema
	{
		string Name { get; }
		string Description { get; set; }
		int ColumnCount { get; }
		IVistaDBColumnAttributes this[int index] { get; }
		VistaDBSchemaCollection<IVistaDBIdentityInformation> Identities { get; }
		VistaDBSchemaCollection<IVistaDBDefaultValueInformation> Defaults { get; }
		VistaDBSchemaCollection<IVistaDBIndexInformation> Indexes { get; }
		VistaDBSchemaCollection<IVistaDBConstraintInformation> Constraints { get; }
		VistaDBSchemaCollection<IVistaDBRelationshipInformation> ForeignKeys { get; }
		IVistaDBColumnAttributes AddColumn(string name, VistaDBType type, int maxLength, int codePage);
		void DefineIdentity(string column, string seed, string step);
		void DefineDefaultValue(string column, string expression, bool useInUpdate, string description);
		/// <summary>keyExpression: the key columns separated by ';', DESC(col) for a descending one.</summary>
		void DefineIndex(string name, string keyExpression, bool primary, bool unique);
		void DefineConstraint(string name, string expression, string description, bool insertion, bool update, bool delete);
	}

	public interface IVistaDBTable : IDisposable
	{
		bool IsClosed { get; }
		bool EndOfTable { get; }
		long RowCount { get; }
		IList<IVistaDBValue> CurrentRow { get; }
		void First();
		void Next();
		IVistaDBValue Get(int index);
		void Insert();
		void Put(int index, object value);
		void Post();
		void Close();
	}

	public interface IVistaDBDatabase : IDisposable
	{
		bool IsClosed { get; }
		CultureInfo Culture { get; }
		bool CaseSensitive { get; }
		string Description { get; }
		int PageSize { get; }
		ArrayList EnumTables();
		IVistaDBTableSchema TableSchema(string tableName);
		IVistaDBTable OpenTable(string tableName, bool exclusive, bool readOnly);
		IVistaDBTableSchema NewTable(string tableName);
		void CreateTable(IVistaDBTableSchema schema);
		void CreateRelationship(string name, string foreignTable, string foreignColumns, string primaryTable, int updateIntegrity, int deleteIntegrity, string description);
		void CreateView(string name, string sql, string description);
		void Close();
	}

	/// <summary>Opens and creates database files.</summary>
	public static class VistaDBEngine
	{
		public static IVistaDBDatabase CreateDatabase(string fileName, string password, int lcid, bool caseSensitive, string description, int pageSize)
		{
			if (File.Exists(fileName)) File.Delete(fileName);
			var db = new Database(fileName);
			db.Exec("CREATE TABLE [__VistaDBSchema] (Kind TEXT, TableName TEXT, Name TEXT, V1 TEXT, V2 TEXT, V3 TEXT, V4 TEXT, V5 TEXT)");
			db.AddSchemaRow("database", null, null, Database.Hash(password), lcid.ToString(), caseSensitive ? "1" : "0", description, pageSize.ToString());
			db.LoadInfo();
			return db;
		}

		/// <summary>A wrong password throws VistaDBException 176. The cypher is accepted and not used.</summary>
		public static IVistaDBDatabase OpenDatabase(string fileName, string password, int cypher)
		{
			if (!File.Exists(fileName)) throw new VistaDBException(1, "Database file " + fileName + " was not found.");
			var db = new Database(fileName);
			try
			{
				db.LoadInfo();
			}
			catch (SQLiteException)
			{
				db.Close();
				throw new VistaDBException(2, fileName + " is not a VistaDB database.");
			}
			if (db.PasswordHash != Database.Hash(password))
			{
				db.Close();
				throw new VistaDBException(176, "The password is not valid for " + Path.GetFileName(fileName) + ".");
			}
			return db;
		}
	}

	internal class CellValue : IVistaDBValue
	{
		public CellValue(object value) { this.Value = value; }
		public object Value { get; private set; }
	}

	internal class ColumnAttributes : IVistaDBColumnAttributes
	{
		public string Name { get; set; }
		public VistaDBType Type { get; set; }
		public int MaxLength { get; set; }
		public int CodePage { get; set; }
		public string Caption { get; set; }
		public bool AllowNull { get; set; }
		public string Description { get; set; }
		public bool ReadOnly { get; set; }
		public bool Encrypted { get; set; }

		/// <summary>The declared SQLite type, such as "NVarChar(50)".</summary>
		internal string Declared { get { return MaxLength > 0 ? Type + "(" + MaxLength + ")" : Type.ToString(); } }

		internal object ToStorage(object v)
		{
			if (v == null || v is DBNull) return DBNull.Value;
			switch (Type)
			{
				case VistaDBType.Char: case VistaDBType.VarChar: case VistaDBType.Text:
					// A code page column keeps only what its code page can hold.
					Encoding enc = Encoding.GetEncoding(CodePage > 0 ? CodePage : Encoding.Default.CodePage);
					return enc.GetString(enc.GetBytes(Convert.ToString(v, CultureInfo.InvariantCulture)));
				case VistaDBType.DateTime: case VistaDBType.SmallDateTime:
					return Convert.ToDateTime(v, CultureInfo.InvariantCulture).ToString("o", CultureInfo.InvariantCulture);
				case VistaDBType.UniqueIdentifier:
					return v.ToString();
				case VistaDBType.Decimal: case VistaDBType.Money: case VistaDBType.SmallMoney:
					return Convert.ToDecimal(v, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture);
				default:
					return v;
			}
		}

		internal object FromStorage(object v)
		{
			if (v == null || v is DBNull) return null;
			switch (Type)
			{
				case VistaDBType.TinyInt: return Convert.ToByte(v);
				case VistaDBType.SmallInt: return Convert.ToInt16(v);
				case VistaDBType.Int: return Convert.ToInt32(v);
				case VistaDBType.BigInt: return Convert.ToInt64(v);
				case VistaDBType.Real: return Convert.ToSingle(v);
				case VistaDBType.Float: return Convert.ToDouble(v);
				case VistaDBType.Bit: return Convert.ToBoolean(v);
				case VistaDBType.Decimal: case VistaDBType.Money: case VistaDBType.SmallMoney:
					return Convert.ToDecimal(v, CultureInfo.InvariantCulture);
				case VistaDBType.DateTime: case VistaDBType.SmallDateTime:
					return DateTime.Parse(Convert.ToString(v), CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind);
				case VistaDBType.UniqueIdentifier: return new Guid(Convert.ToString(v));
				case VistaDBType.Image: case VistaDBType.VarBinary: case VistaDBType.Timestamp:
					return v as byte[] ?? Encoding.UTF8.GetBytes(Convert.ToString(v));
				default: return Convert.ToString(v, CultureInfo.InvariantCulture);
			}
		}
	}

	internal class Identity : IVistaDBIdentityInformation
	{
		public string SeedValue { get; set; }
		public string StepExpression { get; set; }
	}

	internal class DefaultValue : IVistaDBDefaultValueInformation
	{
		public string Expression { get; set; }
		public string Description { get; set; }
		public bool UseInUpdate { get; set; }
	}

	internal class KeyColumn : IVistaDBKeyColumn
	{
		public int RowIndex { get; set; }
		public bool Descending { get; set; }
	}

	internal class IndexInformation : IVistaDBIndexInformation
	{
		public string Name { get; set; }
		public string KeyExpression { get; set; }
		public IVistaDBKeyColumn[] KeyStructure { get; set; }
		public bool Primary { get; set; }
		public bool Unique { get; set; }
		public bool FKConstraint { get; set; }
		public bool VIndex { get; set; }
		public string ForExpression { get; set; }
	}

	internal class ConstraintInformation : IVistaDBConstraintInformation
	{
		public string Name { get; set; }
		public string Expression { get; set; }
		public string Description { get; set; }
		public bool AffectsInsertion { get; set; }
		public bool AffectsUpdate { get; set; }
		public bool AffectsDelete { get; set; }
	}

	internal class RelationshipInformation : IVistaDBRelationshipInformation
	{
		public string Name { get; set; }
		public string PrimaryTable { get; set; }
		public string ForeignTable { get; set; }
		public string ForeignKey { get; set; }
		public string Description { get; set; }
		public int UpdateIntegrity { get; set; }
		public int DeleteIntegrity { get; set; }
	}

	internal class TableSchema : IVistaDBTableSchema
	{
		internal readonly List<ColumnAttributes> Columns = new List<ColumnAttributes>();

		public TableSchema(string name) { Name = name; }

		public string Name { get; private set; }
		public string Description { get; set; }
		public int ColumnCount { get { return Columns.Count; } }
		public IVistaDBColumnAttributes this[int index] { get { return Columns[index]; } }
		public VistaDBSchemaCollection<IVistaDBIdentityInformation> Identities { get; } = new VistaDBSchemaCollection<IVistaDBIdentityInformation>();
		public VistaDBSchemaCollection<IVistaDBDefaultValueInformation> Defaults { get; } = new VistaDBSchemaCollection<IVistaDBDefaultValueInformation>();
		public VistaDBSchemaCollection<IVistaDBIndexInformation> Indexes { get; } = new VistaDBSchemaCollection<IVistaDBIndexInformation>();
		public VistaDBSchemaCollection<IVistaDBConstraintInformation> Constraints { get; } = new VistaDBSchemaCollection<IVistaDBConstraintInformation>();
		public VistaDBSchemaCollection<IVistaDBRelationshipInformation> ForeignKeys { get; } = new VistaDBSchemaCollection<IVistaDBRelationshipInformation>();

		public IVistaDBColumnAttributes AddColumn(string name, VistaDBType type, int maxLength, int codePage)
		{
			var col = new ColumnAttributes { Name = name, Type = type, MaxLength = maxLength, CodePage = codePage, AllowNull = true };
			Columns.Add(col);
			return col;
		}

		public void DefineIdentity(string column, string seed, string step)
		{
			Identities.Add(column, new Identity { SeedValue = seed, StepExpression = step });
		}

		public void DefineDefaultValue(string column, string expression, bool useInUpdate, string description)
		{
			Defaults.Add(column, new DefaultValue { Expression = expression, UseInUpdate = useInUpdate, Description = description });
		}

		public void DefineIndex(string name, string keyExpression, bool primary, bool unique)
		{
			Indexes.Add(name, new IndexInformation { Name = name, KeyExpression = keyExpression, Primary = primary, Unique = unique || primary, KeyStructure = ParseKey(keyExpression) });
		}

		public void DefineConstraint(string name, string expression, string description, bool insertion, bool update, bool delete)
		{
			Constraints.Add(name, new ConstraintInformation { Name = name, Expression = expression, Description = description, AffectsInsertion = insertion, AffectsUpdate = update, AffectsDelete = delete });
		}

		internal int ColumnIndex(string name)
		{
			return Columns.FindIndex(c => string.Equals(c.Name, name.Trim().Trim('[', ']'), StringComparison.OrdinalIgnoreCase));
		}

		internal IVistaDBKeyColumn[] ParseKey(string keyExpression)
		{
			return keyExpression.Split(';').Select(k =>
			{
				bool desc = k.Trim().StartsWith("DESC(", StringComparison.OrdinalIgnoreCase);
				string col = desc ? k.Trim().Substring(5).TrimEnd(')') : k;
				return (IVistaDBKeyColumn)new KeyColumn { RowIndex = ColumnIndex(col), Descending = desc };
			}).ToArray();
		}
	}

	internal class Table : IVistaDBTable
	{
		private readonly Database db;
		private readonly TableSchema schema;
		private readonly List<object[]> rows = new List<object[]>();
		private int pos;
		private object[] newRow;

		public Table(Database db, TableSchema schema)
		{
			this.db = db;
			this.schema = schema;
			using (var cmd = db.Command("SELECT * FROM " + Database.Quote(schema.Name) + " ORDER BY rowid"))
			using (var rdr = cmd.ExecuteReader())
			{
				while (rdr.Read())
				{
					var row = new object[schema.ColumnCount];
					for (int i = 0; i < row.Length; i++) row[i] = schema.Columns[i].FromStorage(rdr.GetValue(i));
					rows.Add(row);
				}
			}
		}

		public bool IsClosed { get; private set; }
		public bool EndOfTable { get { return pos >= rows.Count; } }
		public long RowCount { get { return rows.Count; } }
		public IList<IVistaDBValue> CurrentRow { get { return rows[pos].Select(v => (IVistaDBValue)new CellValue(v)).ToList(); } }
		public void First() { pos = 0; }
		public void Next() { pos++; }
		public IVistaDBValue Get(int index) { return new CellValue(rows[pos][index]); }
		public void Insert() { newRow = new object[schema.ColumnCount]; }
		public void Put(int index, object value) { newRow[index] = value ?? DBNull.Value; }

		/// <summary>
		/// Writes the inserted row. An identity column left unset takes the seed, and the seed then
		/// moves one step past the highest value written.
		/// </summary>
		public void Post()
		{
			foreach (var col in schema.Columns)
			{
				var ident = (Identity)schema.Identities[col.Name];
				if (ident == null) continue;
				int i = schema.Columns.IndexOf(col);
				long step = long.Parse(ident.StepExpression, CultureInfo.InvariantCulture);
				long seed = long.Parse(ident.SeedValue, CultureInfo.InvariantCulture);
				if (newRow[i] == null || newRow[i] is DBNull) newRow[i] = seed;
				long used = Convert.ToInt64(newRow[i]);
				if (step >= 0 ? used >= seed : used <= seed) ident.SeedValue = (used + step).ToString(CultureInfo.InvariantCulture);
				db.UpdateSchemaValue("identity", schema.Name, col.Name, "V1", ident.SeedValue);
			}
			var names = new List<string>();
			using (var cmd = db.Command(null))
			{
				for (int i = 0; i < newRow.Length; i++)
				{
					if (newRow[i] == null) continue;
					names.Add(Database.Quote(schema.Columns[i].Name));
					cmd.Parameters.AddWithValue("@p" + i, schema.Columns[i].ToStorage(newRow[i]));
				}
				cmd.CommandText = "INSERT INTO " + Database.Quote(schema.Name) + " (" + string.Join(",", names) + ") VALUES ("
					+ string.Join(",", Enumerable.Range(0, newRow.Length).Where(i => newRow[i] != null).Select(i => "@p" + i)) + ")";
				cmd.ExecuteNonQuery();
			}
			rows.Add(newRow.Select((v, i) => schema.Columns[i].FromStorage(v)).ToArray());
			newRow = null;
		}

		public void Close() { IsClosed = true; }
		public void Dispose() { Close(); }
	}

	internal class Database : IVistaDBDatabase
	{
		private readonly SQLiteConnection conn;
		internal string PasswordHash;

		public Database(string fileName)
		{
			conn = new SQLiteConnection("Data Source=" + fileName);
			conn.Open();
		}

		internal static string Hash(string password)
		{
			if (string.IsNullOrEmpty(password)) return "";
			using (var sha = SHA256.Create())
				return Convert.ToBase64String(sha.ComputeHash(Encoding.UTF8.GetBytes(password)));
		}

		internal static string Quote(string name) { return "[" + name.Replace("]", "]]") + "]"; }

		internal SQLiteConnection Connection { get { return conn; } }

		internal SQLiteCommand Command(string sql)
		{
			return new SQLiteCommand(sql, conn);
		}

		internal void Exec(string sql)
		{
			using (var cmd = Command(sql)) cmd.ExecuteNonQuery();
		}

		internal void AddSchemaRow(string kind, string table, string name, params string[] v)
		{
			using (var cmd = Command("INSERT INTO [__VistaDBSchema] VALUES (@k, @t, @n, @v1, @v2, @v3, @v4, @v5)"))
			{
				cmd.Parameters.AddWithValue("@k", kind);
				cmd.Parameters.AddWithValue("@t", (object)table ?? DBNull.Value);
				cmd.Parameters.AddWithValue("@n", (object)name ?? DBNull.Value);
				for (int i = 0; i < 5; i++) cmd.Parameters.AddWithValue("@v" + (i + 1), i < v.Length && v[i] != null ? (object)v[i] : DBNull.Value);
				cmd.ExecuteNonQuery();
			}
		}

		internal void UpdateSchemaValue(string kind, string table, string name, string column, string value)
		{
			using (var cmd = Command("UPDATE [__VistaDBSchema] SET " + column + "=@v WHERE Kind=@k AND TableName=@t AND Name=@n"))
			{
				cmd.Parameters.AddWithValue("@v", value);
				cmd.Parameters.AddWithValue("@k", kind);
				cmd.Parameters.AddWithValue("@t", table);
				cmd.Parameters.AddWithValue("@n", name);
				cmd.ExecuteNonQuery();
			}
		}

		private List<string[]> SchemaRows(string kind, string table)
		{
			var list = new List<string[]>();
			using (var cmd = Command("SELECT Name, V1, V2, V3, V4, V5 FROM [__VistaDBSchema] WHERE Kind=@k AND (@t IS NULL OR TableName=@t) ORDER BY rowid"))
			{
				cmd.Parameters.AddWithValue("@k", kind);
				cmd.Parameters.AddWithValue("@t", (object)table ?? DBNull.Value);
				using (var rdr = cmd.ExecuteReader())
					while (rdr.Read())
						list.Add(Enumerable.Range(0, 6).Select(i => rdr.IsDBNull(i) ? null : rdr.GetString(i)).ToArray());
			}
			return list;
		}

		internal void LoadInfo()
		{
			string[] info = SchemaRows("database", null)[0];
			PasswordHash = info[1] ?? "";
			Culture = CultureInfo.GetCultureInfo(int.Parse(info[2]));
			CaseSensitive = info[3] == "1";
			Description = info[4];
			PageSize = int.Parse(info[5]);
		}

		public bool IsClosed { get; private set; }
		public CultureInfo Culture { get; private set; }
		public bool CaseSensitive { get; private set; }
		public string Description { get; private set; }
		public int PageSize { get; private set; }

		public ArrayList EnumTables()
		{
			return new ArrayList(SchemaRows("table", null).Select(r => r[0]).ToList());
		}

		public IVistaDBTableSchema TableSchema(string tableName)
		{
			var rowTable = SchemaRows("table", null).FirstOrDefault(r => string.Equals(r[0], tableName, StringComparison.OrdinalIgnoreCase));
			if (rowTable == null) throw new VistaDBException(3, "Table " + tableName + " does not exist.");
			var ts = new TableSchema(rowTable[0]) { Description = rowTable[1] };
			var meta = SchemaRows("column", ts.Name);
			using (var cmd = Command("PRAGMA table_info(" + Quote(ts.Name) + ")"))
			using (var rdr = cmd.ExecuteReader())
			{
				while (rdr.Read())
				{
					string declared = rdr.GetString(2);
					int open = declared.IndexOf('(');
					var col = (ColumnAttributes)ts.AddColumn(rdr.GetString(1),
						(VistaDBType)Enum.Parse(typeof(VistaDBType), open < 0 ? declared : declared.Substring(0, open), true),
						open < 0 ? 0 : int.Parse(declared.Substring(open + 1).TrimEnd(')')), 0);
					col.AllowNull = rdr.GetInt32(3) == 0;
					string[] m = meta.FirstOrDefault(r => r[0] == col.Name);
					if (m != null)
					{
						col.Caption = m[1]; col.Description = m[2]; col.CodePage = int.Parse(m[3]);
						col.ReadOnly = m[4] == "1"; col.Encrypted = m[5] == "1";
					}
				}
			}
			foreach (var r in SchemaRows("identity", ts.Name)) ts.DefineIdentity(r[0], r[1], r[2]);
			foreach (var r in SchemaRows("default", ts.Name)) ts.DefineDefaultValue(r[0], r[1], r[3] == "1", r[2]);
			foreach (var r in SchemaRows("index", ts.Name)) ts.DefineIndex(r[0], r[1], r[2] == "1", r[3] == "1");
			foreach (var r in SchemaRows("constraint", ts.Name)) ts.DefineConstraint(r[0], r[1], r[2], r[3][0] == '1', r[3][1] == '1', r[3][2] == '1');
			foreach (var r in SchemaRows("relationship", ts.Name))
				ts.ForeignKeys.Add(r[0], new RelationshipInformation { Name = r[0], ForeignTable = ts.Name, ForeignKey = r[1], PrimaryTable = r[2], UpdateIntegrity = int.Parse(r[3]), DeleteIntegrity = int.Parse(r[4]), Description = r[5] });
			return ts;
		}

		/// <summary>
		/// The exclusive and readOnly arguments are ignored: a table opened read-only still takes
		/// Insert, Put and Post here, whereas VistaDB opens such a table for reading only.
		/// </summary>
		public IVistaDBTable OpenTable(string tableName, bool exclusive, bool readOnly)
		{
			return new Table(this, (TableSchema)TableSchema(tableName));
		}

		public IVistaDBTableSchema NewTable(string tableName)
		{
			return new TableSchema(tableName);
		}

		/// <summary>Creates the SQLite table, its indexes and its schema rows.</summary>
		public void CreateTable(IVistaDBTableSchema schema)
		{
			var ts = (TableSchema)schema;
			Exec("CREATE TABLE " + Quote(ts.Name) + " (" + string.Join(", ", ts.Columns.Select(c =>
				Quote(c.Name) + " " + c.Declared + (c.AllowNull ? "" : " NOT NULL"))) + ")");
			AddSchemaRow("table", null, ts.Name, ts.Description);
			foreach (var c in ts.Columns)
				AddSchemaRow("column", ts.Name, c.Name, c.Caption, c.Description, c.CodePage.ToString(), c.ReadOnly ? "1" : "0", c.Encrypted ? "1" : "0");
			foreach (var c in ts.Columns)
			{
				var id = ts.Identities[c.Name];
				if (id != null) AddSchemaRow("identity", ts.Name, c.Name, id.SeedValue, id.StepExpression);
				var def = ts.Defaults[c.Name];
				if (def != null) AddSchemaRow("default", ts.Name, c.Name, def.Expression, def.Description, def.UseInUpdate ? "1" : "0");
			}
			foreach (IVistaDBIndexInformation idx in ts.Indexes)
			{
				AddSchemaRow("index", ts.Name, idx.Name, idx.KeyExpression, idx.Primary ? "1" : "0", idx.Unique ? "1" : "0");
				Exec("CREATE " + (idx.Unique ? "UNIQUE " : "") + "INDEX " + Quote(ts.Name + "." + idx.Name) + " ON " + Quote(ts.Name) + " ("
					+ string.Join(", ", idx.KeyStructure.Select(k => Quote(ts.Columns[k.RowIndex].Name) + (k.Descending ? " DESC" : ""))) + ")");
			}
			foreach (IVistaDBConstraintInformation con in ts.Constraints)
				AddSchemaRow("constraint", ts.Name, con.Name, con.Expression, con.Description,
					(con.AffectsInsertion ? "1" : "0") + (con.AffectsUpdate ? "1" : "0") + (con.AffectsDelete ? "1" : "0"));
		}

		public void CreateRelationship(string name, string foreignTable, string foreignColumns, string primaryTable, int updateIntegrity, int deleteIntegrity, string description)
		{
			AddSchemaRow("relationship", foreignTable, name, foreignColumns, primaryTable, updateIntegrity.ToString(), deleteIntegrity.ToString(), description);
		}

		public void CreateView(string name, string sql, string description)
		{
			// The view's SQL is passed to SQLite as it is, so it has to be SQLite syntax; VistaDB
			// runs its own T-SQL dialect, in which some valid views would fail here.
			Exec("CREATE VIEW " + Quote(name) + " AS " + sql);
			AddSchemaRow("view", null, name, description);
		}

		public void Close()
		{
			if (IsClosed) return;
			conn.Close();
			IsClosed = true;
		}

		public void Dispose() { Close(); }
	}
}

namespace VistaDB.Provider
{
	public class VistaDBConnection : IDisposable
	{
		internal readonly Database Database;

		public VistaDBConnection() { }

		public VistaDBConnection(IVistaDBDatabase db) { Database = (Database)db; }

		/// <summary>
		/// Compiles the view's SELECT; an unknown table or column is not a syntax error.
		/// </summary>
		public bool IsViewSyntaxCorrect(string sql, out int line, out int position, out string message)
		{
			line = 0; position = 0; message = string.Empty;
			SQLiteConnection conn = Database != null ? Database.Connection : new SQLiteConnection("Data Source=:memory:");
			try
			{
				if (conn.State != ConnectionState.Open) conn.Open();
				using (var cmd = new SQLiteCommand("EXPLAIN " + sql, conn)) cmd.ExecuteNonQuery();
				return true;
			}
			catch (SQLiteException e)
			{
				message = e.Message;
				return message.Contains("no such table") || message.Contains("no such column");
			}
			finally
			{
				if (Database == null) conn.Dispose();
			}
		}

		/// <summary>
		/// Does nothing here, unlike VistaDB's connection; the Database it wraps stays open until
		/// it is closed itself.
		/// </summary>
		public void Dispose() { }
	}

	public class VistaDBDataAdapter : IDisposable
	{
		private readonly string sql;
		private readonly VistaDBConnection conn;

		public VistaDBDataAdapter(string sql, VistaDBConnection conn)
		{
			this.sql = sql;
			this.conn = conn;
		}

		/// <summary>
		/// Runs the SELECT on the database; GetViews() lists each view's name, SQL and description.
		/// </summary>
		public int Fill(DataTable table)
		{
			// Only the exact query SELECT * FROM GetViews(), spaces ignored and in any case, is
			// recognized. Any other text goes to SQLite as it is, so VistaDB's other SQL functions
			// are not available here.
			string query = sql.Replace(" ", "").Equals("SELECT*FROMGetViews()", StringComparison.OrdinalIgnoreCase)
				? "SELECT m.name AS VIEW_NAME, m.sql AS VIEW_DEFINITION, s.V1 AS DESCRIPTION FROM sqlite_master m"
					+ " LEFT JOIN [__VistaDBSchema] s ON s.Kind='view' AND s.Name=m.name WHERE m.type='view' ORDER BY m.rowid" : sql;
			using (var cmd = new SQLiteCommand(query, conn.Database.Connection))
			using (var rdr = cmd.ExecuteReader())
				table.Load(rdr);
			if (query != sql)
			{
				foreach (DataRow row in table.Rows)
				{
					string def = row[1].ToString();
					int at = def.IndexOf(" AS ", StringComparison.OrdinalIgnoreCase);
					row[1] = def.Substring(at + 4);
				}
			}
			return table.Rows.Count;
		}

		public void Dispose() { }
	}
}
