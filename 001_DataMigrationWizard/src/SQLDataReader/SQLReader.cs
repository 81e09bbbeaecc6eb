using System;
using System.Collections;
using System.Data;
using System.Data.SqlClient;
using DBStructure;

namespace SQLDataReader {
	/// <summary>
	/// Implements a reader for SQL database.
	/// </summary>
	public class SQLReader : IMigrationDatabaseReader {
		/// <summary>
		/// Creates reader instance for SQL database.
		/// </summary>
		/// <param name="connStr">Connection string for database.</param>
		/// <param name="removeOLEHeaders">True if need to remove OLE headers in blobs data.</param> 
		/// <param name="callBack">Callback call.</param>
		public SQLReader(string connStr, bool removeOLEHeaders, DataMigrationWizard.ThreadCallBack callBack) {
			this.callBack = callBack;
			this.conn = new SqlConnection(connStr);
			this.removeHeaders = removeOLEHeaders;
		}

		/// <summary>
		/// Calls to open database when need to access to data.
		/// </summary>
		public void OpenDatabase() {
			this.conn.Open();
		}

		/// <summary>
		/// Calls to close database after data access.
		/// </summary>
		public void CloseDatabase() {
			this.conn.Close();
		}

		/// <summary>
		/// Opens a table and moves cursor to the first position.
		/// </summary>
		/// <param name="tableName">Name of table.</param>
		public IMigrationTableReader OpenTable(string tableName) {
			try {
				// The name is bracketed because identifiers cannot be parameters. Names with
				// spaces or reserved words still form valid SQL.
				SqlCommand selectData = new SqlCommand("SELECT * FROM " + QuoteName(tableName), this.conn);
				SqlDataAdapter dataAdap = new SqlDataAdapter(selectData);
				DataTable tbl = new DataTable();
				// Fill opens a closed connection and closes it again. All rows land in memory, and
				// SQLTableReader serves from that copy.
				dataAdap.Fill(tbl);
				return new SQLTableReader(tbl, this.removeHeaders);
			} catch {
				// A failure is passed on to the caller.
				throw;
			}
		}

		/// <summary>
		/// Gets the number of records in the specified table.
		/// </summary>
		/// <param name="tblName">Table Name.</param>
		public long GetTableRowCount(string tblName) {
			try {
				SqlCommand cmd = new SqlCommand("SELECT COUNT(*) FROM " + QuoteName(tblName), this.conn);
				cmd.Parameters.Add(new SqlParameter("@tableName", tblName));
				// A failure returns 0, which cannot be told apart from an empty table.
				return System.Convert.ToInt64(cmd.ExecuteScalar());
			} catch {
				return 0;
            }
		}

		/// <summary>
		/// Quotes a table name of the form schema.table unless it is already quoted.
		/// </summary>
		/// <param name="name">Table name.</param>
		/// <returns>Quoted table name.</returns>
		private static string QuoteName(string name) {
			// Null, empty and already bracketed names pass through unchanged.
			if(string.IsNullOrEmpty(name) || name.StartsWith("[")) {
				return name;
			}
			int dot = name.IndexOf('.');
			if(dot < 0) {
				return QuoteIdentifier(name);
			}
			// Splits at the first dot only: "dbo.My.Table" becomes [dbo].[My.Table].
			return QuoteIdentifier(name.Substring(0, dot)) + '.' + QuoteIdentifier(name.Substring(dot + 1));
		}

		/// <summary>
		/// Quotes a single identifier.
		/// </summary>
		/// <param name="part">Identifier to quote.</param>
		/// <returns>Quoted identifier.</returns>
		private static string QuoteIdentifier(string part) {
			// Closing brackets are doubled, so a]b becomes [a]]b].
			return "[" + part.Replace("]", "]]") + "]";
		}

		/// <summary>
		/// Gets structure of table indexes from SQL Server database; particularly fields.
		/// </summary>
		/// <param name="tableName">Context table name.</param>
		/// <param name="schemaName">Name of a schema that contains the context table.</param>
		/// <returns>Array of index structures.</returns>
		private DBStructure.IndexStructure[] GetIndexesStructure(string tableName, string schemaName) {
			ArrayList indexes = new ArrayList();
			DataTable tbl = new DataTable();
			try {
				// Open throws on an already open connection, and the catch turns that into null.
				// The finally always closes the connection.
				this.conn.Open();
				SqlCommand cmd = new SqlCommand("sp_indexes_rowset", this.conn);
				cmd.CommandType = CommandType.StoredProcedure;
				// tableName must be schema.table; the schema and its dot are removed, so
				// "dbo.Orders" with "dbo" gives "Orders".
				string tblName = tableName.Remove(0, schemaName.Length + 1);
				cmd.Parameters.Add(new SqlParameter("@table_name", tblName));
				cmd.Parameters.Add(new SqlParameter("@table_schema", schemaName));
				SqlDataAdapter dataAdap = new SqlDataAdapter(cmd);
				dataAdap.Fill(tbl);
				// Collects information about indexes.
				while(tbl.Rows.Count > 0) {
					string indexName = System.Convert.ToString(tbl.Rows[0]["INDEX_NAME"]);
					bool primaryKey = System.Convert.ToBoolean(tbl.Rows[0]["PRIMARY_KEY"]);
					bool uniqueIndex = System.Convert.ToBoolean(tbl.Rows[0]["UNIQUE"]);
					short collation = System.Convert.ToInt16(tbl.Rows[0]["COLLATION"]);
					string colName = System.Convert.ToString(tbl.Rows[0]["COLUMN_NAME"]);
					// COLLATION 1 is ascending; anything else is wrapped, giving e.g.
					// "Id;DESC(Created)".
					string indexFields = collation == 1 ? colName : "DESC(" + colName + ")";
					tbl.Rows.RemoveAt(0);
					int i = 0;
					while(i < tbl.Rows.Count) {
						string indName = System.Convert.ToString(tbl.Rows[i]["INDEX_NAME"]);
						if(indName.CompareTo(indexName) != 0) {
							i++;
							continue;
						}
						string columName = System.Convert.ToString(tbl.Rows[i]["COLUMN_NAME"]);
						short colType = System.Convert.ToInt16(tbl.Rows[i]["COLLATION"]);
						indexFields += colType == 1 ? ";" + columName : ";DESC(" + columName + ")";
						tbl.Rows.Remove(tbl.Rows[i]);
					}
					// The primary and unique flags come from the first row of the index only.
					DBStructure.IndexStructure ind = new DBStructure.IndexStructure(indexName, true, indexFields, string.Empty, uniqueIndex, primaryKey, false, false);
					indexes.Add(ind);
				}
				return ((DBStructure.IndexStructure[])indexes.ToArray(typeof(DBStructure.IndexStructure)));
			} catch {
				return null;
			} finally {
				if(this.conn != null) {
					this.conn.Close();
				}
			}
		}

		/// <summary>
		/// Gets all constrains on the specified table.
		/// </summary>
		/// <param name="tblName">Name of the table that will be queried.</param>
		/// <param name="schemaName">Name of the schema that contains the context table.</param>
		/// <returns>Array of structure informations about constrains in the database table.</returns>
		private DBStructure.ConstraintStructure[] GetConstraintsStucture(string tblName, string schemaName) {
			try {
				ArrayList constraints = new ArrayList();
				// Does not open the connection. Fill would open it, but ExecuteScalar below needs
				// the connection left open by GetForeignKeyStructure.
				SqlCommand cmd = new SqlCommand("sp_MStablechecks", this.conn);
				DataTable tbl = new DataTable();
				cmd.CommandType = CommandType.StoredProcedure;
				cmd.Parameters.Add(new SqlParameter("@tablename", DBStructure.TableStructure.GetFullTableName(schemaName, tblName)));
				SqlDataAdapter dataAdap = new SqlDataAdapter(cmd);
				dataAdap.Fill(tbl);
				foreach(DataRow rw in tbl.Rows) {
					string name = System.Convert.ToString(rw[0]);
					string def = System.Convert.ToString(rw[1]);
					string beh = string.Empty;
					// Quering the information about constraint behavior
					cmd.CommandText = "SELECT VALUE FROM ::fn_listextendedproperty(NULL,'schema',@schemaName,'table',@tableName,'constraint',@constraintName)";
					cmd.CommandType = CommandType.Text;
					cmd.Parameters.Clear();
					cmd.Parameters.Add(new SqlParameter("@schemaName", schemaName));
					cmd.Parameters.Add(new SqlParameter("@tableName", DBStructure.TableStructure.GetShortTableName(tblName)));
					cmd.Parameters.Add(new SqlParameter("@constraintName", name));
					object beheviorValue = cmd.ExecuteScalar();
					if(beheviorValue != null) {
						beh = beheviorValue.ToString();
					}
					constraints.Add(new DBStructure.ConstraintStructure(name, def, beh));
				}
				return (DBStructure.ConstraintStructure[])constraints.ToArray(typeof(DBStructure.ConstraintStructure));
			} catch {
				return null;
			}
		}

		/// <summary>
		/// Gets all columns of the specified table.
		/// </summary>
		/// <param name="tblName">Name of table.</param>
		/// <param name="schemaName">Name of a schema that contains the context table.</param>
		/// <returns>Array of structure informations about columns in the database table.</returns>
		private DBStructure.ColumnStructure[] GetColumnsStructure(string tblName, string schemaName) {
			ArrayList columns;
			try {
				if(this.conn.State == ConnectionState.Closed) {
					conn.Open();
				}

				columns = new ArrayList();
				// First call to store procedure, used to get informations about columns
				SqlCommand cmdGetColumnsInfo = new SqlCommand("sp_MShelpcolumns", this.conn);
				cmdGetColumnsInfo.CommandType = CommandType.StoredProcedure;
				cmdGetColumnsInfo.Parameters.Add(new SqlParameter("@tablename", DBStructure.TableStructure.GetFullTableName(schemaName, tblName)));
				SqlDataAdapter dataAdap = new SqlDataAdapter(cmdGetColumnsInfo);
				DataTable tblColumns = new DataTable();
				dataAdap.Fill(tblColumns);
				// Getting information aboult columns
				foreach(DataRow rw in tblColumns.Rows) {
					string name = System.Convert.ToString(rw["COL_NAME"]);
					string type = System.Convert.ToString(rw["COL_BASETYPENAME"]);
					int len = System.Convert.ToInt32(rw["COL_LEN"]);
					bool allowNull = System.Convert.ToBoolean(rw["COL_NULL"]);
					string def = rw["TEXT"] == null || rw["Text"] == DBNull.Value ? null : System.Convert.ToString(rw["TEXT"]);
					bool identity = System.Convert.ToBoolean(rw["COL_IDENTITY"]);
					object ident = rw["COL_INCREMENT"];
					string seed = string.Empty;
					string inc = string.Empty;
					if(identity) {
						int identInt = System.Convert.ToInt32(ident);
						seed = identInt.ToString();
						// If increment was greater than 0 using the MAX value for increment calculating 
						cmdGetColumnsInfo.CommandType = CommandType.Text;
						// With COL_INCREMENT 1 and MAX 250, seed is "1" and inc "251". A
						// non-positive value uses MIN: -1 and MIN -40 give "-41".
						string agregatFunc = identInt > 0 ? "MAX" : "MIN";
						// Executing a special query in order to get maximal or minimal value
						cmdGetColumnsInfo.CommandText = "SELECT " + agregatFunc + '(' + QuoteIdentifier(name) + ") FROM " + DBStructure.TableStructure.GetFullTableName(schemaName, tblName);
						object value = cmdGetColumnsInfo.ExecuteScalar();
						// On an empty table the aggregate returns DBNull, which counts as 0.
						int maxVal = ((value.GetType() == typeof(DBNull)) ? 0 : System.Convert.ToInt32(value));
						inc = (maxVal + identInt).ToString();
					}
                    // Getting the description for the context column. 
					string colDescription = null;
					// Lookup failures are swallowed, leaving null, so a column still loads without
					// its description.
					try {
						SqlCommand descComm = new SqlCommand("SELECT VALUE FROM ::fn_listextendedproperty('MS_Description','schema',@schemaName,'table',@tableName,'column',@columnName)", this.conn);
						descComm.CommandType = CommandType.Text;
						descComm.Parameters.Add(new SqlParameter("@schemaName", schemaName));
						descComm.Parameters.Add(new SqlParameter("@tableName", DBStructure.TableStructure.GetShortTableName(tblName)));
						descComm.Parameters.Add(new SqlParameter("@columnName", name));
						object descValue = descComm.ExecuteScalar();
						colDescription = descValue == null ? null : descValue.ToString();
					} catch {
					}
					// Caption of column
					string colCaption = null;
					try {
						// Only the property named 'Caption' is read, as the description above reads
						// only 'MS_Description'.
						SqlCommand captionComm = new SqlCommand("SELECT VALUE FROM ::fn_listextendedproperty('Caption','schema',@schemaName,'table',@tableName,'column',@columnName)", this.conn);
						captionComm.Parameters.Add(new SqlParameter("@schemaName", schemaName));
						captionComm.Parameters.Add(new SqlParameter("@tableName", DBStructure.TableStructure.GetShortTableName(tblName)));
						captionComm.Parameters.Add(new SqlParameter("@columnName", name));
						object captionValue = captionComm.ExecuteScalar();
						colCaption = captionValue == null ? null : captionValue.ToString();
					} catch {
					}
					DBStructure.ColumnStructure col = new DBStructure.ColumnStructure(name, colCaption, type, len, 0, identity, inc, seed, def, false, allowNull, colDescription, false, false, false, false);
					columns.Add(col);
				}
				return ((DBStructure.ColumnStructure[])(columns.ToArray(typeof(DBStructure.ColumnStructure))));
			} catch {
				return null;
			} finally {
				if(this.conn != null) {
					this.conn.Close();
				}
			}
		}

		/// <summary>
		/// Gets all foreign key of the specified table.
		/// </summary>
		/// <param name="tableName">Name of the table that will be queried.</param>
		/// <param name="schemaName">Name of a schema that contains the context table.</param>
		/// <returns>Array of structures that represents reference keys.</returns>
		private DBStructure.ForeignKeyStructure[] GetForeignKeyStructure(string tableName, string schemaName) {
			try {
				// Opens only when needed and never closes. The connection stays open on success
				// and on failure.
				if(this.conn.State != ConnectionState.Open) {
					this.conn.Open();
				}
				// Checks if SQL Server is the 2005 SQL Server
				bool is2005 = this.conn.ServerVersion.Substring(0, 2).CompareTo("09") == 0;
				ArrayList refConstraints = new ArrayList();
				SqlCommand cmd = new SqlCommand("sp_foreign_keys_rowset;2", this.conn);
				cmd.CommandType = CommandType.StoredProcedure;
				string tblName = tableName.Remove(0, schemaName.Length + 1);
				if(is2005) {
					cmd.Parameters.Add(new SqlParameter("@foreignkey_tab_name", tblName));
				} else {
					cmd.Parameters.Add(new SqlParameter("@fk_table_name", tblName));
				}
				// Executing query
				DataTable tbl = new DataTable();
				SqlDataAdapter dataAdap = new SqlDataAdapter(cmd);
				dataAdap.Fill(tbl);
				int i = 0;
				// i stays 0. Each pass handles the first row, then removes it and every row with
				// the same FK_NAME.
				while(i < tbl.Rows.Count) {
					DataRow rw = tbl.Rows[i];
					string refConstrName = System.Convert.ToString(rw["FK_NAME"]);
					string refTable = System.Convert.ToString(rw["PK_TABLE_SCHEMA"]) + '.' + System.Convert.ToString(rw["PK_TABLE_NAME"]);
					string refColumns = System.Convert.ToString(rw["FK_COLUMN_NAME"]);
					string refConstrDesc = string.Empty;
					string updateRule = System.Convert.ToString(rw["UPDATE_RULE"]);
					string deleteRule = System.Convert.ToString(rw["DELETE_RULE"]);
					int update = 0;
					int delete = 0;
					// Any rule other than these three, such as NO ACTION, maps to 0.
					switch(updateRule) {
						case "CASCADE":
							update = 1;
							break;
						case "SET NULL":
							update = 2;
							break;
						case "SET DEFAULT":
							update = 3;
							break;
					}
					switch(deleteRule) {
						case "CASCADE":
							delete = 1;
							break;
						case "SET NULL":
							delete = 2;
							break;
						case "SET DEFAULT":
							delete = 3;
							break;
					}
					// Getting information about the constraint description
					cmd.CommandText = "SELECT VALUE FROM ::fn_listextendedproperty(NULL,'schema',@schemaName,'table',@tableName,'constraint',@constraintName)";
					cmd.CommandType = CommandType.Text;
					cmd.Parameters.Clear();
					cmd.Parameters.Add(new SqlParameter("@schemaName", schemaName));
					cmd.Parameters.Add(new SqlParameter("@tableName", DBStructure.TableStructure.GetShortTableName(tableName)));
					cmd.Parameters.Add(new SqlParameter("@constraintName", refConstrName));
					object descriptionValue = cmd.ExecuteScalar();
					if(descriptionValue != null) {
						refConstrDesc = descriptionValue.ToString();
					}

					tbl.Rows.RemoveAt(0);
					int idx = 0;
					while(idx < tbl.Rows.Count) {
						rw = tbl.Rows[idx];
                        string cName = System.Convert.ToString(rw["FK_NAME"]);
						if(cName.CompareTo(refConstrName) == 0) {
							// Columns of a multi-column key are joined in row order, e.g. "A;B".
							refColumns = refColumns + ";" + System.Convert.ToString(rw["FK_COLUMN_NAME"]);
							tbl.Rows.Remove(rw);
						} else {
							idx++;
						}
                    }
                    
                    DBStructure.ForeignKeyStructure rConstr = new DBStructure.ForeignKeyStructure(refConstrName, refTable, refColumns, refConstrDesc, update, delete);
					refConstraints.Add(rConstr);
				}
				return (DBStructure.ForeignKeyStructure[])refConstraints.ToArray(typeof(DBStructure.ForeignKeyStructure));
			} catch {
				return null;
			}
		}

		/// <summary>
		/// Gets structure of the specified table.
		/// </summary>
		/// <param name="tableName">Name of the table that will be queried.</param>
		/// <param name="schemaName">Name of the schema that contains the context table.</param> 
		/// <returns>Structure that represents structure of the queried table.</returns>
		private DBStructure.TableStructure GetTableStructure(string tableName, string schemaName) {
			// Order matters. Columns and indexes each close the connection, and foreign keys
			// reopen it and leave it open. The constraint and description queries below need it
			// open.
			DBStructure.ColumnStructure[] columns = GetColumnsStructure(tableName, schemaName);
			DBStructure.IndexStructure[] indices = GetIndexesStructure(tableName, schemaName);
			DBStructure.ForeignKeyStructure[] fk = GetForeignKeyStructure(tableName, schemaName);
			DBStructure.ConstraintStructure[] constr = GetConstraintsStucture(tableName, schemaName);
			string description = string.Empty;
			SqlCommand cmd = new SqlCommand("SELECT VALUE FROM ::fn_listextendedproperty(NULL,'schema',@schemaName,'table',@tableName,NULL,NULL)", conn);
			cmd.Parameters.Add(new SqlParameter("@tableName", DBStructure.TableStructure.GetShortTableName(tableName)));
			cmd.Parameters.Add(new SqlParameter("@schemaName", schemaName));
			object valueDesc = cmd.ExecuteScalar();
			if(valueDesc != null) {
				description = valueDesc.ToString();
			}
			DBStructure.TableStructure tblStructure = new DBStructure.TableStructure(columns, indices, fk, constr, tableName, schemaName, description);
			return tblStructure;
		}

		/// <summary>
		/// Gets structure of the entire database fullfilling all neccessary fields.
		/// </summary>
		/// <returns>Structure that represents structure of the queried database.</returns>
		public DBStructure.DatabaseStructure GetDatabaseStructure() {
			DBStructure.DatabaseStructure dbStrct = null;
			SqlDataReader rdr = null;
			ArrayList fullTableNames = new ArrayList();
			ArrayList tblStructures = new ArrayList();
			ArrayList tableNames = new ArrayList();
			ArrayList viewStructures = new ArrayList();
			try {
				if(this.callBack != null) {
					this.callBack(0, "Loading tables list...");
				}
				// Opening connection to the database
				this.conn.Open();
				// Collecting database description
				string description = string.Empty;
				// With every argument default, the database-level properties are listed, and the
				// first value becomes the description.
				SqlCommand cmd = new SqlCommand("SELECT VALUE FROM ::fn_listextendedproperty(default,default,default,default,default,default,default)", this.conn);
				cmd.CommandType = CommandType.Text;
				object valueDB = cmd.ExecuteScalar();
				if(valueDB != null) {
					description = valueDB.ToString();
				}
				// Adding a reference to the wanted stored procedure
				cmd.CommandText = "sp_tables";
				cmd.CommandType = CommandType.StoredProcedure;
				try {
					// Executing the query to the database
					rdr = cmd.ExecuteReader();
					while(rdr.Read()) {
						// For every defined table does
						if(rdr.GetString(3) == "TABLE") {
							tableNames.Add(rdr.GetString(1));
							// tableNames holds the schema and fullTableNames holds schema.name at
							// the same index. Both lists must stay aligned.
							fullTableNames.Add(string.Format("{0}.{1}", rdr.GetString(1), rdr.GetString(2)));
						}
					}
				} catch {
					throw;
				} finally {
					// Closes reader, if the query made one
					if(rdr != null) {
						rdr.Close();
					}
					if(this.callBack != null) {
						this.callBack(QueryTimePart, "Loaing views information...");
					}
				}
				try {
					// Adding information about the views of the database
					cmd.CommandText = "SELECT * FROM INFORMATION_SCHEMA.VIEWS";
					cmd.CommandType = CommandType.Text;
					rdr = cmd.ExecuteReader();
					while(rdr.Read()) {
						string schemaName = rdr.GetString(1);
						string viewName = rdr.GetString(2);
						// Ordinal 3 is VIEW_DEFINITION, the view's SQL text.
						string viewDesc = rdr.GetString(3);
						viewStructures.Add(new ViewStructure(schemaName + '.' + viewName, viewDesc, null));
					}
				} catch {
					throw;
				} finally {
					rdr.Close();
					if(this.callBack != null) {
						this.callBack(20, string.Empty);
					}
				}
				// Collecting database structure
				int maxProgress = 80;
				for(int j = 0, max = fullTableNames.Count; j < max; j++) {
					string tName = fullTableNames[j].ToString();
					string sName = tableNames[j].ToString();
					if(this.callBack != null) {
						this.callBack(20 + maxProgress * (j + 1) / max, String.Format("Loading schema of table {0}", tName));
					}
					DBStructure.TableStructure tblStrct = GetTableStructure(tName, sName);
					if(tblStrct != null) {
						tblStructures.Add(tblStrct);
					}
				}
				dbStrct = new DBStructure.DatabaseStructure((DBStructure.TableStructure[])tblStructures.ToArray(typeof(DBStructure.TableStructure)), 
				(DBStructure.ViewStructure[])viewStructures.ToArray(typeof(DBStructure.ViewStructure)), System.Globalization.CultureInfo.CurrentCulture.LCID,
				false, description, 1);
			} catch {
				throw;
			} finally {
				// Closes database in any case
				this.conn.Close();
			}
			return dbStrct;
		}

		/// <summary>
		/// Progress value reported after the tables list is loaded.
		/// </summary>
		private const int QueryTimePart = 10;

		/// <summary>
		/// This variable is true if OLE header is need to be removed from the data
		/// </summary>
		private bool removeHeaders;

		/// <summary>
		/// Delegate object for calling callback function
		/// </summary>
		private DataMigrationWizard.ThreadCallBack callBack;

		/// <summary>
		/// Main connection
		/// </summary>
		private SqlConnection conn;
	}
}
