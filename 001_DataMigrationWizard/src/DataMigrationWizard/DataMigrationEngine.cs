/*
 * Runs a migration in two phases that share this object's state. LoadDatabaseStructure opens a
 * reader for the chosen source kind and takes its schema as SourceDbStructure. It then either
 * reads DestinationDbStructure from the script file or derives it by cloning the source and
 * adjusting character types. GenerateDestinationDatabase opens a new reader, creates each checked
 * table and copies its rows, then adds foreign keys and views and saves the structure to the
 * script file. Source and destination are paired by table and column position, so both structures
 * must keep the same order.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.Serialization.Formatters.Binary;
using System.Text.RegularExpressions;
using AccessDataReader;
using DBStructure;
using SQLDataReader;
using SqlServerCEDataReader;
using VistaDB;
using VistaDB.DDA;
using VistaDBReader;

namespace DataMigrationWizard
{
	/// <summary>
	/// Moves a source database into a VistaDB database file: LoadDatabaseStructure reads the source's
	/// structure and makes the destination structure from it (or from the script file), and
	/// GenerateDestinationDatabase creates the checked objects and copies the rows.
	/// </summary>
	public class DataMigrationEngine
	{
		private readonly MigrationType type;
		private readonly string source;
		private readonly string sourcePassword;
		private readonly int cypher;
		private readonly string connectionString;
		private readonly bool removeOLEHeaders;
		private readonly string destination;
		private readonly string destinationPassword;
		private readonly int codePage;
		private readonly bool unicode;
		private readonly bool append;
		/// <summary>
		/// Open only while a VistaDB source is being read; CloseSource closes it and sets it back
		/// to null.
		/// </summary>
		private IVistaDBDatabase sourceDb;

		/// <summary>From a VistaDB file.</summary>
		public DataMigrationEngine(string source, string sourcePassword, int cypher, string destination, string destinationPassword,
			int codePage, bool unicode, bool append)
			: this(MigrationType.VistaDB, source, sourcePassword, null, false, destination, destinationPassword, codePage, unicode, append)
		{
			// Set here because the shared constructor takes no cypher; the other sources leave it
			// at 0.
			this.cypher = cypher;
		}

		/// <summary>From SQL Server or Access, through a connection string.</summary>
		public DataMigrationEngine(string connectionString, string destination, string destinationPassword, int codePage, bool unicode,
			bool removeOLEHeaders, MigrationType type, bool append)
			: this(type, null, null, connectionString, removeOLEHeaders, destination, destinationPassword, codePage, unicode, append)
		{
		}

		/// <summary>From a SQL Server CE file.</summary>
		public DataMigrationEngine(string source, string sourcePassword, string destination, string destinationPassword, int codePage,
			bool unicode, bool append)
			: this(MigrationType.SqlServerCe, source, sourcePassword, null, false, destination, destinationPassword, codePage, unicode, append)
		{
		}

		private DataMigrationEngine(MigrationType type, string source, string sourcePassword, string connectionString, bool removeOLEHeaders,
			string destination, string destinationPassword, int codePage, bool unicode, bool append)
		{
			this.type = type;
			this.source = source;
			this.sourcePassword = sourcePassword;
			this.connectionString = connectionString;
			this.removeOLEHeaders = removeOLEHeaders;
			this.destination = destination;
			this.destinationPassword = destinationPassword;
			this.codePage = codePage;
			this.unicode = unicode;
			this.append = append;
		}

		/// <summary>The migration script: the destination structure, read when the file exists and written by each migration.</summary>
		public string ScriptFile { get; set; }

		/// <summary>The destination's LCID; 0 keeps the source's.</summary>
		public int DestDBLcid { get; set; }

		public DatabaseStructure SourceDbStructure { get; private set; }

		public DatabaseStructure DestinationDbStructure { get; private set; }

		/// <summary>
		/// Each call makes a new reader. For a VistaDB source it also opens the file into sourceDb,
		/// which must later be released with CloseSource.
		/// </summary>
		private IMigrationDatabaseReader OpenReader(ThreadCallBack callBack)
		{
			switch (type)
			{
				case MigrationType.SQL:
					return new SQLReader(connectionString, removeOLEHeaders, callBack);
				case MigrationType.Access:
					return new AccessReader(connectionString, removeOLEHeaders, callBack);
				case MigrationType.SqlServerCe:
					return new SqlCEReader(source, sourcePassword, callBack);
				default:
					sourceDb = VistaDBEngine.OpenDatabase(source, sourcePassword, cypher);
					return new VistaDB30Reader(sourceDb);
			}
		}

		private void CloseSource()
		{
			if (sourceDb != null) sourceDb.Close();
			sourceDb = null;
		}

		/// <summary>
		/// Ends with callBack(100, "Ready"), or with a negative process and the error's text; the
		/// structures are then null.
		/// </summary>
		public void LoadDatabaseStructure(ThreadCallBack callBack)
		{
			// Cleared first, so a successful load leaves no earlier error behind.
			LoadError = null;
			try
			{
				if (callBack != null) callBack(0, "Opening the source database...");
				try
				{
					// The finally block closes a VistaDB source even when reading the structure
					// throws.
					SourceDbStructure = OpenReader(callBack).GetDatabaseStructure();
				}
				finally
				{
					CloseSource();
				}
				// An existing script replaces the derived structure, so earlier edits come back;
				// its tables and columns must be in the same order as the source's.
				if (!string.IsNullOrEmpty(ScriptFile) && File.Exists(ScriptFile))
				{
					using (FileStream fs = File.OpenRead(ScriptFile))
						DestinationDbStructure = (DatabaseStructure)new BinaryFormatter().Deserialize(fs);
				}
				else
				{
					DestinationDbStructure = MakeDestinationStructure(SourceDbStructure);
				}
				if (callBack != null) callBack(100, "Ready");
			}
			catch (Exception e)
			{
				// Both structures are cleared on failure; GenerateDestinationDatabase checks for
				// this and reports the reason from LoadError.
				SourceDbStructure = null;
				DestinationDbStructure = null;
				LoadError = e;
				if (callBack != null) callBack(-1, e.Message);
			}
		}

		/// <summary>Why the last load failed.</summary>
		public Exception LoadError { get; private set; }

		/// <summary>
		/// The source structure with character columns in Unicode types, or in the chosen code page.
		/// </summary>
		private DatabaseStructure MakeDestinationStructure(DatabaseStructure src)
		{
			// Works on a clone so the source structure stays as it was read.
			DatabaseStructure dst = src.Clone();
			if (DestDBLcid != 0) dst.Lcid = DestDBLcid;
			for (int i = 0; i < dst.TableCount; i++)
			{
				foreach (ColumnStructure col in dst[i].Columns)
				{
					VistaDBType t = (VistaDBType)col.Type;
					// Only Char, VarChar and Text are changed. With unicode on, Char becomes
					// NChar, VarChar becomes NVarChar and Text becomes NText. Otherwise the type
					// stays and the column takes the chosen code page.
					if (t != VistaDBType.Char && t != VistaDBType.VarChar && t != VistaDBType.Text) continue;
					if (unicode)
						col.Type = (int)(t == VistaDBType.Char ? VistaDBType.NChar : t == VistaDBType.VarChar ? VistaDBType.NVarChar : VistaDBType.NText);
					else
						col.CodePage = codePage;
				}
			}
			return dst;
		}

		/// <summary>Column names out of "[a],[b]", "[a][b]" or "a;b".</summary>
		private static string[] ColumnNames(string list)
		{
			// A null or empty list yields no names.
			if (string.IsNullOrEmpty(list)) return new string[0];
			MatchCollection m = Regex.Matches(list, @"\[([^\]]*)\]");
			// When any bracketed name is present, only bracketed names count: "[a],[b]" gives a
			// and b, and "x,[y]" gives only y.
			if (m.Count > 0) return m.Cast<Match>().Select(x => x.Groups[1].Value).ToArray();
			// Otherwise the list is split on ';' or ',' and blanks are dropped: "a; b;" gives a
			// and b.
			return list.Split(';', ',').Select(s => s.Trim()).Where(s => s.Length > 0).ToArray();
		}

		/// <summary>The destination name of a source column, or null when it is not migrated.</summary>
		private static string NewColumnName(TableStructure src, TableStructure dst, string name)
		{
			// Finds the name in the source table, ignoring case and surrounding spaces, and reads
			// the destination column at the same position, so renamed columns are followed.
			// Returns null when the name is missing or that column is unchecked.
			int i = src.Columns.FindIndex(c => string.Equals(c.ColumnName, name.Trim(), StringComparison.OrdinalIgnoreCase));
			return i < 0 || !dst.Columns[i].Checked ? null : dst.Columns[i].ColumnName;
		}

		private void CreateTable(IVistaDBDatabase db, TableStructure src, TableStructure dst, AddMessageDelegate addMessage)
		{
			// The schema is built in memory; nothing reaches the database until db.CreateTable at
			// the end.
			IVistaDBTableSchema schema = db.NewTable(dst.TableName);
			schema.Description = dst.Description;
			foreach (ColumnStructure c in dst.Columns.Where(c => c.Checked))
			{
				// Widths of zero or below are passed as 0.
				IVistaDBColumnAttributes col = schema.AddColumn(c.ColumnName, (VistaDBType)c.Type, c.Width > 0 ? c.Width : 0, c.CodePage);
				col.AllowNull = c.AllowNull;
				col.Caption = c.Caption;
				col.Description = c.Description;
				col.ReadOnly = c.ReadOnly;
				col.Encrypted = c.Encrypted;
				// An identity column gets a seed and step of "1" when those are empty, and it
				// never gets a default value. A null DefaultValue means no default, while an empty
				// string still defines one.
				if (c.Identity)
					schema.DefineIdentity(c.ColumnName, string.IsNullOrEmpty(c.Seed) ? "1" : c.Seed, string.IsNullOrEmpty(c.Step) ? "1" : c.Step);
				else if (c.DefaultValue != null)
					schema.DefineDefaultValue(c.ColumnName, c.DefaultValue, c.DefaultUseInUpdate, c.DefaultName);
			}
			foreach (IndexStructure idx in dst.Indexes.Where(x => x.Checked))
			{
				// Each key part is mapped to its destination name. For "Name;DESC(Date)" with Date
				// renamed to Created, the key becomes "Name;DESC(Created)"; a part whose column is
				// missing or unchecked becomes null.
				string[] parts = idx.Expression.Split(';');
				string[] key = parts.Select(p =>
				{
					bool desc = p.Trim().StartsWith("DESC(", StringComparison.OrdinalIgnoreCase);
					string name = NewColumnName(src, dst, desc ? p.Trim().Substring(5).TrimEnd(')') : p);
					return name == null ? null : desc ? "DESC(" + name + ")" : name;
				}).ToArray();
				// One unmapped column drops the whole index with a message, rather than building
				// it on fewer columns.
				if (key.Contains(null))
					addMessage(string.Format("Index {0} of table {1} is left out: it uses a column that is not migrated.", idx.IndexName, dst.TableName));
				else
					schema.DefineIndex(idx.IndexName, string.Join(";", key), idx.Primary, idx.Unique);
			}
			foreach (ConstraintStructure con in dst.Constraints.Where(x => x.Checked))
				schema.DefineConstraint(con.ConstraintName, con.Body, con.Description, con.AffectsInsertion, con.AffectsUpdate, con.AffectsDelete);
			// The table is created here with its columns, indexes and constraints together.
			db.CreateTable(schema);
		}

		/// <summary>
		/// Creates (or, when appending, opens) the destination, creates the checked tables, copies their
		/// rows and creates the checked foreign keys and views; progress goes 0..100 with a message per
		/// table. The script file then gets the structure used.
		/// </summary>
		public void GenerateDestinationDatabase(AddMessageDelegate addMessage, ProgressBarDelegate progressBar, ProgressStatusDelegate progressStatus)
		{
			// A failed load leaves nothing to migrate; the reason is reported and no destination
			// is opened.
			if (DestinationDbStructure == null)
			{
				addMessage("The source database could not be read" + (LoadError == null ? "." : ": " + LoadError.Message));
				return;
			}
			DatabaseStructure src = SourceDbStructure, dst = DestinationDbStructure;
			IVistaDBDatabase db = null;
			try
			{
				progressBar(0);
				// In append mode an existing file is opened with cypher 0 and keeps its own
				// settings. Otherwise a file is created with the destination structure's settings.
				db = append && File.Exists(destination)
					? VistaDBEngine.OpenDatabase(destination, destinationPassword, 0)
					: VistaDBEngine.CreateDatabase(destination, destinationPassword, dst.Lcid, dst.CaseSensitive, dst.Description, dst.PageSize);
				// Names of tables already present, compared without case; such tables get rows but
				// are not recreated.
				var existing = new HashSet<string>(db.EnumTables().Cast<string>(), StringComparer.OrdinalIgnoreCase);
				// Positions of the tables created in this run; only these get foreign keys
				// afterwards.
				var created = new List<int>();
				// A fresh reader, separate from the one used to load the structure, opened without
				// a progress callback.
				IMigrationDatabaseReader reader = OpenReader(null);
				reader.OpenDatabase();
				// Only checked tables count toward progress.
				int total = Enumerable.Range(0, dst.TableCount).Count(i => dst[i].Checked), done = 0;
				for (int i = 0; i < dst.TableCount; i++)
				{
					if (!dst[i].Checked) continue;
					progressStatus("Migrating table " + dst[i].TableName + "...");
					if (!existing.Contains(dst[i].TableName))
					{
						CreateTable(db, src[i], dst[i], addMessage);
						created.Add(i);
					}
					// Rows are copied into existing tables as well as new ones.
					long rows = CopyRows(db, reader, src[i], dst[i]);
					addMessage(string.Format("Table {0}: {1} row(s) migrated.", dst[i].TableName, rows));
					// Table work fills 0 to 90 percent. With 7 checked tables the bar shows 12
					// after the first (90 / 7 by integer division) and 90 after the last; the
					// final step to 100 comes after foreign keys and views.
					progressBar(90 * ++done / Math.Max(1, total));
				}
				// The source is closed before relationships and views are built, since those steps
				// use only the destination.
				reader.CloseDatabase();
				CloseSource();
				// Relationships are added only after every table is filled, so rows were inserted
				// without them and in any table order.
				foreach (int i in created)
				{
					foreach (ForeignKeyStructure fk in dst[i].ForeignKeys.Where(x => x.Checked))
					{
						string[] cols = ColumnNames(fk.ForeignKeyColumns).Select(c => NewColumnName(src[i], dst[i], c)).ToArray();
						// A key is skipped with a message if any of its columns does not map or
						// its primary table is absent from the destination. The destination's
						// table list is queried again for each key.
						if (cols.Contains(null) || !db.EnumTables().Cast<string>().Contains(fk.PrimaryTable, StringComparer.OrdinalIgnoreCase))
							addMessage(string.Format("Foreign key {0} of table {1} is left out: its table or columns are not migrated.", fk.ForeignKeyName, dst[i].TableName));
						else
							db.CreateRelationship(fk.ForeignKeyName, dst[i].TableName, string.Join(";", cols), fk.PrimaryTable, fk.UpdateRule, fk.DeleteRule, fk.Description);
					}
				}
				foreach (ViewStructure view in dst.Views.Where(v => v.Checked))
				{
					// Each view is tried on its own, so one failing view reports its error and the
					// rest are still created.
					try
					{
						db.CreateView(view.Name, view.SqlState, view.Description);
						addMessage("View " + view.Name + " created.");
					}
					catch (Exception e)
					{
						addMessage("View " + view.Name + " could not be created: " + e.Message);
					}
				}
				// The script is written only after every earlier step has succeeded, so a failed
				// run leaves the previous script in place.
				if (!string.IsNullOrEmpty(ScriptFile))
				{
					using (FileStream fs = File.Create(ScriptFile))
						new BinaryFormatter().Serialize(fs, dst);
				}
				progressBar(100);
				progressStatus("Migration complete.");
			}
			catch (Exception e)
			{
				addMessage("Error: " + e.Message);
				// The error is reported and then rethrown, so the caller also sees it.
				throw;
			}
			finally
			{
				// Runs on success and failure alike; calling CloseSource a second time does
				// nothing because it checks for null.
				CloseSource();
				if (db != null) db.Close();
			}
		}

		/// <summary>Copies the checked columns of every row into the destination columns of the same name.</summary>
		private static long CopyRows(IVistaDBDatabase db, IMigrationDatabaseReader reader, TableStructure src, TableStructure dst)
		{
			// Reads the schema of the new or existing destination table to find its column
			// positions.
			IVistaDBTableSchema schema = db.TableSchema(dst.TableName);
			// For each checked destination column, finds its position in the real table by name,
			// ignoring case, or -1 when it is absent. For example, checked columns Id and Name
			// against a table holding Name then Id give [1, 0].
			int[] target = dst.Columns.Where(c => c.Checked).Select(c =>
				Enumerable.Range(0, schema.ColumnCount).Where(k => string.Equals(schema[k].Name, c.ColumnName, StringComparison.OrdinalIgnoreCase)).DefaultIfEmpty(-1).First()).ToArray();
			long rows = 0;
			IMigrationTableReader tr = reader.OpenTable(src.TableName);
			using (IVistaDBTable table = db.OpenTable(dst.TableName, false, false))
			{
				object[] rec;
				// GetRecord receives the destination structure, so its Checked flags choose the
				// values returned.
				while ((rec = tr.GetRecord(dst)) != null)
				{
					table.Insert();
					// Value k goes to the position of the k-th checked column; entries of -1 are
					// skipped, and DBNull becomes null before Put.
					for (int k = 0; k < rec.Length; k++)
						if (target[k] >= 0) table.Put(target[k], rec[k] is DBNull ? null : rec[k]);
					table.Post();
					rows++;
				}
			}
			// The table reader is closed after the destination table has been disposed.
			tr.Close();
			return rows;
		}
	}
}
