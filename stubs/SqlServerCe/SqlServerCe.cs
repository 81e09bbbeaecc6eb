// Stand-in for SQL Server Compact (System.Data.SqlServerCe, not to be had here): the members that the
// DataMigrationWizard's SqlCEReader calls, over SQLite. A .sdf file is a SQLite file; CE column types
// such as "nvarchar(50)" or "int IDENTITY(1,1)" are the declared SQLite types. On Open, an in-memory
// database attached as INFORMATION_SCHEMA is filled from SQLite's catalog (TABLES, COLUMNS, INDEXES,
// REFERENTIAL_CONSTRAINTS, KEY_COLUMN_USAGE). '?' parameters bind by position. The password is not checked.
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;

namespace System.Data.SqlServerCe
{
	public class SqlCeConnection : IDisposable
	{
		internal readonly SQLiteConnection Inner;

		public SqlCeConnection(string connectionString)
		{
			var cs = connectionString.Split(';').Select(p => p.Split(new[] { '=' }, 2))
				.ToDictionary(p => p[0].Trim().ToLowerInvariant(), p => p.Length > 1 ? p[1].Trim() : "");
			Inner = new SQLiteConnection("Data Source=" + cs["data source"] + ";FailIfMissing=True");
		}

		public ConnectionState State { get { return Inner.State; } }

		public void Open()
		{
			if (Inner.State == ConnectionState.Open) throw new InvalidOperationException("The connection is already open.");
			Inner.Open();
			FillInformationSchema();
		}

		public void Close() { Inner.Close(); }

		public void Dispose() { Inner.Dispose(); }

		private void Exec(string sql, params object[] args)
		{
			using (var cmd = new SQLiteCommand(sql, Inner))
			{
				for (int i = 0; i < args.Length; i++) cmd.Parameters.AddWithValue("@a" + i, args[i] ?? DBNull.Value);
				cmd.ExecuteNonQuery();
			}
		}

		private List<object[]> Rows(string sql)
		{
			var list = new List<object[]>();
			using (var cmd = new SQLiteCommand(sql, Inner))
			using (var rdr = cmd.ExecuteReader())
				while (rdr.Read())
				{
					var row = new object[rdr.FieldCount];
					rdr.GetValues(row);
					list.Add(row);
				}
			return list;
		}

		private static string Quote(string name) { return "[" + name.Replace("]", "]]") + "]"; }

		private void FillInformationSchema()
		{
			Exec("ATTACH DATABASE ':memory:' AS INFORMATION_SCHEMA");
			Exec("CREATE TABLE INFORMATION_SCHEMA.TABLES (TABLE_NAME, TABLE_TYPE)");
			Exec("CREATE TABLE INFORMATION_SCHEMA.COLUMNS (TABLE_NAME, COLUMN_NAME, ORDINAL_POSITION, COLUMN_DEFAULT, IS_NULLABLE, DATA_TYPE, CHARACTER_MAXIMUM_LENGTH, AUTOINC_SEED, AUTOINC_INCREMENT, DESCRIPTION)");
			Exec("CREATE TABLE INFORMATION_SCHEMA.INDEXES (TABLE_NAME, INDEX_NAME, PRIMARY_KEY, [UNIQUE], ORDINAL_POSITION, COLUMN_NAME, COLLATION)");
			Exec("CREATE TABLE INFORMATION_SCHEMA.REFERENTIAL_CONSTRAINTS (CONSTRAINT_NAME, CONSTRAINT_TABLE_NAME, UNIQUE_CONSTRAINT_TABLE_NAME, UPDATE_RULE, DELETE_RULE, DESCRIPTION)");
			Exec("CREATE TABLE INFORMATION_SCHEMA.KEY_COLUMN_USAGE (CONSTRAINT_CATALOG, CONSTRAINT_SCHEMA, CONSTRAINT_NAME, TABLE_CATALOG, TABLE_SCHEMA, TABLE_NAME, COLUMN_NAME, ORDINAL_POSITION)");
			var type = new Regex(@"^\s*(\w+)(?:\s*\((\d+)(?:\s*,\s*\d+)?\))?(?:\s*IDENTITY\s*\(\s*(-?\d+)\s*,\s*(-?\d+)\s*\))?", RegexOptions.IgnoreCase);
			foreach (object[] t in Rows("SELECT name FROM main.sqlite_master WHERE type='table' AND name NOT LIKE 'sqlite_%' ORDER BY rowid"))
			{
				string table = (string)t[0];
				Exec("INSERT INTO INFORMATION_SCHEMA.TABLES VALUES (@a0, 'TABLE')", table);
				foreach (object[] c in Rows("PRAGMA main.table_info(" + Quote(table) + ")"))
				{
					Match m = type.Match(Convert.ToString(c[2]));
					Exec("INSERT INTO INFORMATION_SCHEMA.COLUMNS VALUES (@a0, @a1, @a2, @a3, @a4, @a5, @a6, @a7, @a8, NULL)",
						table, c[1], Convert.ToInt32(c[0]) + 1, c[4], Convert.ToInt32(c[3]) == 0 ? "YES" : "NO", m.Groups[1].Value.ToLowerInvariant(),
						m.Groups[2].Success ? (object)int.Parse(m.Groups[2].Value) : null,
						m.Groups[3].Success ? (object)long.Parse(m.Groups[3].Value) : null,
						m.Groups[4].Success ? (object)long.Parse(m.Groups[4].Value) : null);
				}
				foreach (object[] ix in Rows("PRAGMA main.index_list(" + Quote(table) + ")"))
				{
					string index = (string)ix[1];
					foreach (object[] k in Rows("PRAGMA main.index_xinfo(" + Quote(index) + ")").Where(k => Convert.ToInt32(k[5]) == 1))
						Exec("INSERT INTO INFORMATION_SCHEMA.INDEXES VALUES (@a0, @a1, @a2, @a3, @a4, @a5, @a6)",
							table, index, Convert.ToString(ix[3]) == "pk", Convert.ToInt32(ix[2]) == 1, Convert.ToInt32(k[0]) + 1, k[2], Convert.ToInt32(k[3]) == 1 ? 2 : 1);
				}
				foreach (var fk in Rows("PRAGMA main.foreign_key_list(" + Quote(table) + ")").GroupBy(f => Convert.ToInt32(f[0])))
				{
					string name = "FK_" + table + "_" + fk.Key;
					object[] first = fk.First();
					Exec("INSERT INTO INFORMATION_SCHEMA.REFERENTIAL_CONSTRAINTS VALUES (@a0, @a1, @a2, @a3, @a4, NULL)",
						name, table, first[2], first[5], first[6]);
					foreach (object[] f in fk)
						Exec("INSERT INTO INFORMATION_SCHEMA.KEY_COLUMN_USAGE VALUES (NULL, NULL, @a0, NULL, NULL, @a1, @a2, @a3)",
							name, table, f[3], Convert.ToInt32(f[1]) + 1);
				}
			}
		}
	}

	public class SqlCeParameter
	{
		/// <summary>
		/// The type argument is dropped here, while SQL Server Compact's SqlCeParameter keeps it as
		/// the parameter's SqlDbType.
		/// </summary>
		public SqlCeParameter(string name, SqlDbType type) { ParameterName = name; }
		public SqlCeParameter(string name, object value) { ParameterName = name; Value = value; }
		public string ParameterName { get; private set; }
		public object Value { get; set; }
	}

	public class SqlCeParameterCollection : List<SqlCeParameter>
	{
		public SqlCeParameter this[string name] { get { return Find(p => p.ParameterName == name); } }
	}

	public class SqlCeCommand : IDisposable
	{
		private readonly SqlCeConnection conn;

		public SqlCeCommand(string commandText, SqlCeConnection connection)
		{
			CommandText = commandText;
			conn = connection;
		}

		public string CommandText { get; set; }
		public CommandType CommandType { get; set; }
		public SqlCeParameterCollection Parameters { get; } = new SqlCeParameterCollection();

		/// <summary>
		/// Does nothing in this stub; SQL Server Compact's Prepare prepares the command on the open
		/// connection.
		/// </summary>
		public void Prepare() { }

		/// <summary>Each '?' outside quotes becomes the next parameter by position.</summary>
		internal SQLiteCommand ToSQLite()
		{
			var sb = new StringBuilder();
			int n = 0;
			bool quoted = false;
			foreach (char ch in CommandText)
			{
				if (ch == '\'') quoted = !quoted;
				// An apostrophe doubled inside a literal switches quoted twice, so quoting stays
				// right. A '?' inside double quotes or brackets is still replaced.
				if (ch == '?' && !quoted) sb.Append("@p" + n++); else sb.Append(ch);
			}
			var cmd = new SQLiteCommand(sb.ToString(), conn.Inner);
			for (int i = 0; i < n; i++) cmd.Parameters.AddWithValue("@p" + i, Parameters[i].Value ?? DBNull.Value);
			return cmd;
		}

		public SqlCeDataReader ExecuteReader() { return new SqlCeDataReader(ToSQLite()); }

		public object ExecuteScalar()
		{
			using (var cmd = ToSQLite()) return cmd.ExecuteScalar();
		}

		public int ExecuteNonQuery()
		{
			using (var cmd = ToSQLite()) return cmd.ExecuteNonQuery();
		}

		/// <summary>
		/// Does nothing here, unlike SQL Server Compact's command, which frees its resources.
		/// </summary>
		public void Dispose() { }
	}

	public class SqlCeDataReader : IDisposable
	{
		private readonly SQLiteCommand cmd;
		private readonly SQLiteDataReader rdr;

		internal SqlCeDataReader(SQLiteCommand cmd)
		{
			this.cmd = cmd;
			rdr = cmd.ExecuteReader();
		}

		public bool Read() { return rdr.Read(); }
		/// <summary>
		/// Any column is turned into a string here; SQL Server Compact's GetString throws
		/// InvalidCastException for a column that does not hold a string.
		/// </summary>
		public string GetString(int i) { return Convert.ToString(rdr.GetValue(i)); }
		public void Close() { rdr.Close(); cmd.Dispose(); }
		public void Dispose() { Close(); }
	}

	public class SqlCeDataAdapter
	{
		private readonly SqlCeCommand command;

		public SqlCeDataAdapter(SqlCeCommand command) { this.command = command; }

		public int Fill(DataTable table)
		{
			using (var cmd = command.ToSQLite())
			using (var rdr = cmd.ExecuteReader())
				table.Load(rdr);
			return table.Rows.Count;
		}
	}
}
