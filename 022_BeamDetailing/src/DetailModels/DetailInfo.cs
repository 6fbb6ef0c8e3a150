using System.Collections.Generic;
using System.IO;
using REX.Common.Geometry;
using CurvedShapes;

namespace DetailModels
{
    using PlacementModels;
    /// <summary>
    /// The shape of one stirrup or link: the computed placement (outline points, diameter,
    /// hooks) with its names and its local coordinate system, whose origin places the copy in a
    /// distribution.
    /// </summary>
    internal class DetailInfo
    {
        private RebarPlacement placement;

        public string Identifier = "";
        public string Name = "";
        public string TypeName = "";
        public string Mark = "";
        public DesignModes.DesignMode Arrangement;
        public TransformDbl LocalSystem = new TransformDbl();

        public DetailInfo()
        {
        }

        public DetailInfo(RebarPlacement placement)
        {
            this.placement = placement;
        }

        public DetailInfo(DetailInfo source)
        {
            placement = source.placement;
            if (source.placement.Points != null) placement.Points = (double[])source.placement.Points.Clone();
            if (source.placement.OutlinePoints != null) placement.OutlinePoints = (double[])source.placement.OutlinePoints.Clone();
            Identifier = source.Identifier;
            Name = source.Name;
            TypeName = source.TypeName;
            Mark = source.Mark;
            Arrangement = source.Arrangement;
            LocalSystem = new TransformDbl(source.LocalSystem);
        }

        public RebarPlacement GetPlacement()
        {
            return placement;
        }

        public RebarPlacement GetRBSGeneratorParam()
        {
            return placement;
        }

        public RebarPlacement GetBarInfo()
        {
            return placement;
        }

        public void SetRBSGeneratorParam(RebarPlacement value)
        {
            placement = value;
        }

        /// <summary>
        /// Places the local system at the first outline point, with the axes of the outer
        /// system. The distribution drawers offset each copy by this origin.
        /// </summary>
        public void PlaceLocalSystemAtStart()
        {
            LocalSystem = new TransformDbl();
            double[] points = placement.Points;
            if (points != null && points.Length >= 3)
                LocalSystem.Origin = new double[] { points[0], points[1], points[2] };
        }

        /// <summary>
        /// Moves the outline points and the local system by the transform.
        /// </summary>
        public void transformBar(TransformDbl transform)
        {
            placement.Points = ShapeStorage.TransformPoints(placement.Points, transform);
            placement.OutlinePoints = ShapeStorage.TransformPoints(placement.OutlinePoints, transform);
            LocalSystem = CurvedRebarShape.Combine(transform, LocalSystem);
        }

        /// <summary>
        /// The outline's segment lengths keyed A, B, C... in point order.
        /// </summary>
        public void GetSegmentLengths(out SortedList<string, double> parameters)
        {
            parameters = ShapeStorage.SegmentLengths(placement.Points);
        }

        public void Write(ref BinaryWriter writer)
        {
            writer.Write(Identifier ?? "");
            writer.Write(Name ?? "");
            writer.Write(TypeName ?? "");
            writer.Write(Mark ?? "");
            writer.Write((int)Arrangement);
            ShapeStorage.WriteArray(writer, LocalSystem.Origin);
            ShapeStorage.WriteArray(writer, LocalSystem.BasisX);
            ShapeStorage.WriteArray(writer, LocalSystem.BasisY);
            ShapeStorage.WriteArray(writer, LocalSystem.BasisZ);
            ShapeStorage.WritePlacement(writer, placement);
        }

        public bool Read(ref BinaryReader reader)
        {
            try
            {
                Identifier = reader.ReadString();
                Name = reader.ReadString();
                TypeName = reader.ReadString();
                Mark = reader.ReadString();
                Arrangement = (DesignModes.DesignMode)reader.ReadInt32();
                LocalSystem = new TransformDbl();
                LocalSystem.Origin = ShapeStorage.ReadArray(reader);
                LocalSystem.BasisX = ShapeStorage.ReadArray(reader);
                LocalSystem.BasisY = ShapeStorage.ReadArray(reader);
                LocalSystem.BasisZ = ShapeStorage.ReadArray(reader);
                placement = ShapeStorage.ReadPlacement(reader);
                return true;
            }
            catch (EndOfStreamException)
            {
                return false;
            }
        }
    }
}
