/*
 * Runs the built TRInstall.exe as a child mono process in three tests: the TRunner run check,
 * migration of an old VistaDB database, and an install followed by an uninstall. The constructor
 * gives each test its own home folder and creates the install, menu, Desktop, Quick Launch and
 * inst/DMW folders in it; Dispose deletes the whole home. Start sets the child's environment so
 * that Mono's per-user folders and registry fall inside that home, which lets the tests check
 * shortcuts and the Run value as files. RunInstaller fails the test if the process is still open
 * after a minute. The tests that expect a message box check the opposite: that the process has not
 * ended within a short wait.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using VistaDB;
using VistaDB.DDA;
using Xunit;

namespace TRInstall.Tests
{
	/// <summary>
	/// Runs the built TRInstall.exe under Mono as a user does, with HOME in a temporary folder so
	/// that AppData, the Desktop and Mono's registry are the test's own.
	/// </summary>
	public class InstallTests : IDisposable
	{
		/// <summary>
		/// The "N" format gives the GUID as 32 hex digits without dashes, so each test instance
		/// gets a new folder name.
		/// </summary>
		private readonly string home = Path.Combine(Path.GetTempPath(), "trinst" + Guid.NewGuid().ToString("N"));
		private readonly string inst, menu, desktop, quickLaunch, runKey;

		public InstallTests()
		{
			inst = Path.Combine(home, "inst");
			menu = Path.Combine(home, "menu");
			desktop = Path.Combine(home, "Desktop");
			quickLaunch = Path.Combine(home, ".config", "Microsoft", "Internet Explorer", "Quick Launch");
			// The file in which Mono's registry keeps the values of HKCU's Run key; RunValue reads
			// the TRunner entry from it.
			runKey = Path.Combine(home, ".mono", "registry", "CurrentUser", "software", "microsoft", "windows", "currentversion", "run", "values.xml");
			foreach (string d in new[] { inst, menu, desktop, quickLaunch, Path.Combine(inst, "DMW") })
				Directory.CreateDirectory(d);
		}

		public void Dispose()
		{
			Directory.Delete(home, true);
		}

		private Process Start(string fileName, string args)
		{
			var psi = new ProcessStartInfo(fileName, args) { UseShellExecute = false };
			psi.EnvironmentVariables["HOME"] = home;
			// Lets Mono find files whatever their case and whatever the '\' separators in the
			// installer's paths; the installer's own paths contain '\', as the TargetPath and Run
			// value checks show.
			psi.EnvironmentVariables["MONO_IOMAP"] = "all";
			// Mono takes the migration tool's folder from its path only with '/', so it is named here.
			psi.EnvironmentVariables["MONO_PATH"] = Path.Combine(inst, "DMW");
			// Without XDG_CONFIG_HOME, Mono falls back to HOME/.config for per-user folders, which
			// is where quickLaunch and the TaskRunner logs folder are looked for.
			psi.EnvironmentVariables.Remove("XDG_CONFIG_HOME");
			return Process.Start(psi);
		}

		private void RunInstaller(string args)
		{
			string exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TRInstall.exe");
			using (Process p = Start("mono", "\"" + exe + "\" " + args))
			{
				// An installer still waiting on a message box never exits, so it is killed first;
				// otherwise it would outlive the test and keep files in home open for Dispose.
				bool done = p.WaitForExit(60000);
				if (!done) p.Kill();
				Assert.True(done, "TRInstall " + args + " did not end (a message box is open)");
			}
		}

		private string RunValue()
		{
			// Gives null when no value named TRunner is present; the file itself has to exist,
			// since XDocument.Load throws on a missing file.
			XElement value = XDocument.Load(runKey).Root.Elements("value").FirstOrDefault(v => (string)v.Attribute("name") == "TRunner");
			return value == null ? null : value.Value;
		}

		[Fact]
		public void RunCheckWarnsOnlyWhileTRunnerRuns()
		{
			// With no TRunner process, the check has to end without a box, within RunInstaller's
			// one-minute limit.
			RunInstaller("/trrunchk");

			string fake = Path.Combine(home, "TRunner");
			// A copy of sleep named TRunner, run for 60 seconds, shows up in the process list
			// under that name.
			File.Copy("/bin/sleep", fake);
			using (Process runner = Start(fake, "60"))
			using (Process check = Start("mono", "\"" + Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TRInstall.exe") + "\" /trrunchk"))
			{
				// Ending within 5 seconds would mean that no warning box is waiting.
				bool ended = check.WaitForExit(5000);
				if (!ended) check.Kill();
				runner.Kill();
				Assert.False(ended, "the warning box should wait for OK while TRunner runs");
			}
		}

		[Fact]
		public void InstallMigratesTheOldDatabase()
		{
			// Only the tool itself, tool[0], is copied now; its libraries follow only after the
			// failed first run.
			string[] tool = { "DataMigrationWizard.exe", "VistaDB.dll", "System.Data.SqlServerCe.dll", "System.Data.SQLite.dll", "System.Data.SQLite.dll.config" };
			File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, tool[0]), Path.Combine(inst, "DMW", tool[0]));
			// The old database: table tblTS with one NVarChar(50) column holding the single row
			// "Backup".
			IVistaDBDatabase db = VistaDBEngine.CreateDatabase(Path.Combine(inst, "TRunner.vdb"), null, 1033, false, "", 4);
			IVistaDBTableSchema schema = db.NewTable("tblTS");
			schema.AddColumn("ItmNm", VistaDBType.NVarChar, 50, 0);
			db.CreateTable(schema);
			using (IVistaDBTable t = db.OpenTable("tblTS", false, false)) { t.Insert(); t.Put(0, "Backup"); t.Post(); }
			db.Close();

			// Without its libraries the tool fails: the install stops with a message and the old database stays.
			using (Process p = Start("mono", "\"" + Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TRInstall.exe") + "\" /install /0 /0 /0 /0 \"" + inst + ";\""))
			{
				bool ended = p.WaitForExit(15000);
				if (!ended) p.Kill();
				Assert.False(ended, "the failed migration should be reported in a box");
			}
			Assert.True(File.Exists(Path.Combine(inst, "TRunner.vdb")));
			foreach (string f in tool.Skip(1))
				File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, f), Path.Combine(inst, "DMW", f));

			RunInstaller("/install /0 /0 /0 /0 \"" + inst + ";\"");

			// After a successful migration only the migrated file stays in inst, and the DMW
			// folder is gone as well.
			Assert.Equal(new[] { "TRunner.vdb3" }, Directory.GetFiles(inst).Select(Path.GetFileName));
			Assert.Empty(Directory.GetDirectories(inst));
			db = VistaDBEngine.OpenDatabase(Path.Combine(inst, "TRunner.vdb3"), null, 0);
			using (IVistaDBTable t = db.OpenTable("tblTS", false, true))
				Assert.Equal("Backup", t.Get(0).Value);
			db.Close();
		}

		[Fact]
		public void InstallThenUninstall()
		{
			// Files that the install is expected to remove, together with keep.txt and
			// TRunner.vdb3, which it has to leave in place.
			foreach (string f in new[] { "TRunner.vdc", "old.dat", "trunner.cfg", "TRInstall.exe", "keep.txt", "TRunner.vdb3" })
				File.WriteAllText(Path.Combine(inst, f), "x");
			File.WriteAllText(Path.Combine(inst, "DMW", "DataMigrationWizard.exe"), "x");

			RunInstaller("/install /1 /1 /1 /0 \"" + inst + ";" + menu + "\"");

			// The ordinal sort puts "TRunner.vdb3" first, because 'T' (0x54) comes before 'k'
			// (0x6B).
			Assert.Equal(new[] { "TRunner.vdb3", "keep.txt" }, Directory.GetFiles(inst).Select(Path.GetFileName).OrderBy(f => f, StringComparer.Ordinal));
			Assert.False(Directory.Exists(Path.Combine(inst, "DMW")));
			Assert.Equal("\"" + inst + "\\TRunner.exe\"", RunValue());
			string menuDir = Path.Combine(menu, "TaskRunner");
			foreach (string link in new[] { Path.Combine(desktop, "TaskRunner.lnk"), Path.Combine(quickLaunch, "TaskRunner.lnk"), Path.Combine(menuDir, "TaskRunner.lnk") })
				Assert.Contains("TargetPath=" + inst + "\\TRunner.exe", File.ReadAllText(link));
			Assert.Contains("TargetPath=" + inst + "\\trhelp.html", File.ReadAllText(Path.Combine(menuDir, "Offline Help.lnk")));
			Assert.Contains("TargetPath=http", File.ReadAllText(Path.Combine(menuDir, "Online Help.lnk")));

			// A log file in the application's data folder, so that the uninstall is shown to
			// remove per-user data too.
			string appData = Path.Combine(home, ".config", "TaskRunner", "logs");
			Directory.CreateDirectory(appData);
			File.WriteAllText(Path.Combine(appData, "TskSch.log"), "x");

			RunInstaller("/uninstall \"" + inst + ";" + menu + "\"");

			Assert.Null(RunValue());
			Assert.False(Directory.Exists(menuDir));
			Assert.False(File.Exists(Path.Combine(desktop, "TaskRunner.lnk")));
			Assert.False(File.Exists(Path.Combine(quickLaunch, "TaskRunner.lnk")));
			Assert.False(Directory.Exists(Path.Combine(home, ".config", "TaskRunner")));
			Assert.False(Directory.Exists(inst));
		}
	}
}
