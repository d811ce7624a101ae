using System.Drawing;

using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;

using Rendarex.SelneLor.Control.Transactions;
using Rendarex.SelneLor.Runtime;
using Rendarex.SelneLor.Model;
using Rendarex.SelneLor.Model.CC;
using Rendarex.SelneLor.Resources;
using Rendarex.SelneLor.View;
using Viewport = Autodesk.AutoCAD.DatabaseServices.Viewport;

[assembly: CommandClass(typeof(Rendarex.SelneLor.Commands))]

namespace Rendarex.SelneLor
{
  /// <summary>
  /// AutoCAD commands for the coordinate grid and the construction table; registered through the
  /// CommandClass attribute on this assembly.
  /// </summary>
  public class Commands
  {

    /// <summary>
    /// Shared by both commands and created lazily on first use, so it lives for the whole session.
    /// </summary>
    private static CC_Langle CurrentLangle;

    /// <summary>
    /// Comando de AutoCAD 
    /// </summary>
    [CommandMethod("RTUTM_CK")]
    public void CreateGrid()
    {
      CreateGridCMD();
    }

    /// <summary>
    /// Comando de AutoCAD 
    /// </summary>
    [CommandMethod("CCMEX")]
    public void ShowCCGRID()
    {
      CreateShowCC(new CCSelectionOptions());
    }

    public static void CreateGridCMD()
    {
      if (CurrentLangle == null)
        CurrentLangle = new CC_Langle();

      // Model space takes two picked corners and draws full lines; paper space takes a viewport
      // and draws cross marks at each node.
      if (IsModelSpace())
      {
        Rendarex.SelneLor.Control.Picker p = new Rendarex.SelneLor.Control.Picker(Notices.SelPt_BottomLeft);

        // Seleccion del rectangulo de la UTM
        Point3d pBottomLeft, pTopRight;
        // Each prompt runs only if the previous one succeeded, so cancelling any of them leaves
        // the drawing untouched.
        if (p.Point(out pBottomLeft, "") &&
          p.Point(pBottomLeft, out pTopRight, Notices.SelPt_TopRight) &&
          p.DoubleNumber(out double spacingGrid, Notices.SelGridSpace, App_Constants.DEFAULT_GRID_SIZE))
        {
          // Creacion del nuevo gridUtm
          GridUTM gridUtm = new GridUTM(pBottomLeft, pTopRight, spacingGrid);

          // Establece la grafia de los extremos UTM
          if (p.KeyWords(out string res, Notices.FormatXY, Notices.FormatNE, Notices.SelFormat))
            gridUtm.UseXY = (res == Notices.FormatNE) ? false : true;
          // Dibujar
          gridUtm.Draw();
        }
      }
      else
      {
        // Space paper
        Rendarex.SelneLor.Control.Picker p = new Rendarex.SelneLor.Control.Picker(Notices.SelViewPort);

        Entity entity;
        if (p.Entity(new System.Type[] { typeof(Viewport) }, out entity))
        {
          // Corners come from the viewport's extents in paper units, not from model coordinates.
          Point3d pBottomLeft = entity.GeometricExtents.MinPoint;
          Point3d pTopRight = entity.GeometricExtents.MaxPoint;

          // Imprimir la diagonal de la vista en el modelo
          CalculateModelSpaceDiagonal(entity as Viewport,
            out Point3d ptLimInf, out Point3d ptLimSup);

          var diagonalModel = ptLimInf.DistanceTo(ptLimSup);
          var diagonalPaper = pBottomLeft.DistanceTo(pTopRight);

          // Paper units per model unit. A 240 x 160 viewport showing a view 4000 high gives a
          // factor of 0.04.
          var factor = diagonalPaper / diagonalModel;

          // Default spacing is a tenth of the model width rounded: 6000 / 10 gives 600. Start
          // coordinates default to the lower limit snapped to that spacing.
          if (p.DoubleNumber(out double spacingGrid,
            Notices.SelGridSpace, System.Math.Round(System.Math.Abs(ptLimSup.X - ptLimInf.X) / 10d)) &&
            p.DoubleNumber(out double coordX,
            Notices.InitCoordX, System.Math.Round(ptLimInf.X / spacingGrid) * spacingGrid) &&
            p.DoubleNumber(out double coordY,
            Notices.InitCoordY, System.Math.Round(ptLimInf.Y / spacingGrid) * spacingGrid) &&
            p.DoubleNumber(out double sizeMark,
            Notices.MarkSize, spacingGrid * 0.05d * factor)
            )
          {
            // The spacing is scaled to paper units for the grid geometry, while DrawAsPlus still
            // receives the model spacing for labels and node positions.
            GridUTM gridUtm = new GridUTM(pBottomLeft, pTopRight, spacingGrid * factor, true);

            // La retícula lleva una marca + en cada cruce de ejes
            gridUtm.DrawAsPlus(coordX, coordY, spacingGrid, sizeMark);
          }
        }
      }
    }

    // Imprime la diagonal proyectada en el modelo
    private static void CalculateModelSpaceDiagonal(Viewport viewport,
      out Point3d ptLimInf, out Point3d ptLimSup)
    {
      Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;
      // The window that the viewport shows: its view's centre and height, and the width from the
      // viewport's own proportions.
      double halfHeight = viewport.ViewHeight / 2, halfWidth = halfHeight * viewport.Width / viewport.Height;
      ptLimInf = new Point3d(viewport.ViewCenter.X - halfWidth, viewport.ViewCenter.Y - halfHeight, 0);
      ptLimSup = new Point3d(viewport.ViewCenter.X + halfWidth, viewport.ViewCenter.Y + halfHeight, 0);
      ed.WriteMessage("\nLimite Inferior y Limite Superior (X):{0:N3}\t{1:N3}",
        System.Math.Round(ptLimInf.X, 3), System.Math.Round(ptLimSup.X, 3));
      ed.WriteMessage("\nLimite Inferior y Limite Superior (Y):{0:N3}\t{1:N3}",
        System.Math.Round(ptLimInf.Y, 3), System.Math.Round(ptLimSup.Y, 3));

    }

    // Determinar si estamos dibujando en el model space o en el espacio papel
    // true Modelo, false Espacio papel
    private static bool IsModelSpace()
    {
      // Runs CheckModelSpace inside its own transaction and returns its result.
      var trans = new TransactionWrapper<object, bool>(
        Rendarex.SelneLor.Control.Transactions.DbTransactions.CheckModelSpace);
      return trans.Run();
    }

    public static void CreateShowCC(Model.SelectionOptions opt)
    {
      // Any failure while building or showing the dialog is reported on the command line instead
      // of propagating into AutoCAD.
      try
      {
        if (CurrentLangle == null)
          CurrentLangle = new CC_Langle();

        // Mostrar formato descriptivo-dibujado
        using (CC_Dialog dlgDraw = new CC_Dialog(opt))
          Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(dlgDraw);
      }
      catch (System.Exception e)
      {
        Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(e.Message);
      }
    }
  }
}
