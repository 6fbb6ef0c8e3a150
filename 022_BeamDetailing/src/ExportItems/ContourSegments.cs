using System.IO;
using BarGroups;

namespace ExportItems
{
    /// <summary>
    /// The distribution of bars or stirrups along one stretch of the beam, as a list of zones
    /// (BarGroup) of equal spacing. The calculator builds it from the zone boundaries and their
    /// spacings; the design data stores it and the drawers read its zones.
    /// </summary>
    internal class ContourSegments
    {
        /// <summary>
        /// Which end of a zone its bars start from: the zone start (FromStart) or the zone end
        /// (FromEnd), so that a zone that does not hold a whole number of spacings leaves its
        /// remainder at the other end.
        /// </summary>
        public enum ElementKind
        {
            FromEnd = 0,
            FromStart = 1
        }

        private BarGroup[] groups;

        public ContourSegments()
        {
            groups = new BarGroup[0];
        }

        public ContourSegments(BarGroup[] groups)
        {
            this.groups = groups ?? new BarGroup[0];
        }

        /// <summary>
        /// One zone per pair of consecutive positions, anchored at the zone start.
        /// </summary>
        public ContourSegments(double[] positions, double[] spacings)
            : this(positions, spacings, false, ElementKind.FromStart)
        {
        }

        /// <summary>
        /// One zone per pair of consecutive positions: zone k runs from positions[k] to
        /// positions[k + 1] with spacings[k] (the last spacing serves any further zone). The
        /// count is the number of bars the spacings fit, at least one. centred places the bars in
        /// the middle of the zone; otherwise kind picks the end they start from.
        /// </summary>
        public ContourSegments(double[] positions, double[] spacings, bool centred, ElementKind kind)
        {
            int zoneCount = positions == null ? 0 : System.Math.Max(0, positions.Length - 1);
            groups = new BarGroup[zoneCount];
            for (int k = 0; k < zoneCount; k++)
            {
                double zoneLength = positions[k + 1] - positions[k];
                double spacing = spacings != null && spacings.Length > 0 ? spacings[System.Math.Min(k, spacings.Length - 1)] : 0.0;
                int count = spacing > 0.0 ? System.Math.Max(0, (int)System.Math.Floor(zoneLength / spacing + 1E-9)) + 1 : 1;
                double length = spacing > 0.0 ? (count - 1) * spacing : zoneLength;
                double offset = positions[k];
                if (centred)
                    offset += 0.5 * (zoneLength - length);
                else if (kind == ElementKind.FromEnd)
                    offset += zoneLength - length;
                BarGroup group = new BarGroup();
                group.Set(offset, length, spacing, count);
                groups[k] = group;
            }
        }

        public BarGroup[] GetGroups()
        {
            return groups;
        }

        public BarGroup[] GetBarGroups()
        {
            return groups;
        }

        public BarGroup[] GetDistribution()
        {
            return groups;
        }

        public int GetCount()
        {
            return groups.Length;
        }

        public void Write(ref BinaryWriter writer)
        {
            writer.Write(groups.Length);
            foreach (BarGroup group in groups)
            {
                writer.Write(group.Offset);
                writer.Write(group.Length);
                writer.Write(group.Spacing);
                writer.Write(group.BarCount);
                writer.Write(group.Weight);
            }
        }

        public bool Read(ref BinaryReader reader)
        {
            try
            {
                int count = reader.ReadInt32();
                groups = new BarGroup[count];
                for (int i = 0; i < count; i++)
                {
                    BarGroup group = new BarGroup();
                    group.Offset = reader.ReadDouble();
                    group.Length = reader.ReadDouble();
                    group.Spacing = reader.ReadDouble();
                    group.BarCount = reader.ReadInt32();
                    group.Weight = reader.ReadDouble();
                    groups[i] = group;
                }
                return true;
            }
            catch (EndOfStreamException)
            {
                return false;
            }
        }
    }
}
