/*
 * Builds the data of the table for a parcel and lays it out as an AutoCAD table with merged header
 * cells and widths that scale with the text size. CreateTableData runs before the base
 * constructor. It fills seven columns in this order: a header row, a sub-header row, one row per
 * CC_Row from ProcessPolyline, and a last row for the area. SetCellRange and SetColumnWidth depend
 * on that column count and row order.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;

#region Own namespaces

using NC = Rendarex.SelneLor;
using CC = Rendarex.SelneLor.Model.CC;
using System.Collections.Generic;

#endregion

namespace Rendarex.SelneLor.Model.Tables
{
    /// <summary>
    /// Contain a SelneLor table
    /// </summary>
    public class Table_CC : AutoCADTable
    {
        /// <summary>
        /// SelneLor instances a new CC table
        /// </summary>
        public Table_CC ( CC.CC_Options opt )
            : base(CreateTableData(opt), opt.TextSize)
        {
        }

        /// <summary>
        /// Merges the header cells and the cells of the last row
        /// </summary>
        public override void SetCellRange()
        {
            // The merges below address EntTable rows 1 and 2 for the header and sub-header, and
            // the last row for the area.
            base.SetCellRange();

            // Merge first line cells.
            EntTable.MergeCells(CellRange.Create(EntTable, 1, 0, 1, 1));
            // Row 1 joins Lado over columns 0–1 (EST, PV) and the coordinate title over columns
            // 5–6 (Y, X). These headers have empty strings in columns 1 and 6.
            EntTable.MergeCells(CellRange.Create(EntTable, 1, 5, 1, 6));
            // The bearing, distance and vertex headers span both header rows, because the
            // sub-header is empty in these columns.
            EntTable.MergeCells(CellRange.Create(EntTable, 1, 2, 2, 2));
            EntTable.MergeCells(CellRange.Create(EntTable, 1, 3, 2, 3));
            EntTable.MergeCells(CellRange.Create(EntTable, 1, 4, 2, 4));

            // Merge last line cells.
            EntTable.MergeCells(CellRange.Create(EntTable, EntTable.Rows.Count - 1, 0, EntTable.Rows.Count - 1, 6));
        }

        /// <summary>
        /// Table columns width is calculated with TextSize parameter
        /// </summary>
        public override void SetColumnWidth()
        {
            // Widths scale with the text size; with TextSize 2.5, the coordinate columns are 75
            // wide and the bearing column is 55.
            EntTable.Columns[0].Width = 10 * Tab_Style.TextSize;
            EntTable.Columns[1].Width = 10 * Tab_Style.TextSize;
            EntTable.Columns[2].Width = 22 * Tab_Style.TextSize;
            EntTable.Columns[3].Width = 12 * Tab_Style.TextSize;
            EntTable.Columns[4].Width = 10 * Tab_Style.TextSize;
            EntTable.Columns[5].Width = 30 * Tab_Style.TextSize;
            EntTable.Columns[6].Width = 30 * Tab_Style.TextSize;
        }

        /// <summary>
        /// Creation of Table data, rows and contents
        /// </summary>
        static Table CreateTableData ( CC.CC_Options opt )
        {
            // The seven names identify the columns in Table. The A/B pairs are the columns that
            // SetCellRange merges under one header.
            string [] nameColumn = { "Column1A", "Column1B", "Column2",
                                     "Column3", "Column4", "Column5A", "Column5B" };

            // The bearing header follows IsAzimuth, as CC_Row.Data does when it picks Azimut or
            // Rumbo.
            string [] contentHeader = { NC.Model.CC.CC_Res.Column_Lado, string.Empty,
                                        opt.IsAzimuth ? NC.Model.CC.CC_Res.Column_Azimut : NC.Model.CC.CC_Res.Column_Rumbo,
                                        NC.Model.CC.CC_Res.Column_Distance,
                                        NC.Model.CC.CC_Res.Column_Vertex, NC.Model.CC.CC_Res.Column_Coords, string.Empty };

            Table table = new Table( NC.Model.CC.CC_Res.Title, nameColumn, contentHeader );

            table.AddRow(new string[] {CC.CC_Res.SubColumn_Est, CC.CC_Res.SubColumn_PV, string.Empty,
                            string.Empty, string.Empty, CC.CC_Res.SubColumn_Y, CC.CC_Res.SubColumn_X });

            // The options must already hold a valid polyline and a direction from
            // CalculateDirection, or the rows come out wrong.
            List<CC.CC_Row> data = opt.ProcessPolyline();
            foreach ( CC.CC_Row row in data )
                table.AddRow ( row.Data );

            // The area goes in the first cell only, and the other six stay empty because
            // SetCellRange merges the whole row.
            table.AddRow( new string [] { opt.AreaFormatted, string.Empty, string.Empty, string.Empty,
                                            string.Empty, string.Empty, string.Empty } );
            return table;
        }
    }
}
