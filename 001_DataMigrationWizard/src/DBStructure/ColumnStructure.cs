/*
 * Holds one column's definition in a form that does not depend on the source, so the migration
 * engine can treat every source alike. The OLE DB and type-name constructors translate their
 * source's type with FromOleDb or FromTypeName. They then pass all values to the VistaDB
 * constructor, which is the only one that stores them. Every column starts checked; the engine
 * creates only checked columns, and the column dialog edits name, type, width and null rule on the
 * destination copy.
 */
using System;
using System.Data.OleDb;
using VistaDB;

namespace DBStructure
{
	/// <summary>
	/// One column. Type is a VistaDBType number whatever the source was: each constructor maps its
	/// source's type (an OleDbType, a SQL Server or SQL Server CE type name, or a VistaDB type).
	/// </summary>
	[Serializable]
	public class ColumnStructure
	{
		/// <summary>An Access (OLE DB) column.</summary>
		public ColumnStructure(string name, string caption, OleDbType type, bool autoUpdate, bool encrypted, int maxLength, int codePage,
			bool identity, string seed, string step, string defaultValue, bool defaultUseInUpdate, bool allowNull, string description,
			bool readOnly, bool packed, bool unicode, bool hidden)
			: this(name, caption, (int)FromOleDb(type, maxLength), maxLength, codePage, identity, seed, step, defaultValue, null,
				defaultUseInUpdate, allowNull, description, readOnly, packed, encrypted, unicode)
		{
		}

		/// <summary>A SQL Server or SQL Server CE column, typed by name ("nvarchar", "int", ...).</summary>
		public ColumnStructure(string name, string caption, string typeName, int maxLength, int codePage, bool identity, string seed,
			string step, string defaultValue, bool defaultUseInUpdate, bool allowNull, string description, bool readOnly, bool packed,
			bool encrypted, bool unicode)
			: this(name, caption, (int)FromTypeName(typeName), maxLength, codePage, identity, seed, step, defaultValue, null,
				defaultUseInUpdate, allowNull, description, readOnly, packed, encrypted, unicode)
		{
		}

		/// <summary>A VistaDB column.</summary>
		public ColumnStructure(string name, string caption, int type, int maxLength, int codePage, bool identity, string seed,
			string step, string defaultValue, string defaultName, bool defaultUseInUpdate, bool allowNull, string description,
			bool readOnly, bool packed, bool encrypted, bool unicode)
		{
			ColumnName = name;
			Caption = caption;
			// Stored as an int; the engine and the column dialog cast it back to VistaDBType
			// before using it.
			Type = type;
			// A width of zero or below reaches CreateTable as 0.
			Width = maxLength;
			CodePage = codePage;
			Identity = identity;
			Seed = seed;
			Step = step;
			DefaultValue = defaultValue;
			// Only the VistaDB constructor supplies a default's name; the other two pass null.
			DefaultName = defaultName;
			DefaultUseInUpdate = defaultUseInUpdate;
			AllowNull = allowNull;
			Description = description;
			ReadOnly = readOnly;
			Encrypted = encrypted;
			// Every new column starts checked, so it is migrated unless this flag is cleared.
			Checked = true;
		}

		public string ColumnName { get; set; }
		public string Caption { get; set; }
		public int Type { get; set; }
		public int Width { get; set; }
		public int CodePage { get; set; }
		public bool Identity { get; set; }
		/// <summary>The next identity value.</summary>
		public string Seed { get; set; }
		public string Step { get; set; }
		public string DefaultValue { get; set; }
		public string DefaultName { get; set; }
		public bool DefaultUseInUpdate { get; set; }
		public bool AllowNull { get; set; }
		public string Description { get; set; }
		public bool ReadOnly { get; set; }
		public bool Encrypted { get; set; }
		public bool Checked { get; set; }

		/// <summary>
		/// A few names are mapped explicitly. Any other name is matched against the VistaDBType
		/// member names, ignoring case, and a name that matches nothing becomes NText.
		/// </summary>
		private static VistaDBType FromTypeName(string typeName)
		{
			VistaDBType t;
			switch (typeName.ToLowerInvariant())
			{
				case "numeric": return VistaDBType.Decimal;
				case "binary": return VistaDBType.VarBinary;
				case "rowversion": return VistaDBType.Timestamp;
				// All four date and time types collapse to DateTime.
				case "date": case "time": case "datetime2": case "datetimeoffset": return VistaDBType.DateTime;
				// For example "NVARCHAR" parses to NVarChar. Enum.TryParse also accepts a numeric
				// string such as "3" and returns that number as the type.
				default: return Enum.TryParse(typeName, true, out t) ? t : VistaDBType.NText;
			}
		}

		/// <summary>
		/// Only the wide character types look at maxLength; every other case depends on the OLE DB
		/// type alone.
		/// </summary>
		private static VistaDBType FromOleDb(OleDbType type, int maxLength)
		{
			switch (type)
			{
				// Unsigned integers map to the signed VistaDB type of the same width.
				case OleDbType.BigInt: case OleDbType.UnsignedBigInt: return VistaDBType.BigInt;
				case OleDbType.Integer: case OleDbType.UnsignedInt: return VistaDBType.Int;
				case OleDbType.SmallInt: case OleDbType.UnsignedSmallInt: return VistaDBType.SmallInt;
				case OleDbType.TinyInt: case OleDbType.UnsignedTinyInt: return VistaDBType.TinyInt;
				case OleDbType.Boolean: return VistaDBType.Bit;
				case OleDbType.Currency: return VistaDBType.Money;
				case OleDbType.Date: case OleDbType.DBDate: case OleDbType.DBTime: case OleDbType.DBTimeStamp: case OleDbType.Filetime:
					return VistaDBType.DateTime;
				case OleDbType.Decimal: case OleDbType.Numeric: case OleDbType.VarNumeric: return VistaDBType.Decimal;
				// The 8-byte Double becomes Float and the 4-byte Single becomes Real.
				case OleDbType.Double: return VistaDBType.Float;
				case OleDbType.Single: return VistaDBType.Real;
				case OleDbType.Guid: return VistaDBType.UniqueIdentifier;
				case OleDbType.Binary: case OleDbType.VarBinary: return VistaDBType.VarBinary;
				case OleDbType.LongVarBinary: return VistaDBType.Image;
				case OleDbType.Char: return VistaDBType.Char;
				case OleDbType.VarChar: return VistaDBType.VarChar;
				case OleDbType.LongVarChar: return VistaDBType.Text;
				// For example a VarWChar of length 50 becomes NVarChar, while a length of 0 or 300
				// becomes NText.
				case OleDbType.WChar: case OleDbType.VarWChar: case OleDbType.BSTR:
					// Access memo fields come as wide text without a length limit.
					return maxLength > 0 && maxLength <= 255 ? VistaDBType.NVarChar : VistaDBType.NText;
				// Any OLE DB type not listed above is stored as NText.
				default: return VistaDBType.NText;
			}
		}
	}
}
