/*
 * Runs the built program with -silent against databases made in a fresh temporary folder, then
 * opens the results through the VistaDB API and checks structure, rows and console output. xUnit
 * makes a new instance for each test, so each test gets its own folder, and Dispose deletes it
 * with everything in it. Paths are passed relative to that folder because the program runs with it
 * as its working directory.
 */
using System;
using System.IO;
using System.Linq;
using System.Runtime.Serialization.Formatters.Binary;
using DBStructure;
using VistaDB;
using VistaDB.DDA;
using VistaDBReader;
using Xunit;

namespace DataMigrationWizard.Tests
{
	public class SilentMigrationTests : IDisposable
	{
		private readonly string dir = Sources.NewFolder();

		public void Dispose() { Directory.Delete(dir, true); }

		private string F(string name) { return Path.Combine(dir, name); }

		/// <summary>
		/// Reads every row from the first to the end of the table, each as an array of its column
		/// values, so two tables compare equal only if their rows match in order.
		/// </summary>
		private static object[][] Rows(IVistaDBDatabase db, string table)
		{
			using (IVistaDBTable t = db.OpenTable(table, false, true))
			{
				var rows = new System.Collections.Generic.List<object[]>();
				for (t.First(); !t.EndOfTable; t.Next())
					rows.Add(t.CurrentRow.Select(v => v.Value).ToArray());
				return rows.ToArray();
			}
		}

		/// <summary>
		/// Gives the structure as the migration's own reader sees it, so source and destination are
		/// described the same way.
		/// </summary>
		private static DatabaseStructure Structure(IVistaDBDatabase db) { return new VistaDB30Reader(db).GetDatabaseStructure(); }

		[Fact]
		public void VistaDBSourceComesOutWithTheSameStructureAndRows()
		{
			Sources.MakeVistaDB(F("old.vdb"), "pw");

			// The source opens with "pw", and the destination is written with its own password.
			var run = Sources.Run(dir, "-silent", "-source", "old.vdb", "-sourcepwd", "pw", "-cypher", "1", "-destination", "new.vdb3", "-destpwd", "np");
			Assert.Equal(0, run.code);

			IVistaDBDatabase src = VistaDBEngine.OpenDatabase(F("old.vdb"), "pw", 0), dst = VistaDBEngine.OpenDatabase(F("new.vdb3"), "np", 0);
			DatabaseStructure a = Structure(src), b = Structure(dst);
			// Table order is part of the result: the loop below compares each table with the
			// source table at the same index.
			Assert.Equal(new[] { "Customers", "Orders" }, Enumerable.Range(0, b.TableCount).Select(i => b[i].TableName));
			for (int i = 0; i < a.TableCount; i++)
			{
				Assert.Equal(a[i].Description, b[i].Description);
				Assert.Equal(a[i].Columns.Select(c => new { c.ColumnName, c.Type, c.Width, c.Identity, c.Seed, c.Step, c.DefaultValue, c.AllowNull, c.Description }),
					b[i].Columns.Select(c => new { c.ColumnName, c.Type, c.Width, c.Identity, c.Seed, c.Step, c.DefaultValue, c.AllowNull, c.Description }));
				Assert.Equal(a[i].Indexes.Select(x => x.IndexName + x.Expression + x.Primary), b[i].Indexes.Select(x => x.IndexName + x.Expression + x.Primary));
				Assert.Equal(a[i].Constraints.Select(x => x.ConstraintName + x.Body), b[i].Constraints.Select(x => x.ConstraintName + x.Body));
				Assert.Equal(Rows(src, a[i].TableName), Rows(dst, b[i].TableName));
			}
			// Orders is table 1, and its only foreign key keeps the name, primary table, column
			// and update rule set in MakeVistaDB.
			Assert.Equal("FK_Cust Customers [CustomerID] 1", string.Join("", b[1].ForeignKeys.Select(f => f.ForeignKeyName + " " + f.PrimaryTable + " " + f.ForeignKeyColumns + " " + f.UpdateRule)));
			Assert.Equal(new[] { "BigOrders SELECT * FROM Orders WHERE Amount > 10" }, b.Views.Select(v => v.Name + " " + v.SqlState));
			// The picture holds 0 and 255, so the bytes must come through unchanged rather than as
			// text.
			Assert.Equal(new byte[] { 1, 2, 0, 255 }, Rows(dst, "Customers")[0][2]);
			// The source identity started at 1 with step 1 and received two rows, and the
			// destination's ID seed reads "3".
			Assert.Equal("3", b[0].Columns[0].Seed);
			src.Close(); dst.Close();
		}

		[Fact]
		public void SecondRunAppendsUnlessOverwrite()
		{
			// A source with no password and one NVarChar column, holding a single row.
			IVistaDBDatabase db = VistaDBEngine.CreateDatabase(F("notes.vdb"), null, 1033, false, "", 4);
			IVistaDBTableSchema s = db.NewTable("Notes");
			s.AddColumn("Text", VistaDBType.NVarChar, 20, 0);
			db.CreateTable(s);
			using (IVistaDBTable t = db.OpenTable("Notes", false, false)) { t.Insert(); t.Put(0, "hello"); t.Post(); }
			db.Close();

			string[] args = { "-silent", "-source", "notes.vdb", "-destination", "notes.vdb3" };
			// Two runs target the same destination. Without -overrite the second run appends,
			// giving two rows; adding -overrite leaves only one.
			Sources.Run(dir, args);
			Sources.Run(dir, args);
			db = VistaDBEngine.OpenDatabase(F("notes.vdb3"), null, 0);
			Assert.Equal(2, Rows(db, "Notes").Length);
			db.Close();

			Sources.Run(dir, args.Concat(new[] { "-overrite" }).ToArray());
			db = VistaDBEngine.OpenDatabase(F("notes.vdb3"), null, 0);
			Assert.Equal(1, Rows(db, "Notes").Length);
			db.Close();
		}

		[Fact]
		public void ScriptFileIsWrittenAndReplayed()
		{
			Sources.MakeVistaDB(F("old.vdb"), null);
			Sources.Run(dir, "-silent", "-source", "old.vdb", "-destination", "one.vdb3", "-script", "m.vdm");
			DatabaseStructure script;
			var bf = new BinaryFormatter();
			// The script is a DatabaseStructure written with BinaryFormatter, so it can be edited
			// and written back the same way.
			using (FileStream fs = File.OpenRead(F("m.vdm"))) script = (DatabaseStructure)bf.Deserialize(fs);
			// Column 2 of Customers is Photo, column 1 is Name and table 1 is Orders; unchecked
			// items are left out of the replay.
			script[0].Columns[2].Checked = false;
			script[0].Columns[1].ColumnName = "FullName";
			script[1].Checked = false;
			using (FileStream fs = File.Create(F("m.vdm"))) bf.Serialize(fs, script);

			var run = Sources.Run(dir, "-silent", "-source", "old.vdb", "-destination", "two.vdb3", "-script", "m.vdm", "-console");

			IVistaDBDatabase db = VistaDBEngine.OpenDatabase(F("two.vdb3"), null, 0);
			Assert.Equal(new[] { "Customers" }, db.EnumTables().Cast<string>());
			IVistaDBTableSchema t = db.TableSchema("Customers");
			Assert.Equal(new[] { "ID", "FullName" }, Enumerable.Range(0, t.ColumnCount).Select(i => t[i].Name));
			// The index keeps its direction while following the renamed column.
			Assert.Equal("DESC(FullName)", t.Indexes["IX_Name"].KeyExpression);
			Assert.Equal(new object[] { 1, "Ann Lee" }, Rows(db, "Customers")[0]);
			db.Close();
			// -console makes the run print its messages, which are then read from the output.
			Assert.Contains("Table Customers: 2 row(s) migrated.", run.output);
			Assert.Contains("Migration complete.", run.output);
		}

		[Fact]
		public void SqlServerCeSourceMigrates()
		{
			Sources.MakeCe(F("books.sdf"));
			// A picture behind an OLE header whose offset (bytes 4-7) is 0x300: what follows "BM" is kept.
			byte[] ole = new byte[1400];
			ole[5] = 3;
			System.Text.Encoding.ASCII.GetBytes("PBrush").CopyTo(ole, 780);
			System.Text.Encoding.ASCII.GetBytes("BM").CopyTo(ole, 800);
			using (var conn = new System.Data.SqlServerCe.SqlCeConnection("Data Source = " + F("books.sdf")))
			{
				conn.Open();
				var insert = new System.Data.SqlServerCe.SqlCeCommand("INSERT INTO Books VALUES (6, 1, 'Third', ?)", conn);
				insert.Parameters.Add(new System.Data.SqlServerCe.SqlCeParameter("@c", ole));
				insert.ExecuteNonQuery();
			}

			// Type 3 selects SQL Server CE, so the source path is read as a file.
			Assert.Equal(0, Sources.Run(dir, "-silent", "-type", "3", "-source", "books.sdf", "-destination", "books.vdb3", "-unicode").code);

			IVistaDBDatabase db = VistaDBEngine.OpenDatabase(F("books.vdb3"), null, 0);
			DatabaseStructure s = Structure(db);
			Assert.Equal(new[] { "Authors", "Books" }, Enumerable.Range(0, s.TableCount).Select(i => s[i].TableName));
			Assert.Equal(new[] { "AuthorID Int True 3 1", "Name NVarChar False  " },
				s[0].Columns.Select(c => c.ColumnName + " " + (VistaDBType)c.Type + " " + c.AllowNull + " " + c.Seed + " " + c.Step));
			Assert.Equal("'anon'", s[0].Columns[1].DefaultValue);
			// Books started at 5 with step -1 and holds 5, 4 and 6; the destination reads seed 3
			// with step -1.
			Assert.Equal("3 -1", s[1].Columns[0].Seed + " " + s[1].Columns[0].Step);
			Assert.Contains(s[1].Indexes, x => x.Expression == "DESC(AuthorID)");
			Assert.Equal("Authors [AuthorID] 1", string.Join("", s[1].ForeignKeys.Select(f => f.PrimaryTable + " " + f.ForeignKeyColumns + " " + f.DeleteRule)));
			// The third Cover value keeps only the bytes from offset 800, where "BM" starts, and a
			// NULL image stays null.
			Assert.Equal(new[] { new object[] { 5, 1, "First", new byte[] { 0, 0xFF, 0x10 } }, new object[] { 4, 2, "Second", null }, new object[] { 6, 1, "Third", ole.Skip(800).ToArray() } }, Rows(db, "Books"));
			db.Close();
		}

		[Fact]
		public void WrongSourcePasswordEndsWithoutDestination()
		{
			Sources.MakeVistaDB(F("old.vdb"), "right");
			var run = Sources.Run(dir, "-silent", "-source", "old.vdb", "-sourcepwd", "wrong", "-destination", "new.vdb3", "-console");
			// The run prints the engine's error code and writes no destination file.
			Assert.Contains("Error code: 176", run.output);
			Assert.False(File.Exists(F("new.vdb3")));
		}

		[Fact]
		public void ServerSourcesFailAtTheConnection()
		{
			// Port 1 on the loopback address with a two-second timeout makes the connection fail
			// quickly. The run reports the source as unreadable and creates no file.
			var run = Sources.Run(dir, "-silent", "-type", "1", "-constr", "Server=127.0.0.1,1;Database=x;Connect Timeout=2", "-destination", "sql.vdb3", "-console");
			Assert.Contains("could not be read", run.output);
			Assert.False(File.Exists(F("sql.vdb3")));
		}

		[Fact]
		public void UnknownOptionOrBadNumberPrintsHelp()
		{
			// An unknown option prints the usage text.
			Assert.Contains("Using: DataMigrationWizard.exe", Sources.Run(dir, "-bogus").output);
			// A non-numeric code page prints help even when -type 9 is also given.
			Assert.Contains("-codepage number", Sources.Run(dir, "-silent", "-codepage", "x", "-type", "9").output);
			Sources.MakeVistaDB(F("old.vdb"), null);
			// -codepage as the last argument, with no value, also prints help, and nothing is
			// migrated.
			Assert.Contains("-codepage number", Sources.Run(dir, "-silent", "-source", "old.vdb", "-destination", "new.vdb3", "-codepage").output);
			Assert.False(File.Exists(F("new.vdb3")));
		}
	}
}
