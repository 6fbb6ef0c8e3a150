// Stand-in for the civil-design host's alignments and profiles (Autodesk.Civil.Land.DatabaseServices), as far as 006
// reads them: an alignment is a chain of entities from its starting station (its ending station follows from
// their lengths) with the ids of its profiles; a profile is a list of PVIs with their vertical curves.
using System.Collections;
using System.Collections.Generic;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Civil.DatabaseServices;

namespace Autodesk.Civil.Land.DatabaseServices
{
    public class Alignment : Entity
    {
        private readonly AlignmentEntityCollection m_Entities = new AlignmentEntityCollection();
        private readonly ObjectIdCollection m_ProfileIds = new ObjectIdCollection();

        public string Name { get; set; }

        public double StartingStation { get; set; }

        /// <summary>The starting station plus the length of the entities.</summary>
        public double EndingStation
        {
            get { return StartingStation + m_Entities.Length; }
        }

        public AlignmentEntityCollection Entities
        {
            get { return m_Entities; }
        }

        /// <summary>Puts the profile in the alignment's Database (when it is in none yet) and lists it under the alignment.</summary>
        public ObjectId AddProfile(Profile profile)
        {
            if (Database == null)
                throw new System.InvalidOperationException("The alignment is not in a database.");
            ObjectId id = Database.AddDBObject(profile);
            if (!m_ProfileIds.Contains(id))
                m_ProfileIds.Add(id);
            return id;
        }

        public ObjectIdCollection GetProfileIds()
        {
            ObjectIdCollection ids = new ObjectIdCollection();
            ids.AddRange(m_ProfileIds);
            return ids;
        }
    }

    public enum ProfileEntityType
    {
        Tangent,
        Arc,
        Parabola
    }

    /// <summary>The vertical curve at a PVI.</summary>
    public class ProfileEntity
    {
        public ProfileEntity(ProfileEntityType entityType, double length)
        {
            EntityType = entityType;
            Length = length;
        }

        public ProfileEntityType EntityType { get; private set; }

        public double Length { get; private set; }
    }

    /// <summary>A circular vertical curve.</summary>
    public class ProfileCircular : ProfileEntity
    {
        public ProfileCircular(double length, double radius)
            : base(ProfileEntityType.Arc, length)
        {
            Radius = radius;
        }

        public double Radius { get; private set; }
    }

    /// <summary>A parabolic vertical curve.</summary>
    public class ProfileParabolaSymmetric : ProfileEntity
    {
        public ProfileParabolaSymmetric(double length)
            : base(ProfileEntityType.Parabola, length)
        {
        }
    }

    /// <summary>A point of vertical intersection; VerticalCurve is null on a plain grade break.</summary>
    public class ProfilePVI
    {
        public ProfilePVI(double station, double elevation, ProfileEntity verticalCurve)
        {
            Station = station;
            Elevation = elevation;
            VerticalCurve = verticalCurve;
        }

        public double Station { get; private set; }

        public double Elevation { get; private set; }

        public ProfileEntity VerticalCurve { get; private set; }

        public ProfileEntityType PVIType
        {
            get { return VerticalCurve != null ? VerticalCurve.EntityType : ProfileEntityType.Tangent; }
        }
    }

    public class ProfilePVICollection : IEnumerable
    {
        private readonly List<ProfilePVI> m_Items = new List<ProfilePVI>();

        /// <summary>Adds a PVI, keeping the list ordered by station.</summary>
        public void Add(ProfilePVI pvi)
        {
            int i = m_Items.Count;
            while (i > 0 && m_Items[i - 1].Station > pvi.Station)
                i--;
            m_Items.Insert(i, pvi);
        }

        public IEnumerator GetEnumerator()
        {
            return m_Items.GetEnumerator();
        }
    }

    public class Profile : Entity
    {
        private readonly ProfilePVICollection m_PVIs = new ProfilePVICollection();

        public string Name { get; set; }

        public ProfilePVICollection PVIs
        {
            get { return m_PVIs; }
        }
    }
}
