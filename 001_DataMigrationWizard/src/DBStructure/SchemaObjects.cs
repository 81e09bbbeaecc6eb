/*
 * Holds the remaining schema objects as serializable data and declares the interfaces each source
 * reader implements. Every object starts checked, and the engine creates only checked indexes,
 * constraints, foreign keys and views. The engine uses a reader in a fixed order. It calls
 * OpenDatabase, then for each table OpenTable and GetRecord until null, then Close on that table
 * reader, and CloseDatabase at the end.
 */
using System;

namespace DBStructure
{
	[Serializable]
	public class IndexStructure
	{
		/// <param name="keyExpression">The key columns separated by ';', DESC(col) for a descending one.</param>
		public IndexStructure(string name, bool active, string keyExpression, string columns, bool unique, bool primary, bool fullText, bool sparse)
			: this(name, active, keyExpression, columns, null, unique, primary, fullText, sparse, false)
		{
		}

		/// <summary>
		/// Full constructor; the shorter one passes a null ForExpression and false for
		/// FKConstraint. The engine builds index keys from Expression alone, together with the name
		/// and the Primary and Unique flags.
		/// </summary>
		public IndexStructure(string name, bool active, string keyExpression, string columns, string forExpression, bool unique,
			bool primary, bool fullText, bool sparse, bool fkConstraint)
		{
			IndexName = name;
			Active = active;
			Expression = keyExpression;
			Columns = columns;
			ForExpression = forExpression;
			Unique = unique;
			Primary = primary;
			FKConstraint = fkConstraint;
			Checked = true;
		}

		public string IndexName { get; private set; }
		public bool Active { get; private set; }
		public string Expression { get; private set; }
		public string Columns { get; private set; }
		public string ForExpression { get; private set; }
		public bool Unique { get; private set; }
		public bool Primary { get; private set; }
		public bool FKConstraint { get; private set; }
		public bool Checked { get; set; }
	}

	/// <summary>
	/// A foreign key of the table that holds it. Rules: 0 none, 1 cascade, 2 set null, 3 set default.
	/// </summary>
	[Serializable]
	public class ForeignKeyStructure
	{
		/// <summary>
		/// Short form: ForeignTable and PrimaryColumns stay null. The engine reads the name,
		/// PrimaryTable, ForeignKeyColumns, the two rules and the description.
		/// </summary>
		public ForeignKeyStructure(string name, string primaryTable, string foreignKeyColumns, string description, int updateRule, int deleteRule)
			: this(name, primaryTable, null, null, foreignKeyColumns, description, updateRule, deleteRule)
		{
		}

		public ForeignKeyStructure(string name, string primaryTable, string foreignTable, string primaryColumns, string foreignKeyColumns,
			string description, int updateRule, int deleteRule)
		{
			ForeignKeyName = name;
			PrimaryTable = primaryTable;
			ForeignTable = foreignTable;
			PrimaryColumns = primaryColumns;
			// A list such as "[a],[b]" or "a;b"; the engine extracts the names in either form and
			// maps each to its destination column.
			ForeignKeyColumns = foreignKeyColumns;
			Description = description;
			UpdateRule = updateRule;
			DeleteRule = deleteRule;
			Checked = true;
		}

		public string ForeignKeyName { get; private set; }
		public string PrimaryTable { get; private set; }
		public string ForeignTable { get; private set; }
		public string PrimaryColumns { get; private set; }
		public string ForeignKeyColumns { get; private set; }
		public string Description { get; private set; }
		public int UpdateRule { get; private set; }
		public int DeleteRule { get; private set; }
		public bool Checked { get; set; }
	}

	[Serializable]
	public class ConstraintStructure
	{
		/// <summary>
		/// Short form: the constraint applies to insert, update and delete alike.
		/// </summary>
		public ConstraintStructure(string name, string expression, string description)
			: this(name, expression, description, true, true, true)
		{
		}

		public ConstraintStructure(string name, string expression, string description, bool affectsUpdate, bool affectsDelete, bool affectsInsertion)
		{
			ConstraintName = name;
			Body = expression;
			Description = description;
			AffectsUpdate = affectsUpdate;
			AffectsDelete = affectsDelete;
			AffectsInsertion = affectsInsertion;
			Checked = true;
		}

		/// <summary>
		/// Name, body and description are settable because ConstraintEditForm writes the edited
		/// values back into them.
		/// </summary>
		public string ConstraintName { get; set; }
		public string Body { get; set; }
		public string Description { get; set; }
		public bool AffectsUpdate { get; private set; }
		public bool AffectsDelete { get; private set; }
		public bool AffectsInsertion { get; private set; }
		public bool Checked { get; set; }
	}

	[Serializable]
	public class ViewStructure
	{
		public ViewStructure(string name, string sql, string description)
		{
			Name = name;
			SqlState = sql;
			Description = description;
			Checked = true;
		}

		public string Name { get; set; }
		public string SqlState { get; set; }
		public string Description { get; set; }
		public bool Checked { get; set; }
		/// <summary>
		/// Starts false, and LoadViewsProperty shows a not-compatible warning while it stays false.
		/// </summary>
		public bool Compatible { get; set; }
	}

	/// <summary>
	/// The engine passes the destination table to GetRecord and pairs element k of each returned
	/// array with the k-th checked column of that table.
	/// </summary>
	public interface IMigrationTableReader
	{
		/// <summary>The checked columns' values of the next row, or null after the last one.</summary>
		object[] GetRecord(TableStructure tblStructure);
		/// <summary>
		/// The engine calls this once, after GetRecord has returned null.
		/// </summary>
		void Close();
	}

	/// <summary>
	/// GetDatabaseStructure is called by the engine on a freshly created reader without
	/// OpenDatabase; reading rows goes through OpenDatabase first.
	/// </summary>
	public interface IMigrationDatabaseReader
	{
		void OpenDatabase();
		void CloseDatabase();
		/// <summary>
		/// Takes the source table's name; the rows then come from the returned table reader.
		/// </summary>
		IMigrationTableReader OpenTable(string tblName);
		DatabaseStructure GetDatabaseStructure();
		long GetTableRowCount(string tblName);
	}
}
