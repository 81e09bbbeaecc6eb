using System;
using System.Data;
using System.Text;
using DBStructure;

namespace SQLDataReader {
	/// <summary>
	/// Implements table reader interface for SQL Server.
	/// </summary>
	public class SQLTableReader : IMigrationTableReader {
		/// <summary>
		/// Creates an instance of SQLTableReader
		/// </summary>
		/// <param name="tbl">Table.</param>
		///<param name="removeOLEHeaders">True if need to remove OLE headers in blobs data.</param> 
		public SQLTableReader(DataTable tbl, bool removeOLEHeaders) {
			this.cachedTable = tbl;
			this.pointer = 0;
			this.removeHeaders = removeOLEHeaders;
		}

		/// <summary>
		/// Gets all checked values of next record from the current table.
		/// </summary>
		/// <returns>Array of objects that represents checked values od the next record.</returns>
		public object[] GetRecord(TableStructure tblStruct) {
			// Returns null once every row has been read, or after Close, because pointer is then
			// -1.
			if(this.pointer >= 0 && this.pointer < cachedTable.Rows.Count) {
				object[] allValues = this.cachedTable.Rows[this.pointer++].ItemArray;
				// Sized to the checked columns, so the result holds only selected values in table
				// order. tblStruct.Columns must be index-aligned with cachedTable.Columns.
				object[] checkedValues = new object[tblStruct.Columns.CheckedCount];
				// Filling array only by checked values
				for(int allvalidx = 0, j = 0, max1 = allValues.Length; allvalidx < max1; allvalidx++) {
					if(tblStruct.Columns[allvalidx].Checked) {
						// Only non-null byte[] values are stripped, and only when stripping was
						// requested.
						if(this.cachedTable.Columns[allvalidx].DataType == typeof(System.Byte[]) && this.removeHeaders && allValues[allvalidx] != DBNull.Value) {
							checkedValues[j++] = RemoveOleHeaderFromBitmaps((byte[])allValues[allvalidx]);
						} else {
							checkedValues[j++] = allValues[allvalidx];
						}
					}
				}
				return checkedValues;
			}
			return null;
		}

		/// <summary>
		/// Releases the cached table data.
		/// </summary>
		public void Close() {
			this.cachedTable.Clear();
			this.cachedTable.Dispose();
			this.pointer = -1;
		}

		/// <summary>
		/// Removes OLE header from the specified blob object.
		/// </summary>
		/// <param name="blob">Blob to remove headers.</param>
		private byte[] RemoveOleHeaderFromBitmaps(byte[] blob) {
			try {
				if(blob.Length < 512) {
					return blob;
				}
				// Reading first 19 bytes of file
				byte[] beginningOfBlob = new byte[19];
				System.Array.Copy(blob, beginningOfBlob, 19);
				// Reading offset to real image data
				byte[] offset = new byte[4];
				System.Array.Copy(blob, 4, offset, 0, 4);
				// Calculating offset value
				int offsetValue = (offset[0] | offset[1] << 8 | offset[2] << 16 | offset[3] << 24) + 1;
				// Reading first 512 bytes
				byte[] bytes512first = new byte[512];
				// Throws when fewer than 512 bytes follow the offset. The catch then returns the
				// blob unchanged.
				System.Array.Copy(blob, offsetValue, bytes512first, 0, 512);
				// If contains bitmap header
				string headers = Encoding.Default.GetString(bytes512first);
				if(headers.IndexOf("PBrush") < 0) {
					// It's not bitmap, returning original array of bytes
					return blob;
				}
				// Locating image data
				int offsetToImage = headers.IndexOf("BM");
				if(offsetToImage > 0) {
					// Offset founded
					int index = offsetValue + offsetToImage;
					// Everything before "BM" is dropped: offset 21 with "BM" at 78 keeps bytes
					// from 99 on.
					byte[] resultBlob = new byte[blob.Length - index];
					// Copying rest of bytes to the new array
					System.Array.Copy(blob, index, resultBlob, 0, resultBlob.Length);
					return resultBlob;
				} else {
					return blob;
				}
			} catch {
				return blob;
			}
		}

		/// <summary>
		/// Table that holds all loaded records
		/// </summary>
		private DataTable cachedTable;

		/// <summary>
		/// Index of the next record to read
		/// </summary>
		private int pointer;

		/// <summary>
		/// This variable is true if OLE header is need to be removed from the data
		/// </summary>
		private bool removeHeaders;
	}
}
