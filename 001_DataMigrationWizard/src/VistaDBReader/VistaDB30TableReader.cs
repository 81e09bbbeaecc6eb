/*
 * Streams a VistaDB table row by row for migration, returning only the values of columns marked
 * Checked. The constructor opens the table and moves to the first row. Each GetRecord call returns
 * the current row and advances, and the table is closed once the end is reached, so GetRecord
 * returns null from then on.
 */
using DBStructure;
using VistaDB;
using VistaDB.DDA;
using VistaDB.Diagnostic;

namespace VistaDBReader
{
	public class VistaDB30TableReader : IMigrationTableReader
	{
		private IVistaDBDatabase		db	= null;
		private IVistaDBTable			tbl	= null;
		
		
		public VistaDB30TableReader(IVistaDBDatabase db, string tblName)
		{
			try
			{
				if (db == null || db.IsClosed)
				{
					throw new System.ArgumentException("Database can't be null and should be opened");
				}
				if (string.IsNullOrEmpty(tblName))
				{
				    throw new System.ArgumentNullException("Table name can't be null or empty");
				}
				
                this.db = db;
                this.tbl = db.OpenTable(tblName, true, true);
				// An empty table is closed immediately, so the first GetRecord returns null.
				tbl.First();
				if (tbl.EndOfTable)
					tbl.Close();
			}
			catch (VistaDBException)
			{
				throw;
			}
			catch
			{
				throw;
			}
		}

		public void Close()
		{
			if (tbl != null && !tbl.IsClosed)
			{
				tbl.Close();
			}
		}

		public object[] GetRecord(TableStructure tblStructure)
		{
			if (tbl.IsClosed) return null;
			
			object[] res = new object[tblStructure.Columns.CheckedCount];
			// The same index i selects both the structure column and the row value, so the
			// structure's columns must be in table column order.
			for (int i = 0, itemCount = 0, n = tbl.CurrentRow.Count; i < n; i++)
			{
				if (tblStructure.Columns[i].Checked)
				{
					IVistaDBValue v = tbl.Get(i);
					object val = v.Value;

					res[itemCount++] = val;
				}
			}
			tbl.Next();
			if (tbl.EndOfTable)
				tbl.Close();
			
			return res;
		}
		
	}
}
