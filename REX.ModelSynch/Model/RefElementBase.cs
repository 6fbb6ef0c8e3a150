using System;

namespace REX.ModelSynch.Model
{
    /// <summary>
    /// An element of the reference model, identified by the id it has in the host it came from
    /// (null for an element that no host holds yet).
    /// Before UpdateRefModel the caller marks what the module is to do with the element (create,
    /// delete, or update its location, levels, material or section); the module reports back
    /// through the ...Failed flags, which it clears with ReportReset before each element.
    /// </summary>
    [Serializable]
    public abstract class RefElementBase
    {
        public UniqueId UnId;

        public UniqueId GetUniqueId()
        {
            return UnId;
        }

        #region what to do

        /// <summary>
        /// The element is new: the module creates it in its host.
        /// </summary>
        public bool Mark4Create { get; set; }

        /// <summary>
        /// The element is gone: the module deletes it from its host.
        /// </summary>
        public bool Mark4Delete { get; set; }

        public bool UpdateLocation { get; set; }

        public bool UpdateLevels { get; set; }

        public bool UpdateMaterial { get; set; }

        public bool UpdateSection { get; set; }

        /// <summary>
        /// True when any mark is set, i.e. the module has something to do with the element.
        /// </summary>
        public bool NeedsUpdate()
        {
            return Mark4Create || Mark4Delete || UpdateLocation || UpdateLevels || UpdateMaterial || UpdateSection;
        }

        #endregion what to do

        #region report

        public bool CreationFailed { get; set; }

        public bool DeletionFailed { get; set; }

        public bool MaterialUpdateFailed { get; set; }

        public bool SectionUpdateFailed { get; set; }

        /// <summary>
        /// Clears the report flags.
        /// </summary>
        public void ReportReset()
        {
            CreationFailed = false;
            DeletionFailed = false;
            MaterialUpdateFailed = false;
            SectionUpdateFailed = false;
        }

        #endregion report
    }

    /// <summary>
    /// A level (storey plane) at an elevation, in metres.
    /// </summary>
    [Serializable]
    public class RefLevel : RefElementBase
    {
        public string LevelName = string.Empty;

        public double m_elevation;
    }
}
