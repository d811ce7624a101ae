/*
 * Stores a table of text cells by column, for drawing as an AutoCAD table. Each Column holds the
 * cells of one column. The row count is taken from the first column, which only stays correct
 * because AddRow adds exactly one value to every column. Constructors that take headers add them
 * as row 0.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Rendarex.SelneLor.Resources;

namespace Rendarex.SelneLor.Model
{
    /// <summary>
    /// This contain a structure with returns a custom object table and its
    /// components like rows, columns and cells
    /// </summary>
    public class Table
    {
        private List<Column> columns;

        public int ColumnCount => columns.Count;

        public int RowCount
        {
            get
            {
                // Every column has the same size because AddRow only adds complete rows.
                return (columns.Count > 0) ? columns[0].Size : 0;
            }
        }

        public Cell this[int columnIndex, int rowIndex]
        {
            get
            {
                return columns[columnIndex][rowIndex];
            }
        }

        public Column this[int columnIndex]
        {
            get
            {
                return columns[columnIndex];
            }
        }

        public Cell this[string columnName, int rowIndex]
        {
            get
            {
                Column column = columns.FirstOrDefault(x => x.Name == columnName);
                // If names repeat, the first column with that name wins. An unknown name throws an
                // Exception naming the column.
                return (column != null) ? column[rowIndex] : throw new Exception(string.Format(Errors.ColumnNameNotExist, columnName));
            }
        }

        public string[,] Content
        {
            get
            {
                // The array is indexed [column, row], the reverse of the usual row-major layout.
                string[,] content = new string[ColumnCount, RowCount];
                for (int i = 0; i < content.GetLength(0); i++)
                {
                    for (int j = 0; j < content.GetLength(1); j++)
                        content[i, j] = this[i, j].Value;
                }
                return content;
            }
        }

        public string TableName { get; set; }

        public Table( string tableName )
        {
            columns = new List<Column>();
            TableName = tableName;
        }

        /// <summary>
        /// Columns must be added before AddRow. headers must have one entry per column, or AddRow
        /// throws.
        /// </summary>
        public Table( string tableName, string[]columnNames, string[]headers )
            : this( tableName )
        {
            for ( int i = 0; i < columnNames.Length; i++ )
                AddColumn( columnNames[i] );

            AddRow( headers );
        }

        /// <summary>
        /// size must have at least as many entries as columnNames.
        /// </summary>
        public Table( string tableName, string[] columnNames, string[] headers, double[] size )
            : this( tableName )
        {
            for ( int i = 0; i < columnNames.Length; i++ )
                AddColumn( columnNames[i], size[i] );

            AddRow( headers );
        }

        public void AddColumn( string columnName, double columnWidth = 100 )
        {
            // A column's index is its position at the time it is added.
            columns.Add( new Column( columns.Count, columnName, columnWidth ) );
        }

        public void AddRow( params string[] values )
        {
            // A row with the wrong number of values throws, and no value is added to any column.
            if ( values.Length == columns.Count )
                for ( int i = 0; i < values.Length; i++ )
                    columns [ i ].Add( values [ i ] );
            else
                throw new Exception( Errors.InvalidNumberOfFields );
        }
    }
}
