using System;
using System.IO;

namespace ProgramSources
{
    /// <summary>
    /// The bar and shape databases the bars of a run come from: the bar database file (its name is
    /// kept with the beam as its design note), the shape database, and the names made from them
    /// (the bar type name prefix and the folder the content generator reads the families from).
    /// </summary>
    internal class ProgramSource
    {
        private string barDatabase = "";
        private string shapeDatabase = "";

        public void SetBarDatabase(string name)
        {
            barDatabase = name ?? "";
        }

        public void SetShapeDatabase(string name)
        {
            shapeDatabase = name ?? "";
        }

        /// <summary>
        /// Back to no bar or shape database chosen.
        /// </summary>
        protected void ClearDatabases()
        {
            barDatabase = "";
            shapeDatabase = "";
        }

        protected bool HasBarDatabase()
        {
            return barDatabase.Length > 0;
        }

        /// <summary>
        /// The bar database's name as it is stored with the beam.
        /// </summary>
        public string GetDesignNote()
        {
            return barDatabase;
        }

        /// <summary>
        /// The bar database the content generator reads the bar type families from.
        /// </summary>
        public string GetRebarDatabase()
        {
            return barDatabase;
        }

        public string GetShapeDatabase()
        {
            return shapeDatabase;
        }

        /// <summary>
        /// The first part of the bar type names (prefix-diameter-grade): the bar database's name
        /// without folder and extension.
        /// </summary>
        public string GetPrefix()
        {
            return barDatabase.Length == 0 ? "" : Path.GetFileNameWithoutExtension(barDatabase);
        }

        /// <summary>
        /// The folder of the bar database file, the module's folder when none is chosen.
        /// </summary>
        public string GetDatabaseDirectory()
        {
            string folder = barDatabase.Length > 0 ? Path.GetDirectoryName(barDatabase) : "";
            return string.IsNullOrEmpty(folder) ? AppDomain.CurrentDomain.BaseDirectory : folder;
        }
    }
}
