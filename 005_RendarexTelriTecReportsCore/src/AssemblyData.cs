namespace Rendarex.TelriTec.Reports.Core {
    using System;
    using Assets;
    
    /// <summary>
    /// Manages all the assembly relevant data
    /// </summary>
    public class AssemblyData {
        #region Public Constants
        public const String ASSEMBLY_TITLE           = "CL Reports [R23]";
        public const String ASSEMBLY_DESCRIPTION     = "Reportes y tablas para civil 2019";
        public const String ASSEMBLY_FRAMEWORK_VERSION     = "[4.7]";
        public const String ASSEMBLY_COMPANY         = "Autodesk, Inc";
        public const String ASSEMBLY_PRODUCT         = "C3D Chile Reports R23";
        public const String ASSEMBLY_COPYRIGHT       = "Copyright ©  2015-2019";
        public const String ASSEMBLY_TRADEMARK       = "©Autodesk, Inc. 1998-2019. All rights reserved.";
        /// <summary>
        /// Standard culture name, Spanish as used in Chile, which matches the Spanish user texts in
        /// the windows.
        /// </summary>
        public const String ASSEMBLY_CULTURE         = "es-CL";
        /// <summary>
        /// The assembly version and the file version are kept as the same string.
        /// </summary>
        public const String ASSEMBLY_VERSION         = "11.0.659.0";
        public const String ASSEMBLY_FILE_VERSION    = "11.0.659.0";
        public const string ASSEMBLY_GUID            = "11B7C3B2-34A6-4E69-B14F-0457605C0C50";
        #endregion
    }
}
