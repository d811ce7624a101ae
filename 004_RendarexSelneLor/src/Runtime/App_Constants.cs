using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.DatabaseServices;
using Rendarex.SelneLor.Model;
using Rendarex.SelneLor.Model.CC;

namespace Rendarex.SelneLor.Runtime
{
  /// <summary>
  /// Shared settings for layers, colours, text formats and the table layout.
  /// </summary>
  public static class App_Constants
  {
    /// <summary>
    /// Colour index 8 applied ByLayer; a new instance is returned on each read.
    /// </summary>
    public static Color LAYER_GRID_COLOR => Color.FromColorIndex(ColorMethod.ByLayer, 8);

    // Separacion minima por defecto 
    // Establecida por la mayoria de los mensuras
    public const double DEFAULT_GRID_SIZE = 20d;

    /// <summary>
    /// Estilo por defecto de la reticula UTM
    /// </summary>
    public const GridStyleUTM GRID_STYLE = GridStyleUTM.Lines;

    // Layers
    public const string LAYER_GRID_NAME = "C-Reticula-UTM";

    // Layer retícula CK
    public static Color LAYER_CC_TABLE_COLOR => Color.FromColorIndex(ColorMethod.ByLayer, 7);
    /// <summary>
    /// Table text uses colour index 1, unlike the table itself, which uses 7.
    /// </summary>
    public static Color LAYER_CC_TXT_COLOR => Color.FromColorIndex(ColorMethod.ByLayer, 1);

    // Altura de texto de la retícula UTM y Notas del controlador
    public const double TEXT_HEIGHT = 0.05;

    // Y eje coordenadas
    public const string Y_AXIS_FORMAT = "Y= {0:N2}";

    // X eje coordenadas
    public const string X_AXIS_FORMAT = "X= {0:N2}";

    // N eje coordenadas
    public const string N_AXIS_FORMAT = "N= {0:N2}";

    // E eje coordenadas
    public const string E_AXIS_FORMAT = "E= {0:N2}";


    // Manejo de filas / columnas de la tabla
    public const double ROW_HEIGHT = 3d;

    /// <summary>
    /// {0:N} uses the current culture's separators and its default number of decimals.
    /// </summary>
    public const string AREA_FORMAT = "ÁREA: {0:N} m2";
    public const string LENGTH_FORMAT = "LONGITUD: {0:N} m";

    // Muestra grados,minuto,segundo y grados, minutos, decimales segundos
    public const bool SHOW_DEGREE_SECONDS = true;
    public const bool SHOW_DEGREE_DECIMAL_SECONDS = true;

    // Alineación de las celdas en la tabla
    public const CellAlignment CELL_ALIGNMENT = CellAlignment.MiddleCenter;

    public const string LAYER_CC_NAME = "C-ANOT-CUADRO-CONST";
    public const string LAYER_CC_LABEL_NAME = "C-ANOT-CC-VERT";
    /// <summary>
    /// Unlike the constants around it this field is writable, so any code can change it at runtime.
    /// </summary>
    public static double GRID_SYMBOL_HEIGHT = 5d;

    /// <summary>
    /// Region actual de autocad
    /// </summary>
    public const ResourceRegion CURRENT_REGION = ResourceRegion.Chile_Paraguay_Uruguay;
  }
}
