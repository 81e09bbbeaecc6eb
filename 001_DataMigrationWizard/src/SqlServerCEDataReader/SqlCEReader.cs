/*
 * Reads the schema and data of a SQL Server Compact database file for the migration wizard,
 * through one SqlCeConnection built in the constructor. GetDatabaseStructure opens that connection
 * and lists the tables from INFORMATION_SCHEMA.TABLES. For each table it builds a TableStructure
 * from column, index and foreign-key queries, reporting progress through the optional callback.
 * The helper queries reopen the connection when it is closed, while the index query closes it in
 * its finally block, so the connection state switches within each table. OpenTable loads a whole
 * table into a DataTable wrapped in an SQLTableReader, and GetTableRowCount returns 0 on any
 * failure.
 */
using System;
using System.Collections;
using DataMigrationWizard;
using System.Data;
using System.Text;
using DBStructure;
using System.Data.SqlServerCe;
using System.Globalization;

namespace SqlServerCEDataReader
{
    /// <summary>
    /// Sql Server CE database reader
    /// </summary>
    public class SqlCEReader : IMigrationDatabaseReader
    {
        /// <summary>
        /// The one connection shared by every query in this class; the constructor creates it
        /// closed.
        /// </summary>
        private SqlCeConnection connection;
        /// <summary>
        /// Optional progress callback that receives a percentage and a message; when it is null,
        /// reporting is skipped.
        /// </summary>
        private ThreadCallBack callBack;

        /// <summary>
        /// Init with database file name and password
        /// </summary>
        /// <param name="sourceDatabase">source database file name</param>
        /// <param name="sourcePassword">source database password</param>
        /// <param name="callBack"></param>
        public SqlCEReader(string sourceDatabase, string sourcePassword, ThreadCallBack callBack)
        {
            this.callBack = callBack;
            // Builds, for example, "Data Source = a.sdf;Password = x". The password part is added
            // only when a password is given, and values are appended as they are.
            StringBuilder con = new StringBuilder("Data Source = ");
            con.Append(sourceDatabase);
            if (!string.IsNullOrEmpty(sourcePassword))
            {
                con.Append(';');
                con.Append("Password = ");
                con.Append(sourcePassword);
            }

            // Only constructed here; opening happens in OpenDatabase or GetDatabaseStructure.
            connection = new SqlCeConnection(con.ToString());
        }
        #region implemented members IMigrationDatabaseReader

        /// <summary>
        /// Close database
        /// </summary>
        public void CloseDatabase()
        {
        }

        /// <summary>
        /// Get system structure of the database
        /// </summary>
        /// <returns>DatabaseStructure</returns>
        public DatabaseStructure GetDatabaseStructure()
        {
            SqlCeDataReader reader = null;
            ArrayList tableNamesList = new ArrayList();
            ArrayList tablesList = new ArrayList();
            try
            {
                // Opens the shared connection without checking its state, unlike the helpers
                // below, which test it first.
                connection.Open();
                if (callBack != null)
                    callBack(0, "Loading tables list...");
                SqlCeCommand command = new SqlCeCommand("SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES", connection);
                command.CommandType = CommandType.Text;
                try
                {
                    // All table names are read and the reader is closed before any per-table query
                    // runs on the same connection.
                    reader = command.ExecuteReader();
                    while (reader.Read())
                        tableNamesList.Add(reader.GetString(0));
                }
                catch
                {
                    // Rethrows the failure unchanged, while the finally block still closes the
                    // reader.
                    throw;
                }
                finally
                {
                    if (reader != null)
                        reader.Close();
                }

                // Progress multiplies before dividing. With 3 tables it reports 33, 66 and 100. An
                // empty list skips the loop, so rscount is never used as a zero divisor.
                for (int i = 0, rscount = tableNamesList.Count; i < rscount; i++)
                {
                    string tableName = tableNamesList[i].ToString();
                    if (callBack != null)
                        callBack(100 * (i + 1) / rscount, string.Format("Loading schema of table {0}", tableName));
                    // Each table's columns, indexes and foreign keys are read with separate
                    // queries before the next table is started.
                    TableStructure tableStructure = GetTableStructure(tableName);
                    if (tableStructure != null)
                        tablesList.Add(tableStructure);
                }
                // Tables keep the order in which INFORMATION_SCHEMA.TABLES returned them; the
                // other arguments are fixed values passed as they are.
                return new DatabaseStructure((TableStructure[])tablesList.ToArray(typeof(TableStructure)),
                    CultureInfo.CurrentCulture.LCID, false, string.Empty, 1);
            }
            catch (Exception x)
            {
                // Any failure in listing or reading tables reaches the caller as an exception.
                throw x;
            }
        }

        /// <summary>
        /// Get table structure from database table name
        /// </summary>
        /// <param name="tableName">Table name</param>
        /// <returns>Table structure</returns>
        private TableStructure GetTableStructure(string tableName)
        {
            // The order matters for the connection: the column query opens it if closed, the index
            // query closes it in its finally block, and the foreign-key query reopens it.
            ColumnStructure[] columnsStructure = GetColumnsStructure(tableName);
            IndexStructure[] indexStructure = GetIndexesStructure(tableName);
            ForeignKeyStructure[] references = GetForeignKeyStructure(tableName);
            ConstraintStructure[] constraints = GetConstraintsStucture(tableName);

            TableStructure tableStructure = new TableStructure(columnsStructure, indexStructure, references,
                                                               constraints, tableName, String.Empty);
            return tableStructure;
        }

        /// <summary>
        /// Get Columns structure from the database table name
        /// </summary>
        /// <param name="tableName">table name</param>
        /// <returns>ColumnStructure[]</returns>
        private ColumnStructure[] GetColumnsStructure(string tableName)
        {
            // Opened here because ExecuteScalar in the identity step below needs an open
            // connection.
            if (connection.State == ConnectionState.Closed)
            {
                connection.Open();
            }

            // The '?' is a positional placeholder bound through parameter p1; the tab character
            // only separates WHERE from TABLE_NAME.
            SqlCeCommand commandColumns = new SqlCeCommand("SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE"
                                                         + "\tTABLE_NAME = ?", connection);
            commandColumns.Parameters.Add(new SqlCeParameter("p1", SqlDbType.NChar));
            // The command is prepared with the parameter's type, and its value is assigned
            // afterwards.
            commandColumns.Prepare();
            commandColumns.Parameters["p1"].Value = tableName;
            SqlCeDataAdapter adapters = new SqlCeDataAdapter(commandColumns);
            DataTable dtColumns = new DataTable();
            // Every column row of the table is loaded before the loop, which lets the loop reuse
            // commandColumns for its own queries.
            adapters.Fill(dtColumns);
            ArrayList columns = new ArrayList();
            foreach (DataRow row in dtColumns.Rows)
            {
                string columnName = Convert.ToString(row["COLUMN_NAME"]);
                string dataType = Convert.ToString(row["DATA_TYPE"]);
                // Only an exact "YES" means nullable; any other text, including an empty value
                // from DBNull, means not nullable.
                bool allowDBNull = (Convert.ToString(row["IS_NULLABLE"]).CompareTo("YES") == 0);
                object characterMaximumLength = row["CHARACTER_MAXIMUM_LENGTH"];
                object defaultValue = row["COLUMN_DEFAULT"];
                // A non-null AUTOINC_SEED marks an identity column.
                bool isAutoIncremental = row["AUTOINC_SEED"].GetType() != typeof(DBNull);
                string identitySeed = string.Empty;
                string identityIncremental = string.Empty;
                string description = string.Empty;
                //identity
                if (isAutoIncremental)
                {
                    // identitySeed receives the AUTOINC_INCREMENT value, and identityIncremental
                    // receives the value one step past the current extreme. Example: an increment
                    // of 1 with MAX 41 gives "42", -1 with MIN -40 gives "-41", and an empty table
                    // reads as 0 and gives "1".
                    int seed = Convert.ToInt32(row["AUTOINC_INCREMENT"]);
                    identitySeed = seed.ToString();
                    string minormax = seed > 0 ? "MAX" : "MIN";
                    // The command text is replaced with a MIN or MAX query, chosen by the sign of
                    // the increment. Both names are bracketed with any ']' doubled, so a column
                    // named a]b becomes [a]]b].
                    commandColumns.CommandText = "SELECT " + minormax + "([" + columnName.Replace("]", "]]") + "]) FROM ["
                                      + tableName.Replace("]", "]]") + "]";
                    object retVal = commandColumns.ExecuteScalar();
                    // An empty table returns DBNull, which counts as 0.
                    int currentMinOrMax = (retVal.GetType() == typeof(DBNull)) ? 0 : Convert.ToInt32(retVal);
                    identityIncremental = Convert.ToString(currentMinOrMax + seed);
                }

                object vdescription = row["DESCRIPTION"];
                if (vdescription != typeof(DBNull))
                    description = vdescription.ToString();
                // A DBNull maximum length becomes 0 and a DBNull default becomes null, otherwise
                // the default's text is used; the remaining flag and scale arguments are fixed
                // values.
                ColumnStructure cs =
                    new ColumnStructure(columnName, string.Empty, dataType,
                                        (characterMaximumLength.GetType() != typeof(DBNull))
                                            ? Convert.ToInt32(characterMaximumLength)
                                            : 0, 0, isAutoIncremental,
                                        identityIncremental,
                                        identitySeed, (defaultValue.GetType() == typeof(DBNull)) ? null : defaultValue.ToString(),
                                        false,
                                        allowDBNull, description, false, false, false, false);
                columns.Add(cs);
            }

            return (ColumnStructure[])columns.ToArray(typeof(ColumnStructure));
        }

        /// <summary>
        /// Get Indexes Structure from database table name
        /// </summary>
        /// <param name="tableName">Database table name</param>
        /// <returns>IndexStructure[]</returns>
        private IndexStructure[] GetIndexesStructure(string tableName)
        {
            // INFORMATION_SCHEMA.INDEXES has one row per indexed column, so the rows below are
            // grouped by index name into one IndexStructure each.
            ArrayList indexes = new ArrayList();
            DataTable dtIndexes = new DataTable();
            try
            {
                if (connection.State == ConnectionState.Closed)
                {
                    connection.Open();
                }

                SqlCeCommand commandIndexes =
                    new SqlCeCommand("SELECT * FROM INFORMATION_SCHEMA.INDEXES WHERE TABLE_NAME = ?",
                                     connection);
                commandIndexes.Parameters.Add(new SqlCeParameter("p1", SqlDbType.NChar));
                commandIndexes.Prepare();
                commandIndexes.Parameters["p1"].Value = tableName;
                SqlCeDataAdapter adapterIndexes = new SqlCeDataAdapter(commandIndexes);
                adapterIndexes.Fill(dtIndexes);

                // The table is consumed as it goes. The first row names an index, sets its primary
                // and unique flags, and starts its key; every later row with the same name adds a
                // column and is removed. Example: rows IX A asc, PK Id asc, IX B desc give IX
                // "A;DESC(B)", then PK "Id".
                while (dtIndexes.Rows.Count > 0)
                {
                    string index_name = Convert.ToString(dtIndexes.Rows[0]["INDEX_NAME"]);
                    bool primary_key = Convert.ToBoolean(dtIndexes.Rows[0]["PRIMARY_KEY"]);
                    bool unique = Convert.ToBoolean(dtIndexes.Rows[0]["UNIQUE"]);
                    short collation = Convert.ToInt16(dtIndexes.Rows[0]["COLLATION"]);
                    string column_name = Convert.ToString(dtIndexes.Rows[0]["COLUMN_NAME"]);

                    // A collation of 1 keeps the column name plain, and any other value wraps it
                    // as DESC(name).
                    string keyExpression = collation == 1 ? column_name : "DESC(" + column_name + ")";
                    dtIndexes.Rows.RemoveAt(0);
                    int i = 0;
                    // i advances only when a row is kept, because RemoveAt shifts the later rows
                    // down into the current slot.
                    while (i < dtIndexes.Rows.Count)
                    {
                        String cur_name = Convert.ToString(dtIndexes.Rows[i]["INDEX_NAME"]);
                        if (cur_name.CompareTo(index_name) == 0)
                        {
                            String col_name = Convert.ToString(dtIndexes.Rows[i]["COLUMN_NAME"]);
                            short col_toll = Convert.ToInt16(dtIndexes.Rows[i]["COLLATION"]);
                            keyExpression += col_toll == 1
                                            ? ';' + col_name
                                            : ";DESC(" + col_name + ')';
                            dtIndexes.Rows.RemoveAt(i);
                        }
                        else
                            i++;
                    }

                    // Index name, key expression and the two flags come from the rows; the other
                    // arguments are fixed values.
                    IndexStructure cs = new IndexStructure(index_name, true, keyExpression,
                                                           string.Empty, unique, primary_key, false, false);
                    indexes.Add(cs);
                }

                return (IndexStructure[])indexes.ToArray(typeof(IndexStructure));
            }
            catch
            {
                // A failure is passed on to the caller, and the finally block still closes the
                // connection.
                throw;
            }
            finally
            {
                // Closes the shared connection after every call, whether it succeeds or fails, so
                // the next helper has to reopen it.
                if (connection != null)
                    connection.Close();
            }
        }


        /// <summary>
        /// Get foregn key structure
        /// </summary>
        /// <param name="tableName">Table name</param>
        /// <returns>Foreign key structure array</returns>
        private ForeignKeyStructure[] GetForeignKeyStructure(string tableName)
        {
            try
            {
                // The index query has just closed the connection, so it is reopened here.
                if (connection.State != ConnectionState.Open)
                    connection.Open();
                ArrayList fks = new ArrayList();
                // Lists the foreign keys whose constraint table is this table; p1's value is the
                // table name.
                SqlCeCommand commandRefs = new SqlCeCommand("SELECT * FROM INFORMATION_SCHEMA.REFERENTIAL_CONSTRAINTS WHERE CONSTRAINT_TABLE_NAME = ?", connection);
                SqlCeParameter p1 = new SqlCeParameter("p1", tableName);
                commandRefs.Parameters.Add(p1);
                DataTable dtRefs = new DataTable();
                SqlCeDataAdapter adapterRefs = new SqlCeDataAdapter(commandRefs);
                adapterRefs.Fill(dtRefs);

                foreach (DataRow row in dtRefs.Rows)
                {
                    string fk_name = Convert.ToString(row["CONSTRAINT_NAME"]);
                    string description = Convert.ToString(row["DESCRIPTION"]);
                    string destTable = Convert.ToString(row["UNIQUE_CONSTRAINT_TABLE_NAME"]);
                    StringBuilder sourceColumns = new StringBuilder();

                    // The same command is reused for each constraint by swapping its text and its
                    // single parameter value. This works because the adapter has already filled
                    // dtRefs.
                    commandRefs.CommandText =
                        "SELECT * FROM INFORMATION_SCHEMA.KEY_COLUMN_USAGE WHERE CONSTRAINT_NAME = ? ORDER BY ORDINAL_POSITION";
                    commandRefs.Parameters[0].Value = fk_name;
                    SqlCeDataReader columnUsageReader = commandRefs.ExecuteReader();
                    while (columnUsageReader.Read())
                    {
                        sourceColumns.Append('[');
                        // The seventh column of each usage row is wrapped in brackets with no
                        // separator, giving for example "[A][B]" in ordinal order.
                        sourceColumns.Append(columnUsageReader.GetString(6));
                        sourceColumns.Append(']');
                    }
                    // Closed before the next constraint's query reuses the command on the same
                    // connection.
                    columnUsageReader.Close();

                    string upd_rule = Convert.ToString(row["UPDATE_RULE"]);
                    string del_rule = Convert.ToString(row["DELETE_RULE"]);
                    int u = 0;
                    int d = 0;

                    // Maps rule text to a code: CASCADE 1, SET NULL 2, SET DEFAULT 3. Any other
                    // text leaves 0; the delete rule below uses the same mapping.
                    switch (upd_rule)
                    {
                        case "CASCADE":
                            u = 1;
                            break;
                        case "SET NULL":
                            u = 2;
                            break;
                        case "SET DEFAULT":
                            u = 3;
                            break;
                    }

                    switch (del_rule)
                    {
                        case "CASCADE":
                            d = 1;
                            break;
                        case "SET NULL":
                            d = 2;
                            break;
                        case "SET DEFAULT":
                            d = 3;
                            break;
                    }

                    fks.Add(new ForeignKeyStructure(fk_name, destTable,
                                                    sourceColumns.ToString(), description, u, d));
                }

                return (ForeignKeyStructure[])fks.ToArray(typeof(ForeignKeyStructure));
            }
            catch
            {
                // A failure is passed on to the caller.
                throw;
            }
        }

        /// <summary>
        /// Get Constraint structure
        /// </summary>
        /// <param name="tableName">Table name</param>
        /// <returns>Constraint structure array</returns>
        private ConstraintStructure[] GetConstraintsStucture(string tableName)
        {
            // Returns an empty array whatever table name is passed.
            return new ConstraintStructure[0];
        }

        /// <summary>
        /// Get table row count
        /// </summary>
        /// <param name="tableName">Table Name</param>
        /// <returns>Table row count</returns>
        public long GetTableRowCount(string tableName)
        {
            try
            {
                // The table name is bracketed with any ']' doubled, so the name is never split out
                // of the identifier.
                SqlCeCommand command = new SqlCeCommand("SELECT COUNT(*) FROM [" + tableName.Replace("]", "]]") + ']', connection);
                command.Parameters.Add(new SqlCeParameter("@tableName", tableName));
                object count = command.ExecuteScalar();
                return Convert.ToInt64(count);
            }
            catch
            {
                // Any failure, such as a missing table or a closed connection, reports 0 rows
                // instead of throwing.
                return 0L;
            }
        }


        /// <summary>
        /// Open database based on file name and password passed in the init function
        /// </summary>
        public void OpenDatabase()
        {
            // Opens the shared connection for the queries that use it directly, such as
            // GetTableRowCount.
            connection.Open();
        }

        /// <summary>
        /// Open table data reader given table name
        /// </summary>
        /// <param name="tableName">Table name</param>
        /// <returns>IMigrationTableReader</returns>
        public IMigrationTableReader OpenTable(string tableName)
        {
            try
            {
                // The whole table is loaded into a DataTable before the reader is returned, so
                // memory use grows with the table's size. Failures are passed on to the caller.
                SqlCeCommand command = new SqlCeCommand("SELECT * FROM [" + tableName.Replace("]", "]]") + "]", connection);
                SqlCeDataAdapter dap = new SqlCeDataAdapter(command);
                DataTable columnsDataTable = new DataTable();
                dap.Fill(columnsDataTable);
                // The reader is built over the filled in-memory table, not over a live database
                // cursor.
                return new SQLDataReader.SQLTableReader(columnsDataTable, true);
            }
            catch
            {
                throw;
            }
        }
        #endregion
    }
}
