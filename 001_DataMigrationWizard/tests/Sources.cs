/*
 * Helpers shared by the test classes: a fresh temporary folder, two small source databases with
 * known contents, and a way to run the built program as a separate process and collect what it
 * prints. MakeVistaDB and MakeCe fix the table order, identity seeds and rows that the assertions
 * elsewhere rely on.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Data.SqlServerCe;
using VistaDB;
using VistaDB.DDA;

namespace DataMigrationWizard.Tests
{
	/// <summary>Source databases made through the stand-ins, and the built exe run as a user runs it.</summary>
	public static class Sources
	{
		public static string NewFolder()
		{
			// The "N" format gives 32 hex digits without dashes, so each call gets its own folder.
			string dir = Path.Combine(Path.GetTempPath(), "dmw" + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(dir);
			return dir;
		}

		/// <summary>Customers (identity, default, picture), Orders (foreign key, constraint), a view.</summary>
		public static void MakeVistaDB(string file, string password)
		{
			IVistaDBDatabase db = VistaDBEngine.CreateDatabase(file, password, 1033, false, "shop", 4);
			IVistaDBTableSchema cust = db.NewTable("Customers");
			cust.Description = "people who buy";
			// The Put calls below write only columns 1 and 2, leaving ID to the identity, which
			// starts at 1 with step 1.
			cust.AddColumn("ID", VistaDBType.Int, 0, 0).AllowNull = false;
			cust.AddColumn("Name", VistaDBType.VarChar, 40, 1252).Description = "full name";
			cust.AddColumn("Photo", VistaDBType.Image, 0, 0);
			cust.DefineIdentity("ID", "1", "1");
			cust.DefineDefaultValue("Name", "'nobody'", false, "no name");
			cust.DefineIndex("PK_Customers", "ID", true, true);
			cust.DefineIndex("IX_Name", "DESC(Name)", false, false);
			db.CreateTable(cust);
			IVistaDBTableSchema ord = db.NewTable("Orders");
			ord.AddColumn("OrderID", VistaDBType.Int, 0, 0);
			ord.AddColumn("CustomerID", VistaDBType.Int, 0, 0);
			ord.AddColumn("Amount", VistaDBType.Money, 0, 0);
			// Order numbers start at 10 and rise by 10.
			ord.DefineIdentity("OrderID", "10", "10");
			ord.DefineIndex("PK_Orders", "OrderID", true, true);
			ord.DefineConstraint("CK_Amount", "Amount >= 0", "no refunds", true, true, false);
			db.CreateTable(ord);
			// A relationship named FK_Cust from Orders.CustomerID to Customers, which the silent
			// test expects to find again in the destination.
			db.CreateRelationship("FK_Cust", "Orders", "CustomerID", "Customers", 1, 0, "buyer");
			db.CreateView("BigOrders", "SELECT * FROM Orders WHERE Amount > 10", null);
			using (IVistaDBTable t = db.OpenTable("Customers", false, false))
			{
				// Two customers: Ann Lee with a four-byte picture and Bob with none.
				foreach (var row in new[] { new object[] { "Ann Lee", new byte[] { 1, 2, 0, 255 } }, new object[] { "Bob", null } })
				{
					t.Insert(); t.Put(1, row[0]); t.Put(2, row[1]); t.Post();
				}
			}
			using (IVistaDBTable t = db.OpenTable("Orders", false, false))
			{
				// Three orders: two for customer 1 and one for customer 2. Only the amount of 20
				// passes the BigOrders filter, and all three pass the Amount >= 0 constraint.
				foreach (var row in new[] { new object[] { 1, 5.5m }, new object[] { 1, 20m }, new object[] { 2, 0m } })
				{
					t.Insert(); t.Put(1, row[0]); t.Put(2, row[1]); t.Post();
				}
			}
			db.Close();
		}

		public static void MakeCe(string file)
		{
			System.Data.SQLite.SQLiteConnection.CreateFile(file);
			var conn = new SqlCeConnection("Data Source = " + file);
			conn.Open();
			// Identity values are given explicitly so the rows are known; the Books rows hold 5
			// and 4, which the tests compare after migration.
			foreach (string sql in new[] {
				"CREATE TABLE Authors (AuthorID int IDENTITY(1,1) PRIMARY KEY, Name nvarchar(30) NOT NULL DEFAULT 'anon')",
				"CREATE TABLE Books (BookID int IDENTITY(5,-1) PRIMARY KEY, AuthorID int REFERENCES Authors(AuthorID) ON DELETE CASCADE, Title ntext, Cover image)",
				"CREATE INDEX IX_Title ON Books (AuthorID DESC)",
				"INSERT INTO Authors VALUES (1, 'Iris')", "INSERT INTO Authors VALUES (2, 'Omar')",
				"INSERT INTO Books VALUES (5, 1, 'First', x'00FF10')", "INSERT INTO Books VALUES (4, 2, 'Second', NULL)" })
				new SqlCeCommand(sql, conn).ExecuteNonQuery();
			conn.Close();
		}

		/// <summary>
		/// Runs DataMigrationWizard.exe under Mono in folder dir with no input; gives its exit code and
		/// output. Paths are given relative to dir: the program reads an argument that starts with '/' as
		/// an option.
		/// </summary>
		public static (int code, string output) Run(string dir, params string[] args)
		{
			string exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DataMigrationWizard.exe");
			// Each argument is wrapped in quotes so that paths and connection strings containing
			// spaces stay single arguments.
			var psi = new ProcessStartInfo("mono", "\"" + exe + "\" " + string.Join(" ", args.Select(a => "\"" + a + "\"")))
			{
				UseShellExecute = false, WorkingDirectory = dir, RedirectStandardOutput = true, RedirectStandardError = true, RedirectStandardInput = true
			};
			using (Process p = Process.Start(psi))
			{
				// Closing standard input gives the program end of input at once, so anything that
				// reads from it does not wait.
				p.StandardInput.Close();
				// Standard output is read to its end before standard error, and the two are joined
				// into one string.
				string output = p.StandardOutput.ReadToEnd() + p.StandardError.ReadToEnd();
				// After 60 seconds the process is killed, and its output so far goes into the
				// TimeoutException.
				if (!p.WaitForExit(60000)) { p.Kill(); throw new TimeoutException(output); }
				return (p.ExitCode, output);
			}
		}
	}
}
