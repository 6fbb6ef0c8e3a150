/*
 * Groups the alignments and coordinate-geometry points of one road under a name and identifier. It
 * also keeps a reference to the LandXMLProject that owns it.
 */
using System;
using System.Collections.Generic;
using RoadDataModel.Common;

namespace RoadDataModel.Road
{
    [Serializable]
    public class RoadDefinition
    {
        #region private fields

        private List<SpaceXYZ> _CgPoints;
        private List<Alignment> _Alignments;
        private String _Name;
        private LandXMLProject _ParentProject;
        private String _guid;

        #endregion

        #region ctor

        /// <summary>
        /// Only the alignment list is created here. CgPoints, Name and ObjectGuid stay null until
        /// they are set.
        /// </summary>
        public RoadDefinition(LandXMLProject parentProject)
        {
            Alignments = new List<Alignment>();
            ParentProject = parentProject;
        }

        #endregion

        #region public members

        /// <summary>
        /// Null unless assigned, so a caller must check it before enumerating.
        /// </summary>
        public List<SpaceXYZ> CgPoints
        {
            get { return _CgPoints; }
            set { _CgPoints = value; }
        }

        public List<Alignment> Alignments
        {
            get { return _Alignments; }
            set { _Alignments = value; }
        }      

        public String Name
        {
            get { return _Name; }
            set { _Name = value; }
        }

        public LandXMLProject ParentProject
        {
            get { return _ParentProject; }
            set { _ParentProject = value; }
        }

        public String ObjectGuid
        {
            get { return this._guid; }
            set { _guid = value; }
        }

        #endregion
    }
}
