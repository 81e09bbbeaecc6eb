/*
 * Reads schema and rows from a VistaDB database that the caller has already opened, through the
 * DDA interfaces. GetDatabaseStructure enumerates the tables and builds each TableStructure from
 * the table schema. Indexes that back foreign keys are skipped, and each foreign key is resolved
 * against its parent table's primary index. Views are read last, over an ADO.NET connection
 * wrapped around the same database. Opening and closing are left to the caller, so OpenDatabase
 * and CloseDatabase do nothing, and every method checks that the database is still open.
 */
using System;
using System.Collections;
using System.Data;
using DBStructure;
using VistaDB;
using VistaDB.DDA;
using VistaDB.Diagnostic;
using VistaDB.Provider;

namespace VistaDBReader
{
	public class VistaDB30Reader : IMigrationDatabaseReader
	{
		/// <summary>
		/// Supplied by the caller, who owns its lifetime; this reader never opens or closes it.
		/// </summary>
		private IVistaDBDatabase	db		= null;

		/// <summary>
		/// Rejects a null or closed database at construction. GetDatabaseStructure and OpenTable
		/// repeat the check because the caller may close it later.
		/// </summary>
		public VistaDB30Reader(IVistaDBDatabase db)
		{
			if (db == null || db.IsClosed)
            {
                throw new System.ArgumentNullException("Database can't be null and should be opened");
            }
            this.db = db;
        }

		public DatabaseStructure GetDatabaseStructure()
		{
			try
			{
				if (db == null || db.IsClosed)
				{
					throw new System.ArgumentNullException("Database can't be null reference and should be opened");
                }

				ArrayList tables = new ArrayList();

				TableStructure[]	tbl = null;
				ViewStructure[]		view= null;

				// Create Db_Schema
				int			lcid		= db.Culture.LCID;
				bool		isCase		= db.CaseSensitive;
				string		description	= db.Description;
				int			pageSize	= db.PageSize;

				// The returned list fixes the table order of the result array: tbl[i] matches the
				// i-th enumerated name.
				tables = db.EnumTables();
				tbl = new TableStructure[tables.Count];
				
				for (int i = 0, n = tables.Count; i < n; i++)
				{
					tbl[i] = GetTableSchema(tables[i].ToString());
				}
				
				CloseDatabase();
				
				// Views are queried through the GetViews() table function.
				view = GetViewStructure();

				return new DatabaseStructure(tbl, view, lcid, isCase, description, pageSize);
			}
			catch (VistaDBException e)
			{
				throw e;
			}
		}

		public void OpenDatabase()
		{
		}

		public void CloseDatabase()
		{
		}

		public IMigrationTableReader OpenTable(string tblName)
		{
			try
			{
				if (db == null || db.IsClosed)
				{
					throw new System.ArgumentNullException("Database can't be null reference and should be opened");
				}

				return new VistaDB30TableReader(db, tblName);
			}
			catch (VistaDBException e)
			{
				throw e;
			}
			catch
			{
				throw;
			}
		}

		private ViewStructure[] GetViewStructure()
		{
			ViewStructure[] view = null;

			using (VistaDBConnection conn = new VistaDBConnection(db))
			{
				// Column 0 of each row becomes the view name and column 1 its definition. The
				// description is left empty.
				using (VistaDBDataAdapter vv = new VistaDBDataAdapter("SELECT * FROM GetViews()", conn))
				{
					using (DataTable dt = new DataTable())
					{
						vv.Fill(dt);
						view = new ViewStructure[dt.Rows.Count];
						
						int i = 0;
						foreach (DataRow dr in dt.Rows)
						{
							view[i] = new ViewStructure(dr[0].ToString(), dr[1].ToString(), String.Empty);
							i++;
						}
					}	
				}
			}
			return view;
		}

		public long GetTableRowCount(string tblName)
		{
			// The table is opened only to read RowCount, then disposed by the using block.
			using (IVistaDBTable table = db.OpenTable(tblName, true, true))
			{
				return table.RowCount;
			}
		}

		/// <summary>
		/// Builds one table's structure from its schema: columns first, then non-FK indexes,
		/// constraints and foreign keys.
		/// </summary>
		private TableStructure GetTableSchema(string tblName)
		{
			// Get table structure
			IVistaDBTableSchema		schTable = null;
			schTable = db.TableSchema(tblName);
			
			// columns
			ColumnStructure[]				cols;
			IndexStructure[]				idxs;
			ForeignKeyStructure[]			fks;
			ConstraintStructure[]			cons;
			int								i;

			int								colCount = schTable.ColumnCount;
			cols = new ColumnStructure[colCount];
			// Column names are kept by position so that GetIndexStructure can turn a key column's
			// RowIndex back into a name.
			ArrayList						colNames = new ArrayList();
			
			for (i = 0; i < colCount; i++)
			{
				string colName = schTable[i].Name;

				colNames.Add(colName);

				// A column with no identity or default entry is passed as null to
				// GetColumnStructure.
				IVistaDBIdentityInformation	identInfo = schTable.Identities[colName];
				IVistaDBDefaultValueInformation		defInfo = schTable.Defaults[colName];

				cols[i] = GetColumnStructure(schTable[i], identInfo, defInfo);
			}

			// indexes
			int	vCount = 0;
			// Indexes flagged FKConstraint are counted so the array can exclude them. Example: 5
			// indexes, 2 of them FK-backed, give an array of 3.
			foreach (IVistaDBIndexInformation vIdx in schTable.Indexes)
			{
				if (vIdx.FKConstraint)
					vCount++;
			}

			idxs = new IndexStructure[schTable.Indexes.Count - vCount];
			
			i = 0;
			foreach (IVistaDBIndexInformation idxInfo in schTable.Indexes.Values)
			{
				if (!idxInfo.FKConstraint)
				{
					idxs[i] = GetIndexStructure(idxInfo, colNames);
					i++;
				}
			}
			
			// constraints
			cons = new ConstraintStructure[schTable.Constraints.Count];
			i = 0;
			foreach (IVistaDBConstraintInformation constrInfo in schTable.Constraints.Values)
			{
				cons[i] = GetConstrintStructure(constrInfo);
				i++;
			}
			
			// foreign keys -- Primary (Parent) Table points to the table of the constraint
			// foreign keys get built from the relationship info.
			fks = new ForeignKeyStructure[schTable.ForeignKeys.Count];
			i = 0;

			foreach (IVistaDBRelationshipInformation fkInfo in schTable.ForeignKeys.Values)
			{
				IVistaDBIndexInformation	pk = null;
				// The parent table's primary index supplies the referenced columns, formatted as
				// "[A],[B]".
				IVistaDBTableSchema			pTblSchema = db.TableSchema(fkInfo.PrimaryTable);
				System.Text.StringBuilder	pTblColumns = new System.Text.StringBuilder();

				// find key index in primary (parent) table
				// might be overkill, but verify that the index is a primary
				foreach (IVistaDBIndexInformation idxInfo in pTblSchema.Indexes)
				{
					if (idxInfo.Primary)
					{
						pk = idxInfo;
						break;
					}
				}

				// Build the foreign key columns
				foreach (IVistaDBKeyColumn ex in pk.KeyStructure)
				{
					pTblColumns.Append('[');
					pTblColumns.Append(pTblSchema[ex.RowIndex].Name);
					pTblColumns.Append(']');
					pTblColumns.Append(',');
				}

				// remove trailing comma
				pTblColumns.Remove(pTblColumns.Length -1, 1);

				// Build the foreign key structure to track 
				fks[i] = GetFKStructure(fkInfo, pTblColumns.ToString());
				i++;
			}

			return  new TableStructure(cols, idxs, fks, cons, tblName, schTable.Description);
		}

		/// <summary>
		/// Turns the ';'-separated child column list into the bracketed comma list used by the
		/// structure. Example: "CustId;Region" becomes "[CustId],[Region]".
		/// </summary>
		private ForeignKeyStructure GetFKStructure(IVistaDBRelationshipInformation fkInfo, string pTblColumns)
		{
			string uriFKCols = fkInfo.ForeignKey;
			string[]	cols = uriFKCols.Split(';');
			System.Text.StringBuilder	sb = new System.Text.StringBuilder();

			// ForeignKey structure uses a comma delimited list
			foreach ( string col in cols)
			{
				sb.Append('[');
				sb.Append(col);
				sb.Append(']');
				sb.Append(',');
			}

			// remove trailing comma (if it exists)
			if (sb.Length > 2)
			{
				// The length check skips trimming when the list is too short to hold a bracketed
				// name plus comma.
				sb.Remove(sb.Length -1, 1);
			}

			uriFKCols = sb.ToString();

            return new ForeignKeyStructure(fkInfo.Name, fkInfo.PrimaryTable, fkInfo.ForeignTable, pTblColumns, uriFKCols, fkInfo.Description, (int)fkInfo.UpdateIntegrity, (int)fkInfo.DeleteIntegrity);
		}

		private ConstraintStructure GetConstrintStructure(IVistaDBConstraintInformation constrInfo)
		{
            return new ConstraintStructure(constrInfo.Name,constrInfo.Expression,constrInfo.Description, constrInfo.AffectsUpdate, constrInfo.AffectsDelete, constrInfo.AffectsInsertion);
		}

		/// <summary>
		/// Each key column is written as "[Name] ", plus "DESC " when descending, then ","; the
		/// last two characters are then removed. Example: A ascending and B descending give "[A]
		/// ,[B] DESC ,", trimmed to "[A] ,[B] DESC".
		/// </summary>
		private IndexStructure GetIndexStructure(IVistaDBIndexInformation idxInfo, ArrayList columns)
		{
			System.Text.StringBuilder	colNames = new System.Text.StringBuilder();
			IVistaDBKeyColumn[]	key = idxInfo.KeyStructure;
			
			foreach (IVistaDBKeyColumn ex in key)
			{
				colNames.Append('[');
				colNames.Append(columns[ex.RowIndex].ToString());
				colNames.Append(']');
				colNames.Append(' ');
				if (ex.Descending)
				{
					colNames.Append("DESC");
					colNames.Append(' ');
				}
				colNames.Append(',');
			}
			colNames.Remove(colNames.Length-2, 2);

			// The second argument is the inverse of VIndex. The FKConstraint flag is passed
			// through as the last argument.
			return new IndexStructure(idxInfo.Name, !idxInfo.VIndex, idxInfo.KeyExpression, 
			                          colNames.ToString(), idxInfo.ForExpression, idxInfo.Unique, 
			                          idxInfo.Primary, false, false, idxInfo.FKConstraint);
		}

		/// <summary>
		/// Identity takes precedence. When a column has identity information its seed and step are
		/// used, and default-value information is ignored even if present.
		/// </summary>
		private ColumnStructure GetColumnStructure(IVistaDBColumnAttributes colInfo, IVistaDBIdentityInformation identInfo, IVistaDBDefaultValueInformation defaultInfo)
		{
			bool	isIdent	= false;
			string	defValue= null;
			string	defName	= null;
			bool	defUse	= false;

			string	seed	= null;
			string	step	= null;

			if (identInfo != null)
            {
                isIdent = true;
                step = identInfo.StepExpression;
                seed = identInfo.SeedValue;
            }
            else 
            {
				if (defaultInfo != null)
                {
                    defValue = defaultInfo.Expression;
                    defName =  defaultInfo.Description;
                    defUse = defaultInfo.UseInUpdate;
                }
			}
			
            return new ColumnStructure(colInfo.Name, colInfo.Caption, (int)colInfo.Type, colInfo.MaxLength, 
                colInfo.CodePage, isIdent, seed, step , defValue,defName, defUse , 
                colInfo.AllowNull, colInfo.Description, colInfo.ReadOnly, false, colInfo.Encrypted, false);
			
            }
	}
}
