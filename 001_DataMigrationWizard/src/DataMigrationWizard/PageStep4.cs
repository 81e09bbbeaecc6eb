/*
 * Loads the source and destination database structures through the parent form's migration engine,
 * then lets the user choose which tables, views, columns, indexes, foreign keys and constraints to
 * migrate. InitPage builds a DataMigrationEngine for the chosen migration type and calls
 * LoadDBSchema, which disables and clears the lists and passes OnThreadCallBack to the parent. The
 * callback sends progress and status to the controls with BeginInvoke; when loading ends it queues
 * ShowObjects, which reads both structures and fills lvTables. Selecting an entry compares
 * initialDS and ds at the same position, and check boxes, edit forms and view text boxes write
 * straight into ds.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using VistaDB;
using VistaDB.Diagnostic;
using VistaDB.Provider;
using DataMigrationWizard.Properties;

namespace DataMigrationWizard
{
    /// <summary>
    /// Wizard page for step 4; the wizard reads the IPage members to set its title and button
    /// states.
    /// </summary>
    public class PageStep4 : UserControl, IPage
    {
        #region Private fields

        /// <summary>
        /// Owning wizard form, which supplies the engine, the connection settings and the
        /// StructureLoaded flag.
        /// </summary>
        private MainForm parent;
        /// <summary>
        /// Position of the shown view within ds.Views, that is its lvTables index minus TableCount;
        /// -1 until a view is first shown. The view text-box handlers write to this slot.
        /// </summary>
        private int viewIndex;
        /// <summary>
        /// Source structure, read only for the "old" columns and passed to the edit forms; it is
        /// indexed in parallel with ds, so table, view, column and constraint positions must line
        /// up.
        /// </summary>
        private DBStructure.DatabaseStructure initialDS;
        /// <summary>
        /// Destination structure the user edits; every check box, edit form and view text box
        /// writes into it.
        /// </summary>
        private DBStructure.DatabaseStructure ds;
        private ImageList imList;
        /// <summary>
        /// View editor panel that occupies the same place as tabControl and is shown instead of the
        /// tabs when a view is selected.
        /// </summary>
        private ViewProperties viewWnd;
        // for ThreadCallback function
        private ShowProcessDelegate processDelegate;
        private ShowStatusDelegate statusDelegate;
        /// <summary>
        /// Runs AddObjectToListView on the list's UI thread once loading has finished.
        /// </summary>
        private AddObjectToListViewDelegate listViewDelegate;
        private SetButtonProperyDelegate buttonPropertyDelegate;

        private IContainer components = null;
        private Button btnRefresh;
        private Button btnSelectAll;
        private Button btnUnselectAll;
        private TabControl tabControl;
        private TabPage tabPage1;
        private TabPage tabPage2;
        private TabPage tabPage3;
        private ListView lvColumns;
        private ColumnHeader columnHeader1;
        private ColumnHeader columnHeader2;
        private ColumnHeader columnHeader3;
        private ColumnHeader columnHeader4;
        private ListView lvIndexes;
        private ColumnHeader columnHeader6;
        private ColumnHeader columnHeader7;
        private ListView lvForeignKeys;
        private ColumnHeader columnHeader8;
        private ColumnHeader columnHeader9;
        private ColumnHeader columnHeader10;
        private ListView lvTables;
        private TabPage tabPage5;
        private ListView lvConstraints;
        private ColumnHeader columnHeader5;
        private ColumnHeader columnHeader11;
        private ColumnHeader columnHeader12;
        private ColumnHeader columnHeader13;
        private ColumnHeader columnHeader14;
        private ColumnHeader columnHeader15;
        private ColumnHeader columnHeader16;
        private SplitContainer splitContainer1;
        private ProgressBar progressBar;
        private Label labelStatus;

        #endregion

        #region Constructor

        /// <summary>
        /// Builds the delegates, creates the designer controls, then lays viewWnd exactly over
        /// tabControl in the right split panel, anchored on all sides so both resize together,
        /// hidden until a view is chosen.
        /// </summary>
        public PageStep4(MainForm parent)
        {
            this.parent = parent;
            viewIndex = -1;
            this.processDelegate = new ShowProcessDelegate(ShowProcess);
            this.statusDelegate = new ShowStatusDelegate(ShowStatus);
            this.listViewDelegate = new AddObjectToListViewDelegate(AddObjectToListView);
            this.buttonPropertyDelegate = new SetButtonProperyDelegate(SetButtonEnable);

            InitializeComponent();
            viewWnd = new ViewProperties(this);
            viewWnd.txtNewName.TextChanged += txtNewName_TextChanged;
            viewWnd.txtNewSql.TextChanged += txtNewSql_TextChanged;
            viewWnd.txtNewDesc.TextChanged += txtNewDesc_TextChanged;
            viewWnd.Left = tabControl.Left;
            viewWnd.Top = tabControl.Top;
            viewWnd.Size = new Size(tabControl.Size.Width, tabControl.Size.Height);
            viewWnd.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            viewWnd.Parent = this.splitContainer1.Panel2;
            viewWnd.Visible = false;
            // Image order fixes the icon indexes used elsewhere: 0 table, 1 view, 2 column, 3
            // index, 4 constraint. Reordering these adds changes the icons shown; lvForeignKeys
            // gets no image list.
            imList = new ImageList();
            imList.Images.Add(Resources.table_icon);
            imList.Images.Add(Resources.view_icon);
            imList.Images.Add(Resources.column_icon);
            imList.Images.Add(Resources.index_icon);
            imList.Images.Add(Resources.constraint);
            lvTables.SmallImageList = imList;
            lvColumns.SmallImageList = imList;
            lvIndexes.SmallImageList = imList;
            lvConstraints.SmallImageList = imList;
        }
        #endregion

        /// <summary>
        /// Target of listViewDelegate, so ShowObjects runs on the UI thread rather than the
        /// loader's thread.
        /// </summary>
        private void AddObjectToListView()
        {
            ShowObjects();
        }

        #region Private methods

        /// <summary>
        /// Rebuilds lvTables with all tables first and then all views, so an item index below
        /// TableCount is a table and any higher index minus TableCount is a view; ShowObjectInfo
        /// and lvTables_ItemChecked depend on this order. Groups[0] and Groups[1] are the Tables
        /// and Views groups created in InitializeComponent.
        /// </summary>
        private void EnumTablesViews()
        {
            lvTables.Items.Clear();
            if (this.ds == null) return;
            // Add a list of tables
            for (int i = 0, count = this.ds.TableCount; i < count; i++)
            {
                ListViewItem lvi = new ListViewItem(ds[i].TableName, 0);
                lvi.Checked = ds[i].Checked;
                lvi.Group = this.lvTables.Groups[0];
                lvTables.Items.Add(lvi);
            }

            // Runs before views are added so each view's check box and colour come from a fresh
            // syntax test.
            UpdateViewsStatus();

            // Add a list of views
            for (int i = 0, count = ds.Views.Count; i < count; i++)
            {
                ListViewItem lvi = new ListViewItem(ds.Views[i].Name, 1);
                lvi.Checked = ds.Views[i].Checked;
                // Views whose SQL failed the syntax test are shown in red.
                lvi.ForeColor = ds.Views[i].Compatible ? Color.Black : Color.Red;
                lvi.Group = this.lvTables.Groups[1];
                lvTables.Items.Add(lvi);
            }

            // Focus goes to the first item only when there is at least one table; a list of only
            // views gets no focused item here.
            if (ds.TableCount > 0)
                lvTables.FocusedItem = lvTables.Items[0];
        }

        private void SetButtonEnable(Button button, bool enable)
        {
            button.Enabled = enable;
        }

        /// <summary>
        /// Shows details for lvTables item index. For a table it hides the view panel and fills the
        /// four tabs from initialDS and ds at the same index. Otherwise it becomes a view index,
        /// for example 3 tables and index 4 give viewIndex 1; an index outside ds.Views returns
        /// without changing either panel. Both structures must hold an object at that position.
        /// </summary>
        private void ShowObjectInfo(int index)
        {
            if (index < ds.TableCount)
            {
                if (viewWnd.Visible == true)
                {
                    viewWnd.Visible = false;
                    tabControl.Show();
                }
                DBStructure.TableStructure newTables = ds[index];
                DBStructure.TableStructure oldTables = initialDS[index];
                ShowColumnsInfo(oldTables.Columns, newTables.Columns);
                ShowIndexesInfo(oldTables.Indexes, newTables.Indexes);
                ShowForeignKeysInfo(oldTables.ForeignKeys, newTables.ForeignKeys);
                ShowConstraintsInfo(oldTables.Constraints, newTables.Constraints);
            }
            else
            {
                viewIndex = index - ds.TableCount;
                if (viewIndex < 0 || viewIndex >= ds.Views.Count) return;
                if (viewWnd.Visible == false)
                {
                    viewWnd.Visible = true;
                    tabControl.Hide();
                }
                DBStructure.ViewStructure oldView = initialDS.Views[viewIndex];
                DBStructure.ViewStructure newView = ds.Views[viewIndex];
                viewWnd.LoadViewsProperty(oldView, newView);
            }
        }

        /// <summary>
        /// Check SQL script for create the view
        /// </summary>
        /// <param name="sqlScript">The SQl statement for verification</param>
        /// <param name="errorMessage">Error Message</param>
        /// <returns>True - correct, false - error</returns>
        public bool TestViewSql(string sqlScript, out string errorMessage)
        {
            // Line and position of a syntax error are received but not passed on.
            int line, position;
            try
            {
                // The connection is created only to reach IsViewSyntaxCorrect and is disposed
                // right after; any exception yields false with an empty message.
                using (VistaDBConnection connection = new VistaDBConnection())
                {
                    return connection.IsViewSyntaxCorrect(sqlScript, out line, out position, out errorMessage);
                }
            }
            catch
            {
                errorMessage = String.Empty;
                return false;
            }
        }

        /// <summary>
        /// Tests every view's SQL and sets both Compatible and Checked to the result, so each
        /// rebuild of the list leaves failing views unchecked and resets earlier check choices on
        /// views.
        /// </summary>
        private void UpdateViewsStatus()
        {
            if (ds == null || ds.Views == null) return;
            string errMsg;
            for (int i = 0, count = ds.Views.Count; i < count; i++)
            {
                ds.Views[i].Compatible = TestViewSql(ds.Views[i].SqlState, out errMsg);
                ds.Views[i].Checked = ds.Views[i].Compatible;
            }
        }

        #endregion

        private void ShowStatus(string txt)
        {
            this.labelStatus.Text = txt;
        }

        /// <summary>
        /// An out-of-range value is the completion signal: OnThreadCallBack sends 101, which is
        /// above the bar's default Maximum of 100, so the bar is reset and hidden. Negative values
        /// do the same.
        /// </summary>
        private void ShowProcess(int progress)
        {
            if (progress < progressBar.Minimum || progress > progressBar.Maximum)
            {
                progressBar.Value = 0;
                progressBar.Visible = false;
                return;
            }
            progressBar.Value = progress;
        }

        /// <summary>
        /// Adds one row per new column and reads oldColumns at the same index, so the old
        /// collection needs at least as many entries. Subitems are old name, new name, old type,
        /// new type, old size, new size, identity of the new column; the order matches the seven
        /// headers of lvColumns.
        /// </summary>
        private void ShowColumnsInfo(DBStructure.TableStructure.ColumnCollection oldColumns,
            DBStructure.TableStructure.ColumnCollection newColumns)
        {
            string[] s = new string[7];
            lvColumns.Items.Clear();
            ListViewItem lvi;
            for (int i = 0, count = newColumns.Count; i < count; i++)
            {
                s[0] = oldColumns[i].ColumnName;
                s[1] = newColumns[i].ColumnName;
                s[2] = ((VistaDBType)oldColumns[i].Type).ToString();
                s[3] = ((VistaDBType)newColumns[i].Type).ToString();
                int width1 = oldColumns[i].Width;
                int width2 = newColumns[i].Width;
                // A width of zero or less is shown as a blank cell, so both sides compare equal
                // when neither has a size.
                s[4] = (width1 > 0) ? width1.ToString() : String.Empty;
                s[5] = (width2 > 0) ? width2.ToString() : String.Empty;
                s[6] = newColumns[i].Identity == false ? "No" : "Yes";
                lvi = new ListViewItem(s);
                // Lets single subitems take their own colour; without this the blue marks below
                // would not show.
                lvi.UseItemStyleForSubItems = false;
                lvi.ImageIndex = 2;
                lvi.Checked = newColumns[i].Checked;
                // Each changed pair colours its "new" cell blue; for example a width changed from
                // 50 to 100 compares "50" with "100" and colours New Size.
                if (s[0].CompareTo(s[1]) != 0)
                    lvi.SubItems[1].ForeColor = Color.Blue;

                if (s[2].CompareTo(s[3]) != 0)
                    lvi.SubItems[3].ForeColor = Color.Blue;

                if (s[4].CompareTo(s[5]) != 0)
                    lvi.SubItems[5].ForeColor = Color.Blue;
                lvColumns.Items.Add(lvi);
            }
        }

        /// <summary>
        /// One row per index in newIdx with its name and expression, the index icon and its check
        /// state.
        /// </summary>
        private void ShowIndexesInfo(DBStructure.TableStructure.IndexCollection oldIdx,
            DBStructure.TableStructure.IndexCollection newIdx)
        {
            string[] s = new string[2];
            lvIndexes.Items.Clear();
            ListViewItem lvi;

            for (int i = 0, count = newIdx.Count; i < count; i++)
            {
                s[0] = newIdx[i].IndexName;
                s[1] = newIdx[i].Expression;

                lvi = new ListViewItem(s, 3);
                lvi.Checked = newIdx[i].Checked;
                lvIndexes.Items.Add(lvi);
            }
        }

        /// <summary>
        /// One row per foreign key in newFk with its name, primary table and column list; this list
        /// has no icons.
        /// </summary>
        private void ShowForeignKeysInfo(DBStructure.TableStructure.ForeignKeyCollection fk,
            DBStructure.TableStructure.ForeignKeyCollection newFk)
        {
            string[] s = new string[3];
            lvForeignKeys.Items.Clear();
            ListViewItem lvi;

            for (int i = 0, count = newFk.Count; i < count; i++)
            {
                s[0] = newFk[i].ForeignKeyName;
                s[1] = newFk[i].PrimaryTable;
                s[2] = newFk[i].ForeignKeyColumns;

                lvi = new ListViewItem(s);
                lvi.Checked = newFk[i].Checked;
                lvForeignKeys.Items.Add(lvi);
            }
        }

        /// <summary>
        /// One row per constraint in newConstraints with name, description and body, the constraint
        /// icon and its check state.
        /// </summary>
        private void ShowConstraintsInfo(DBStructure.TableStructure.ConstraintCollection constraints,
            DBStructure.TableStructure.ConstraintCollection newConstraints)
        {
            string[] s = new string[3];
            lvConstraints.Items.Clear();
            ListViewItem lvi;
            for (int i = 0, count = newConstraints.Count; i < count; i++)
            {
                s[0] = newConstraints[i].ConstraintName;
                s[1] = newConstraints[i].Description;
                s[2] = newConstraints[i].Body;

                lvi = new ListViewItem(s);
                lvi.ImageIndex = 4;
                lvi.Checked = newConstraints[i].Checked;
                lvConstraints.Items.Add(lvi);
            }

        }

        #region IPage Members

        /// <summary>
        /// Get a header of the operation
        /// </summary>
        public string OperationName
        {
            get { return "Customize the columns, indexes and relations"; }
        }
        /// <summary>
        /// True - if the "Next" button enabled
        /// </summary>
        public bool IsNextEnabled
        {
            // Next stays disabled until OnThreadCallBack records a successful load.
            get { return parent.StructureLoaded; }
        }
        /// <summary>
        /// True - if the "Back" button enabled
        /// </summary>
        public bool IsBackEnabled
        {
            get { return true; }
        }
        /// <summary>
        /// True - if the "Finish" button enabled
        /// </summary>
        public bool IsFinishEnabled
        {
            get { return false; }
        }
        /// <summary>
        /// True - if the "Cancel" button enabled
        /// </summary>
        public bool IsCancelEnabled
        {
            get { return true; }
        }
        /// <summary>
        /// Get the name of the current step
        /// </summary>
        public string StepName
        {
            get { return "4"; }
        }

        /// <summary>
        /// Disables and clears every list and the Refresh button before starting, so nothing in ds
        /// can be edited while a load replaces it; OnThreadCallBack turns Refresh back on when
        /// loading ends.
        /// </summary>
        private void LoadDBSchema()
        {
            // Sets flag for ListViews
            this.SetEnabledFlagToListViews(false);
            this.btnRefresh.Enabled = false;

            parent.LoadDBSchema(new ThreadCallBack(this.OnThreadCallBack));
        }

        /// <summary>
        /// Compile the set of columns and indexes
        /// </summary>
        public void InitPage()
        {
            // Once a structure is loaded, returning to this page keeps the engine and all user
            // choices.
            if (parent.StructureLoaded)
                return;

            // The engine constructor depends on the source kind: a VistaDB source passes file,
            // password and cypher; SQL and Access share the connection-string form and also pass
            // RemoveOLEHeaders and MT; SqlServerCe passes file and password.
            switch (parent.MT)
            {
                case MigrationType.VistaDB:
                    parent.Engine = new DataMigrationEngine(parent.SourceDatabase, parent.SourcePassword, parent.Cypher,
                        parent.DestinationDatabase, parent.DestinationPassword, parent.CodePage, parent.UseUnicode, parent.uppendData);
                    break;
                case MigrationType.SQL:
                case MigrationType.Access:
                    parent.Engine = new DataMigrationEngine(parent.ConnectionString, parent.DestinationDatabase,
                        parent.DestinationPassword, parent.CodePage, parent.UseUnicode, parent.RemoveOLEHeaders, parent.MT, parent.uppendData);
                    break;
                case MigrationType.SqlServerCe:
                    parent.Engine = new DataMigrationEngine(parent.SourceDatabase, parent.SourcePassword, parent.DestinationDatabase,
                    parent.DestinationPassword, parent.CodePage, parent.UseUnicode, parent.uppendData);
                    break;
            }
            // Script file and destination locale are set on the engine after construction and
            // before the schema load starts.
            parent.Engine.ScriptFile = parent.VDMFileName;
            parent.Engine.DestDBLcid = parent.DestDatabaseLcid;

            this.progressBar.Visible = true;

            this.LoadDBSchema();
        }

        /// <summary>
        /// Receives loader progress. Non-empty text goes to the status label, with any message
        /// containing "Error code: 176" replaced by a password prompt. For example (40, "Reading")
        /// shows "Reading" and moves the bar to 40. Every UI update goes through BeginInvoke.
        /// </summary>
        internal void OnThreadCallBack(int process, string text)
        {
            if (string.IsNullOrEmpty(text) == false)
            {
                if (text.Contains("Error code: 176"))
                {
                    this.labelStatus.BeginInvoke(statusDelegate, new object[] { "The password you have entered is invalid.  Please press Back and try again." });
                }
                else
                {
                    this.labelStatus.BeginInvoke(statusDelegate, new object[] { text });
                }
            }

            // Loading ends on a negative value or on exactly 100 with text "Ready"; other values
            // of 100 only move the bar.
            if (process < 0
                || (process == 100 && text.CompareTo("Ready") == 0))
            {
                this.progressBar.BeginInvoke(this.processDelegate, new object[] { 101 });
                this.lvTables.BeginInvoke(this.listViewDelegate);
                this.btnRefresh.BeginInvoke(this.buttonPropertyDelegate, new object[] { this.btnRefresh, true });
                // A negative process gives false and 100 gives true; this flag and the settings
                // check run on the calling thread, while the list rebuild is queued to the UI
                // thread.
                parent.StructureLoaded = (process > 0) ? true : false;
                parent.CheckPageSettingsThreadSafe();
                return;
            }

            this.progressBar.BeginInvoke(this.processDelegate, new object[] { process });

        }

        /// <summary>
        /// Takes fresh references to both structures from the engine, rebuilds lvTables, shows the
        /// first table's details and re-enables the lists, also after a failed load; a null ds
        /// leaves the lists empty.
        /// </summary>
        private void ShowObjects()
        {
            initialDS = parent.Engine.SourceDbStructure;
            ds = parent.Engine.DestinationDbStructure;

            EnumTablesViews();
            if (ds != null && ds.TableCount > 0)
            {
                lvTables.FocusedItem = lvTables.Items[0];
                ShowObjectInfo(0);
            }
            SetEnabledFlagToListViews(true);
        }
        #endregion

        /// <summary>
        /// Row i maps to Columns[i] of the focused table because ShowColumnsInfo adds rows in
        /// collection order; the same mapping holds for the index and foreign key handlers below.
        /// </summary>
        private void lvColumns_ItemChecked(object sender, ItemCheckedEventArgs e)
        {
            int i = e.Item.Index;
            bool check = e.Item.Checked;
            ds[lvTables.FocusedItem.Index].Columns[i].Checked = check;
        }

        private void lvIndexes_ItemChecked(object sender, ItemCheckedEventArgs e)
        {
            int i = e.Item.Index;
            bool check = e.Item.Checked;
            ds[lvTables.FocusedItem.Index].Indexes[i].Checked = check;
        }

        private void lvForeignKeys_ItemChecked(object sender, ItemCheckedEventArgs e)
        {
            int i = e.Item.Index;
            bool check = e.Item.Checked;
            ds[lvTables.FocusedItem.Index].ForeignKeys[i].Checked = check;
        }

        /// <summary>
        /// Maps the item back to a table or view using the tables-then-views order of
        /// EnumTablesViews.
        /// </summary>
        private void lvTables_ItemChecked(object sender, ItemCheckedEventArgs e)
        {
            int i = e.Item.Index;
            bool check = e.Item.Checked;
            if (i < ds.TableCount)
                ds[i].Checked = check;
            else
                ds.Views[i - ds.TableCount].Checked = check;
        }

        /// <summary>
        /// Uses the focused item, not the selection, to choose which object's details to show.
        /// </summary>
        private void lvTables_SelectedIndexChanged(object sender, EventArgs e)
        {
            ListView lv = sender as ListView;
            if (lv == null) return;
            if (lv.FocusedItem == null)
                return;
            ListViewItem lvi1 = lv.FocusedItem;
            ShowObjectInfo(lvi1.Index);
        }

        /// <summary>
        /// Setting each Checked raises ItemChecked, so lvTables_ItemChecked copies every change
        /// into ds; the same holds for Unselect All.
        /// </summary>
        private void btnSelectAll_Click(object sender, EventArgs e)
        {
            foreach (ListViewItem lvi in lvTables.Items)
                lvi.Checked = true;
        }

        private void btnUnselectAll_Click(object sender, EventArgs e)
        {
            foreach (ListViewItem lvi in lvTables.Items)
                lvi.Checked = false;
        }

        /// <summary>
        /// Clears StructureLoaded and refreshes the wizard buttons before reloading, so Next stays
        /// off until the callback; the existing engine is reused, not rebuilt.
        /// </summary>
        private void btnRefresh_Click(object sender, EventArgs e)
        {
            parent.StructureLoaded = false;
            parent.CheckPageSettings();
            this.progressBar.Visible = true;
            this.LoadDBSchema();
        }

        /// <summary>
        /// Writes the check state into the focused table's constraint at the same row index,
        /// skipped when no table is focused.
        /// </summary>
        private void lvConstraints_ItemChecked(object sender, ItemCheckedEventArgs e)
        {
            int i = e.Item.Index;
            bool check = e.Item.Checked;
            if (lvTables.FocusedItem != null)
                ds[lvTables.FocusedItem.Index].Constraints[i].Checked = check;
        }

        /// <summary>
        /// Disabling also empties every list, so stale rows vanish during a load; enabling does not
        /// refill them, ShowObjects fills lvTables first.
        /// </summary>
        private void SetEnabledFlagToListViews(bool enable)
        {
            lvTables.Enabled = enable;
            lvColumns.Enabled = enable;
            lvIndexes.Enabled = enable;
            lvConstraints.Enabled = enable;
            lvForeignKeys.Enabled = enable;
            if (enable == false)
            {
                lvTables.Items.Clear();
                lvColumns.Items.Clear();
                lvIndexes.Items.Clear();
                lvConstraints.Items.Clear();
                lvForeignKeys.Items.Clear();
            }
        }

        /// <summary>
        /// Writes each change into the view at viewIndex, which ShowObjectInfo sets before loading
        /// the panel; the SQL and description handlers below do the same.
        /// </summary>
        private void txtNewName_TextChanged(object sender, EventArgs e)
        {
            TextBox txt = sender as TextBox;
            if (txt == null) return;
            ds.Views[viewIndex].Name = txt.Text;
        }

        private void txtNewSql_TextChanged(object sender, EventArgs e)
        {
            TextBox txt = sender as TextBox;
            if (txt == null) return;
            ds.Views[viewIndex].SqlState = txt.Text;
        }

        private void txtNewDesc_TextChanged(object sender, EventArgs e)
        {
            TextBox txt = sender as TextBox;
            if (txt == null) return;
            ds.Views[viewIndex].Description = txt.Text;
        }

        /// <summary>
        /// Stretches the single column to the list's client width; the local name hides the field
        /// of the same name.
        /// </summary>
        private void lvTables_Resize(object sender, EventArgs e)
        {
            ListView lvTables = sender as ListView;
            if (lvTables == null) return;
            if (lvTables.Columns.Count < 1) return;

            lvTables.Columns[0].Width = lvTables.ClientRectangle.Width;
        }

        /// <summary>
        /// Flips the row's check state, then opens ColumnEditForm on the old and new column at the
        /// same table and row positions. On OK the Columns tab is rebuilt from both structures so
        /// edits and blue marks show; on cancel the rows are left as they are.
        /// </summary>
        private void lvColumns_MouseDoubleClick(object sender, MouseEventArgs e)
        {
            ListView lv = sender as ListView;
            if (lv == null) return;
            if (lv.FocusedItem == null || lvTables.FocusedItem == null)
                return;

            ListViewItem lvi = lv.FocusedItem;
            lvi.Checked = !lvi.Checked;
            int tableIndex = lvTables.FocusedItem.Index;
            DBStructure.ColumnStructure oldColumn = initialDS[tableIndex].Columns[lvi.Index];
            DBStructure.ColumnStructure newColumn = ds[tableIndex].Columns[lvi.Index];
            using (ColumnEditForm form = new ColumnEditForm(oldColumn, newColumn))
            {
                if (form.ShowDialog() != DialogResult.OK)
                    return;

                ShowColumnsInfo(initialDS[tableIndex].Columns, ds[tableIndex].Columns);
            }
        }

        /// <summary>
        /// Same flow as the column double-click, using ConstraintEditForm and rebuilding the
        /// Constraints tab on OK.
        /// </summary>
        private void lvConstraints_MouseDoubleClick(object sender, MouseEventArgs e)
        {
            ListView lv = sender as ListView;
            if (lv == null) return;
            if (lv.FocusedItem == null || lvTables.FocusedItem == null)
                return;

            ListViewItem lvi = lv.FocusedItem;
            lvi.Checked = !lvi.Checked;
            int tableIndex = lvTables.FocusedItem.Index;
            DBStructure.ConstraintStructure oldConstraint = initialDS[tableIndex].Constraints[lvi.Index];
            DBStructure.ConstraintStructure newConstraint = ds[tableIndex].Constraints[lvi.Index];
            using (ConstraintEditForm form = new ConstraintEditForm(oldConstraint, newConstraint))
            {
                if (form.ShowDialog() != DialogResult.OK)
                    return;

                ShowConstraintsInfo(initialDS[tableIndex].Constraints, ds[tableIndex].Constraints);
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Lays out a split container whose fixed left panel holds Refresh, Select All, Unselect
        /// All and lvTables with its Tables and Views groups, and whose right panel holds the
        /// four-tab control; the status label and progress bar sit below. Group order and lvColumns
        /// header order must match what EnumTablesViews and ShowColumnsInfo produce.
        /// </summary>
        private void InitializeComponent()
        {
            ListViewGroup listViewGroup1 = new ListViewGroup("Tables", HorizontalAlignment.Left);
            ListViewGroup listViewGroup2 = new ListViewGroup("Views", HorizontalAlignment.Left);
            this.btnRefresh = new Button();
            this.btnSelectAll = new Button();
            this.btnUnselectAll = new Button();
            this.tabControl = new TabControl();
            this.tabPage1 = new TabPage();
            this.lvColumns = new ListView();
            this.columnHeader1 = new ColumnHeader();
            this.columnHeader14 = new ColumnHeader();
            this.columnHeader2 = new ColumnHeader();
            this.columnHeader15 = new ColumnHeader();
            this.columnHeader3 = new ColumnHeader();
            this.columnHeader16 = new ColumnHeader();
            this.columnHeader4 = new ColumnHeader();
            this.tabPage2 = new TabPage();
            this.lvIndexes = new ListView();
            this.columnHeader6 = new ColumnHeader();
            this.columnHeader7 = new ColumnHeader();
            this.tabPage3 = new TabPage();
            this.lvForeignKeys = new ListView();
            this.columnHeader8 = new ColumnHeader();
            this.columnHeader9 = new ColumnHeader();
            this.columnHeader10 = new ColumnHeader();
            this.tabPage5 = new TabPage();
            this.lvConstraints = new ListView();
            this.columnHeader5 = new ColumnHeader();
            this.columnHeader11 = new ColumnHeader();
            this.columnHeader12 = new ColumnHeader();
            this.lvTables = new ListView();
            this.columnHeader13 = new ColumnHeader();
            this.splitContainer1 = new SplitContainer();
            this.progressBar = new ProgressBar();
            this.labelStatus = new Label();
            this.tabControl.SuspendLayout();
            this.tabPage1.SuspendLayout();
            this.tabPage2.SuspendLayout();
            this.tabPage3.SuspendLayout();
            this.tabPage5.SuspendLayout();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnRefresh
            // 
            this.btnRefresh.Location = new Point(11, 11);
            this.btnRefresh.Name = "btnRefresh";
            this.btnRefresh.Size = new Size(183, 23);
            this.btnRefresh.TabIndex = 0;
            this.btnRefresh.Text = "Refresh";
            this.btnRefresh.UseVisualStyleBackColor = true;
            this.btnRefresh.Click += new EventHandler(this.btnRefresh_Click);
            // 
            // btnSelectAll
            // 
            this.btnSelectAll.Location = new Point(11, 40);
            this.btnSelectAll.Name = "btnSelectAll";
            this.btnSelectAll.Size = new Size(86, 23);
            this.btnSelectAll.TabIndex = 1;
            this.btnSelectAll.Text = "Select All";
            this.btnSelectAll.UseVisualStyleBackColor = true;
            this.btnSelectAll.Click += new EventHandler(this.btnSelectAll_Click);
            // 
            // btnUnselectAll
            // 
            this.btnUnselectAll.Location = new Point(108, 40);
            this.btnUnselectAll.Name = "btnUnselectAll";
            this.btnUnselectAll.Size = new Size(86, 23);
            this.btnUnselectAll.TabIndex = 2;
            this.btnUnselectAll.Text = "Unselect All";
            this.btnUnselectAll.UseVisualStyleBackColor = true;
            this.btnUnselectAll.Click += new EventHandler(this.btnUnselectAll_Click);
            // 
            // tabControl
            // 
            this.tabControl.Controls.Add(this.tabPage1);
            this.tabControl.Controls.Add(this.tabPage2);
            this.tabControl.Controls.Add(this.tabPage3);
            this.tabControl.Controls.Add(this.tabPage5);
            this.tabControl.Dock = DockStyle.Fill;
            this.tabControl.Location = new Point(0, 0);
            this.tabControl.Name = "tabControl";
            this.tabControl.SelectedIndex = 0;
            this.tabControl.Size = new Size(509, 399);
            this.tabControl.TabIndex = 4;
            // 
            // tabPage1
            // 
            this.tabPage1.Controls.Add(this.lvColumns);
            this.tabPage1.Location = new Point(4, 22);
            this.tabPage1.Name = "tabPage1";
            this.tabPage1.Padding = new Padding(3);
            this.tabPage1.Size = new Size(501, 373);
            this.tabPage1.TabIndex = 0;
            this.tabPage1.Text = "Columns";
            this.tabPage1.UseVisualStyleBackColor = true;
            // 
            // lvColumns
            // 
            this.lvColumns.CheckBoxes = true;
            this.lvColumns.Columns.AddRange(new ColumnHeader[] {
                this.columnHeader1,
                this.columnHeader14,
                this.columnHeader2,
                this.columnHeader15,
                this.columnHeader3,
                this.columnHeader16,
                this.columnHeader4});
            this.lvColumns.Dock = DockStyle.Fill;
            this.lvColumns.FullRowSelect = true;
            this.lvColumns.Location = new Point(3, 3);
            this.lvColumns.MultiSelect = false;
            this.lvColumns.Name = "lvColumns";
            this.lvColumns.Size = new Size(495, 367);
            this.lvColumns.TabIndex = 0;
            this.lvColumns.UseCompatibleStateImageBehavior = false;
            this.lvColumns.View = View.Details;
            this.lvColumns.MouseDoubleClick += new MouseEventHandler(this.lvColumns_MouseDoubleClick);
            this.lvColumns.ItemChecked += new ItemCheckedEventHandler(this.lvColumns_ItemChecked);
            // 
            // columnHeader1
            // 
            this.columnHeader1.Text = "Column Name";
            this.columnHeader1.Width = 156;
            // 
            // columnHeader14
            // 
            this.columnHeader14.Text = "New Column Name";
            this.columnHeader14.Width = 133;
            // 
            // columnHeader2
            // 
            this.columnHeader2.Text = "Data Type";
            this.columnHeader2.Width = 90;
            // 
            // columnHeader15
            // 
            this.columnHeader15.Text = "New Data Type";
            this.columnHeader15.Width = 90;
            // 
            // columnHeader3
            // 
            this.columnHeader3.Text = "Size";
            this.columnHeader3.Width = 101;
            // 
            // columnHeader16
            // 
            this.columnHeader16.Text = "New Size";
            // 
            // columnHeader4
            // 
            this.columnHeader4.Text = "Identity";
            // 
            // tabPage2
            // 
            this.tabPage2.Controls.Add(this.lvIndexes);
            this.tabPage2.Location = new Point(4, 22);
            this.tabPage2.Name = "tabPage2";
            this.tabPage2.Padding = new Padding(3);
            this.tabPage2.Size = new Size(501, 373);
            this.tabPage2.TabIndex = 1;
            this.tabPage2.Text = "Indexes";
            this.tabPage2.UseVisualStyleBackColor = true;
            // 
            // lvIndexes
            // 
            this.lvIndexes.CheckBoxes = true;
            this.lvIndexes.Columns.AddRange(new ColumnHeader[] {
                this.columnHeader6,
                this.columnHeader7});
            this.lvIndexes.Dock = DockStyle.Fill;
            this.lvIndexes.FullRowSelect = true;
            this.lvIndexes.Location = new Point(3, 3);
            this.lvIndexes.Name = "lvIndexes";
            this.lvIndexes.Size = new Size(495, 367);
            this.lvIndexes.TabIndex = 0;
            this.lvIndexes.UseCompatibleStateImageBehavior = false;
            this.lvIndexes.View = View.Details;
            this.lvIndexes.ItemChecked += new ItemCheckedEventHandler(this.lvIndexes_ItemChecked);
            // 
            // columnHeader6
            // 
            this.columnHeader6.Text = "Index Name";
            this.columnHeader6.Width = 158;
            // 
            // columnHeader7
            // 
            this.columnHeader7.Text = "Expression";
            this.columnHeader7.Width = 324;
            // 
            // tabPage3
            // 
            this.tabPage3.Controls.Add(this.lvForeignKeys);
            this.tabPage3.Location = new Point(4, 22);
            this.tabPage3.Name = "tabPage3";
            this.tabPage3.Padding = new Padding(3);
            this.tabPage3.Size = new Size(501, 373);
            this.tabPage3.TabIndex = 2;
            this.tabPage3.Text = "Foreign Keys";
            this.tabPage3.UseVisualStyleBackColor = true;
            // 
            // lvForeignKeys
            // 
            this.lvForeignKeys.CheckBoxes = true;
            this.lvForeignKeys.Columns.AddRange(new ColumnHeader[] {
                this.columnHeader8,
                this.columnHeader9,
                this.columnHeader10});
            this.lvForeignKeys.Dock = DockStyle.Fill;
            this.lvForeignKeys.FullRowSelect = true;
            this.lvForeignKeys.Location = new Point(3, 3);
            this.lvForeignKeys.Name = "lvForeignKeys";
            this.lvForeignKeys.Size = new Size(495, 367);
            this.lvForeignKeys.TabIndex = 0;
            this.lvForeignKeys.UseCompatibleStateImageBehavior = false;
            this.lvForeignKeys.View = View.Details;
            this.lvForeignKeys.ItemChecked += new ItemCheckedEventHandler(this.lvForeignKeys_ItemChecked);
            // 
            // columnHeader8
            // 
            this.columnHeader8.Text = "Key Name";
            this.columnHeader8.Width = 134;
            // 
            // columnHeader9
            // 
            this.columnHeader9.Text = "Primary Table";
            this.columnHeader9.Width = 117;
            // 
            // columnHeader10
            // 
            this.columnHeader10.Text = "Foreign Key Columns";
            this.columnHeader10.Width = 231;
            // 
            // tabPage5
            // 
            this.tabPage5.Controls.Add(this.lvConstraints);
            this.tabPage5.Location = new Point(4, 22);
            this.tabPage5.Name = "tabPage5";
            this.tabPage5.Padding = new Padding(3);
            this.tabPage5.Size = new Size(501, 373);
            this.tabPage5.TabIndex = 4;
            this.tabPage5.Text = "Constraints";
            this.tabPage5.UseVisualStyleBackColor = true;
            // 
            // lvConstraints
            // 
            this.lvConstraints.CheckBoxes = true;
            this.lvConstraints.Columns.AddRange(new ColumnHeader[] {
                this.columnHeader5,
                this.columnHeader11,
                this.columnHeader12});
            this.lvConstraints.Dock = DockStyle.Fill;
            this.lvConstraints.FullRowSelect = true;
            this.lvConstraints.Location = new Point(3, 3);
            this.lvConstraints.Name = "lvConstraints";
            this.lvConstraints.Size = new Size(495, 367);
            this.lvConstraints.TabIndex = 0;
            this.lvConstraints.UseCompatibleStateImageBehavior = false;
            this.lvConstraints.View = View.Details;
            this.lvConstraints.MouseDoubleClick += new MouseEventHandler(this.lvConstraints_MouseDoubleClick);
            this.lvConstraints.ItemChecked += new ItemCheckedEventHandler(this.lvConstraints_ItemChecked);
            // 
            // columnHeader5
            // 
            this.columnHeader5.Text = "Constraint Name";
            this.columnHeader5.Width = 131;
            // 
            // columnHeader11
            // 
            this.columnHeader11.Text = "Description";
            this.columnHeader11.Width = 107;
            // 
            // columnHeader12
            // 
            this.columnHeader12.Text = "Body";
            this.columnHeader12.Width = 247;
            // 
            // lvTables
            // 
            this.lvTables.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.lvTables.CheckBoxes = true;
            this.lvTables.Columns.AddRange(new ColumnHeader[] {
                this.columnHeader13});
            listViewGroup1.Header = "Tables";
            listViewGroup1.Name = "listViewGroup1";
            listViewGroup2.Header = "Views";
            listViewGroup2.Name = "listViewGroup2";
            this.lvTables.Groups.AddRange(new ListViewGroup[] {
                listViewGroup1,
                listViewGroup2});
            this.lvTables.HideSelection = false;
            this.lvTables.Location = new Point(11, 69);
            this.lvTables.Name = "lvTables";
            this.lvTables.Size = new Size(186, 323);
            this.lvTables.TabIndex = 3;
            this.lvTables.UseCompatibleStateImageBehavior = false;
            this.lvTables.View = View.Details;
            this.lvTables.ItemChecked += new ItemCheckedEventHandler(this.lvTables_ItemChecked);
            this.lvTables.Resize += new EventHandler(this.lvTables_Resize);
            this.lvTables.SelectedIndexChanged += new EventHandler(this.lvTables_SelectedIndexChanged);
            // 
            // columnHeader13
            // 
            this.columnHeader13.Text = "Tables and Views";
            this.columnHeader13.Width = 183;
            // 
            // splitContainer1
            // 
            this.splitContainer1.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.splitContainer1.FixedPanel = FixedPanel.Panel1;
            this.splitContainer1.Location = new Point(0, 0);
            this.splitContainer1.Name = "splitContainer1";
            this.splitContainer1.Panel1.Controls.Add(this.lvTables);
            this.splitContainer1.Panel1.Controls.Add(this.btnRefresh);
            this.splitContainer1.Panel1.Controls.Add(this.btnSelectAll);
            this.splitContainer1.Panel1.Controls.Add(this.btnUnselectAll);
            this.splitContainer1.Panel1MinSize = 200;
            this.splitContainer1.Panel2.Controls.Add(this.tabControl);
            this.splitContainer1.Size = new Size(713, 399);
            this.splitContainer1.SplitterDistance = 200;
            this.splitContainer1.TabIndex = 5;
            this.splitContainer1.TabStop = false;
            // 
            // progressBar
            // 
            this.progressBar.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.progressBar.Location = new Point(11, 418);
            this.progressBar.Name = "progressBar";
            this.progressBar.Size = new Size(695, 17);
            this.progressBar.TabIndex = 6;
            // 
            // labelStatus
            // 
            this.labelStatus.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            this.labelStatus.AutoSize = true;
            this.labelStatus.Location = new Point(8, 402);
            this.labelStatus.Name = "labelStatus";
            this.labelStatus.Size = new Size(81, 13);
            this.labelStatus.TabIndex = 7;
            this.labelStatus.Text = "Progress Status";
            // 
            // PageStep4
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.labelStatus);
            this.Controls.Add(this.progressBar);
            this.Controls.Add(this.splitContainer1);
            this.Name = "PageStep4";
            this.Size = new Size(713, 438);
            this.tabControl.ResumeLayout(false);
            this.tabPage1.ResumeLayout(false);
            this.tabPage2.ResumeLayout(false);
            this.tabPage3.ResumeLayout(false);
            this.tabPage5.ResumeLayout(false);
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            this.splitContainer1.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
