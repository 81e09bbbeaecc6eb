/*
 * Models a database's schema as serializable objects. DatabaseStructure holds an ordered array of
 * TableStructure, plus views and database settings, and each table holds lists of columns,
 * indexes, foreign keys and constraints. The engine pairs table i of the source structure with
 * table i of the destination, so the order given to the constructor matters. Clone deep-copies the
 * whole graph through binary serialization, which is why every class and nested list here is
 * marked Serializable.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.Serialization.Formatters.Binary;

namespace DBStructure
{
	/// <summary>
	/// The structure of a whole database: its tables in reading order, its views and its settings.
	/// </summary>
	[Serializable]
	public class DatabaseStructure
	{
		/// <summary>
		/// No member adds or removes tables after construction; tables can only be unchecked, which
		/// keeps the positions of a structure and its clone aligned.
		/// </summary>
		private readonly TableStructure[] tables;
		private readonly List<ViewStructure> views;

		public DatabaseStructure(TableStructure[] tables, ViewStructure[] views, int lcid, bool caseSensitive, string description, int pageSize)
		{
			// A null argument gives an empty array rather than a null field, so TableCount is 0.
			this.tables = tables ?? new TableStructure[0];
			// Copied into a list so views can be added or removed through Views.
			this.views = new List<ViewStructure>(views ?? new ViewStructure[0]);
			Lcid = lcid;
			CaseSensitive = caseSensitive;
			Description = description;
			PageSize = pageSize;
		}

		public DatabaseStructure(TableStructure[] tables, int lcid, bool caseSensitive, string description, int pageSize)
			: this(tables, null, lcid, caseSensitive, description, pageSize)
		{
		}

		/// <summary>
		/// Settable because the engine replaces it with DestDBLcid when that is nonzero.
		/// </summary>
		public int Lcid { get; set; }
		public bool CaseSensitive { get; private set; }
		public string Description { get; private set; }
		public int PageSize { get; private set; }

		public int TableCount { get { return tables.Length; } }

		/// <summary>
		/// An index outside 0..TableCount-1 throws IndexOutOfRangeException.
		/// </summary>
		public TableStructure this[int index] { get { return tables[index]; } }

		/// <summary>Never null.</summary>
		public List<ViewStructure> Views { get { return views; } }

		/// <summary>A deep copy, edited apart from this one.</summary>
		public DatabaseStructure Clone()
		{
			// Serializes the whole object graph to memory and reads it back, so the copy shares no
			// objects with this one.
			using (var ms = new MemoryStream())
			{
				var bf = new BinaryFormatter();
				bf.Serialize(ms, this);
				// Rewinds the stream first; otherwise Deserialize would start reading at the end.
				ms.Position = 0;
				return (DatabaseStructure)bf.Deserialize(ms);
			}
		}
	}

	/// <summary>
	/// One table: its columns, indexes, foreign keys and check constraints.
	/// </summary>
	[Serializable]
	public class TableStructure
	{
		/// <summary>
		/// The nested lists must be Serializable as well, or Clone and the script file could not
		/// serialize the tables that hold them.
		/// </summary>
		[Serializable]
		public class ColumnCollection : List<ColumnStructure>
		{
			public ColumnCollection(IEnumerable<ColumnStructure> items) : base(items) { }
			/// <summary>
			/// Counts the columns whose Checked flag is still set.
			/// </summary>
			public int CheckedCount { get { return this.Count(c => c.Checked); } }
		}

		[Serializable]
		public class IndexCollection : List<IndexStructure>
		{
			public IndexCollection(IEnumerable<IndexStructure> items) : base(items) { }
		}

		[Serializable]
		public class ForeignKeyCollection : List<ForeignKeyStructure>
		{
			public ForeignKeyCollection(IEnumerable<ForeignKeyStructure> items) : base(items) { }
		}

		[Serializable]
		public class ConstraintCollection : List<ConstraintStructure>
		{
			public ConstraintCollection(IEnumerable<ConstraintStructure> items) : base(items) { }
		}

		/// <summary>
		/// Builds a table without a schema; GetFullTableName then returns the bare name.
		/// </summary>
		public TableStructure(ColumnStructure[] columns, IndexStructure[] indexes, ForeignKeyStructure[] foreignKeys,
			ConstraintStructure[] constraints, string name, string description)
			: this(columns, indexes, foreignKeys, constraints, name, null, description)
		{
		}

		public TableStructure(ColumnStructure[] columns, IndexStructure[] indexes, ForeignKeyStructure[] foreignKeys,
			ConstraintStructure[] constraints, string name, string schema, string description)
		{
			// Null arrays become empty lists, so callers can iterate without null checks.
			Columns = new ColumnCollection(columns ?? new ColumnStructure[0]);
			Indexes = new IndexCollection(indexes ?? new IndexStructure[0]);
			ForeignKeys = new ForeignKeyCollection(foreignKeys ?? new ForeignKeyStructure[0]);
			Constraints = new ConstraintCollection(constraints ?? new ConstraintStructure[0]);
			TableName = name;
			Schema = schema;
			Description = description;
			Checked = true;
		}

		public string TableName { get; private set; }
		public string Schema { get; private set; }
		public string Description { get; set; }
		public bool Checked { get; set; }
		public ColumnCollection Columns { get; private set; }
		public IndexCollection Indexes { get; private set; }
		public ForeignKeyCollection ForeignKeys { get; private set; }
		public ConstraintCollection Constraints { get; private set; }

		/// <summary>"schema.table"; a name that already carries its schema is kept.</summary>
		public static string GetFullTableName(string schema, string name)
		{
			// For example ("dbo", "Orders") gives "dbo.Orders", ("dbo", "DBO.Orders") keeps
			// "DBO.Orders", and a null or empty schema returns the name unchanged.
			if (string.IsNullOrEmpty(schema) || name.StartsWith(schema + ".", StringComparison.OrdinalIgnoreCase))
				return name;
			return schema + "." + name;
		}

		/// <summary>"schema.table" gives "table".</summary>
		public static string GetShortTableName(string fullName)
		{
			// With no dot, LastIndexOf returns -1, so the whole name comes back; "a.b.c" gives
			// "c".
			return fullName.Substring(fullName.LastIndexOf('.') + 1);
		}
	}
}
