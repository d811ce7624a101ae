/*
 * A text value tied to the row and column it was created at; those positions are fixed, while
 * Value may change.
 */
using System;

namespace Rendarex.SelneLor.Model
{
    public class Cell
    {
        private int rowIdx;
        private int colIdx;

        public int RowIndex { get { return this.rowIdx; } }
        public int ColumnIndex { get { return this.colIdx; } }
        public string Value { get; set; }
        public Cell(int rowIndex, int columnIndex, string val = "")
        {
            this.Value = val;
            this.rowIdx = rowIndex;
            this.colIdx = columnIndex;
        }
        public override string ToString()
        {
            // Column comes before row, so column 2, row 5 with value "A" prints as C[2,5]: A.
            return String.Format("C[{0},{1}]: {2}", this.ColumnIndex, this.RowIndex, this.Value);
        }

    }
}
