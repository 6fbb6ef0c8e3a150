/*
 * Supplies reference levels for the import: a one-level default list, and a lookup that expresses
 * an elevation relative to a level.
 */
using System.Collections.Generic;

namespace ReferenceLevels
{
    using RobotOM;
    using REX.ModelSynch.Model;
    using REX.ModelSynch.Rsa.Main;
    using REX.ContentGenerator.Families;
    using REX.ContentGenerator.Converters;

    internal class ReferenceLevelProvider
    {
        #region Member variables...

        private readonly RsaErrorStatus m_errorStatus;

        #endregion Member variables...

        #region Constructors & Destructor...

        internal ReferenceLevelProvider(RsaErrorStatus A_ES)
        {
            m_errorStatus = A_ES;
        }

        #endregion Constructors & Destructor...

        #region Public interface...

        /// <summary>
        /// The default list holds one level named Ref at elevation 0.0, whose unique id is also
        /// built from Ref.
        /// </summary>
        internal List<RefLevel> CreateDefaultLevels()
        {
            List<RefLevel> levels = new List<RefLevel>();

            RefLevel level = new RefLevel();

            string uniqueId = "Ref";
            level.UnId = new REX.ModelSynch.RvtUniqueId(uniqueId);

            level.LevelName = "Ref";
            level.m_elevation = 0.0;

            levels.Add(level);

            return levels;
        }

        /// <summary>
        /// Always picks the first level in the list, whatever its elevation: elevation 3.5 against
        /// a first level at 1.0 gives a relative elevation of 2.5. An empty list returns false with
        /// a null level and relative elevation 0.0.
        /// </summary>
        internal bool TryGetFirstLevel(List<RefLevel> levels, double elevation, out RefLevel level, out double relativeElevation)
        {
            level = null;
            relativeElevation = 0.0;

            if (levels.Count == 0)
                return false;

            level = levels[0];
            relativeElevation = elevation - level.m_elevation;

            return true;
        }

        #endregion Public interface...

    }
}
