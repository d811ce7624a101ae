/*
 * A named column of a set width that keeps its cells in insertion order and gives each added cell
 * its position.
 */
using System.Collections.Generic;

namespace Rendarex.SelneLor.Model
{
    public class Column
    {
        public int Index;
        public double Width;
        public string Name;
        public List<Cell> Data;
        public Cell this[int rowIndex]
        {
            get { return this.Data[rowIndex]; }
        }
        public int Size { get { return this.Data.Count; } }
        public Column(int colIndex, string colName, double columnWidth)
        {
            this.Data = new List<Cell>();
            this.Index = colIndex;
            this.Name = colName;
            this.Width = columnWidth;
        }

        public Cell Add(string value)
        {
            // The row index is the count before insertion: the first cell gets 0, the second 1.
            // The indexer position matches RowIndex while cells are added only through Add.
            Cell cell = new Cell(this.Data.Count, this.Index, value);
            this.Data.Add(cell);

            return cell;
        }
    }
}
