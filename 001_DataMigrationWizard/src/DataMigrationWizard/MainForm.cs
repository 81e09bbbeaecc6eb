/*
 * Hosts a five-page wizard and keeps the settings that its pages fill in. The pages are built once
 * in the constructor and reused, so a page keeps its controls' contents when the user goes Back
 * and returns. ShowPage swaps the visible page, runs its InitPage and then CheckPageSettings,
 * which asks the page through IPage which buttons to enable. Pages write their input into this
 * form's properties and call CheckPageSettings after each edit. Work on worker threads reports
 * back with BeginInvoke, because controls may only be touched from the UI thread.
 */
using System;
using System.Drawing;
using System.Globalization;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using DataMigrationWizard.Properties;
using Extra;

namespace DataMigrationWizard
{
	/// <summary>
	/// The wizard's frame: a header from the current page's OperationName and StepName, the page, and
	/// Back/Next/Finish/Cancel enabled as the page says. It holds what the pages collect.
	/// </summary>
	public class MainForm : Form
	{
		/// <summary>
		/// Reused page instances in step order. current indexes into this array and CurrentPage
		/// casts that entry, so every page must implement IPage.
		/// </summary>
		private readonly Control[] pages;
		private int current;
		private readonly Label labelOperation = new Label();
		private readonly Label labelStep = new Label();
		private readonly Panel content = new Panel();
		internal readonly Button btnBack = new Button();
		internal readonly Button btnNext = new Button();
		internal readonly Button btnFinish = new Button();
		internal readonly Button btnCancel = new Button();

		public MainForm()
		{
			// These defaults are set before the pages are created, because PageStep3's constructor
			// copies CodePage and DestDatabaseLcid into its numeric fields.
			MT = MigrationType.VistaDB;
			CodePage = Encoding.Default.CodePage;
			DestDatabaseLcid = CultureInfo.CurrentCulture.LCID;

			Text = "Data Migration Wizard";
			ClientSize = new Size(720, 520);
			StartPosition = FormStartPosition.CenterScreen;

			var header = new Panel { Dock = DockStyle.Top, Height = 64, BackColor = Color.White };
			header.Controls.Add(new PictureBox { Image = Resources.Logo, Dock = DockStyle.Right, Width = 64, SizeMode = PictureBoxSizeMode.CenterImage });
			labelOperation.SetBounds(12, 10, 600, 22);
			labelOperation.Font = new Font(Font, FontStyle.Bold);
			labelStep.SetBounds(12, 36, 600, 20);
			header.Controls.AddRange(new Control[] { labelOperation, labelStep });

			var bottom = new Panel { Dock = DockStyle.Bottom, Height = 44, Width = 720 };
			// Four 80-pixel buttons on an 88-pixel pitch end near the right edge: x starts at 720
			// - 352 = 368, giving 368, 456, 544 and 632, and the last button ends at 712.
			int x = 720 - 4 * 88;
			foreach (Button b in new[] { btnBack, btnNext, btnFinish, btnCancel })
			{
				b.SetBounds(x, 10, 80, 24);
				b.Anchor = AnchorStyles.Right | AnchorStyles.Bottom;
				bottom.Controls.Add(b);
				x += 88;
			}
			btnBack.Text = "< &Back";
			btnNext.Text = "&Next >";
			btnFinish.Text = "&Finish";
			btnCancel.Text = "Cancel";
			// No bounds check is needed here, because CheckPageSettings disables Back on the first
			// page.
			btnBack.Click += (s, e) => ShowPage(current - 1);
			btnNext.Click += (s, e) => Next();
			btnFinish.Click += (s, e) => Close();
			btnCancel.Click += (s, e) => Close();

			content.Dock = DockStyle.Fill;
			// content comes first in the collection so that it is docked last and fills only the
			// space header and bottom leave.
			Controls.AddRange(new Control[] { content, header, bottom });

			pages = new Control[] { new PageStep1(this), new PageStep2(this), new PageStep3(this), new PageStep4(this), new PageStep5(this) };
			foreach (Control p in pages) p.Dock = DockStyle.Fill;
			ShowPage(0);
		}

		public bool StructureLoaded { get; set; }
		public MigrationType MT { get; set; }
		public DataMigrationEngine Engine { get; set; }
		public string SourceDatabase { get; set; }
		public string SourcePassword { get; set; }
		public int Cypher { get; set; }
		public string ConnectionString { get; set; }
		public bool RemoveOLEHeaders { get; set; }
		public string DestinationDatabase { get; set; }
		public string DestinationPassword { get; set; }
		public int CodePage { get; set; }
		public bool UseUnicode { get; set; }
		public bool uppendData { get; set; }
		public int DestDatabaseLcid { get; set; }
		/// <summary>The migration script file.</summary>
		public string VDMFileName { get; set; }

		internal IPage CurrentPage { get { return (IPage)pages[current]; } }

		/// <summary>Leaving step 3 forward means a new source or destination, so the structure loads anew.</summary>
		private void Next()
		{
			if (current == 2) StructureLoaded = false;
			ShowPage(current + 1);
		}

		private void ShowPage(int index)
		{
			// current is set before InitPage and CheckPageSettings because both of them go through
			// CurrentPage.
			current = index;
			content.Controls.Clear();
			content.Controls.Add(pages[index]);
			CurrentPage.InitPage();
			CheckPageSettings();
		}

		public void CheckPageSettings()
		{
			labelOperation.Text = CurrentPage.OperationName;
			// Gives text such as "Step 2 of 5": the step name comes from the page and the total
			// from the array.
			labelStep.Text = "Step " + CurrentPage.StepName + " of " + pages.Length;
			// Back and Next also depend on position, so the first page can never go back and the
			// last can never go forward, whatever the page reports.
			btnBack.Enabled = CurrentPage.IsBackEnabled && current > 0;
			btnNext.Enabled = CurrentPage.IsNextEnabled && current < pages.Length - 1;
			btnFinish.Enabled = CurrentPage.IsFinishEnabled;
			btnCancel.Enabled = CurrentPage.IsCancelEnabled;
		}

		public void CheckPageSettingsThreadSafe()
		{
			// BeginInvoke queues the refresh on the UI thread and returns at once; it does not
			// wait for the buttons to change.
			if (InvokeRequired)
				BeginInvoke(new MethodInvoker(CheckPageSettings));
			else
				CheckPageSettings();
		}

		/// <summary>
		/// Loads the engine's structures on a worker thread; callBack reports from there, and a failure
		/// is shown in the error box.
		/// </summary>
		public void LoadDBSchema(ThreadCallBack callBack)
		{
			// The flag is reset and the buttons are refreshed first, so buttons that depend on a
			// loaded structure reflect the reload before the worker starts.
			StructureLoaded = false;
			CheckPageSettings();
			// The engine is copied to a local so the worker keeps using the same instance even if
			// Engine is reassigned later.
			DataMigrationEngine engine = Engine;
			new Thread(() =>
			{
				engine.LoadDatabaseStructure(callBack);
				// A failure is read from LoadError rather than caught. The error box is raised
				// through BeginInvoke so it is created on the UI thread with this form as owner.
				// IsBackground keeps the thread from holding the process open after the form
				// closes.
				if (engine.LoadError != null)
					BeginInvoke(new MethodInvoker(() => VistaDBErrorBox.Show(engine.LoadError, this, "Loading the database structure")));
			}) { IsBackground = true }.Start();
		}
	}
}
