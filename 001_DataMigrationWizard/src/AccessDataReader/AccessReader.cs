/*
 * Reads the schema and data of a Microsoft Access database through OLE DB and turns them into the
 * migration wizard's structure objects. GetDatabaseStructure walks the OLE DB Tables rowset. For
 * each table it builds columns, indexes, foreign keys and CHECK constraints, then adds views, and
 * reports progress through the optional callback. All methods share one OleDbConnection.
 * GetDatabaseStructure closes it when it finishes, so any later call that runs a command needs
 * OpenDatabase first. OpenTable loads a whole table into memory and passes it to SQLTableReader
 * together with the header-removal flag given to the constructor.
 */
using System;
using System.Collections;
using System.Data;
using System.Data.OleDb;
using DBStructure;
using SQLDataReader;
using DataMigrationWizard;

namespace AccessDataReader
{
    public class AccessReader : IMigrationDatabaseReader
    {
		/// <summary>
		/// Progress percentage at which per-table reporting starts: 0 is sent for the table list,
		/// 10 to 90 for the tables, and 90 for the views.
		/// </summary>
		private const	int QueryTimePart	= 10;

		/// <summary>
		/// Shared by every method. GetDatabaseStructure opens it if closed and always closes it in
		/// its finally block, whether it succeeds or fails.
		/// </summary>
		private OleDbConnection			conn;
		private bool					removeHeaders;
		private ThreadCallBack			callBack;

        public AccessReader(string connStr, bool removeOLEHeaders, ThreadCallBack callBack)
        {
            conn = new OleDbConnection(connStr);
			removeHeaders = removeOLEHeaders;
			this.callBack = callBack;
        }
		
		/// <summary>
		/// Opens the connection only when it is not already open, so calling this again is
		/// harmless. Call it before GetTableRowCount once GetDatabaseStructure has closed the
		/// connection.
		/// </summary>
		public void OpenDatabase()
		{
			try
			{
				// Open the DataBase If not Open
				if (conn.State != ConnectionState.Open)
				{
					conn.Open();
				}
			}
			catch
			{
				throw;
			}
		}

		/// <summary>
		/// Intentionally empty; the connection is closed only by GetDatabaseStructure.
		/// </summary>
		public void CloseDatabase()
		{
			//don't close it because we need it open to get the columns and keys
		}

		/// <summary>
		/// Reads every row of the table into an in-memory DataTable. The table name is wrapped in
		/// square brackets so names containing spaces still parse. OleDbDataAdapter.Fill opens a
		/// closed connection itself and closes it again afterwards.
		/// </summary>
		public IMigrationTableReader OpenTable(string tableName)
		{
			try
			{
				OleDbCommand	Mycommand	= new OleDbCommand("SELECT * FROM [" + tableName + "]", conn);
				OleDbDataAdapter Myd		= new OleDbDataAdapter(Mycommand);
                DataTable Mytable			= new DataTable();
				Myd.Fill(Mytable);
         
				return new SQLTableReader(Mytable, removeHeaders);
			}
			catch
			{
				throw;
			}
		}

		public DatabaseStructure GetDatabaseStructure()
		{
			DatabaseStructure		structure	= null;

            ArrayList				cols		= new ArrayList();
			ArrayList				tables		= new ArrayList();
			
			try
			{
				// Report progress with the needed values
				if (callBack != null)
					callBack(0, "Loading tables list...");

				if (conn.State == ConnectionState.Closed)
					conn.Open();

				// The fourth restriction limits the rowset to TABLE_TYPE "TABLE", so views and
				// system tables are not loaded as tables.
				DataTable	dtTables	= conn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, new object[] {null, null, null, "TABLE"});
				int taskSize = 80;
				
				for (int i = 0, n = dtTables.Rows.Count; i < n; i++)
				{
					DataRow		row			= dtTables.Rows[i];
					string		strTblName	= Convert.ToString(row["TABLE_NAME"]);

					// Multiplying before dividing keeps integer precision. Example: with 4 tables,
					// table index 2 reports 10 + 80*2/4 = 50.
					if (callBack != null)
						callBack(QueryTimePart + taskSize * i / n, String.Format("Loading schema of table {0}",strTblName));

					TableStructure	tblSchema	= GetTableStructure(strTblName);
					tblSchema.Description = Convert.ToString(row["DESCRIPTION"]);
					if (tblSchema != null)
						tables.Add(tblSchema);
				}

				//Load Views
				if (callBack != null)
					callBack(90, "Loading views list...");

				ViewStructure[] views = GetViewsStructure();

				// Create Structure Object
				structure = new DatabaseStructure((TableStructure[])tables.ToArray(typeof(TableStructure)),
												 views,
												 System.Globalization.CultureInfo.CurrentCulture.LCID,
												 false,
												 string.Empty,
												 1);
			}
			catch
			{
				throw;
			}
			finally
			{
				conn.Close();
			}
			return structure;
		}

		/// <summary>
		/// Runs the four per-table schema reads in turn on the shared open connection and combines
		/// their results; the table description is left empty here and filled in by the caller.
		/// </summary>
		private TableStructure GetTableStructure(string tableName)
		{
			ColumnStructure[]		cols	= GetColumnsStructure(tableName);
			IndexStructure[]		indexs	= GetIndexesStructure(tableName);
			ForeignKeyStructure[]	fk		= GetForeignKeyStructure(tableName);
			ConstraintStructure[]	con		= GetConstraintsStucture(tableName);

			TableStructure			table	= new TableStructure(cols, indexs, fk, con, tableName, string.Empty);

			return table;
		}
		
		private ViewStructure[] GetViewsStructure()
		{
			ArrayList views = new ArrayList();

			// Positional columns of the OLE DB VIEWS rowset: 2 is TABLE_NAME, 3 is VIEW_DEFINITION
			// and 6 is DESCRIPTION.
			DataTable dtViews = conn.GetOleDbSchemaTable(OleDbSchemaGuid.Views, null);

			foreach (DataRow dr in dtViews.Rows)
			{
				string name			= Convert.ToString(dr[2]);
				string sql			= Convert.ToString(dr[3]);
				string description	= Convert.ToString(dr[6]);

				views.Add(new ViewStructure(name, sql, description));
			}

			return (ViewStructure[]) views.ToArray(typeof(ViewStructure));
		}
		 
		/// <summary>
		/// Combines two schema sources. The Columns rowset supplies name, type, length, default,
		/// nullability, flags and description. A schema-only reader supplies the auto-increment and
		/// read-only flags, which that rowset does not carry.
		/// </summary>
		private ColumnStructure[] GetColumnsStructure(string tableName)
		{
			ColumnStructure[]	cols;
			
			try
			{
				ArrayList colList = new ArrayList(255);

				// Read Columns Structure
				DataTable schemaCol = conn.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, new object[] {null,null, tableName, null});

				// query an empty result set so you can retrieve important schema values
				OleDbCommand tmp = new OleDbCommand("SELECT * FROM [" + tableName + "]", conn);
				// SchemaOnly returns no rows, and KeyInfo makes the provider fill in
				// IsAutoIncrement and IsReadOnly in the schema table.
				OleDbDataReader tmpReader = tmp.ExecuteReader(CommandBehavior.SchemaOnly | CommandBehavior.KeyInfo);
				DataTable dt = tmpReader.GetSchemaTable();
				tmpReader.Close();

				// Fetches rows by ORDINAL_POSITION 1..Count so columns come out in table order,
				// whatever order the rowset rows arrive in.
				for (int i = 1; i <= schemaCol.Rows.Count; i++)
				{
					DataRow		row		= schemaCol.Select("ORDINAL_POSITION =" + i.ToString())[0];

					string	name		= Convert.ToString(row["COLUMN_NAME"]);
					int		propSetting	= Convert.ToInt32(row["DATA_TYPE"]);
					OleDbType colType	= (OleDbType) propSetting;
					// A DBNull maximum length, as for non-character types, becomes 0.
					int		colMaxLength= row["CHARACTER_MAXIMUM_LENGTH"] == DBNull.Value ? 0 : Convert.ToInt32(row["CHARACTER_MAXIMUM_LENGTH"]);
					string	colDefault	= Convert.ToString(row["COLUMN_DEFAULT"]);
					bool	isNull		= Convert.ToBoolean(row["IS_NULLABLE"]);
					string	description	= Convert.ToString(row["DESCRIPTION"]);
					bool	ident		= false;
					bool	readOnly	= false;
					
					// find out whether this is an autoincrement field
					foreach(DataRow fieldRow in dt.Rows)
					{
						// Matches the column by exact ordinal string comparison. A column with no
						// match keeps ident and readOnly false.
						string columnName = Convert.ToString(fieldRow["ColumnName"]);
						if (columnName.CompareTo(name) == 0)
						{
							ident = Convert.ToBoolean(fieldRow["IsAutoIncrement"]);
							readOnly = Convert.ToBoolean(fieldRow["IsReadOnly"]);
							break;
						}
					}
					
					string	seedValue	= string.Empty;
					// For auto-increment columns the seed is the current maximum plus one, or "1"
					// when the table is empty. Example: MAX returns 41, so the seed is "42".
					if (ident)
					{
						OleDbCommand maxCmd = new OleDbCommand("SELECT MAX([" + name + "]) FROM [" + tableName + "]", conn);
						object res = maxCmd.ExecuteScalar();
						seedValue	= (res == DBNull.Value) ? "1" : Convert.ToString((int) res + 1);
					}

					// Bit 0x10 sets autoUpdate and bit 0x80 sets encrypted. Each bit is tested
					// independently.
					long colFlags = Convert.ToInt64(row["COLUMN_FLAGS"]);
					bool autoUpdate = (colFlags & 0x10L) == 0 ? false : true;
					bool encrypted  = (colFlags & 0x80L) == 0 ? false : true;

					
					// The increment is always passed as "1". The description comes from the
					// Columns rowset rather than from the table.
					colList.Add(new ColumnStructure(	name,
														string.Empty,
														colType,
														autoUpdate,
														encrypted,
														colMaxLength,
														0,
														ident,
														seedValue,
														"1",
														colDefault,
														false,
														isNull,
														description,
														readOnly,
														false,
														false,
														false));
				}

				cols		= (ColumnStructure[]) colList.ToArray(typeof(ColumnStructure));
            }
			catch
			{
				throw;
			}
			return cols;
		}

		/// <summary>
		/// Builds one IndexStructure per index name of the table. The Indexes rowset has one row
		/// per indexed column, so rows sharing an index name are merged into a ";"-separated column
		/// list.
		/// </summary>
		private IndexStructure[] GetIndexesStructure(string tableName)
		{
			try
			{
				ArrayList				indexs	= new ArrayList();
				// Loaded only so that indexes whose name equals a foreign key name can be skipped.
				DataTable				fkTbl	= conn.GetOleDbSchemaTable(OleDbSchemaGuid.Foreign_Keys, null);
				DataTable				indexTbl= conn.GetOleDbSchemaTable(OleDbSchemaGuid.Indexes, null);

				for(int i = 0; i < indexTbl.Rows.Count; i++)
				{
					DataRow		row		= indexTbl.Rows[i];
					string		tbl		= Convert.ToString(row["TABLE_NAME"]);

					if (tbl.CompareTo(tableName) == 0)
					{
						// Doubling apostrophes keeps a quote inside an index name from breaking
						// the DataTable.Select filter string.
						DataRow[]	fkRow	= fkTbl.Select("FK_NAME = '" + Convert.ToString(row["INDEX_NAME"]).Replace("'", "''") + "'");
		
						if (fkRow.Length == 0)
						{
							string	name	= Convert.ToString(row["INDEX_NAME"]);
							bool	primary	= Convert.ToBoolean(row["PRIMARY_KEY"]);
							bool	unique	= Convert.ToBoolean(row["UNIQUE"]);
							short	colation= Convert.ToInt16(row["COLLATION"]);
							string	colName	= Convert.ToString(row["COLUMN_NAME"]);
							// Collation 1 is ascending. Any other value wraps the column in
							// DESC(...). Example: A ascending and B descending give "A;DESC(B)".
							string	colNames= (colation == 1) ? colName : "DESC(" + colName + ")";

							// Scans every later row, not just neighbouring ones, for the same
							// table and index name.
							int	j = i + 1;
							while (j < indexTbl.Rows.Count)
							{
								DataRow		dr	= indexTbl.Rows[j];
								string		idxName	= Convert.ToString(dr["INDEX_NAME"]);
								string		tblName	= Convert.ToString(dr["TABLE_NAME"]);

								if (tblName.CompareTo(tableName) != 0 || idxName.CompareTo(name) != 0)
								{
									j++;
								}
								else
								{
									colation= Convert.ToInt16(dr["COLLATION"]);
									colName	= Convert.ToString(dr["COLUMN_NAME"]);
									colNames= colNames + ((colation == 1) ? (";" + colName) : (";DESC(" + colName + ")"));
									// The merged row is removed so the outer loop does not emit
									// the same index again. j is not advanced because removal
									// shifts the next row into slot j.
									indexTbl.Rows.Remove(dr);
								}
							}
							indexs.Add(new IndexStructure(name, true, colNames, null, unique, primary, false, false));
						}
					}
				}
				return (IndexStructure[]) indexs.ToArray(typeof(IndexStructure));
			}
			catch
			{
				throw;
			}
		}

		/// <summary>
		/// Builds one ForeignKeyStructure per FK_NAME whose referencing table is this table. Each
		/// row of the rowset holds one column of one key, so the rows for a key are merged.
		/// </summary>
		private ForeignKeyStructure[] GetForeignKeyStructure(string tableName)
		{
			ArrayList				keys;
			try
			{
				
				keys		= new ArrayList();

				// get foreign keys information
				DataTable	keyTbl	= conn.GetOleDbSchemaTable(OleDbSchemaGuid.Foreign_Keys, null);

				// one row per column per foreign key
				for(int i = 0; i < keyTbl.Rows.Count; i++)
				{
					DataRow		row		= keyTbl.Rows[i];
					string		tableId	= Convert.ToString(row["FK_TABLE_NAME"]);

					if (tableId.CompareTo(tableName) == 0)
					{
						string		name	= Convert.ToString(row["FK_NAME"]);
						string		primary	= Convert.ToString(row["PK_TABLE_NAME"]);
						string		uriUpd	= Convert.ToString(row["UPDATE_RULE"]);
						string		uriDlt	= Convert.ToString(row["DELETE_RULE"]);
						int			updRule;
						int			dltRule;

						// Maps the OLE DB rule text to a code: CASCADE is 1, SET NULL is 2, SET
						// DEFAULT is 3, and anything else, such as NO ACTION, is 0. Delete rules
						// are mapped the same way below.
						switch (uriUpd)
						{
							case "CASCADE":
								updRule = 1;
								break;
							case "SET NULL":
								updRule = 2;
								break;
							case "SET DEFAULT":
								updRule = 3;
								break;
							default:
								updRule = 0;
								break;
						}

						switch (uriDlt)
						{
							case "CASCADE":
								dltRule = 1;
								break;
							case "SET NULL":
								dltRule = 2;
								break;
							case "SET DEFAULT":
								dltRule = 3;
								break;
							default:
								dltRule = 0;
								break;
						}

						ArrayList	cols	= new ArrayList();
						int			ordinal	= Convert.ToInt32(row["ORDINAL"]);
						// ORDINAL is 1-based, so each column is inserted at ORDINAL - 1 to keep
						// the key's column order.
						cols.Insert(ordinal - 1, Convert.ToString(row["FK_COLUMN_NAME"]));

						// Add next rows of keys
						int j = i + 1;
						while (j < keyTbl.Rows.Count)
						{
							DataRow		dr	= keyTbl.Rows[j];
							string		tbl	= Convert.ToString(dr["FK_TABLE_NAME"]);
							string		key	= Convert.ToString(dr["FK_NAME"]);

							if (tbl.CompareTo(tableName) != 0 || key.CompareTo(name) != 0)
							{
								j++;
							}
							else
							{
								ordinal	= Convert.ToInt32(dr["ORDINAL"]);
								cols.Insert(ordinal - 1, Convert.ToString(dr["FK_COLUMN_NAME"]));
								// Removes the merged row so the outer loop will not build this key
								// again; j stays put because the rows shift down.
								keyTbl.Rows.Remove(dr);
							}
						}
						
						// Joins the key columns with ';'. Example: CustId and Region give
						// "CustId;Region".
						string	uriFKCols = (string) cols[0];
						for (int k = 1; k < cols.Count; k++)
						{
							uriFKCols = uriFKCols + ';' + (string) cols[k];
						}

						keys.Add(new ForeignKeyStructure(name, primary, uriFKCols, string.Empty, updRule, dltRule));
					}
				}
				return (ForeignKeyStructure[]) keys.ToArray(typeof(ForeignKeyStructure));
			}
			catch
			{
				throw;
			}

		}

		/// <summary>
		/// Builds one ConstraintStructure per CHECK constraint of the table. Each constraint is
		/// paired with its clause from the Check_Constraints rowset by name.
		/// </summary>
		private ConstraintStructure[] GetConstraintsStucture(string tableName)
		{
			ArrayList constraints;

			try
			{
				constraints = new ArrayList();
				
					// Restrictions select TABLE_NAME = tableName and CONSTRAINT_TYPE = "CHECK".
					DataTable tableConstr = conn.GetOleDbSchemaTable(OleDbSchemaGuid.Table_Constraints, new object[] {null,null,null,null,null,tableName,"CHECK"});
					DataTable check = conn.GetOleDbSchemaTable(OleDbSchemaGuid.Check_Constraints, null);
					
					foreach(DataRow dr in tableConstr.Rows)
					{
						string	name = Convert.ToString(dr["CONSTRAINT_NAME"]);
						string	dbName = string.Empty;
						// Everything before the last '.' of the constraint name is kept and later
						// prefixed to the matched clause, followed by a space.
						int nPos = name.LastIndexOf('.');
						if (nPos > -1)
							dbName = name.Substring(0, nPos);
							
						string	description = Convert.ToString(dr["DESCRIPTION"]);
						string	expression = string.Empty;

						foreach (DataRow c in check.Rows)
						{
							
							string n = Convert.ToString(c["CONSTRAINT_NAME"]);
							
							// strip Access stuff out of the way for the structure object
							nPos = n.IndexOf('.');
							if (nPos > -1)
								n = n.Substring(nPos + 1);
								
							// A constraint with no matching clause is still added, with an empty
							// expression.
							if (n.CompareTo(name) == 0)
							{
								expression = dbName + ' ' +  Convert.ToString(c["CHECK_CLAUSE"]);
								// Removing the matched row shrinks later searches and stops one
								// clause matching twice. The break that follows keeps the foreach
								// from continuing over the modified collection.
								check.Rows.Remove(c);
								nPos = name.LastIndexOf('.');
								if (nPos > 0)
									name = name.Substring(1, nPos - 2);
								break;
							}
						}
						
						constraints.Add(new ConstraintStructure(name, expression, description));
					}
				return (ConstraintStructure[]) constraints.ToArray(typeof(ConstraintStructure));
            }
			catch
			{
				throw;
			}
		}

		/// <summary>
		/// Any failure, including a closed connection or a missing table, is swallowed and reported
		/// as a count of 0.
		/// </summary>
		public long GetTableRowCount(string tableName)
		{
			try
			{
				OleDbCommand	command	= new OleDbCommand("SELECT COUNT(*) FROM [" + tableName + "]", conn);
				command.Parameters.Add(new OleDbParameter("@tableName", tableName));
				object			value	= command.ExecuteScalar();
				
				return Convert.ToInt64(value);
			}
			catch
			{
				return 0;
			}
		}
	}
}
