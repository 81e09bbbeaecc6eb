/*
 * Drives MainForm in-process as a user would: it sets control contents and clicks buttons through
 * PerformClick, then checks button states, the form's properties and the destination database.
 * Work that the form runs on worker threads reports back only through the message queue, so the
 * tests pump messages with Pump until the expected state appears. Controls on the fourth page are
 * reached by field name through reflection. Each test gets its own temporary folder, which Dispose
 * deletes.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Data;
using System.Windows.Forms;
using Extra;
using VistaDB.DDA;
using VistaDB.Diagnostic;
using Xunit;

namespace DataMigrationWizard.Tests
{
	/// <summary>The wizard driven page by page, as a user clicks through it.</summary>
	public class WizardTests : IDisposable
	{
		private readonly string dir = Sources.NewFolder();

		public void Dispose() { Directory.Delete(dir, true); }

		private string F(string name) { return Path.Combine(dir, name); }

		/// <summary>
		/// Processes queued UI messages every 20 ms until the condition holds. Without this,
		/// BeginInvoke calls from worker threads would never run and the condition would not
		/// change. It gives up after 60 seconds with a TimeoutException.
		/// </summary>
		private static void Pump(Func<bool> until)
		{
			var sw = Stopwatch.StartNew();
			while (!until())
			{
				Application.DoEvents();
				Thread.Sleep(20);
				if (sw.Elapsed.TotalSeconds > 60) throw new TimeoutException();
			}
		}

		/// <summary>
		/// Reads a non-public instance field by name, for controls that are not exposed as
		/// internal.
		/// </summary>
		private static T Field<T>(object o, string name)
		{
			return (T)o.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(o);
		}

		/// <summary>Steps 1-3 for a VistaDB source; Next on step 3 starts the load of step 4.</summary>
		private MainForm Drive(string password)
		{
			var form = new MainForm();
			form.Show();
			// Back starts disabled on the first page.
			Assert.False(form.btnBack.Enabled);
			form.btnNext.PerformClick();
			var p2 = (PageStep2)form.CurrentPage;
			// Next stays off on step 2 until the file exists, and on step 3 until a destination is
			// named.
			Assert.False(form.btnNext.Enabled);
			p2.txtFile.Text = F("old.vdb");
			p2.txtPassword.Text = password;
			form.btnNext.PerformClick();
			var p3 = (PageStep3)form.CurrentPage;
			Assert.False(form.btnNext.Enabled);
			p3.txtFile.Text = F("new.vdb3");
			// Leaving step 3 forward resets StructureLoaded before the fourth page opens.
			form.btnNext.PerformClick();
			Assert.IsType<PageStep4>(form.CurrentPage);
			return form;
		}

		[Fact]
		public void MigrationDrivenPageByPageWithAColumnUncheckedAndOneRenamed()
		{
			Sources.MakeVistaDB(F("old.vdb"), "pw");
			MainForm form = Drive("pw");
			// Next becoming enabled on the fourth page is the sign that the structure has loaded.
			Pump(() => form.btnNext.Enabled);

			var lvColumns = Field<ListView>(form.CurrentPage, "lvColumns");
			// The third column of the first table is unchecked. Then table 1, Orders, is selected
			// so that its first constraint can be unchecked, and the result has no constraints on
			// Orders.
			lvColumns.Items[2].Checked = false;
			var lvTables = Field<ListView>(form.CurrentPage, "lvTables");
			lvTables.FocusedItem = lvTables.Items[1];
			lvTables.Items[1].Selected = true;
			Field<ListView>(form.CurrentPage, "lvConstraints").Items[0].Checked = false;
			// Column 1 of table 0 is Customers.Name; accepting the dialog with a new name renames
			// it in the destination.
			using (var edit = new ColumnEditForm(form.Engine.SourceDbStructure[0].Columns[1], form.Engine.DestinationDbStructure[0].Columns[1]))
			{
				edit.Show();
				edit.txtName.Text = "FullName";
				((Button)edit.AcceptButton).PerformClick();
			}
			form.btnNext.PerformClick();
			var p5 = (PageStep5)form.CurrentPage;
			// Finish is enabled only after the migration has succeeded.
			Pump(() => form.btnFinish.Enabled);
			Assert.Contains("Table Customers: 2 row(s) migrated.", p5.listMessages.Items.Cast<string>());
			form.btnFinish.PerformClick();
			// Finish closes the form, and a closed non-modal form is disposed.
			Assert.True(form.IsDisposed);

			IVistaDBDatabase db = VistaDBEngine.OpenDatabase(F("new.vdb3"), null, 0);
			IVistaDBTableSchema t = db.TableSchema("Customers");
			Assert.Equal(new[] { "ID", "FullName" }, Enumerable.Range(0, t.ColumnCount).Select(i => t[i].Name));
			using (IVistaDBTable rows = db.OpenTable("Customers", false, true))
				Assert.Equal("Ann Lee", rows.Get(1).Value);
			Assert.Empty(db.TableSchema("Orders").Constraints);
			db.Close();
		}

		[Fact]
		public void ViewIsEditedInItsPanelAndSelectionButtonsApplyToAll()
		{
			Sources.MakeVistaDB(F("old.vdb"), "pw");
			MainForm form = Drive("pw");
			Pump(() => form.btnNext.Enabled);
			var lvTables = Field<ListView>(form.CurrentPage, "lvTables");
			// The selection buttons act on views too, not only on tables.
			Field<Button>(form.CurrentPage, "btnUnselectAll").PerformClick();
			Assert.False(form.Engine.DestinationDbStructure[0].Checked || form.Engine.DestinationDbStructure.Views[0].Checked);
			Field<Button>(form.CurrentPage, "btnSelectAll").PerformClick();
			Assert.True(form.Engine.DestinationDbStructure[1].Checked && form.Engine.DestinationDbStructure.Views[0].Checked);

			// Item 2 follows the two tables and is the view; selecting it shows the view panel
			// filled with the view's name.
			lvTables.FocusedItem = lvTables.Items[2];
			lvTables.Items[2].Selected = true;
			var view = Field<ViewProperties>(form.CurrentPage, "viewWnd");
			Assert.True(view.Visible);
			Assert.Equal("BigOrders", view.txtNewName.Text);
			view.txtNewName.Text = "LargeOrders";
			view.txtNewDesc.Text = "over ten";

			form.btnNext.PerformClick();
			Pump(() => form.btnFinish.Enabled);
			form.btnFinish.PerformClick();
			IVistaDBDatabase db = VistaDBEngine.OpenDatabase(F("new.vdb3"), null, 0);
			var views = new DataTable();
			// GetViews() returns one row per view, read here by column: 0 is the name and 2 the
			// description.
			new VistaDB.Provider.VistaDBDataAdapter("SELECT * FROM GetViews()", new VistaDB.Provider.VistaDBConnection(db)).Fill(views);
			Assert.Equal("LargeOrders", views.Rows[0][0]);
			Assert.Equal("over ten", views.Rows[0][2]);
			db.Close();
		}

		[Fact]
		public void SourceAndDestinationPagesAskForWhatEachKindNeeds()
		{
			// An empty file is enough, because step 2 only checks that the file exists.
			File.WriteAllText(F("books.sdf"), "");
			var form = new MainForm();
			form.Show();
			((PageStep1)form.CurrentPage).kinds[3].Checked = true;
			form.btnNext.PerformClick();
			var p2 = (PageStep2)form.CurrentPage;
			Assert.True(p2.txtFile.Visible);
			Assert.False(p2.nudCypher.Visible);
			Assert.False(form.btnNext.Enabled);
			p2.txtFile.Text = F("books.sdf");
			Assert.True(form.btnNext.Enabled);
			Assert.Equal(MigrationType.SqlServerCe, form.MT);

			// Back returns to the same PageStep1 and PageStep2 instances, so p2 is still valid
			// after Next.
			form.btnBack.PerformClick();
			((PageStep1)form.CurrentPage).kinds[1].Checked = true;
			form.btnNext.PerformClick();
			// With a server source, InitPage hides the file panel, so the file box is not visible
			// and the connection string decides Next.
			Assert.False(p2.txtFile.Visible);
			Assert.False(form.btnNext.Enabled);
			p2.txtConnection.Text = "Server=db;Database=shop";
			p2.chkOleHeaders.Checked = true;
			Assert.True(form.btnNext.Enabled);
			Assert.Equal(new object[] { MigrationType.SQL, "Server=db;Database=shop", true }, new object[] { form.MT, form.ConnectionString, form.RemoveOLEHeaders });

			form.btnNext.PerformClick();
			var p3 = (PageStep3)form.CurrentPage;
			Assert.False(form.btnNext.Enabled);
			p3.txtFile.Text = F("shop.vdb3");
			p3.chkUnicode.Checked = true;
			p3.chkAppend.Checked = true;
			// Every control edit flows into MainForm through the page's change handler.
			p3.nudCodePage.Value = 1250;
			p3.txtScript.Text = F("shop.vdm");
			Assert.True(form.btnNext.Enabled);
			Assert.Equal(new object[] { F("shop.vdb3"), true, true, 1250, F("shop.vdm") },
				new object[] { form.DestinationDatabase, form.UseUnicode, form.uppendData, form.CodePage, form.VDMFileName });
			form.Close();
		}

		[Fact]
		public void WrongPasswordAsksToGoBack()
		{
			Sources.MakeVistaDB(F("old.vdb"), "pw");
			string boxText = null;
			// A WinForms timer runs on the UI thread while messages are pumped, so it can find and
			// close each open error box and record its title.
			var closer = new System.Windows.Forms.Timer { Interval = 50 };
			closer.Tick += (s, e) =>
			{
				foreach (Form f in Application.OpenForms.OfType<VistaDBErrorBox>().ToList())
				{
					boxText = f.Text;
					f.Close();
				}
			};
			closer.Start();
			MainForm form = Drive("nope");
			Label status = Field<Label>(form.CurrentPage, "labelStatus");
			Pump(() => boxText != null);
			closer.Dispose();
			Assert.Equal("Loading the database structure", boxText);
			// The page's status label carries the message shown after a failed load.
			Assert.Equal("The password you have entered is invalid.  Please press Back and try again.", status.Text);
			// Once the load ends, Back is enabled and Next is not.
			Pump(() => form.btnBack.Enabled);
			Assert.False(form.btnNext.Enabled);
			form.Close();
		}

		[Fact]
		public void ErrorBoxCopiesItsText()
		{
			var ex = new Exception("Migration failed", new VistaDBException(176, "The password is not valid."));
			// The error box constructor and GenerateTextToClipBoard are non-public, so both are
			// reached through reflection.
			var box = (Form)typeof(VistaDBErrorBox).GetConstructor(BindingFlags.NonPublic | BindingFlags.Instance, null, new[] { typeof(Exception), typeof(string) }, null)
				.Invoke(new object[] { ex, "Load" });
			box.Show();
			string text = (string)typeof(VistaDBErrorBox).GetMethod("GenerateTextToClipBoard", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(box, null);
			string d = "------------------------------", n = Environment.NewLine;
			// The copied text opens with the title and the message between dashed separators,
			// includes the inner exception's message, and ends with the buttons section.
			Assert.StartsWith("TITLE: Load" + n + d + n + n + "Migration failed" + n + n + d + n, text);
			Assert.Contains("The password is not valid." + n, text);
			Assert.EndsWith(d + n + "BUTTONS:" + n + n + "OK" + n + d, text);
			box.Close();
		}
	}
}
