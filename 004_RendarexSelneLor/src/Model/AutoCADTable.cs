/*
 * Builds an AutoCAD Table entity from a Table data model and adds it to the drawing. The
 * constructor stores the data and creates an AcadTableStyle whose text size is replaced by
 * txtSize. InitTable then sizes the entity, applies row height and column widths, writes the title
 * and data cells, merges the title row, lays out the table and creates the target layer. Draw must
 * follow construction, because it reads that layer's name.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Rendarex.SelneLor.Control;
using Rendarex.SelneLor.Runtime;

namespace Rendarex.SelneLor.Model
{
    public class AutoCADTable
    {
        public Autodesk.AutoCAD.DatabaseServices.Table EntTable;
        public AcadTableStyle Tab_Style;
        #region Constructors
        public Table Data { get; set; }
        private AutoCADLayer Layer;

        public AutoCADTable(Table data, double txtSize = 1)
        {
            this.Data = data;
            this.Tab_Style = new AcadTableStyle();
            this.Tab_Style.TextSize = txtSize;
            this.InitTable();
        }
        #endregion

        #region Methods
        private void InitTable()
        {
            this.EntTable = new Autodesk.AutoCAD.DatabaseServices.Table();
            // Row 0 holds the title, so the entity gets one row more than the data: 3 data rows
            // give 4 entity rows, and data row r lands at entity row r + 1.
            this.EntTable.SetSize(this.Data.RowCount + 1, this.Data.ColumnCount);

            this.SetRowHeight();
            this.SetColumnWidth();
            this.SetTitle();

            // The data model is indexed column first, [colIndex, rowIndex], while entity cells are
            // addressed [row, column].
            for (int rowIndex = 0; rowIndex < Data.RowCount; rowIndex++)
            {
                for (int colIndex = 0; colIndex < Data.ColumnCount; colIndex++)
                    this.AddData(rowIndex + 1, colIndex, this.Data[colIndex, rowIndex].Value);
            }

            this.SetCellRange();
            this.EntTable.GenerateLayout();

            // Creating the layer runs its own transaction on the active drawing and throws if that
            // fails.
            this.Layer = new AutoCADLayer("C-ANOT-CUADRO-CONST", App_Constants.LAYER_CC_TABLE_COLOR);
        }

        //Propiedades generales de tabla de coordenadas
        public virtual void SetRowHeight()
        {
            // Every row, the title row included, gets ROW_HEIGHT times TextSize; with a TextSize
            // of 2, rows are twice ROW_HEIGHT.
            this.EntTable.SetRowHeight(App_Constants.ROW_HEIGHT * this.Tab_Style.TextSize);
        }

        public virtual void SetColumnWidth()
        {
            // Widths come from the data model's columns and do not scale with the text size.
            for (int colIndex = 0; colIndex < this.Data.ColumnCount; colIndex++) this.EntTable.Columns[colIndex].Width = Data[colIndex].Width;
        }
        private void SetTitle()
        {
            for (int colIndex = 0; colIndex < Data.ColumnCount; colIndex++)
            {
                // Only the first cell gets the table name; the rest are blanked so the merged
                // title row shows just that text.
                if (colIndex == 0)
                    AddData(0, 0, Data.TableName);
                else
                    AddData(0, colIndex, string.Empty);
            }
        }

        //Agrega los valores en una celda
        public virtual void AddData(int rowIndex, int colIndex, string value)
        {
            this.EntTable.Cells[rowIndex, colIndex].Alignment = CellAlignment.MiddleCenter;
            this.EntTable.Cells[rowIndex, colIndex].TextString = value;
            this.EntTable.Cells[rowIndex, colIndex].TextHeight = this.Tab_Style.TextSize;
        }

        public void Draw(Point3d insPoint)
        {
            this.EntTable.Position = insPoint;
            // The layer is set by name, so it must already exist, which the constructor ensures.
            this.EntTable.Layer = this.Layer.Name;

            Drawer.Entity(this.EntTable);
        }

        public virtual void SetCellRange()
        {
            // Merges row 0 from the first to the last column so the title spans the whole table;
            // with one column the range is a single cell.
            this.EntTable.MergeCells(CellRange.Create(this.EntTable, 0, 0, 0, Data.ColumnCount - 1));
        }
        #endregion
    }
}
