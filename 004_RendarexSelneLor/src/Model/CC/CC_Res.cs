/*
 * Serves the table's column titles, sub-column titles and table title from the CC_Res resources,
 * in the culture last set through Culture. The ResourceManager is created on first access and kept
 * in a static field. Every property looks up its key with the shared culture, which CC_Langle
 * sets. Any change to Culture therefore applies to all later reads in the process.
 */
using System.Globalization;
using System.Resources;
using AcadApp = Autodesk.AutoCAD.ApplicationServices.Application;
using ERR = Rendarex.SelneLor.Resources.Errors;
using NC = Rendarex.SelneLor;

namespace Rendarex.SelneLor.Model.CC
{
    /// <summary>
    /// Contain resources class to obtaint constant strins from a specific 
    /// resource files that contain the regional Spanish language variants.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    internal class CC_Res
    {
        /// <summary>
        /// Created lazily by ResourceManager and reused for all lookups after that.
        /// </summary>
        private static global::System.Resources.ResourceManager resourceMan;
        
        /// <summary>
        /// Shared by every lookup. While it is null, ResourceManager uses the thread's current UI
        /// culture.
        /// </summary>
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal CC_Res()
        {
        }

        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if ((CC_Res.resourceMan == null))
                {
                    // The base name must match the embedded resource of this assembly. If it does
                    // not, lookups fail with MissingManifestResourceException.
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("Rendarex.SelneLor.Model.CC.CC_Res", typeof(CC_Res).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture
        {
            // Setting this changes the language of every later property read. Strings read earlier
            // are not refreshed.
            get { return resourceCulture; }
            set { resourceCulture = value; }
        }
        
        /// <summary>
        /// Each property performs a fresh lookup on every read. GetString returns null when the key
        /// is missing in every culture it falls back through.
        /// </summary>
        internal static string Column_Azimut
        {
            get
            {
                return ResourceManager.GetString("Column_Azimut", resourceCulture);
            }
        }
        
        internal static string Column_Coords
        {
            get
            {
                return ResourceManager.GetString("Column_Coords", resourceCulture);
            }
        }
        
        internal static string Column_Distance
        {
            get
            {
                return ResourceManager.GetString("Column_Distance", resourceCulture);
            }
        }
        
        internal static string Column_Lado
        {
            get
            {
                return ResourceManager.GetString("Column_Lado", resourceCulture);
            }
        }
        
        internal static string Column_Rumbo
        {
            get
            {
                return ResourceManager.GetString("Column_Rumbo", resourceCulture);
            }
        }
        
        internal static string Column_Vertex
        {
            get
            {
                return ResourceManager.GetString("Column_Vertex", resourceCulture);
            }
        }

        /// <summary>
        /// The sub-column strings label the second header row, under the Lado and coordinate
        /// headers.
        /// </summary>
        internal static string SubColumn_Est
        {
            get
            {
                return ResourceManager.GetString("SubColumn_Est", resourceCulture);
            }
        }
        
        internal static string SubColumn_PV
        {
            get
            {
                return ResourceManager.GetString("SubColumn_PV", resourceCulture);
            }
        }
        
        internal static string SubColumn_X
        {
            get
            {
                return ResourceManager.GetString("SubColumn_X", resourceCulture);
            }
        }
        
        internal static string SubColumn_Y
        {
            get
            {
                return ResourceManager.GetString("SubColumn_Y", resourceCulture);
            }
        }
        
        /// <summary>
        /// Used as the table name when Table_CC builds its data.
        /// </summary>
        internal static string Title
        {
            get
            {
                return ResourceManager.GetString("Title", resourceCulture);
            }
        }
    }
}
