/*
 * Draws a labelled coordinate grid over a rectangle on its own layer. The constructor creates the
 * layer and derives whole cell counts from the span and the cell size. It then rebuilds Max as Min
 * plus those whole cells in the positive X and Y directions, so every grid line falls a multiple
 * of Size from Min. Draw picks a rendering by Style, which the constructor sets to Lines. Each
 * rendering collects its lines, points and labels in one list and hands them to Drawer.Entity in a
 * single call, with label prefixes from GetFormat.
 */
using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.DatabaseServices;
using Rendarex.SelneLor.Control;
using Rendarex.SelneLor.Runtime;
using AcadGeo = Autodesk.AutoCAD.Geometry;

namespace Rendarex.SelneLor.Model
{

    public class GridUTM
    {
        /// <summary>
        /// Chooses the label prefixes in GetFormat: Y= and X= when true, which is the constructor's
        /// setting, and N= and E= when false.
        /// </summary>
        public bool UseXY;
        public double Mark_Size;
        public AcadGeo.Point3d Min;
        public AcadGeo.Point3d Max;
        public double Size;
        public AutoCADLayer Layer;
        /// <summary>
        /// These count cells, not lines; the draw loops run from 0 to the count inclusive, so each
        /// direction gets count + 1 lines or marks.
        /// </summary>
        private int RowCount;
        private int ColumnCount;
        private GridStyleUTM Style;

        public GridUTM(AcadGeo.Point3d ptMin, AcadGeo.Point3d ptMax, double size, bool surpass = false)
        {
            this.UseXY = true;
            this.Min = ptMin;
            this.Max = ptMax;
            this.Size = size;
            this.Style = GridStyleUTM.Lines;

            this.Layer = new AutoCADLayer(
                "C-Reticula-UTM",
                App_Constants.LAYER_GRID_COLOR);

            // The count is the span divided by size, rounded to the nearest whole number, with .5
            // going to the even neighbour. A span of 1070 with size 100 gives 10.7, rounded to 11;
            // a span of 1050 gives 10.5, rounded to 10.
            this.ColumnCount = (int)Math.Round((Math.Abs(ptMax.X - ptMin.X)) / size);
            this.RowCount = (int)Math.Round((Math.Abs(ptMax.Y - ptMin.Y)) / size);

            // With surpass, the last row or column is dropped when rounding put it past the
            // span from ptMin to ptMax.
            if (surpass)
            {
                // A span of 1070 with size 100 rounds up to 11; since 11 × 100 = 1100 exceeds
                // 1070, the count drops to 10. A count that was rounded down never triggers this.
                if (this.RowCount * size > Math.Abs(ptMax.Y - ptMin.Y)) this.RowCount--;
                if (this.ColumnCount * size > Math.Abs(ptMax.X - ptMin.X)) this.ColumnCount--;
            }

            //0-index
            this.Max = new AcadGeo.Point3d(
                ptMin.X + this.ColumnCount * size,
                ptMin.Y + this.RowCount * size,
                ptMax.Z);
        }

        public void Draw()
        {
            // Exactly one branch runs, and the mark styles are called without a size, so they fall
            // back to GRID_SYMBOL_HEIGHT.
            if (Style == GridStyleUTM.Lines) DrawAsLines();
            else if (Style == GridStyleUTM.Point) DrawAsPoints();
            else if (Style == GridStyleUTM.Cross) this.DrawAsCross();
            else if (Style == GridStyleUTM.Plus) this.DrawAsPlus();
        }

        /// <summary>
        /// Places a plus at every intersection, a row label at Min.X for each row and, on the first
        /// row only, a column label turned a quarter turn, so each column is labelled once.
        /// </summary>
        private void DrawAsPlus(double Mark_Size = 0)
        {
            this.GetFormat(out string format1, out string format2);
            // A size of zero means none was given, so the default symbol height is used.
            if (Mark_Size == 0) Mark_Size = App_Constants.GRID_SYMBOL_HEIGHT;
            List<Entity> entList = new List<Entity>();

            for (int j = 0; j <= RowCount; j++)
            {
                double verticalPos = Min.Y + j * Size;
                AddText(ref entList, String.Format(format1, verticalPos), new AcadGeo.Point3d(Min.X, verticalPos, 0));

                for (int i = 0; i <= ColumnCount; i++)
                {
                    double horizontalPos = Min.X + i * Size;
                    AddPlus(ref entList, new AcadGeo.Point3d(horizontalPos, verticalPos, 0), Mark_Size);
                    if (j == 0)
                        this.AddText(ref entList, String.Format(format2, horizontalPos), new AcadGeo.Point3d(horizontalPos, Min.Y, 0), Math.PI / 2);
                }
            }

            Drawer.Entity(entList.ToArray());
        }
        /// <summary>
        /// Places marks at the same drawing positions as the private overload, but labels them with
        /// values counted from startX and startY in steps of delta. With startY 2000 and delta 50,
        /// rows read 2000, 2050, 2100 while the marks stay Size apart from Min.
        /// </summary>
        public void DrawAsPlus(double startX, double startY, double delta, double Mark_Size = 0)
        {
            this.GetFormat(out string format1, out string format2);
            if (Mark_Size == 0)
                Mark_Size = App_Constants.GRID_SYMBOL_HEIGHT;
            List<Entity> entList = new List<Entity>();
            double rowV, colV;
            for (int j = 0; j <= this.RowCount; j++)
            {
                rowV = startY + j * delta;
                double startVertPos = Min.Y + j * Size;
                this.AddText(ref entList, String.Format(format1, rowV), new AcadGeo.Point3d(Min.X, startVertPos, 0));

                for (int i = 0; i <= this.ColumnCount; i++)
                {
                    colV = startX + i * delta;
                    double startHorizPos = Min.X + i * Size;
                    this.AddPlus(ref entList, new AcadGeo.Point3d(startHorizPos, startVertPos, 0), Mark_Size);
                    if (j == 0)
                        this.AddText(ref entList, String.Format(format2, colV), new AcadGeo.Point3d(startHorizPos, Min.Y, 0), Math.PI / 2);
                }
            }

            Drawer.Entity(entList.ToArray());
        }

        /// <summary>
        /// Same layout as the plus style, but each intersection gets a diagonal cross from
        /// AddCross.
        /// </summary>
        private void DrawAsCross(double Mark_Size = 0)
        {
            this.GetFormat(out string format1, out string format2);
            if (Mark_Size == 0)
                Mark_Size = App_Constants.GRID_SYMBOL_HEIGHT;
            List<Entity> entList = new List<Entity>();

            for (int j = 0; j <= this.RowCount; j++)
            {
                double vertical = Min.Y + j * Size;
                this.AddText(ref entList, String.Format(format1, vertical), new AcadGeo.Point3d(Min.X, vertical, 0));

                for (int i = 0; i <= this.ColumnCount; i++)
                {
                    double horizontal = Min.X + i * Size;
                    this.AddCross(ref entList, new AcadGeo.Point3d(horizontal, vertical, 0), Mark_Size);
                    if (j == 0)
                        this.AddText(ref entList, String.Format(format2, horizontal), new AcadGeo.Point3d(horizontal, Min.Y, 0), Math.PI / 2);
                }
            }

            Drawer.Entity(entList.ToArray());
        }

        /// <summary>
        /// Puts a DBPoint on the grid layer at each intersection; unlike the mark styles it takes
        /// no size.
        /// </summary>
        private void DrawAsPoints()
        {
            this.GetFormat(out string format1, out string format2);
            List<Entity> entList = new List<Entity>();

            for (int j = 0; j <= this.RowCount; j++)
            {
                double vertical = Min.Y + j * Size;
                this.AddText(ref entList, String.Format(format1, vertical), new AcadGeo.Point3d(Min.X, vertical, 0));

                for (int i = 0; i <= this.ColumnCount; i++)
                {
                    double horizontalPos = Min.X + i * Size;
                    DBPoint point = new DBPoint(new AcadGeo.Point3d(horizontalPos, vertical, 0));
                    point.Layer = this.Layer.Name;
                    entList.Add(point);

                    if (j == 0)
                        this.AddText(ref entList, String.Format(format2, horizontalPos), new AcadGeo.Point3d(horizontalPos, Min.Y, 0), Math.PI / 2);
                }
            }

            Drawer.Entity(entList.ToArray());
        }

        /// <summary>
        /// Draws RowCount + 1 horizontal lines from Min.X to Max.X and ColumnCount + 1 vertical
        /// lines from Min.Y to Max.Y. Because Max was snapped to whole cells, the last lines fall
        /// exactly on the grid. Each horizontal line gets a label at Min.X and each vertical line
        /// one at Min.Y.
        /// </summary>
        private void DrawAsLines()
        {
            this.GetFormat(out string format1, out string format2);
            List<Entity> entList = new List<Entity>();

            Line line;
            for (int j = 0; j <= this.RowCount; j++)
            {
                double pos = Min.Y + j * Size;
                this.AddText(ref entList, String.Format(format1, pos), new AcadGeo.Point3d(Min.X, pos, 0));

                line = new Line(new AcadGeo.Point3d(Min.X, pos, 0),
                               new AcadGeo.Point3d(Max.X, pos, 0));
                line.Layer = this.Layer.Name;
                entList.Add(line);
            }

            for (int i = 0; i <= this.ColumnCount; i++)
            {
                double posX = Min.X + i * Size;
                this.AddText(ref entList, String.Format(format2, posX), new AcadGeo.Point3d(posX, Min.Y, 0), Math.PI / 2);

                line = new Line(new AcadGeo.Point3d(posX, Min.Y, 0),
                               new AcadGeo.Point3d(posX, Max.Y, 0));
                line.Layer = this.Layer.Name;
                entList.Add(line);
            }

            Drawer.Entity(entList.ToArray());
        }

        /// <summary>
        /// format1 labels rows and format2 labels columns. N2 gives two decimals with the current
        /// culture's group separator, so 1234.5 shows as "Y= 1,234.50" under en-US.
        /// </summary>
        private void GetFormat(out string format1, out string format2)
        {
            if (this.UseXY)
            {
                format1 = "Y= {0:N2}";
                format2 = "X= {0:N2}";
            }
            else
            {
                format1 = "N= {0:N2}"; format2 = "E= {0:N2}";
            }
        }

        /// <summary>
        /// Rotation is in radians; callers pass π/2 so column labels read vertically.
        /// </summary>
        private void AddText(ref List<Entity> entList, string txtString, AcadGeo.Point3d insPt, double rotation = 0)
        {
            DBText text = new DBText();
            text.TextString = txtString;
            text.Position = insPt;
            text.Rotation = rotation;
            // Label height scales with the cell size (Size × TEXT_HEIGHT), not with the mark size.
            text.Height = Size * App_Constants.TEXT_HEIGHT;
            text.Layer = this.Layer.Name;
            entList.Add(text);
        }
        /// <summary>
        /// Adds two lines of length size centred on insPt, one horizontal and one vertical, at
        /// insPt's Z.
        /// </summary>
        public void AddPlus(ref List<Entity> entList, AcadGeo.Point3d insPt, double size)
        {
            AcadGeo.Point3d ldPt, rdPt;
            Line line;

            ldPt = new AcadGeo.Point3d(insPt.X - size / 2, insPt.Y, insPt.Z);
            rdPt = new AcadGeo.Point3d(insPt.X + size / 2, insPt.Y, insPt.Z);
            line = new Line(ldPt, rdPt);
            line.Layer = this.Layer.Name;
            entList.Add(line);

            ldPt = new AcadGeo.Point3d(insPt.X, insPt.Y - size / 2, insPt.Z);
            rdPt = new AcadGeo.Point3d(insPt.X, insPt.Y + size / 2, insPt.Z);
            line = new Line(ldPt, rdPt);
            line.Layer = this.Layer.Name;
            entList.Add(line);
        }

        public void AddCross(ref List<Entity> entList, AcadGeo.Point3d insPt, double size)
        {
            AcadGeo.Point3d ldPt, rdPt;
            Line line;

            // cos(π/4) ≈ 0.7071, so each end sits 0.7071 × size/2 off in both X and Y. Each
            // diagonal is therefore exactly size long, crossing insPt at ±45 degrees; this first
            // one runs from upper left to lower right.
            ldPt = new AcadGeo.Point3d(insPt.X + Math.Cos(Math.PI / 2 - Math.PI / 4) * -size / 2, insPt.Y + Math.Cos(Math.PI / 2 - Math.PI / 4) * size / 2, insPt.Z);
            rdPt = new AcadGeo.Point3d(insPt.X + Math.Cos(Math.PI / 2 - Math.PI / 4) * size / 2, insPt.Y + Math.Cos(Math.PI / 2 - Math.PI / 4) * -size / 2, insPt.Z);
            line = new Line(ldPt, rdPt);
            line.Layer = this.Layer.Name;
            entList.Add(line);

            // The second diagonal runs from lower left to upper right, completing the X.
            ldPt = new AcadGeo.Point3d(insPt.X + Math.Cos(Math.PI / 2 - Math.PI / 4) * -size / 2, insPt.Y + Math.Cos(Math.PI / 2 - Math.PI / 4) * -size / 2, insPt.Z);
            rdPt = new AcadGeo.Point3d(insPt.X + Math.Cos(Math.PI / 2 - Math.PI / 4) * size / 2, insPt.Y + Math.Cos(Math.PI / 2 - Math.PI / 4) * size / 2, insPt.Z);
            line = new Line(ldPt, rdPt);
            line.Layer = this.Layer.Name;
            entList.Add(line);
        }
    }
}
