using System;
using REX.ContentGenerator.Families;

namespace REX.ModelSynch.Data
{
    /// <summary>
    /// The section of a member: the host's family and type names, the neutral section family type
    /// and, for drawing hosts, the profile it stands for there.
    /// </summary>
    [Serializable]
    public class DataFamilyTypeSection
    {
        public string FamilyName = string.Empty;

        public string TypeName = string.Empty;

        public REXFamilyType_Section ft;

        /// <summary>
        /// The host profile the section stands for, when the host has one; null otherwise.
        /// </summary>
        public DataProfileInfo pi;
    }

    /// <summary>
    /// The material of a member or a layer as a neutral material family type.
    /// </summary>
    [Serializable]
    public class DataFamilyTypeMaterial
    {
        public REXFamilyType_Material ft;
    }

    /// <summary>
    /// A profile of a drawing host: its id and its name there.
    /// </summary>
    [Serializable]
    public class DataProfileInfo
    {
        public int ProfileId;

        public string ProfileName = string.Empty;
    }

    /// <summary>
    /// An opening held by a floor or a wall.
    /// </summary>
    [Serializable]
    public class DataOpening
    {
        public REX.ModelSynch.Model.RefOpening OpeningRef;
    }

    /// <summary>
    /// The slope arrow of a sloped floor: the floor rises from startPoint to endPoint.
    /// </summary>
    [Serializable]
    public class DataSlopeArrow
    {
        public REX.Common.Geometry.REXxyz startPoint = new REX.Common.Geometry.REXxyz();

        public REX.Common.Geometry.REXxyz endPoint = new REX.Common.Geometry.REXxyz();
    }
}
