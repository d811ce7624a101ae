/*
 * Holds compile-time assembly metadata constants: region, title, description, product, version
 * strings, culture and GUID.
 */
using Rendarex.SelneLor.Model;

namespace Rendarex.Libraries
{
    public class AssemblyData
    {
        /// <summary>
        /// C# inlines const values into the assemblies that reference them, so changing the region
        /// or a version string means rebuilding those assemblies.
        /// </summary>
        public const ResourceRegion ASSEMBLY_REGION = ResourceRegion.Chile_Paraguay_Uruguay;
        /// <summary>
        /// The empty string pieces add nothing, so the title is "SelneLor [R23]".
        /// </summary>
        public const string ASSEMBLY_TITLE = "SelneLor" +
                                             "" + "" + " [R23]";
        public const string ASSEMBLY_DESCRIPTION = "Cuadro de construcción y herramientas del telriTec para la versión 2019";
        public const string ASSEMBLY_FRAMEWORK_VERSION = "[4.7]";
        public const string ASSEMBLY_COMPANY = "Autodesk, Inc";
        public const string ASSEMBLY_PRODUCT = "SelneLor CL R23";
        public const string ASSEMBLY_COPYRIGHT = "Copyright ©  2015-2020";
        public const string ASSEMBLY_TRADEMARK = "©Autodesk, Inc. 1998-2020. All rights reserved.";
        public const string ASSEMBLY_CULTURE = "es-CL";
        public const string ASSEMBLY_VERSION = "11.0.659.0";
        public const string ASSEMBLY_FILE_VERSION = "11.0.659.0";
        public const string ASSEMBLY_GUID = "407C5891-42AB-472F-8F2E-585686319863";
    }
}
