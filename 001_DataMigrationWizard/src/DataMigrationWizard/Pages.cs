/*
 * Builds the wizard pages that collect the migration settings and then run the migration. Each
 * page takes the MainForm that owns it, writes what the user enters into that form's properties
 * from change handlers, and calls CheckPageSettings so the form re-reads the IPage button flags.
 * Choices on an earlier page shape later ones: the source kind picked on step 1 decides which
 * inputs step 2 shows and what enables its Next. Step 5 starts the migration in InitPage on a
 * worker thread and turns the engine's callbacks into UI updates through BeginInvoke.
 */
using System;
using System.Drawing;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using Extra;

namespace DataMigrationWizard
{
	/// <summary>Step 1: the kind of source database.</summary>
	public class PageStep1 : UserControl, IPage
	{
		private readonly MainForm parent;
		/// <summary>
		/// The index of each radio button is cast straight to MigrationType, so the text order must
		/// follow the enum: index 1 gives MigrationType.SQL and index 3 gives SqlServerCe.
		/// </summary>
		internal readonly RadioButton[] kinds = new RadioButton[4];

		public PageStep1(MainForm parent)
		{
			this.parent = parent;
			string[] texts = { "VistaDB database file", "SQL Server database", "Access database", "SQL Server CE database file" };
			for (int i = 0; i < kinds.Length; i++)
			{
				// All iterations of a for loop share one variable, so each handler needs its own
				// copy. Without it, every handler would index kinds with 4 and throw.
				int kind = i;
				// Only the first button starts checked, which matches the VistaDB default that
				// MainForm sets for MT.
				kinds[i] = new RadioButton { Text = texts[i], Bounds = new Rectangle(24, 24 + 30 * i, 400, 24), Checked = i == 0 };
				// CheckedChanged also fires on the button that loses its check, so only the newly
				// checked button writes MT.
				kinds[i].CheckedChanged += (s, e) => { if (kinds[kind].Checked) parent.MT = (MigrationType)kind; };
				Controls.Add(kinds[i]);
			}
		}

		public string OperationName { get { return "Choose the type of the source database"; } }
		public string StepName { get { return "1"; } }
		public bool IsNextEnabled { get { return true; } }
		public bool IsBackEnabled { get { return false; } }
		public bool IsFinishEnabled { get { return false; } }
		public bool IsCancelEnabled { get { return true; } }
		public void InitPage() { }
	}

	/// <summary>Step 2: the source: a file with its password (and cypher), or a connection string.</summary>
	public class PageStep2 : UserControl, IPage
	{
		private readonly MainForm parent;
		internal readonly TextBox txtFile = new TextBox();
		internal readonly TextBox txtPassword = new TextBox { UseSystemPasswordChar = true };
		internal readonly NumericUpDown nudCypher = new NumericUpDown { Maximum = 100 };
		internal readonly TextBox txtConnection = new TextBox();
		internal readonly CheckBox chkOleHeaders = new CheckBox { Text = "Remove OLE headers from pictures" };
		private readonly Panel panelFile = new Panel { Bounds = new Rectangle(0, 0, 700, 140) };
		private readonly Panel panelConnection = new Panel { Bounds = new Rectangle(0, 0, 700, 140) };
		private readonly Label lblCypher = new Label { Text = "Cypher:", Bounds = new Rectangle(24, 88, 100, 20) };

		public PageStep2(MainForm parent)
		{
			this.parent = parent;
			var browse = new Button { Text = "Browse...", Bounds = new Rectangle(560, 22, 80, 24) };
			browse.Click += (s, e) =>
			{
				// The filter is chosen when the button is clicked, so it follows the kind picked
				// on step 1.
				using (var dlg = new OpenFileDialog { Filter = parent.MT == MigrationType.SqlServerCe ? "SQL Server CE (*.sdf)|*.sdf|All files|*.*" : "VistaDB (*.vdb)|*.vdb*|All files|*.*" })
					if (dlg.ShowDialog() == DialogResult.OK) txtFile.Text = dlg.FileName;
			};
			txtFile.Bounds = new Rectangle(124, 24, 430, 20);
			txtPassword.Bounds = new Rectangle(124, 56, 200, 20);
			nudCypher.Bounds = new Rectangle(124, 88, 80, 20);
			panelFile.Controls.AddRange(new Control[] { new Label { Text = "Database file:", Bounds = new Rectangle(24, 26, 100, 20) }, txtFile, browse,
				new Label { Text = "Password:", Bounds = new Rectangle(24, 58, 100, 20) }, txtPassword, lblCypher, nudCypher });
			txtConnection.Bounds = new Rectangle(124, 24, 516, 20);
			chkOleHeaders.Bounds = new Rectangle(124, 56, 400, 24);
			panelConnection.Controls.AddRange(new Control[] { new Label { Text = "Connection:", Bounds = new Rectangle(24, 26, 100, 20) }, txtConnection, chkOleHeaders });
			Controls.AddRange(new Control[] { panelFile, panelConnection });
			// Every edit copies all five values, so after any change MainForm holds the page's
			// full current state. Until the first edit, the MainForm properties keep whatever they
			// had.
			EventHandler changed = (s, e) =>
			{
				parent.SourceDatabase = txtFile.Text;
				parent.SourcePassword = txtPassword.Text;
				parent.Cypher = (int)nudCypher.Value;
				parent.ConnectionString = txtConnection.Text;
				parent.RemoveOLEHeaders = chkOleHeaders.Checked;
				// Refreshes Next, whose rule reads the controls directly.
				parent.CheckPageSettings();
			};
			foreach (Control c in new Control[] { txtFile, txtPassword, nudCypher, txtConnection }) c.TextChanged += changed;
			chkOleHeaders.CheckedChanged += changed;
		}

		/// <summary>
		/// VistaDB and SQL Server CE sources are files; every other kind, including Access, is read
		/// through a connection string.
		/// </summary>
		private bool UsesFile { get { return parent.MT == MigrationType.VistaDB || parent.MT == MigrationType.SqlServerCe; } }

		public string OperationName { get { return "Choose the source database"; } }
		public string StepName { get { return "2"; } }
		/// <summary>
		/// The file must exist at the moment of the check, and a connection string only has to
		/// contain something other than whitespace; nothing here tries to connect.
		/// </summary>
		public bool IsNextEnabled { get { return UsesFile ? File.Exists(txtFile.Text) : txtConnection.Text.Trim().Length > 0; } }
		public bool IsBackEnabled { get { return true; } }
		public bool IsFinishEnabled { get { return false; } }
		public bool IsCancelEnabled { get { return true; } }

		public void InitPage()
		{
			// Runs on each visit because the kind may change after Back. Both panels share the
			// same bounds, so only one of them is shown.
			panelFile.Visible = UsesFile;
			panelConnection.Visible = !UsesFile;
			// The cypher field applies only to VistaDB files, so it is hidden for SQL Server CE.
			lblCypher.Visible = nudCypher.Visible = parent.MT == MigrationType.VistaDB;
		}
	}

	/// <summary>Step 3: the destination file and how the data goes into it.</summary>
	public class PageStep3 : UserControl, IPage
	{
		private readonly MainForm parent;
		internal readonly TextBox txtFile = new TextBox();
		internal readonly TextBox txtPassword = new TextBox { UseSystemPasswordChar = true };
		internal readonly NumericUpDown nudCodePage = new NumericUpDown { Maximum = 65535 };
		internal readonly CheckBox chkUnicode = new CheckBox { Text = "Store characters as Unicode" };
		internal readonly CheckBox chkAppend = new CheckBox { Text = "Append the data to an existing database" };
		internal readonly NumericUpDown nudLcid = new NumericUpDown { Maximum = 0x7FFFFFFF };
		internal readonly TextBox txtScript = new TextBox();

		public PageStep3(MainForm parent)
		{
			this.parent = parent;
			// These values are seeded before the change handler is attached, so the assignments do
			// not write back into MainForm.
			nudCodePage.Value = parent.CodePage;
			nudLcid.Value = parent.DestDatabaseLcid;
			var browse = new Button { Text = "Browse...", Bounds = new Rectangle(560, 22, 80, 24) };
			browse.Click += (s, e) =>
			{
				// OverwritePrompt is off because an existing file is a valid destination when data
				// is appended.
				using (var dlg = new SaveFileDialog { Filter = "VistaDB (*.vdb3)|*.vdb3|All files|*.*", OverwritePrompt = false })
					if (dlg.ShowDialog() == DialogResult.OK) txtFile.Text = dlg.FileName;
			};
			var browseScript = new Button { Text = "Browse...", Bounds = new Rectangle(560, 214, 80, 24) };
			browseScript.Click += (s, e) =>
			{
				using (var dlg = new SaveFileDialog { Filter = "Migration script (*.vdm)|*.vdm|All files|*.*", OverwritePrompt = false })
					if (dlg.ShowDialog() == DialogResult.OK) txtScript.Text = dlg.FileName;
			};
			txtFile.Bounds = new Rectangle(144, 24, 410, 20);
			txtPassword.Bounds = new Rectangle(144, 56, 200, 20);
			nudCodePage.Bounds = new Rectangle(144, 88, 100, 20);
			chkUnicode.Bounds = new Rectangle(144, 116, 300, 24);
			chkAppend.Bounds = new Rectangle(144, 144, 300, 24);
			nudLcid.Bounds = new Rectangle(144, 184, 100, 20);
			txtScript.Bounds = new Rectangle(144, 216, 410, 20);
			Controls.AddRange(new Control[] {
				new Label { Text = "Destination file:", Bounds = new Rectangle(24, 26, 120, 20) }, txtFile, browse,
				new Label { Text = "Password:", Bounds = new Rectangle(24, 58, 120, 20) }, txtPassword,
				new Label { Text = "Code page:", Bounds = new Rectangle(24, 90, 120, 20) }, nudCodePage, chkUnicode, chkAppend,
				new Label { Text = "Locale (LCID):", Bounds = new Rectangle(24, 186, 120, 20) }, nudLcid,
				new Label { Text = "Migration script:", Bounds = new Rectangle(24, 218, 120, 20) }, txtScript, browseScript });
			// As on step 2, each edit copies every value into MainForm. The casts from decimal fit
			// because both maximums are within int range.
			EventHandler changed = (s, e) =>
			{
				parent.DestinationDatabase = txtFile.Text;
				parent.DestinationPassword = txtPassword.Text;
				parent.CodePage = (int)nudCodePage.Value;
				parent.UseUnicode = chkUnicode.Checked;
				parent.uppendData = chkAppend.Checked;
				parent.DestDatabaseLcid = (int)nudLcid.Value;
				parent.VDMFileName = txtScript.Text;
				parent.CheckPageSettings();
			};
			foreach (Control c in new Control[] { txtFile, txtPassword, nudCodePage, nudLcid, txtScript }) c.TextChanged += changed;
			chkUnicode.CheckedChanged += changed;
			chkAppend.CheckedChanged += changed;
		}

		public string OperationName { get { return "Choose the destination database"; } }
		public string StepName { get { return "3"; } }
		/// <summary>
		/// The destination only has to be named; it need not exist yet.
		/// </summary>
		public bool IsNextEnabled { get { return txtFile.Text.Trim().Length > 0; } }
		public bool IsBackEnabled { get { return true; } }
		public bool IsFinishEnabled { get { return false; } }
		public bool IsCancelEnabled { get { return true; } }
		public void InitPage() { }
	}

	/// <summary>Step 5: runs the migration with its progress and messages; Finish once it ends.</summary>
	public class PageStep5 : UserControl, IPage
	{
		private readonly MainForm parent;
		internal readonly ProgressBar progressBar = new ProgressBar { Bounds = new Rectangle(24, 24, 616, 20) };
		internal readonly Label labelStatus = new Label { Bounds = new Rectangle(24, 50, 616, 20) };
		internal readonly ListBox listMessages = new ListBox { Bounds = new Rectangle(24, 76, 616, 300) };
		/// <summary>
		/// running is true from InitPage until the worker's final report, and finished is set only
		/// when the migration ended without an exception. Together they drive the button rules:
		/// Back only after a failure, Finish only after success, and Cancel whenever nothing is
		/// running.
		/// </summary>
		private bool running, finished;

		public PageStep5(MainForm parent)
		{
			this.parent = parent;
			Controls.AddRange(new Control[] { progressBar, labelStatus, listMessages });
		}

		public string OperationName { get { return "Migrating the data"; } }
		public string StepName { get { return "5"; } }
		public bool IsNextEnabled { get { return false; } }
		public bool IsBackEnabled { get { return !running && !finished; } }
		public bool IsFinishEnabled { get { return finished; } }
		public bool IsCancelEnabled { get { return !running; } }

		/// <summary>The migration runs on a worker thread; its reports come back on the UI thread.</summary>
		public void InitPage()
		{
			// State is set before the thread starts. ShowPage calls CheckPageSettings straight
			// after InitPage, so Back and Cancel are disabled at once.
			listMessages.Items.Clear();
			running = true;
			finished = false;
			DataMigrationEngine engine = parent.Engine;
			new Thread(() =>
			{
				Exception error = null;
				try
				{
					// Each callback runs on the worker and posts its update to the UI thread.
					// Progress is clamped to the bar's 0 to 100 range, so 130 shows as 100 and -5
					// as 0.
					engine.GenerateDestinationDatabase(
						m => BeginInvoke(new MethodInvoker(() => listMessages.Items.Add(m))),
						p => BeginInvoke(new MethodInvoker(() => progressBar.Value = Math.Max(0, Math.Min(100, p)))),
						t => BeginInvoke(new MethodInvoker(() => labelStatus.Text = t)));
				}
				catch (Exception e)
				{
					error = e;
				}
				// This is posted after the engine returns, so it runs behind any updates already
				// queued. A failure leaves finished false, so Back and Cancel come back and the
				// error box opens with the form as owner.
				BeginInvoke(new MethodInvoker(() =>
				{
					running = false;
					finished = error == null;
					parent.CheckPageSettings();
					if (error != null) VistaDBErrorBox.Show(error, parent, "Migration failed");
				}));
			}) { IsBackground = true }.Start();
		}
	}
}
