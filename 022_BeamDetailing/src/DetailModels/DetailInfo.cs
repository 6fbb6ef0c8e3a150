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
    /// distribution. SkZqs7Jkb, UoYhPEtV5, lq and oieiDr9xW are the names the drawers and the
    /// design data use for GetPlacement, SetRBSGeneratorParam, Read and Write;
    /// __n4d35023547cab0761c3b2192 is the drawers' name for transformBar.
    /// </summary>
    internal class DetailInfo
    {
        private RebarPlacement placement;

        public string Cl6MNZXno = "";
        public string Name = "";
        public string TypeName = "";
        public string Mark = "";
        public DesignModes.DesignMode Arrangement;
        public TransformDbl xEx8nlQ3u = new TransformDbl();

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
            if (source.placement.ls != null) placement.ls = (double[])source.placement.ls.Clone();
            Cl6MNZXno = source.Cl6MNZXno;
            Name = source.Name;
            TypeName = source.TypeName;
            Mark = source.Mark;
            Arrangement = source.Arrangement;
            xEx8nlQ3u = new TransformDbl(source.xEx8nlQ3u);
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

        public RebarPlacement SkZqs7Jkb()
        {
            return placement;
        }

        public void SetRBSGeneratorParam(RebarPlacement value)
        {
            placement = value;
        }

        public void UoYhPEtV5(RebarPlacement value)
        {
            SetRBSGeneratorParam(value);
        }

        /// <summary>
        /// Places the local system at the first outline point, with the axes of the outer
        /// system. The distribution drawers offset each copy by this origin.
        /// </summary>
        public void LYKVC0rCp()
        {
            xEx8nlQ3u = new TransformDbl();
            double[] points = placement.Points;
            if (points != null && points.Length >= 3)
                xEx8nlQ3u.Origin = new double[] { points[0], points[1], points[2] };
        }

        /// <summary>
        /// Moves the outline points and the local system by the transform.
        /// </summary>
        public void transformBar(TransformDbl transform)
        {
            placement.Points = ShapeStorage.TransformPoints(placement.Points, transform);
            placement.ls = ShapeStorage.TransformPoints(placement.ls, transform);
            xEx8nlQ3u = CurvedRebarShape.Combine(transform, xEx8nlQ3u);
        }

        public void __n4d35023547cab0761c3b2192(TransformDbl transform)
        {
            transformBar(transform);
        }

        /// <summary>
        /// The outline's segment lengths keyed A, B, C... in point order.
        /// </summary>
        public void mxwHl4KSY(out SortedList<string, double> parameters)
        {
            parameters = ShapeStorage.SegmentLengths(placement.Points);
        }

        public void Write(ref BinaryWriter writer)
        {
            writer.Write(Cl6MNZXno ?? "");
            writer.Write(Name ?? "");
            writer.Write(TypeName ?? "");
            writer.Write(Mark ?? "");
            writer.Write((int)Arrangement);
            ShapeStorage.WriteArray(writer, xEx8nlQ3u.Origin);
            ShapeStorage.WriteArray(writer, xEx8nlQ3u.BasisX);
            ShapeStorage.WriteArray(writer, xEx8nlQ3u.BasisY);
            ShapeStorage.WriteArray(writer, xEx8nlQ3u.BasisZ);
            ShapeStorage.WritePlacement(writer, placement);
        }

        public bool Read(ref BinaryReader reader)
        {
            try
            {
                Cl6MNZXno = reader.ReadString();
                Name = reader.ReadString();
                TypeName = reader.ReadString();
                Mark = reader.ReadString();
                Arrangement = (DesignModes.DesignMode)reader.ReadInt32();
                xEx8nlQ3u = new TransformDbl();
                xEx8nlQ3u.Origin = ShapeStorage.ReadArray(reader);
                xEx8nlQ3u.BasisX = ShapeStorage.ReadArray(reader);
                xEx8nlQ3u.BasisY = ShapeStorage.ReadArray(reader);
                xEx8nlQ3u.BasisZ = ShapeStorage.ReadArray(reader);
                placement = ShapeStorage.ReadPlacement(reader);
                return true;
            }
            catch (EndOfStreamException)
            {
                return false;
            }
        }

        public void oieiDr9xW(ref BinaryWriter writer)
        {
            Write(ref writer);
        }

        public bool lq(ref BinaryReader reader)
        {
            return Read(ref reader);
        }
    }
}
