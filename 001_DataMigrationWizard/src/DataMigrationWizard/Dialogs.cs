/*
 * Provides the controls for editing the destination structure. ViewProperties shows a view's old
 * and new values side by side and tests the new SQL on request. EditForm lays out one row per
 * field, and its subclasses copy the edited values back when OK is pressed. ColumnEditForm and
 * ConstraintEditForm write only into the new object, so Cancel leaves it untouched.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using DBStructure;
using VistaDB;

namespace DataMigrationWizard
{
	/// <summary>
	/// A view's old and new name, SQL and description; the new ones are edited, and Test checks the
	/// new SQL through PageStep4.TestViewSql.
	/// </summary>
	public class ViewProperties : UserControl
	{
		/// <summary>
		/// Supplies TestViewSql for the test button.
		/// </summary>
		private readonly PageStep4 page;
		private readonly TextBox txtOldName = new TextBox { ReadOnly = true };
		private readonly TextBox txtOldSql = new TextBox { ReadOnly = true, Multiline = true, ScrollBars = ScrollBars.Vertical };
		private readonly TextBox txtOldDesc = new TextBox { ReadOnly = true };
		internal readonly TextBox txtNewName = new TextBox();
		internal readonly TextBox txtNewSql = new TextBox { Multiline = true, ScrollBars = ScrollBars.Vertical };
		internal readonly TextBox txtNewDesc = new TextBox();
		internal readonly Label lblTest = new Label { AutoSize = false };

		public ViewProperties(PageStep4 page)
		{
			this.page = page;
			var test = new Button { Text = "Test SQL" };
			// Shows the result in green or red; msg is displayed only when the SQL fails the test.
			test.Click += (s, e) =>
			{
				string msg;
				bool ok = page.TestViewSql(txtNewSql.Text, out msg);
				lblTest.ForeColor = ok ? Color.Green : Color.Red;
				lblTest.Text = ok ? "The SQL is correct." : "The SQL is not correct. " + msg;
			};
			// Three columns: an 80-pixel label column, then equal halves for the old and new
			// values. Rows: a 20-pixel header, 28-pixel name and description rows around a SQL row
			// that takes the remaining height, and a 30-pixel test row.
			var grid = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 3, RowCount = 5 };
			grid.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 80));
			grid.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50));
			grid.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50));
			grid.RowStyles.Add(new RowStyle(SizeType.Absolute, 20));
			grid.RowStyles.Add(new RowStyle(SizeType.Absolute, 28));
			grid.RowStyles.Add(new RowStyle(SizeType.Percent, 100));
			grid.RowStyles.Add(new RowStyle(SizeType.Absolute, 28));
			grid.RowStyles.Add(new RowStyle(SizeType.Absolute, 30));
			grid.Controls.Add(new Label { Text = "Old" }, 1, 0);
			grid.Controls.Add(new Label { Text = "New" }, 2, 0);
			string[] names = { "Name:", "SQL:", "Description:" };
			TextBox[] olds = { txtOldName, txtOldSql, txtOldDesc }, news = { txtNewName, txtNewSql, txtNewDesc };
			// Rows 1 to 3 hold Name, SQL and Description, with the old box in column 1 and the new
			// box in column 2.
			for (int i = 0; i < 3; i++)
			{
				grid.Controls.Add(new Label { Text = names[i] }, 0, i + 1);
				olds[i].Dock = news[i].Dock = DockStyle.Fill;
				grid.Controls.Add(olds[i], 1, i + 1);
				grid.Controls.Add(news[i], 2, i + 1);
			}
			grid.Controls.Add(test, 0, 4);
			lblTest.Dock = DockStyle.Fill;
			grid.Controls.Add(lblTest, 1, 4);
			// The result label spans both value columns.
			grid.SetColumnSpan(lblTest, 2);
			Controls.Add(grid);
		}

		/// <summary>
		/// Fills both sides from the two views; only the new side can be edited.
		/// </summary>
		public void LoadViewsProperty(ViewStructure oldView, ViewStructure newView)
		{
			txtOldName.Text = oldView.Name;
			txtOldSql.Text = oldView.SqlState;
			txtOldDesc.Text = oldView.Description;
			txtNewName.Text = newView.Name;
			txtNewSql.Text = newView.SqlState;
			txtNewDesc.Text = newView.Description;
			// A compatible view shows no text; the red color applies once a warning is written.
			lblTest.Text = newView.Compatible ? string.Empty : "This view's SQL is not compatible.";
			lblTest.ForeColor = Color.Red;
		}
	}

	/// <summary>A small two-column dialog: labels with the old values beside the new ones' editors; OK accepts.</summary>
	public class EditForm : Form
	{
		/// <summary>
		/// Number of rows added so far; it sets each row's vertical position.
		/// </summary>
		private int row;

		protected EditForm(string title)
		{
			Text = title;
			FormBorderStyle = FormBorderStyle.FixedDialog;
			MaximizeBox = MinimizeBox = false;
			StartPosition = FormStartPosition.CenterParent;
			// Starts 60 pixels high, enough for the buttons alone; each AddRow makes it taller.
			ClientSize = new Size(520, 60);
			// Anchored bottom-right, so the buttons move down as rows make the form taller.
			var ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Anchor = AnchorStyles.Bottom | AnchorStyles.Right, Bounds = new Rectangle(344, 28, 80, 24) };
			var cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Anchor = AnchorStyles.Bottom | AnchorStyles.Right, Bounds = new Rectangle(432, 28, 80, 24) };
			// OK runs Accept before the dialog closes with DialogResult.OK; Cancel runs nothing.
			ok.Click += (s, e) => Accept();
			Controls.AddRange(new Control[] { ok, cancel });
			AcceptButton = ok;
			CancelButton = cancel;
		}

		protected T AddRow<T>(string caption, string oldValue, T editor) where T : Control
		{
			// Each row adds 28 pixels: row 0 sits at y 10 and row 2 at y 66, and three rows make
			// the form 144 pixels high.
			ClientSize = new Size(ClientSize.Width, ClientSize.Height + 28);
			Controls.Add(new Label { Text = caption, Bounds = new Rectangle(8, 10 + 28 * row, 100, 20) });
			Controls.Add(new Label { Text = oldValue, Bounds = new Rectangle(110, 10 + 28 * row, 190, 20) });
			editor.Bounds = new Rectangle(304, 8 + 28 * row, 208, 20);
			Controls.Add(editor);
			row++;
			return editor;
		}

		/// <summary>
		/// Does nothing here; subclasses copy the editors' values into their target object.
		/// </summary>
		protected virtual void Accept() { }
	}

	/// <summary>Edits the new column: name, type, width and whether it takes nulls.</summary>
	public class ColumnEditForm : EditForm
	{
		private readonly ColumnStructure newColumn;
		internal readonly TextBox txtName;
		internal readonly ComboBox cboType;
		internal readonly NumericUpDown nudWidth;
		internal readonly CheckBox chkNull;

		/// <summary>
		/// The old column's values appear as labels, and the editors start from the new column's
		/// values.
		/// </summary>
		public ColumnEditForm(ColumnStructure oldColumn, ColumnStructure newColumn) : base("Column " + oldColumn.ColumnName)
		{
			this.newColumn = newColumn;
			txtName = AddRow("Name:", oldColumn.ColumnName, new TextBox { Text = newColumn.ColumnName });
			cboType = AddRow("Type:", ((VistaDBType)oldColumn.Type).ToString(), new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList });
			// The list holds every VistaDBType name, and the current type is selected by its name.
			cboType.Items.AddRange(Enum.GetNames(typeof(VistaDBType)));
			cboType.SelectedItem = ((VistaDBType)newColumn.Type).ToString();
			// NumericUpDown rejects a value below its minimum of 0, so a negative width starts at
			// 0.
			nudWidth = AddRow("Width:", oldColumn.Width.ToString(), new NumericUpDown { Maximum = int.MaxValue, Value = Math.Max(0, newColumn.Width) });
			chkNull = AddRow("Allow nulls:", oldColumn.AllowNull ? "Yes" : "No", new CheckBox { Checked = newColumn.AllowNull });
		}

		protected override void Accept()
		{
			newColumn.ColumnName = txtName.Text;
			// The selected name is parsed back to the enum and stored as its number.
			newColumn.Type = (int)Enum.Parse(typeof(VistaDBType), (string)cboType.SelectedItem);
			newColumn.Width = (int)nudWidth.Value;
			newColumn.AllowNull = chkNull.Checked;
		}
	}

	/// <summary>Edits the new constraint: name, expression and description.</summary>
	public class ConstraintEditForm : EditForm
	{
		private readonly ConstraintStructure newConstraint;
		internal readonly TextBox txtName, txtBody, txtDescription;

		public ConstraintEditForm(ConstraintStructure oldConstraint, ConstraintStructure newConstraint) : base("Constraint " + oldConstraint.ConstraintName)
		{
			this.newConstraint = newConstraint;
			txtName = AddRow("Name:", oldConstraint.ConstraintName, new TextBox { Text = newConstraint.ConstraintName });
			txtBody = AddRow("Expression:", oldConstraint.Body, new TextBox { Text = newConstraint.Body });
			txtDescription = AddRow("Description:", oldConstraint.Description, new TextBox { Text = newConstraint.Description });
		}

		/// <summary>
		/// Copies all three fields into the new constraint, whether or not they were changed.
		/// </summary>
		protected override void Accept()
		{
			newConstraint.ConstraintName = txtName.Text;
			newConstraint.Body = txtBody.Text;
			newConstraint.Description = txtDescription.Text;
		}
	}
}
