/*
 * Builds an AutoCAD table listing an alignment's stations, directions, distances, vertices and
 * coordinates. CreateTableData assembles the content: a localized title and column names, a
 * sub-header row, one row per CC_Aligment_Row from ProcessAligment, and a closing total-length
 * row. That model goes to the AutoCADTable base with the text size. The overrides then merge
 * header cells, set row heights and column widths, and centre every cell, all sized from
 * Tab_Style.TextSize.
 */
using Rendarex.SelneLor.Civil.Resources;
using Rendarex.SelneLor.Model;
using System;

namespace Rendarex.SelneLor.Civil.Model.Tables
{
    public class Table_CC_Aligment : AutoCADTable
    {
        public Table_CC_Aligment(CC_Aligment_Options opt) : base(CreateTableData (opt),opt.TextSize)
        {

        }

        #region Base
        public override void SetCellRange()
        {
            base.SetCellRange();
            // Row 1 columns 0–1 and 5–6 are merged so the side and coordinate titles span their
            // EST/PV and Y/X sub-columns. This matches the empty entries in columnNames.
            EntTable.MergeCells(Autodesk.AutoCAD.DatabaseServices.CellRange.Create(EntTable, 1, 0, 1, 1));
            EntTable.MergeCells(Autodesk.AutoCAD.DatabaseServices.CellRange.Create(EntTable, 1, 5, 1, 6));
            // Direction, distance and vertex have no sub-column, so each spans rows 1 and 2.
            EntTable.MergeCells(Autodesk.AutoCAD.DatabaseServices.CellRange.Create(EntTable, 1, 2, 2, 2));
            EntTable.MergeCells(Autodesk.AutoCAD.DatabaseServices.CellRange.Create(EntTable, 1, 3, 2, 3));
            EntTable.MergeCells(Autodesk.AutoCAD.DatabaseServices.CellRange.Create(EntTable, 1, 4, 2, 4));
            // The last row is the total-length line and spans all seven columns.
            EntTable.MergeCells(Autodesk.AutoCAD.DatabaseServices.CellRange.Create(EntTable, EntTable.Rows.Count - 1, 0, EntTable.Rows.Count - 1, 6));
        }
        public override void SetRowHeight()
        {
            // Five text heights per row leaves room for a curve's three-line distance cell and
            // two-line vertex cell.
            EntTable.SetRowHeight(5 * Tab_Style.TextSize);
        }
        public override void AddData(int rowIndex, int colIndex, string value)
        {
            EntTable.Cells[rowIndex, colIndex].Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleCenter;
            EntTable.Cells[rowIndex, colIndex].TextString = value;
            EntTable.Cells[rowIndex, colIndex].TextHeight = Tab_Style.TextSize;
        }
        public override void SetColumnWidth()
        {
            // Widths are in text-height units; with TextSize 2.5, column 2 is 75 drawing units
            // wide.
            EntTable.Columns[0].Width = 22 * Tab_Style.TextSize;
            EntTable.Columns[1].Width = 22 * Tab_Style.TextSize;
            EntTable.Columns[2].Width = 30 * Tab_Style.TextSize;
            EntTable.Columns[3].Width = 15 * Tab_Style.TextSize;
            EntTable.Columns[4].Width = 22 * Tab_Style.TextSize;
            EntTable.Columns[5].Width = 30 * Tab_Style.TextSize;
            EntTable.Columns[6].Width = 30 * Tab_Style.TextSize;
        }
        #endregion
        /// <summary>
        /// Crea un objeto tipo Table que representa los datos de la tabla a insertar
        /// </summary>
        /// <returns>Un objeto tipo Table con los datos</returns>
        private static Table CreateTableData(CC_Aligment_Options opt)
        {          
            // Seven header keys, one per column; columnNames and every row added below also hold
            // seven entries.
            var header = new string[] {
                "Column1A",
                "Column1B",
                "Column2",
                "Column3",
                "Column4",
                "Column5A",
                "Column5B" };
            // The direction title follows IsAzimuth, the same flag each row uses to choose between
            // azimuth and bearing text.
            var columnNames = new string[] {
                Resources.CC_Aligment_Res.Column_Lado,
                string.Empty,
                opt.IsAzimuth ?  Resources.CC_Aligment_Res.Column_Azimut :Resources.CC_Aligment_Res.Column_Rumbo,
                Resources.CC_Aligment_Res.Column_Distance,
                Resources.CC_Aligment_Res.Column_Vertex,
                Resources.CC_Aligment_Res.Column_Coords,
                string.Empty };
            var tableData = new Table(CC_Aligment_Res.Title, header, columnNames);
            // Sub-header row labelling EST, PV, Y and X under the merged titles above.
            tableData.AddRow(new string[] {
                CC_Aligment_Res.SubColumn_Est,
                CC_Aligment_Res.SubColumn_PV,
                string.Empty,
                string.Empty,
                string.Empty,
                CC_Aligment_Res.SubColumn_Y,
                CC_Aligment_Res.SubColumn_X
            });
            try
            {            
                // Rows come back in station order, starting with the alignment's start point.
                var rows = opt.ProcessAligment();
                foreach (CC_Aligment_Row row in rows)
                    tableData.AddRow(row.Data);
                tableData.AddRow(new string[] { opt.LengthFormatted,
                    string.Empty,
                    string.Empty,
                    string.Empty,
                    string.Empty,
                    string.Empty,
                    string.Empty,
                });
                return tableData;
            }
            catch (System.Exception ex)
            {
                // Any failure while building rows surfaces to the caller as a plain Exception
                // carrying only the original message.
                throw new System.Exception(ex.Message);
            }
        }
    }
}
