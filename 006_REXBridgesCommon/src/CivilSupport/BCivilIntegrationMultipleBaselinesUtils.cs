/*
 * Holds the values a Civil 3D baseline and region selection works with. ComboItem pairs a drawing
 * ObjectId with a display name. ExtendedBaseline gathers one alignment and its station range, a
 * corridor, a main profile, the candidate profiles and a list of ExtendedRegion. Each
 * ExtendedRegion keeps a station range and a station array, plus the extension whose units bridge
 * formats its name. Every field is set in a constructor and has no setter, and the display names
 * are built each time they are read.
 */
namespace REX.Bridges.Common.CivilSupport
{
	using System.Collections.Generic;
	using System.Text;
	using Autodesk.AutoCAD.DatabaseServices;
	using Autodesk.Civil.DatabaseServices;
	using Autodesk.AutoCAD.ApplicationServices;
	using REX.Bridges.Common.Extension;
	using REX.Bridges.Common.Extension.Civil3D;
	using REX.Bridges.Common.Resources.Strings;

	/// <summary>
	/// Immutable pair of a drawing object id and the text shown for it.
	/// </summary>
	public class ComboItem
	{
        private ObjectId ObjectId_;
        private string DisplayName_;

		public ObjectId ObjectId
		{
			get { return ObjectId_; }
		}
		public string DisplayName
		{
			get { return DisplayName_; }
		}
		public ComboItem(ObjectId id, string displayName)
		{
			DisplayName_ = displayName;
			ObjectId_ = id;
		}
	}

    public class ExtendedBaseline
    {
        private string _Alignment;
        private string _MainProfile;
        /// <summary>
        /// Position of this baseline, used only to build DisplayName.
        /// </summary>
        private int BaselineIndex;
        private ObjectId m_AlignmentObjectId;
        private double m_AlignmentStartingStation;
        private double m_AlignmentEndingStation;
        private ObjectId m_MainProfileObjectId;
        private List<ExtendedRegion> m_Regions;
        private List<ComboItem> m_Profiles;
        private ComboItem m_Corridor;


		/// <summary>
		/// alignment and mainProfile are dereferenced here, so neither may be null; corridor,
		/// allProfiles and regions are stored as given, null included.
		/// </summary>
		public ExtendedBaseline(int index,
			ComboItem alignment,
			double alignmentStartingStation,
			double alignmentEndingStation,
			ComboItem corridor,
			ComboItem mainProfile,
			List<ComboItem> allProfiles,
			List<ExtendedRegion> regions)
		{
            BaselineIndex = index;
            m_AlignmentObjectId = alignment.ObjectId;
            m_MainProfileObjectId = mainProfile.ObjectId;
            m_Regions = regions;
            _Alignment = alignment.DisplayName;
            _MainProfile = mainProfile.DisplayName;
            m_Profiles = allProfiles;
            m_Corridor = corridor;
            m_AlignmentEndingStation = alignmentEndingStation;
            m_AlignmentStartingStation = alignmentStartingStation;
        }
        public string DisplayName
        {
            get {
                // Joins baselinePrefix, the alignment name and baselineSuffix with BaselineIndex
                // as its {0} argument; for instance, a suffix format " ({0})" with index 2 yields
                // prefix + name + " (2)".
                StringBuilder oBuilder = new StringBuilder(BCivilIntegration.baselinePrefix).Append(_Alignment).Append(string.Format(BCivilIntegration.baselineSuffix, BaselineIndex));
                return oBuilder.ToString();
            }
        }
        public string AlignmentName
        {
            get { return _Alignment; }
        }
        public string ProfileName
        {
            get { return _MainProfile; }
        }
        public ObjectId AlignmentObjectId
        {
            get { return m_AlignmentObjectId; }
        }
        public double AlignmentStartingStation
        {
            get { return m_AlignmentStartingStation; }
        }
        public double AlignmentEndingStation
        {
            get { return m_AlignmentEndingStation; }
        }
        public ObjectId ProfileObjectId
        {
            get { return m_MainProfileObjectId; }
        }
        public List<ExtendedRegion> Regions
        {
            get { return m_Regions; }
        }
        public List<ComboItem> Profiles
        {
            get { return m_Profiles; }
        }
        public ComboItem Corridor
        {
            get { return m_Corridor; }
        }

	}

	public class ExtendedRegion
	{
        private double m_StartStation;
        private double m_EndStation;
        /// <summary>
        /// Stored as passed; this class neither sorts nor checks the array.
        /// </summary>
        private double[] m_SortedStations;
        private BExtension m_Extension;

		public ExtendedRegion(double startStation,
			double endStation,
			double[] sortedStations,
			BExtension extension)
		{
            m_StartStation = startStation;
            m_EndStation = endStation;
            m_SortedStations = sortedStations;
            m_Extension = extension;
		}
        public double StartStation
        {
            get { return m_StartStation; }
        }
        public double EndStation
        {
            get { return m_EndStation; }
        }
        public double[] SortedStations
        {
            get { return m_SortedStations; }
        }

        public string Name
        {
            get {
                // The `as` cast gives null when UnitsBridge is another bridge type, and the next
                // line then throws, so the extension must carry a BExtensionCivilUnitsBridge.
                BExtensionCivilUnitsBridge oCivilUnits = m_Extension.UnitsBridge as BExtensionCivilUnitsBridge;
                // Each station goes through FromStation and then AsDisplayRegion, and the two
                // results are joined by a single space, start first.
                StringBuilder oBuilder = new StringBuilder(oCivilUnits.AsDisplayRegion(oCivilUnits.FromStation(m_StartStation))).Append(" ").Append(oCivilUnits.AsDisplayRegion(oCivilUnits.FromStation(m_EndStation)));
                return oBuilder.ToString();
            }
        }

	}
}
